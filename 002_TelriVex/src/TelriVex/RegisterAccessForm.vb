Namespace TelriVex
''' <summary>
''' Reads and writes a 32-bit register of the selected camera. Address and value are entered and
''' shown in hex.
''' </summary>
Public Partial Class RegisterAccessForm
    Inherits Form

    Private myCamera As Elvimex_FactoryDotNET.CCamera

    Public Sub New(ByVal camera As Elvimex_FactoryDotNET.CCamera)
        InitializeComponent()
        SetCamera(camera)
    End Sub

    ''' <summary>Follows the camera selected in the main window; Nothing disables the buttons.</summary>
    Public Sub SetCamera(ByVal camera As Elvimex_FactoryDotNET.CCamera)
        myCamera = camera
        readButton.Enabled = myCamera IsNot Nothing
        writeButton.Enabled = myCamera IsNot Nothing
        If myCamera Is Nothing Then
            cameraLabel.Text = "No camera selected"
        Else
            cameraLabel.Text = myCamera.DisplayName
        End If
        statusLabel.Text = ""
    End Sub

    Private Sub readButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim value As UInt32 = 0
        ' Convert.ToUInt32 with base 16 also takes a leading "0x".
        Dim result As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError = myCamera.ReadRegister(Convert.ToUInt32(addressTextBox.Text, 16), value)
        If result = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.Success Then
            valueTextBox.Text = "0x" & value.ToString("X8")
            statusLabel.Text = "Read OK"
        Else
            statusLabel.Text = "Read failed: " & Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.GetFactoryErrorString(result)
        End If
    End Sub

    Private Sub writeButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim result As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError = myCamera.WriteRegister(Convert.ToUInt32(addressTextBox.Text, 16), Convert.ToUInt32(valueTextBox.Text, 16))
        If result = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.Success Then
            statusLabel.Text = "Write OK"
        Else
            statusLabel.Text = "Write failed: " & Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.GetFactoryErrorString(result)
        End If
    End Sub
End Class
End Namespace
