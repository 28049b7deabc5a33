Namespace PropertyGridEx
    ''' <summary>
    ''' A list of custom grid properties; CustomPropertyCollectionSet holds a list of these.
    ''' </summary>
    Public Class CustomPropertyCollection
        Inherits CollectionBase
    End Class
End Namespace
