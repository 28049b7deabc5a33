Namespace Ralvavan.Windows.Forms

  ''' <summary>
  ''' One row of a PropertyBag. Type, editor and converter are kept as type-name strings, which
  ''' the bag's descriptor resolves when the grid asks for them.
  ''' </summary>
  Public Class PropertySpec
    Private myName As String
    Private myCategory As String
    Public DisplayName As String
    Public Description As String
    Public TypeName As String
    Public DefaultValue As Object
    Public EditorTypeName As String
    Public ConverterTypeName As String
    ' The object the row stands for: a CNode, or the nested PropertyBag of a category/selector.
    Public BaseObject As Object
    Public Node As CNode
    Public HasWizard As Boolean
    Public LastSetWarningOrErrorString As String

    Public Sub New(ByVal name As String, ByVal displayName As String, ByVal type As Type, ByVal category As String, ByVal description As String, ByVal defaultValue As Object)
      myName = name
      Me.DisplayName = displayName
      Me.TypeName = type.AssemblyQualifiedName
      myCategory = category
      Me.Description = description
      Me.DefaultValue = defaultValue
    End Sub

    Public Sub New(ByVal name As String, ByVal displayName As String, ByVal type As Type, ByVal category As String, ByVal description As String, ByVal defaultValue As Object, ByVal editorTypeName As String, ByVal typeConverter As Type)
      Me.New(name, displayName, type, category, description, defaultValue)
      Me.EditorTypeName = editorTypeName
      Me.ConverterTypeName = typeConverter.AssemblyQualifiedName
    End Sub

    Public ReadOnly Property Name() As String
      Get
        Return myName
      End Get
    End Property

    Public ReadOnly Property Category() As String
      Get
        Return myCategory
      End Get
    End Property
  End Class

  Public Class PropertySpecEventArgs
    Inherits EventArgs

    Private myProperty As PropertySpec
    Public Value As Object

    Public Sub New(ByVal [property] As PropertySpec, ByVal val As Object)
      myProperty = [property]
      Value = val
    End Sub

    Public ReadOnly Property [Property]() As PropertySpec
      Get
        Return myProperty
      End Get
    End Property
  End Class

  Public Delegate Sub PropertySpecEventHandler(ByVal sender As Object, ByVal e As PropertySpecEventArgs)

  ''' <summary>
  ''' A set of rows for a PropertyGrid whose values are fetched and stored through the GetValue and
  ''' SetValue events, so the rows need no class of their own.
  ''' </summary>
  <TypeConverter(GetType(PropertyBagTypeConverter))> _
  Public Class PropertyBag
    Implements ICustomTypeDescriptor

    ''' <summary>The rows in the order they were added.</summary>
    Public Class PropertySpecCollection
      Implements IEnumerable

      Private myList As New List(Of PropertySpec)

      Public Sub Add(ByVal value As PropertySpec)
        myList.Add(value)
      End Sub

      ''' <summary>Removes the first row with this category and name, if there is one.</summary>
      Public Sub Remove(ByVal category As String, ByVal name As String)
        For index As Integer = 0 To myList.Count - 1
          If myList(index).Category = category AndAlso myList(index).Name = name Then
            myList.RemoveAt(index)
            Exit Sub
          End If
        Next
      End Sub

      Public ReadOnly Property Count() As Integer
        Get
          Return myList.Count
        End Get
      End Property

      Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return myList.GetEnumerator()
      End Function
    End Class

    ''' <summary>
    ''' The grid's view of one row: every get and set goes to the bag's events.
    ''' </summary>
    Public Class PropertySpecDescriptor
      Inherits PropertyDescriptor

      Private bag As PropertyBag
      Public item As PropertySpec

      Public Sub New(ByVal item As PropertySpec, ByVal bag As PropertyBag, ByVal name As String, ByVal attrs As Attribute())
        MyBase.New(name, attrs)
        Me.bag = bag
        Me.item = item
      End Sub

      ''' <summary>
      ''' PropertySpec lives in this assembly, so editor and converter names such as
      ''' "UIEditors.HexConverter" are found here when Type.GetType does not know them.
      ''' </summary>
      Public Overrides ReadOnly Property ComponentType() As Type
        Get
          Return item.GetType()
        End Get
      End Property

      Public Overrides ReadOnly Property DisplayName() As String
        Get
          Return item.DisplayName
        End Get
      End Property

      Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
          Return Attributes.Matches(ReadOnlyAttribute.Yes)
        End Get
      End Property

      ''' <summary>
      ''' The row's type. An interface type (an enumeration node's entry) is given as Object: the
      ''' framework's converter for interfaces looks values up as designer references and shows
      ''' them blank, while Object's shows the value's own text.
      ''' </summary>
      Public Overrides ReadOnly Property PropertyType() As Type
        Get
          Dim t As Type = Type.GetType(item.TypeName)
          If t IsNot Nothing AndAlso t.IsInterface Then Return GetType(Object)
          Return t
        End Get
      End Property

      Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        If item.DefaultValue Is Nothing Then Return False
        Return Not Object.Equals(GetValue(component), item.DefaultValue)
      End Function

      Public Overrides Function GetValue(ByVal component As Object) As Object
        Dim e As New PropertySpecEventArgs(item, Nothing)
        bag.OnGetValue(e)
        Return e.Value
      End Function

      Public Overrides Sub ResetValue(ByVal component As Object)
        SetValue(component, item.DefaultValue)
      End Sub

      Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        Dim e As New PropertySpecEventArgs(item, value)
        bag.OnSetValue(e)
      End Sub

      Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return Not Object.Equals(GetValue(component), item.DefaultValue)
      End Function
    End Class

    Private myProperties As New PropertySpecCollection()
    ' Set by the main form: the camera the rows belong to, read by the editors that open forms.
    Public camera As CCamera
    ' The selector whose selected features this bag holds; Nothing for other bags.
    Public SelectorNode As CNode

    Public Event GetValue As PropertySpecEventHandler
    Public Event SetValue As PropertySpecEventHandler

    Public Sub New()
    End Sub

    Public ReadOnly Property Properties() As PropertySpecCollection
      Get
        Return myProperties
      End Get
    End Property

    Protected Overridable Sub OnGetValue(ByVal e As PropertySpecEventArgs)
      RaiseEvent GetValue(Me, e)
    End Sub

    Protected Overridable Sub OnSetValue(ByVal e As PropertySpecEventArgs)
      RaiseEvent SetValue(Me, e)
    End Sub

    ''' <summary>
    ''' The text of a nested bag's row: a selector bag shows the selector's value, other bags
    ''' show nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
      If SelectorNode IsNot Nothing Then Return Convert.ToString(SelectorNode.Value)
      Return String.Empty
    End Function

#Region "ICustomTypeDescriptor"
    Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
      Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
      Return TypeDescriptor.GetClassName(Me, True)
    End Function

    Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
      Return TypeDescriptor.GetComponentName(Me, True)
    End Function

    Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
      Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
      Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
      Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Public Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
      Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
      Return TypeDescriptor.GetEvents(Me, True)
    End Function

    Public Function GetEvents(ByVal attributes As Attribute()) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
      Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
      Return GetProperties(New Attribute() {})
    End Function

    ''' <summary>
    ''' One descriptor per row, carrying the row's category, description, editor and converter as
    ''' attributes. The attribute filter is not applied.
    ''' </summary>
    Public Function GetProperties(ByVal attributes As Attribute()) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
      Dim props As New List(Of PropertyDescriptor)
      For Each ps As PropertySpec In myProperties
        Dim attrs As New List(Of Attribute)
        If ps.Category IsNot Nothing Then attrs.Add(New CategoryAttribute(ps.Category))
        If ps.Description IsNot Nothing Then attrs.Add(New DescriptionAttribute(ps.Description))
        If Not String.IsNullOrEmpty(ps.EditorTypeName) Then attrs.Add(New EditorAttribute(ps.EditorTypeName, GetType(UITypeEditor)))
        If Not String.IsNullOrEmpty(ps.ConverterTypeName) Then attrs.Add(New TypeConverterAttribute(ps.ConverterTypeName))
        props.Add(New PropertySpecDescriptor(ps, Me, ps.Name, attrs.ToArray()))
      Next
      Return New PropertyDescriptorCollection(props.ToArray())
    End Function

    Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
      Return Me
    End Function
#End Region

  End Class

End Namespace
