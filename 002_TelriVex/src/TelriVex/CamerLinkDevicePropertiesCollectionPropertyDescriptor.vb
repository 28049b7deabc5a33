Namespace TelriVex

    ''' <summary>
    ''' Shows one Camera Link port of a CamerLinkDevicePropertiesCollection as a grid row, labelled
    ''' with its port name; the row expands into the device's own properties, edited in place.
    ''' </summary>
    Public Class CamerLinkDevicePropertiesCollectionPropertyDescriptor
        Inherits PropertyDescriptor

        ''' <summary>
        ''' The collection and index together pick the device, and every member reads it again
        ''' through them. The row label and value therefore follow the current element, and no
        ''' bounds check is done here.
        ''' </summary>
        Private collection As CamerLinkDevicePropertiesCollection = Nothing
        Private index As Integer = -1

        Public Sub New(ByVal coll As CamerLinkDevicePropertiesCollection, ByVal idx As Integer)
            ' The base name is "#" plus the index, so index 2 gives "#2". This matches Name below.
            MyBase.New("#" & idx.ToString(), Nothing)
            Me.collection = coll
            Me.index = idx
        End Sub

        Public Overrides ReadOnly Property Attributes() As AttributeCollection
            Get
                ' An empty collection, so the row carries no attributes of its own.
                Return New AttributeCollection(Nothing)
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property ComponentType() As Type
            Get
                Return Me.collection.GetType()
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayName() As String
            Get
                ' The row is labelled with the device's Port, and its DeviceID appears as the
                ' description below.
                Return Me.collection(Me.index).Port
            End Get
        End Property

        Public Overrides ReadOnly Property Description() As String
            Get
                Return Me.collection(Me.index).DeviceID
            End Get
        End Property

        Public Overrides Function GetValue(ByVal component As Object) As Object
            ' The component argument is ignored. The value is always the element at the index of
            ' the stored collection.
            Return Me.collection(Me.index)
        End Function

        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                ' The device object itself stays; its properties are edited through the child rows.
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property Name() As String
            Get
                Return "#" & Me.index.ToString()
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                ' The element's runtime type is used, so the grid treats the row by the device's
                ' actual class.
                Return Me.collection(Me.index).GetType()
            End Get
        End Property

        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        ''' <summary>
        ''' Returning True marks the value as differing from a default, which the PropertyGrid shows
        ''' in bold.
        ''' </summary>
        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return True
        End Function

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        End Sub
    End Class

End Namespace
