' Lets the user copy a camera's whole LUTValueAll node to a file, or load it back from one. The
' node is fetched when the form loads, and both buttons rely on it. Each button closes the form
' once its file dialog is confirmed, whatever the result.
Imports System.Windows.Forms
Imports Elvimex_FactoryDotNET

Imports OIS = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper

Namespace TelriVex
Public Partial Class LUTValueAllEditorForm
    Inherits Form

    Private myCamera As CCamera
    Private myLUTValueAllNode As Elvimex_FactoryDotNET.CNode

    Public Sub New(ByVal camera As CCamera)
        myCamera = camera
        InitializeComponent()
    End Sub

    Private Sub LUTValueAllEditorForm_Load(ByVal sender As Object, ByVal e As EventArgs)
        ' If the camera has no node with this name, the form closes right away, so the buttons
        ' never run with a Nothing node.
        myLUTValueAllNode = myCamera.GetNode("LUTValueAll")

        If (myLUTValueAllNode Is Nothing) Then
            Me.Close()
            Return
        End If

    End Sub

    ''' <summary>
    ''' Reads until Read returns 0, in 32 KiB chunks. For example, a 70000-byte file is read as
    ''' 32768, 32768, 4464 and then 0.
    ''' </summary>
    Public Shared Function ReadFully(ByVal stream As System.IO.Stream) As Byte()
        Dim buffer As Byte() = New Byte(32767) {}
        Using ms As New System.IO.MemoryStream()
            While True
                Dim read As Integer = stream.Read(buffer, 0, buffer.Length)
                If read <= 0 Then
                    Return ms.ToArray()
                End If
                ms.Write(buffer, 0, read)
            End While
        End Using
    End Function 'ReadFully

    Private Sub LoadLUTButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If openFileDialog1.ShowDialog() = DialogResult.OK Then
            Try
                Dim inputStream As New System.IO.FileStream(openFileDialog1.FileName, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Dim LUTValues As Byte() = ReadFully(inputStream)
                inputStream.Close()
                ' The file is written only when its byte count equals the node length; for
                ' example, a node of 4096 against a 4000-byte file shows the error and writes
                ' nothing. Converting both sides to UInt64 lets the two lengths be compared
                ' whatever their numeric types.
                If Convert.ToUInt64(myLUTValueAllNode.Length) = Convert.ToUInt64(LUTValues.Length) Then
                    Try
                        myLUTValueAllNode.Value = LUTValues
                        MessageBox.Show(Me, "LUT Values loaded from file '" & openFileDialog1.FileName & "' was sucessfully written to camera '" & myCamera.ModelName & "'", "LUT Value All Editor")
                    Catch ex As OIS.FactoryErrorException
                        MessageBox.Show(Me, ex.Message, "LUT Value All write Exception!")
                    End Try

                Else
                    MessageBox.Show(Me, "The length of the LUT read from file '" & openFileDialog1.FileName & "' is of wrong length!" & vbCrLf & _
                    "The LUT length is " & myLUTValueAllNode.Length.ToString() & " and the File contains only " & LUTValues.Length.ToString() & " bytes!", "LUT Value All File Error!")
                End If
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "LUT Value All File Exception!")
            End Try
            Me.Close()
        End If
    End Sub

    Private Sub SaveLUTButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If saveFileDialog1.ShowDialog() = DialogResult.OK Then
            Try
                ' Reading the node's value is outside the inner Try, so an SDK failure here is
                ' caught by the outer FactoryErrorException handler. File errors go to the inner
                ' handler.
                Dim LUTValues As Byte() = TryCast(myLUTValueAllNode.Value, Byte())
                Try
                    Dim OutputStream As New System.IO.FileStream(saveFileDialog1.FileName, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                    OutputStream.Write(LUTValues, 0, LUTValues.Length)
                    OutputStream.Close()
                    MessageBox.Show(Me, "LUT Values from camera '" & myCamera.ModelName & "' sucessfully written to file" & vbCrLf & "'" & saveFileDialog1.FileName & "'", "LUT Value All Editor")
                Catch ex As Exception
                    MessageBox.Show(Me, ex.Message, "LUT Value All Write File Exception!")
                End Try
            Catch ex As OIS.FactoryErrorException
                MessageBox.Show(Me, ex.Message, "LUT Value All ELVIMEX SDK write Exception!")
            End Try
            Me.Close()
        End If
    End Sub

End Class
End Namespace
