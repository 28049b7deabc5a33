' Exposes one entry of an EnumEntryCollection, chosen by position, as a property, so a property
' browser can list the collection's entries as rows. Every member that reads data looks up
' collection(index) again on each call, so the descriptor shows whatever entry is at that position
' at the time of the call.
Imports System.ComponentModel

Namespace Elvimex_FactoryDotNET

    Public Class EnumEntryCollectionPropertyDescriptor
        Inherits PropertyDescriptor

        Private collection As EnumEntryCollection = Nothing
        Private index As Integer = -1
        Public Sub New(ByVal coll As EnumEntryCollection, ByVal idx As Integer)
            ' The base gets "#" plus the index as its name, e.g. "#3"; the Name override below
            ' returns the entry's own name instead.
            MyBase.New("#" & idx.ToString(), Nothing)
            Me.collection = coll
            Me.index = idx
        End Sub

        Public Overrides ReadOnly Property Attributes() As AttributeCollection
            Get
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
                Dim enumValue As CNode.IEnumValue = Me.collection(Me.index)
                Return enumValue.DisplayName
            End Get

        End Property

        Public Overrides ReadOnly Property Description() As String
            Get
                Dim enumValue As CNode.IEnumValue = Me.collection(Me.index)
                Return enumValue.Description
            End Get
        End Property

        ''' <summary>
        ''' The component argument is ignored; the value shown is the entry object itself, not one
        ''' of its fields.
        ''' </summary>
        Public Overrides Function GetValue(ByVal component As Object) As Object
            Dim enumValue As CNode.IEnumValue = Me.collection(Me.index)
            Return enumValue
        End Function


        Public Overrides ReadOnly Property IsReadOnly() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property Name() As String
            Get
                Dim enumValue As CNode.IEnumValue = Me.collection(Me.index)
                Return enumValue.Name
            End Get

        End Property

        ''' <summary>
        ''' Reports the entry's runtime type, so editors and converters are picked for that concrete
        ''' type rather than for IEnumValue.
        ''' </summary>
        Public Overrides ReadOnly Property PropertyType() As Type
            Get
                Return Me.collection(Me.index).GetType()
            End Get
        End Property

        ''' <summary>
        ''' Since CanResetValue returns False, a reset request here changes nothing.
        ''' </summary>
        Public Overrides Sub ResetValue(ByVal component As Object)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return True
        End Function

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            'Do nothing, because we want this collection to be read only
        End Sub
    End Class


End Namespace
