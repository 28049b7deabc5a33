Namespace TelriVex
Partial Public Class TelriVexForm

    Private recordedImagesFolderBrowserDialog As New System.Windows.Forms.FolderBrowserDialog() With {.Description = "Select folder to store recorded images"}

    ''' <summary>
    ''' The button toggles the asynchronous image recording: it starts a new recording with the
    ''' count, mode and skip count of the settings, or stops the one running. Starting drops the
    ''' images recorded before. timer3_Tick shows the progress against the count set here.
    ''' </summary>
    Private Sub recordImagesToolStripSplitButton_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not (SelectedCamera Is Nothing) Then
            If SelectedCamera.IsAsyncImageRecordingRunning Then
                stopImageRecordingToolStripMenuItem_Click(sender, e)
            Else
                recordingToolStripProgressBar.Maximum = CInt(mySettings.AsyncImageRecordingCount)
                recordingToolStripProgressBar.Value = 0
                SelectedCamera.StartAsyncImageRecording(mySettings.AsyncImageRecordingCount, mySettings.AsyncImageRecordingMode, mySettings.AsyncImageRecordingSkipCount)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The images recorded so far are kept, for replay, save and delete.
    ''' </summary>
    Private Sub stopImageRecordingToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not (SelectedCamera Is Nothing) Then
            SelectedCamera.StopAsyncImageRecording()
        End If
    End Sub

    ''' <summary>
    ''' ReplayForm works on the camera's recorded buffers, so it is shown modal: nothing can start
    ''' a new recording or delete the images while it is open.
    ''' </summary>
    Private Sub replayRecordedImagesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not (SelectedCamera Is Nothing) AndAlso Not SelectedCamera.IsAsyncImageRecordingRunning AndAlso SelectedCamera.TotalAsyncImagesRecordedCount > 0 Then
            Dim replay As ReplayForm = New ReplayForm(mySettings, SelectedCamera)
            replay.ShowDialog(Me)
            replay.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Saves every recorded image to the chosen folder in the file format of the settings, with
    ''' the camera's LUT, rotation and flips in the same order as the live view and ReplayForm.
    ''' The files are named like ReplayForm's Save All: RecordedImage_&lt;ModelName&gt;_&lt;MAC&gt;_007.tif.
    ''' </summary>
    Private Sub saveRecordeImagesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If (SelectedCamera Is Nothing) OrElse SelectedCamera.IsAsyncImageRecordingRunning OrElse SelectedCamera.TotalAsyncImagesRecordedCount <= 0 Then
            Return
        End If

        Dim fileExtension As String = ".tif"
        Select Case mySettings.SaveFileFormat
            Case Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ESaveFileFormat.FILE_FORMAT_JPG
                fileExtension = ".jpg"
            Case Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ESaveFileFormat.FILE_FORMAT_BMP
                fileExtension = ".bmp"
            Case Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ESaveFileFormat.FILE_FORMAT_ELVIMEX_RAW
                fileExtension = ".elvimex"
            Case Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ESaveFileFormat.FILE_FORMAT_RAW
                fileExtension = ".raw"
        End Select

        If recordedImagesFolderBrowserDialog.ShowDialog(Me) = DialogResult.OK Then
            Dim redGain As UInteger = &H1000
            Dim greenGain As UInteger = &H1000
            Dim blueGain As UInteger = &H1000
            SelectedCamera.GetGain(redGain, greenGain, blueGain)

            Dim imageList As List(Of Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ImageInfo) = SelectedCamera.GetAsyncRecordedImages()
            recordImagesToolStripSplitButton.Enabled = False
            saveProgressToolStripProgressBar.Visible = True
            saveProgressToolStripProgressBar.Maximum = imageList.Count

            For imageNum As Integer = 0 To imageList.Count - 1
                saveProgressToolStripProgressBar.Value = imageNum
                Dim sourceImage As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ImageInfo = CloneImage(imageList.Item(imageNum))
                If SelectedCamera.EnableLUT AndAlso Not SelectedCamera.LUT.LutR = IntPtr.Zero Then
                    Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_Image_LUT(sourceImage, SelectedCamera.LUT)
                End If

                If SelectedCamera.RotateImage Then
                    Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_Image_Rotate(sourceImage, SelectedCamera.ImageRotateType)
                End If

                If SelectedCamera.FlipImageHorizontally Then
                    Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_Image_Flip(sourceImage, Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFlipType.Horizontal)
                End If

                If SelectedCamera.FlipImageVertically Then
                    Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_Image_Flip(sourceImage, Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFlipType.Vertical)
                End If

                Dim targetImage As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ImageInfo = New Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ImageInfo()
                Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_Image_Malloc(sourceImage, targetImage)
                Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_Image_FromRawToImage(sourceImage, targetImage, mySettings.ColorInterpolationAlgorithm, redGain, greenGain, blueGain)
                Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_Image_SaveFileEx(targetImage, recordedImagesFolderBrowserDialog.SelectedPath + "\RecordedImage_" + SelectedCamera.ModelName _
                                    + "_" + SelectedCamera.MACAddress.ToString() + "_" + imageNum.ToString("000") + fileExtension, _
                                    mySettings.SaveFileFormat, mySettings.SaveFileEncoderParameter)
                Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_Image_Free(targetImage)
                Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_Image_Free(sourceImage)
                ' Keeps the progress bar painted during a long save.
                System.Windows.Forms.Application.DoEvents()
            Next

            saveProgressToolStripProgressBar.Visible = False
            recordImagesToolStripSplitButton.Enabled = True
            MessageBox.Show(Me, "The recorded images have been saved!", "Recorded Image save", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' Frees the recorded images in the camera. timer3_Tick then disables the replay, save and
    ''' delete items and hides the recording progress.
    ''' </summary>
    Private Sub deleteRecordedImagesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not (SelectedCamera Is Nothing) AndAlso Not SelectedCamera.IsAsyncImageRecordingRunning Then
            SelectedCamera.DeleteAsyncRecordedImages()
        End If
    End Sub

End Class
End Namespace
