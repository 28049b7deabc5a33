Namespace TelriVex
''' <summary>
''' Imported by the main form; nothing is called through it.
''' </summary>
Public Module NodeComparer
End Module
End Namespace
