Namespace TelriVex
''' <summary>
''' Imported by the main form; nothing is called through it.
''' </summary>
Public Module ColorHelper
End Module
End Namespace
