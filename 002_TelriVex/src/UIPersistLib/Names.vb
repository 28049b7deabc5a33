' Shared name fragments for saved window layout. The suffixes are appended to a field name to form
' registry value names, and Software starts the subkey path.
Namespace UIPersistLib
Public Class Names
    Public Shared Bounds As String = "Bounds"
    Public Shared Column As String = "Column"
    Public Shared SplitterDistance As String = "SplitterDistance"
    Public Shared HorizontalScroll As String = "HorizontalScroll"
    Public Shared WindowState As String = "WindowState"
    Public Shared X As String = "X"
    Public Shared Y As String = "Y"
    Public Shared Width As String = "Width"
    Public Shared Height As String = "Height"
    Public Shared Software As String = "Software\"
End Class
End Namespace
