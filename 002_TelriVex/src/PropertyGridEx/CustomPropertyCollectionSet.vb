' Keeps an ordered, index-addressed list of CustomPropertyCollection objects on top of
' CollectionBase, whose inner List holds the items.
Imports System.Collections
Namespace PropertyGridEx
    Public Class CustomPropertyCollectionSet
        Inherits CollectionBase
        Public Overridable Function Add(ByVal value As CustomPropertyCollection) As Integer
            Return List.Add(value)
        End Function

        ''' <summary>
        ''' Appends a new empty collection and returns its index, e.g. 2 when two items are already
        ''' held.
        ''' </summary>
        Public Overridable Function Add() As Integer
            Return List.Add(New CustomPropertyCollection())
        End Function

        Public Overridable Default Property Item(ByVal index As Integer) As CustomPropertyCollection
            Get
                Return CType(List(index), CustomPropertyCollection)
            End Get
            Set(ByVal value As CustomPropertyCollection)
                List(index) = value
            End Set
        End Property

        ''' <summary>
        ''' Copies the items into an ArrayList so the result is a typed CustomPropertyCollection
        ''' array, returned as Object, so callers must cast it back before use.
        ''' </summary>
        Public Overridable Function ToArray() As Object
            Dim arL As New ArrayList()
            arL.AddRange(List)
            Return arL.ToArray(GetType(CustomPropertyCollection))
        End Function
    End Class
End Namespace
