Namespace TelriVex
''' <summary>
''' Sends a GigE Vision action command (device key, group key, group mask, entered in hex) through
''' every transport layer of the factory whose node map has the GenTL action features
''' (ActionDeviceKey, ActionGroupKey, ActionGroupMask and the ActionCommand command).
''' </summary>
Public Partial Class ActionCommandForm
    Inherits Form

    Private myFactory As Elvimex_FactoryDotNET.CFactory

    Public Sub New(ByVal factory As Elvimex_FactoryDotNET.CFactory)
        myFactory = factory
        InitializeComponent()
    End Sub

    Private Sub sendButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Convert.ToUInt32 with base 16 also takes a leading "0x".
        Dim deviceKey As Long = Convert.ToUInt32(deviceKeyTextBox.Text, 16)
        Dim groupKey As Long = Convert.ToUInt32(groupKeyTextBox.Text, 16)
        Dim groupMask As Long = Convert.ToUInt32(groupMaskTextBox.Text, 16)

        Dim sentCount As Integer = 0
        Dim numTLs As UInt32 = 0
        Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_GenTL_GetNumberOfTransportLayers(myFactory.FactoryHandle, numTLs)
        For tlIndex As Integer = 0 To CInt(numTLs) - 1
            Dim displayName As System.Text.StringBuilder = New System.Text.StringBuilder(512)
            Dim displayNameSize As UInt32 = CUInt(displayName.Capacity)
            Dim tlHandle As IntPtr = IntPtr.Zero
            If Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_GenTL_GetTransportLayerByIndex(myFactory.FactoryHandle, CUInt(tlIndex), tlHandle, displayName, displayNameSize) = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.Success Then
                Dim actionCommandNode As Elvimex_FactoryDotNET.CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(tlHandle, "ActionCommand")
                If actionCommandNode IsNot Nothing Then
                    Elvimex_FactoryDotNET.CNodeHandler.GetNode(tlHandle, "ActionDeviceKey").Value = deviceKey
                    Elvimex_FactoryDotNET.CNodeHandler.GetNode(tlHandle, "ActionGroupKey").Value = groupKey
                    Elvimex_FactoryDotNET.CNodeHandler.GetNode(tlHandle, "ActionGroupMask").Value = groupMask
                    actionCommandNode.ExecuteCommand()
                    sentCount += 1
                End If
            End If
        Next

        If sentCount > 0 Then
            statusLabel.Text = "Action command sent"
        Else
            statusLabel.Text = "No transport layer can send action commands"
        End If
    End Sub
End Class
End Namespace
