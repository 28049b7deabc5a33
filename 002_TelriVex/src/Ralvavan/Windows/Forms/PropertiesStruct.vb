' Exposes objects in a property grid through a property bag: a type converter makes a PropertyBag
' expandable and controls whether its cells accept typed text. PropertiesStruct pairs display
' metadata with getter and setter delegates, and PropertyTable backs each bag entry with a
' hashtable keyed by property name. On a read or write of an entry, PropertyTable first moves the
' value between the event arguments and its table, then hands the event on to the base bag.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Elvimex_FactoryDotNET

Namespace Ralvavan.Windows.Forms

  Public Class PropertyBagTypeConverter
    Inherits TypeConverter

    ''' <summary>
    ''' The bag supplies its own descriptors, filtered by the requested attributes; any value that
    ''' is not a PropertyBag yields Nothing.
    ''' </summary>
    Public Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal attributes As Attribute()) As PropertyDescriptorCollection
      Dim propbag As PropertyBag = TryCast(value, PropertyBag)
      If (propbag Is Nothing) Then
        Return Nothing
      Else
        Return propbag.GetProperties(attributes)
      End If
    End Function

    Public Overrides Function GetPropertiesSupported(ByVal context As ITypeDescriptorContext) As Boolean
      Return True
    End Function

    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
      ' The descriptor must be the bag's PropertySpecDescriptor for the node check below to apply.
      Dim pspecPropDesc As PropertyBag.PropertySpecDescriptor = TryCast(context.PropertyDescriptor, PropertyBag.PropertySpecDescriptor)
      If Not pspecPropDesc Is Nothing AndAlso Not pspecPropDesc.item Is Nothing Then
        If Not pspecPropDesc.item.Node Is Nothing Then
          ' Only Integer and Float nodes accept typed text; any other node type makes the cell
          ' non-editable. Entries without a node, or without a PropertySpecDescriptor, stay
          ' editable.
          If pspecPropDesc.item.Node.NodeType <> Elvimex_FactoryWrapper.EConfNodeType.Integer _
           AndAlso pspecPropDesc.item.Node.NodeType <> Elvimex_FactoryWrapper.EConfNodeType.Float Then
            Return False
          End If
        End If
      End If
      Return True
    End Function

    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
      If TypeOf value Is String Then
        ' Strings are returned unchanged; no parsing into a number happens here.
        Return value
      Else : Return MyBase.ConvertFrom(context, culture, value)
      End If
    End Function
    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
      ' A bag is shown as text through its ToString result; other cases fall back to the base
      ' converter.
      If (destinationType Is GetType(String)) AndAlso (TypeOf value Is PropertyBag) Then
        Dim pb As PropertyBag = TryCast(value, PropertyBag)
        If Not pb Is Nothing Then
          Return pb.ToString()
        End If
      End If
      Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

  End Class

  'Objektpropertys
  Public Class PropertiesStruct
    Public name As String
    Public displayname As String
    Public description As String
    Public category As String
    Public myObject As Object
    Public [readOnly] As Boolean
    Public type As Type
#Region "Properties"
    Public Delegate Sub SetValue(ByVal s As Object)
    Public Delegate Function GetValue() As Object
    Public mySetValue As SetValue
    Public myGetValue As GetValue
#End Region
#Region "Constructor"
    Public Sub New(ByVal nameText As String, ByVal displayNameText As String, ByVal descriptionText As String, ByVal categoryText As String, ByVal valueGetter As GetValue, ByVal valueSetter As SetValue, ByVal isReadOnly As Boolean)
      name = nameText
      displayname = displayNameText
      description = descriptionText
      category = categoryText
      ' The getter is invoked once here, so myObject is a snapshot taken at construction, not a
      ' live value.
      myObject = valueGetter.Invoke()
      [readOnly] = isReadOnly
      If isReadOnly Then
        ' Read-only entries are always typed as String, whatever the getter returned.
        type = GetType(String)
      Else
        ' For writable entries the getter must return a non-null value, since its runtime type
        ' becomes the entry's type, for example Integer for a returned 5.
        type = myObject.GetType()
      End If
      mySetValue = valueSetter
      myGetValue = valueGetter
    End Sub
    Public Sub New(ByVal nameText As String, ByVal displayNameText As String, ByVal descriptionText As String, ByVal categoryText As String, ByVal valueGetter As GetValue)
      ' This overload makes a read-only entry with no setter.
      Me.New(nameText, displayNameText, descriptionText, categoryText, valueGetter, Nothing, True)
    End Sub
    Public Sub New(ByVal nameText As String, ByVal displayNameText As String, ByVal descriptionText As String, ByVal categoryText As String, ByVal valueGetter As GetValue, ByVal valueSetter As SetValue)
      Me.New(nameText, displayNameText, descriptionText, categoryText, valueGetter, valueSetter, False)
    End Sub
#End Region
  End Class

  Public Class PropertyTable
    Inherits PropertyBag

    ''' <summary>
    ''' Keyed by property name; a missing key reads back as Nothing.
    ''' </summary>
    Dim propValues As Hashtable
    Default Public Property Item(ByVal key As String) As Object
      Get
        Return propValues(key)
      End Get
      Set(ByVal v As Object)
        propValues(key) = v
      End Set
    End Property
    Public Sub New()
      MyBase.New()
      propValues = New Hashtable()
    End Sub

    Protected Overrides Sub OnGetValue(ByVal e As PropertySpecEventArgs)
      ' The stored value is placed in the event before the base handler sees it.
      e.Value = propValues(e.Property.Name)
      MyBase.OnGetValue(e)
    End Sub

    Protected Overrides Sub OnSetValue(ByVal e As PropertySpecEventArgs)
      ' The new value is stored before the base handler runs, so handlers see the updated table.
      propValues(e.Property.Name) = e.Value
      MyBase.OnSetValue(e)
    End Sub

  End Class

End Namespace
