Namespace TelriVex
''' <summary>
''' Which key sequence the main form is waiting to complete.
''' </summary>
Public Enum ElvimexKeyCodeType
    FactoryMode
    CollapseNodePropertyGrid
End Enum
End Namespace
