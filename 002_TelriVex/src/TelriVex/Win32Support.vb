Namespace TelriVex
''' <summary>
''' Key state queries, answered from the modifier keys that Windows Forms tracks.
''' </summary>
Public Module Win32Support
    Public Enum VirtualKey
        VK_SHIFT = &H10
        VK_CONTROL = &H11
    End Enum

    ''' <summary>
    ''' As user32's GetKeyState: bit &amp;H80 (and the sign) is set while the key is down.
    ''' </summary>
    Public Function GetKeyState(ByVal key As VirtualKey) As Short
        Dim modifier As Keys = Keys.Control
        If key = VirtualKey.VK_SHIFT Then
            modifier = Keys.Shift
        End If
        If (Control.ModifierKeys And modifier) = modifier Then
            Return -128S
        End If
        Return 0S
    End Function
End Module
End Namespace
