' Exports the selected camera's recorded images to an AVI file, and drives the toolbar's help tips
' and disabled-state hints. The export click handler first runs the first recorded image through
' the camera's LUT, rotate and flip settings to learn the output frame size. It then allocates one
' DIB buffer and asks for a target file. Each frame is then either wrapped as an 8-bit gray bitmap
' or converted through the shared DIB into a 32-bit bitmap, and appended to the AVI stream. The
' two VisualTips handlers choose their text by the Tag string of the toolbar item under the mouse
' or access key. mySettings.ShowToolTips gates every popup.
Imports Elvimex_FactoryDotNET
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Collections.Generic
Imports System.Windows.Forms.PropertyGrid
Imports AviFile
Imports IWizardInterface
Imports log4net
Imports ZedGraph


Namespace TelriVex
Partial Public Class TelriVexForm
    Inherits System.Windows.Forms.Form
    Implements ILoggingForm
#Region "Private Variables"

#End Region

    ''' <summary>
    ''' Reset to False just before the frame loop and checked after each frame's DoEvents call; once
    ''' it is True the loop ends after the current frame.
    ''' </summary>
    Private m_CancelAVIFileCreation As Boolean

    ''' <summary>
    ''' Its FileName is pre-filled before the dialog opens, then used as the path for the AviManager
    ''' and later for opening the finished file in the default player.
    ''' </summary>
    Private saveAVIFileDialog As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' Made visible for the frame loop with Maximum set to the recorded image count, updated once
    ''' per frame, and hidden again after the loop ends.
    ''' </summary>
    Private saveProgressToolStripProgressBar As System.Windows.Forms.ToolStripProgressBar

    ''' <summary>
    ''' Runs only when a camera is selected, its asynchronous recording is stopped, and at least one
    ''' image was recorded. On all other paths it does nothing. The dibInfo buffer is allocated at
    ''' most once per call, reused for every frame, and freed at the end. Each per-frame image is
    ''' freed on every exit from the loop body.
    ''' </summary>
    Private Sub saveAsAVIfileToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim eFactoryError As Elvimex_FactoryWrapper.EFactoryError = 0
        Dim sizeX As Integer
        Dim sizeY As Integer
        Dim imageSize As Integer
        Dim internalError As Boolean = False

        ' These gains start at &H1000 each and are passed to GetGain. Whatever values they hold
        ' afterwards go to every J_Image_FromRawToDIB call in the frame loop.
        Dim redGain As UInteger = &H1000
        Dim greenGain As UInteger = &H1000
        Dim blueGain As UInteger = &H1000

        SelectedCamera.GetGain(redGain, greenGain, blueGain)

        If Not (SelectedCamera Is Nothing) Then
            If Not SelectedCamera.IsAsyncImageRecordingRunning AndAlso SelectedCamera.TotalAsyncImagesRecordedCount > 0 Then
                Dim imageList As List(Of Elvimex_FactoryWrapper.ImageInfo)
                imageList = SelectedCamera.GetAsyncRecordedImages()

                Dim dibInfo As Elvimex_FactoryWrapper.ImageInfo = New Elvimex_FactoryWrapper.ImageInfo()
                dibInfo.ImageBuffer = IntPtr.Zero

                ' The first image is used only as a probe. It gets the same LUT, rotate and flip
                ' steps as the real frames, so the size read below matches the frames written. It
                ' is freed before the file dialog opens.
                Dim convertedImageInfo As Elvimex_FactoryWrapper.ImageInfo = CloneImage(imageList.Item(0))

                If SelectedCamera.EnableLUT AndAlso Not SelectedCamera.LUT.LutR = IntPtr.Zero Then
                    eFactoryError = Elvimex_FactoryWrapper.J_Image_LUT(convertedImageInfo, SelectedCamera.LUT)
                End If

                If SelectedCamera.RotateImage Then
                    eFactoryError = Elvimex_FactoryWrapper.J_Image_Rotate(convertedImageInfo, SelectedCamera.ImageRotateType)
                End If

                If SelectedCamera.FlipImageHorizontally Then
                    eFactoryError = Elvimex_FactoryWrapper.J_Image_Flip(convertedImageInfo, Elvimex_FactoryWrapper.EFlipType.Horizontal)
                End If

                If SelectedCamera.FlipImageVertically Then
                    eFactoryError = Elvimex_FactoryWrapper.J_Image_Flip(convertedImageInfo, Elvimex_FactoryWrapper.EFlipType.Vertical)
                End If

                ' Read after the rotation step, so a rotation that swaps the axes is already
                ' reflected in the AVI frame width and height.
                sizeX = CInt(convertedImageInfo.SizeX)
                sizeY = CInt(convertedImageInfo.SizeY)
                ' Four bytes per pixel for the 32-bit ARGB frames. For example, 640 x 480 gives
                ' 1,228,800 bytes. The Mono8 path below shrinks this to 307,200.
                imageSize = sizeX * sizeY * 4

                ' A local copy of the setting. Turning it on after the low-memory prompt affects
                ' only this export and leaves mySettings unchanged.
                Dim optimizeAviFileCreationForMono8 As Boolean = mySettings.OptimizeAviFileCreationForMono8

                ' Only the first image's format decides whether a DIB is needed. The DIB is
                ' skipped only when that image is Mono8 and the Mono8 optimization is on.
                If imageList.Item(0).PixelFormat <> Elvimex_FactoryWrapper.EPixelFormatType.J_GVSP_PIX_MONO8 OrElse optimizeAviFileCreationForMono8 = False Then
                    ' dibInfo.ImageBuffer was set to IntPtr.Zero above, so the allocation sized
                    ' from the probe image always runs on this path.
                    If Not dibInfo.ImageBuffer <> IntPtr.Zero Then
                        eFactoryError = Elvimex_FactoryWrapper.J_Image_MallocDIB(convertedImageInfo, dibInfo)
                    End If

                    ' A zero buffer after the allocation means it failed. Mono8 recordings can
                    ' still go ahead without a DIB if the user accepts the optimization. For any
                    ' other format the export ends here, after the probe image is freed.
                    If dibInfo.ImageBuffer = IntPtr.Zero Then
                        If imageList.Item(0).PixelFormat = Elvimex_FactoryWrapper.EPixelFormatType.J_GVSP_PIX_MONO8 Then
                            If MessageBox.Show(Me, "The amount of internal memory available for the AVI-file creation is too low!!" + vbLf + "But since the recorded image are all Mono8 images then it might be possible to save the AVI-file if the Mono8 optimization is enabled!" + vbLf + "Do you want to temporarily enable the Mono8 optimization during the AVI-file creation?", "AVI-file Creation Error!", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                                optimizeAviFileCreationForMono8 = True
                            Else
                                Elvimex_FactoryWrapper.J_Image_Free(convertedImageInfo)
                                Return
                            End If
                        Else
                            MessageBox.Show(Me, "The amount of internal memory available for the AVI-file creation is too low!!" + vbLf + "Please use a PC with more memory available or reduce the number of recorded images!", "AVI-file Creation Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Elvimex_FactoryWrapper.J_Image_Free(convertedImageInfo)
                            Return
                        End If
                    End If
                End If
                Elvimex_FactoryWrapper.J_Image_Free(convertedImageInfo)

                ' The suggested name is built from the model name and MAC address, for example
                ' ModelName_MAC.avi. The user can change it in the dialog.
                Me.saveAVIFileDialog.FileName = SelectedCamera.ModelName + "_" + SelectedCamera.MACAddress.ToString + ".avi"
                If (Me.saveAVIFileDialog.ShowDialog(Me) = DialogResult.OK) Then
                    Dim aviWriter As AviManager = New AviManager(Me.saveAVIFileDialog.FileName, False, Me.Handle)

                    If Not (aviWriter Is Nothing) Then
                        Dim avipalette As System.Drawing.Imaging.ColorPalette = Nothing
                        Dim fps As Double = 30.0
                        ' The recording button stays disabled for the whole export and is
                        ' re-enabled after the writer is closed, whether the export succeeded or
                        ' not.
                        recordImagesToolStripSplitButton.Enabled = False
                        If Not (imageList Is Nothing) AndAlso (imageList.Count > 0) Then
                            Dim bitsPerPixel As PixelFormat = PixelFormat.Format32bppArgb

                            ' With 8-bit indexed frames the stream buffer needs one byte per pixel
                            ' instead of four.
                            If optimizeAviFileCreationForMono8 AndAlso (imageList.Item(0).PixelFormat = Elvimex_FactoryWrapper.EPixelFormatType.J_GVSP_PIX_MONO8) Then
                                bitsPerPixel = PixelFormat.Format8bppIndexed
                                imageSize = sizeX * sizeY
                            End If

                            ' With a single image the rate stays at the default of 30. Otherwise
                            ' it is the number of frame intervals divided by the time span between
                            ' the first and last timestamps.
                            If (imageList.Count > 1) Then
                                Dim timeTicks As ULong = imageList.Item(imageList.Count - 1).TimeStamp - imageList.Item(0).TimeStamp
                                Dim timeInSeconds As Double = Convert.ToDouble(timeTicks) / Convert.ToDouble(SelectedCamera.TickFrequency)
                                ' For example, 31 images whose timestamps span one TickFrequency
                                ' give 30 intervals over 1 second, so fps is 30. Two images 3
                                ' seconds apart give 1/3, which rounds to 0.
                                fps = Math.Round(Convert.ToDouble(imageList.Count - 1) / timeInSeconds)
                                ' A rate that rounds to zero falls back to the camera's
                                ' AcquisitionFrameRate node value. If that node is missing, it
                                ' uses the camera's FramesPerSecond.
                                If fps < 0.000001 Then
                                    Dim aNode As CNode = CNodeHandler.GetNode(SelectedCamera.ItemHandle, "AcquisitionFrameRate")
                                    If Not aNode Is Nothing Then
                                        fps = CType(aNode.Value, Double)
                                    Else
                                        fps = SelectedCamera.FramesPerSecond
                                    End If
                                End If
                            End If
                            Try
                                ' Exceptions from creating the stream or from anything in the
                                ' frame loop that is not caught inside it end up in the Catch
                                ' below. The writer is still closed after that.
                                Dim aviStream As VideoStream = aviWriter.AddVideoStream(mySettings.PromptUserForAviCodec, fps, imageSize, sizeX, sizeY, bitsPerPixel)

                                If Not aviStream Is Nothing Then

                                    saveProgressToolStripProgressBar.Visible = True
                                    saveProgressToolStripProgressBar.Maximum = SelectedCamera.TotalAsyncImagesRecordedCount
                                    m_CancelAVIFileCreation = False

                                    ' The loop relies on imageList holding at least
                                    ' TotalAsyncImagesRecordedCount entries, since it indexes the
                                    ' list by that count.
                                    For imageNum As Integer = 0 To SelectedCamera.TotalAsyncImagesRecordedCount - 1
                                        saveProgressToolStripProgressBar.Value = imageNum
                                        ' Each frame gets its own image from CloneImage. LUT,
                                        ' rotate and flip are applied to it, and it is freed at
                                        ' NextImage or right before any Exit For.
                                        Dim frameImage As Elvimex_FactoryWrapper.ImageInfo = CloneImage(imageList.Item(imageNum))
                                        ' Clears the highest bit of the pixel format so the Mono8
                                        ' comparison below matches whether or not that bit is set.
                                        ' The same mask is applied to dibInfo after conversion.
                                        frameImage.PixelFormat = frameImage.PixelFormat And CType(&H7FFFFFFF, Elvimex_FactoryWrapper.EPixelFormatType)
                                        If frameImage.PixelFormat = Elvimex_FactoryWrapper.EPixelFormatType.J_GVSP_PIX_MONO8 Then
                                            ' Optimized Mono8 frames bypass the DIB entirely. The
                                            ' camera buffer is wrapped directly as an 8-bit
                                            ' indexed bitmap with a gray palette.
                                            If optimizeAviFileCreationForMono8 Then
                                                Try
                                                    If SelectedCamera.EnableLUT AndAlso Not SelectedCamera.LUT.LutR = IntPtr.Zero Then
                                                        eFactoryError = Elvimex_FactoryWrapper.J_Image_LUT(frameImage, SelectedCamera.LUT)
                                                    End If

                                                    If SelectedCamera.RotateImage Then
                                                        eFactoryError = Elvimex_FactoryWrapper.J_Image_Rotate(frameImage, SelectedCamera.ImageRotateType)
                                                    End If

                                                    If SelectedCamera.FlipImageHorizontally Then
                                                        eFactoryError = Elvimex_FactoryWrapper.J_Image_Flip(frameImage, Elvimex_FactoryWrapper.EFlipType.Horizontal)
                                                    End If

                                                    If SelectedCamera.FlipImageVertically Then
                                                        eFactoryError = Elvimex_FactoryWrapper.J_Image_Flip(frameImage, Elvimex_FactoryWrapper.EFlipType.Vertical)
                                                    End If

                                                    ' The stride equals the width, one byte per pixel.
                                                    ' GDI+ requires the stride to be a multiple of four,
                                                    ' so a width such as 642 throws and is reported by
                                                    ' the Catch below.
                                                    Dim bitmapMono8 As Bitmap = New Bitmap(CInt(frameImage.SizeX), CInt(frameImage.SizeY), CInt(frameImage.SizeX), PixelFormat.Format8bppIndexed, frameImage.ImageBuffer)
                                                    If Not bitmapMono8 Is Nothing Then
                                                        ' A ColorPalette cannot be created directly, so one
                                                        ' is taken from a throwaway 1 x 1 indexed bitmap. It
                                                        ' is filled once with 256 gray levels and reused for
                                                        ' every later frame.
                                                        If avipalette Is Nothing Then
                                                            Dim tempBitmap As Bitmap = New Bitmap(1, 1, PixelFormat.Format8bppIndexed)
                                                            avipalette = tempBitmap.Palette
                                                            tempBitmap.Dispose()
                                                            For c As Integer = 0 To 255
                                                                avipalette.Entries(c) = Color.FromArgb(c, c, c)
                                                            Next
                                                        End If
                                                        bitmapMono8.Palette = avipalette
                                                        If Not aviStream Is Nothing Then
                                                            aviStream.AddFrame(bitmapMono8)
                                                        End If
                                                        ' The bitmap shares frameImage's buffer. It must be
                                                        ' disposed before NextImage frees that buffer.
                                                        bitmapMono8.Dispose()
                                                    Else
                                                        MessageBox.Show(Me, "Unable to create Bitmap image to be added to the AVI file!!", "AVI-file creation error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                        internalError = True
                                                        ' Frees the frame before Exit For because leaving
                                                        ' the loop skips the free at NextImage.
                                                        Elvimex_FactoryWrapper.J_Image_Free(frameImage)
                                                        Exit For
                                                    End If
                                                Catch ex As System.Exception
                                                    MessageBox.Show(Me, ex.Message + vbLf + "This error most likely happens because of the image size is too big to be handled by GDI+ or because the image width is not 4-byte aligned for the 8-bit monochrome bitmap format!", "AVI-file creation error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                    internalError = True
                                                    Elvimex_FactoryWrapper.J_Image_Free(frameImage)
                                                    Exit For
                                                End Try
                                                ' Skips the DIB conversion branch. A frame already
                                                ' written as Mono8 goes straight to the shared
                                                ' cleanup.
                                                GoTo NextImage
                                            End If

                                        End If

                                        ' A zero DIB buffer here means the recording started with
                                        ' an optimized Mono8 image, so no DIB was allocated. Any
                                        ' frame that is not Mono8 then ends the export at the
                                        ' allocation message below.
                                        If Not (dibInfo.ImageBuffer = IntPtr.Zero) Then

                                            If SelectedCamera.EnableLUT AndAlso Not SelectedCamera.LUT.LutR = IntPtr.Zero Then
                                                eFactoryError = Elvimex_FactoryWrapper.J_Image_LUT(frameImage, SelectedCamera.LUT)
                                            End If

                                            If SelectedCamera.RotateImage Then
                                                eFactoryError = Elvimex_FactoryWrapper.J_Image_Rotate(frameImage, SelectedCamera.ImageRotateType)
                                            End If

                                            If SelectedCamera.FlipImageHorizontally Then
                                                eFactoryError = Elvimex_FactoryWrapper.J_Image_Flip(frameImage, Elvimex_FactoryWrapper.EFlipType.Horizontal)
                                            End If

                                            If SelectedCamera.FlipImageVertically Then
                                                eFactoryError = Elvimex_FactoryWrapper.J_Image_Flip(frameImage, Elvimex_FactoryWrapper.EFlipType.Vertical)
                                            End If

                                            ' Converts the transformed raw frame into the shared
                                            ' 32-bit DIB using the gains read at the start. The
                                            ' DIB's contents are overwritten on every frame.
                                            eFactoryError = Elvimex_FactoryWrapper.J_Image_FromRawToDIB(frameImage, dibInfo, redGain, greenGain, blueGain)

                                            dibInfo.PixelFormat = dibInfo.PixelFormat And CType(&H7FFFFFFF, Elvimex_FactoryWrapper.EPixelFormatType)
                                            ' A frame whose conversion returns an error ends the export
                                            ' with a message, as the other frame errors do.
                                            If eFactoryError = Elvimex_FactoryWrapper.EFactoryError.NoError Then
                                                Try
                                                    ' The bitmap wraps the shared DIB memory with a
                                                    ' stride of four bytes per pixel, for example 2560
                                                    ' bytes for a 640-wide frame. It is disposed each
                                                    ' frame before the DIB is reused.
                                                    Dim frameBitmap As Bitmap = New Bitmap(CInt(dibInfo.SizeX), CInt(dibInfo.SizeY), CInt(dibInfo.SizeX) * 4, PixelFormat.Format32bppArgb, dibInfo.ImageBuffer)
                                                    If Not frameBitmap Is Nothing Then
                                                        If Not aviStream Is Nothing Then
                                                            aviStream.AddFrame(frameBitmap)
                                                        End If
                                                        frameBitmap.Dispose()
                                                    Else
                                                        MessageBox.Show(Me, "Unable to create Bitmap image to be added to the AVI file!!", "AVI-file creation error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                        internalError = True
                                                        Elvimex_FactoryWrapper.J_Image_Free(frameImage)
                                                        Exit For
                                                    End If
                                                Catch ex As System.Exception
                                                    ' The hint to enable the Mono8 optimization is shown
                                                    ' only for Mono8 frames that reached this path
                                                    ' because the optimization was off.
                                                    If frameImage.PixelFormat = Elvimex_FactoryWrapper.EPixelFormatType.J_GVSP_PIX_MONO8 AndAlso optimizeAviFileCreationForMono8 = False Then
                                                        MessageBox.Show(Me, ex.Message + vbLf + "This error most likely happens because of the image size is too big to be handled by GDI+. Please try to enable the Mono8 optimization and try again!", "AVI-file creation error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                    Else
                                                        MessageBox.Show(Me, ex.Message + vbLf + "This error most likely happens because of the image size is too big to be handled by GDI+.", "AVI-file creation error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                    End If
                                                    internalError = True
                                                    Elvimex_FactoryWrapper.J_Image_Free(frameImage)
                                                    Exit For
                                                End Try

                                            Else
                                                MessageBox.Show(Me, "Unable to convert the image to be added to the AVI file!!", "AVI-file creation error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                internalError = True
                                                Elvimex_FactoryWrapper.J_Image_Free(frameImage)
                                                Exit For
                                            End If

                                        Else
                                            MessageBox.Show(Me, "Unable to allocate memory for the image conversion required for the AVI-file creation!" + vbLf + "This is most likely happening because the number of recorded images exceeds the memory capacity of the PC. Please lower the number of recorded images and try again!", "AVI-file creation error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            internalError = True
                                            Elvimex_FactoryWrapper.J_Image_Free(frameImage)
                                            Exit For
                                        End If
NextImage:
                                        ' Every frame that did not leave the loop is freed here,
                                        ' both the Mono8 frames that jumped via GoTo and the
                                        ' DIB-converted frames.
                                        Elvimex_FactoryWrapper.J_Image_Free(frameImage)
                                        ' Pumps pending window messages so the progress bar
                                        ' repaints during the export. The cancel flag is checked
                                        ' right after.
                                        System.Windows.Forms.Application.DoEvents()
                                        If (m_CancelAVIFileCreation = True) Then
                                            Exit For
                                        End If
                                    Next

                                    saveProgressToolStripProgressBar.Visible = False

                                    ' The play prompt appears only when no frame error set
                                    ' internalError, and No is the default button. A cancelled
                                    ' export also reaches this prompt.
                                    If Not internalError AndAlso MessageBox.Show(Me, "The recorded images have been sucessfully saved as an AVI file!" + vbLf + vbLf + "Do you want to play the AVI-file using the default video player?", "Recorded Image save", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                        If Not Me.saveAVIFileDialog.FileName.Equals("") Then
                                            Dim pi As ProcessStartInfo = New ProcessStartInfo()
                                            ' The "open" verb with UseShellExecute hands the file
                                            ' to the program Windows associates with .avi files.
                                            pi.Verb = "open"
                                            pi.FileName = Me.saveAVIFileDialog.FileName
                                            pi.UseShellExecute = True
                                            Diagnostics.Process.Start(pi)
                                        End If
                                    End If
                                End If
                            Catch ex As System.Exception
                                MessageBox.Show(Me, ex.Message, "AVI file creation error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End Try
                        End If
                        ' Closing the writer finishes the AVI file. This runs after success, after
                        ' a frame error, and after an exception caught above.
                        If Not (aviWriter Is Nothing) Then
                            aviWriter.Close()
                            aviWriter = Nothing
                        End If
                        recordImagesToolStripSplitButton.Enabled = True
                    Else
                        MessageBox.Show(Me, "Unable to create AVI Writer!", "AVI Error")
                    End If
                End If

                ' Releases the single DIB buffer allocated before the dialog. This runs even when
                ' the user cancelled the save dialog, since the buffer was allocated before it
                ' opened.
                If Not dibInfo.ImageBuffer = IntPtr.Zero Then
                    Elvimex_FactoryWrapper.J_Image_Free(dibInfo)
                    dibInfo.ImageBuffer = IntPtr.Zero
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Forwards the same sender and arguments to the settings button handler, so the menu item and
    ''' the toolbar button open the same settings flow.
    ''' </summary>
    Private Sub changeRecordingSettingsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SettingsToolStripButton_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Holds the provider from the last access-key tip so the next call can dispose it before
    ''' replacing it.
    ''' </summary>
    Private accessKeyTipProvider As Skybound.VisualTips.VisualTipProvider

    ''' <summary>
    ''' Shows a long help tip for the toolbar button under the access key, chosen by its Tag string.
    ''' The Tag must match exactly. A new provider and tip are created on each call,
    ''' and the provider of the call before is disposed.
    ''' </summary>
    Private Sub visualTipProvider1_AccessKeyPressed(ByVal sender As Object, ByVal e As Skybound.VisualTips.VisualTipEventArgs)
        Dim tipProvider As Skybound.VisualTips.VisualTipProvider = New Skybound.VisualTips.VisualTipProvider()
        If Not accessKeyTipProvider Is Nothing Then
            accessKeyTipProvider.Dispose()
        End If
        accessKeyTipProvider = tipProvider
        ' The placeholder text and title are replaced in each matched branch. If no Tag matches,
        ' the tip is attached to the form but never shown.
        Dim vt As Skybound.VisualTips.VisualTip = New Skybound.VisualTips.VisualTip("text", "Title")

        tipProvider.ShowAlways = False
        tipProvider.DisplayAtMousePosition = True
        tipProvider.DisplayMode = Skybound.VisualTips.VisualTipDisplayMode.FadeImage
        tipProvider.Animation = Skybound.VisualTips.VisualTipAnimation.Roll
        tipProvider.Renderer = New Skybound.VisualTips.Rendering.VisualTipOfficeRenderer()
        tipProvider.Shadow = Skybound.VisualTips.VisualTipShadow.System
        tipProvider.SetVisualTip(Me, vt)

        ' Each matched Tag fills the tip and shows it at the mouse pointer, using a zero-size
        ' rectangle as the anchor. Each item reaching these checks needs a non-Nothing Tag,
        ' because Equals is called on it.
        If TypeOf (e.Instance) Is ToolStripButton = True Then
            Dim btn As ToolStripButton = CType(e.Instance, ToolStripButton)

            If btn.Tag.Equals("Start Acquisition") Then
                vt.MaximumWidth = 512
                vt.TitleImage = Properties.Resources.play
                vt.Text = "This will start the image acquisition and image display from the selected camera." + _
                          vbLf + vbLf + _
                          "The following will happen when the 'Start Acquisition' button is pressed:" + _
                          vbLf + "- Buffers will be allocated to hold the images sent from the camera" + _
                          vbLf + "  (The number of buffers is specified in the Settings Dialog)" + _
                          vbLf + "- A Stream Channel is established between the camera and the Control Tool" + _
                          vbLf + "- A new Video Window is created" + _
                          vbLf + "- The acquisition is started inside the camera by executing the 'AcquisitionStart' GenICam command" + _
                          vbLf + vbLf + "Click this window to close it!"
                vt.Title = "Start Acquisition"
                tipProvider.ShowTip(vt, New Rectangle(Control.MousePosition, New Size(0, 0)))
            ElseIf btn.Tag.Equals("Pause/Snap") Then
                vt.MaximumWidth = 512
                vt.TitleImage = Properties.Resources.pause
                vt.Text = "The functionality of this button depend on the current acquisition state." + _
                vbLf + vbLf + _
                           "If acquisition is already started then the acquisition inside the camera will be paused by executing the 'AcquisitionStop' GenICam command." + vbLf + vbLf + _
                           "If acquisition is currently stopped then it will automatically be started (like when the 'Start Acquisition' button is pressed) and after that the acquisition inside the camera will be stopped when the first image has been received" + vbLf + vbLf + _
                           "If the acquisition has been paused then the acqusition inside the camera will be re-started and automatically stopped again when the next image is received" + _
                           vbLf + vbLf + "Click this window to close it!"
                vt.Title = "Pause/Snap"
                tipProvider.ShowTip(vt, New Rectangle(Control.MousePosition, New Size(0, 0)))
            ElseIf btn.Tag.Equals("Stop Acquisition") Then
                vt.MaximumWidth = 512
                vt.TitleImage = Properties.Resources.play_stop
                vt.Text = "This will stop the image acquisition and image display from the selected camera." + _
                          vbLf + vbLf + _
                          "The following will happen when the 'Stop Acqusition' button is pressed:" + _
                          vbLf + "- The acquisition inside the camera is stopped by executing the 'AcquisitionStop' GenICam command" + _
                          vbLf + "- The Video Window will be closed" + _
                          vbLf + "- The Stream Channel between the camera and the Control Tool will be closed and all buffers will be de-allocated" + _
                          vbLf + vbLf + "Click this window to close it!"
                vt.Title = "Stop Acquisition"
                tipProvider.ShowTip(vt, New Rectangle(Control.MousePosition, New Size(0, 0)))
            ElseIf btn.Tag.Equals("Save Last Image") Then
                vt.MaximumWidth = 512
                vt.TitleImage = Properties.Resources.save
                vt.Text = "This will save the last acquired image to disk using the file format specified in the Settings Dialog." + _
                          vbLf + vbLf + _
                          "The following file formats are currently supported:" + _
                          vbLf + "- Tiff: This file format support up to 16-bit Monchrome or 48-bit Color" + _
                          vbLf + "- Jpeg: This will compress the image and it only supports 8-bit Monochrome or 24-bit Color" + _
                          vbLf + "- Bmp: This is the Windows Bitmap format and it only supports 8-bit Monochrome or 24-bit Color" + _
                          vbLf + vbLf + "Click this window to close it!"
                vt.Title = "Save the last acquired image to disk"
                tipProvider.ShowTip(vt, New Rectangle(Control.MousePosition, New Size(0, 0)))
            End If
        ElseIf TypeOf (e.Instance) Is ToolStripSplitButton = True Then
            Dim btn As ToolStripSplitButton = CType(e.Instance, ToolStripSplitButton)

            If btn.Tag.Equals("Start Image Recording") Then
                vt.MaximumWidth = 500
                vt.TitleImage = Properties.Resources.record_button
                vt.Text = "This will toggle the asynchronous image recording to memory ON/OFF." + _
                                          vbLf + vbLf + _
                                          "When the image recording is stopped (either automatically or manually) then the recorded images will be available to be saved to disk in various formats:" + _
                                          vbLf + "- In 'image-file' formats like Tiff, Jpeg or BMP" + _
                                          vbLf + "- In 'RAW' format without any image header information" + _
                                          vbLf + "  (this is the RAW data received from the camera so it could for instance be un-interpolated Bayer)" + _
                                          vbLf + "- In uncompressed AVI-file format." + _
                                          vbLf + vbLf + "It is also possible to 'Replay' the recorded images in a new Video Window. In the Replay Window it will be possible to step back and forth between individual images and to save single frames to disk." + vbLf + vbLf + _
                                          "Press ESC key or click this to close the Help window!"
                vt.Title = "Start/Stop asynchronous image recording"
                tipProvider.ShowTip(vt, New Rectangle(Control.MousePosition, New Size(0, 0)))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs before a tip appears. It cancels the popup when tool tips are turned off in the
    ''' settings. Otherwise it fills in the disabled-state explanation only for disabled items whose
    ''' Tag matches and whose camera state has a known reason.
    ''' </summary>
    Private Sub visualTipProvider1_TipPopup(ByVal sender As Object, ByVal e As Skybound.VisualTips.VisualTipEventArgs)
        If Not mySettings.ShowToolTips Then
            e.Cancel = True
            Return
        End If

        ' Cleared on every popup so that enabled items, and disabled items with no matching
        ' reason, never show the text of an earlier tip.
        e.Tip.DisabledMessage = ""
        e.Tip.DisabledText = ""
        If TypeOf (e.Instance) Is ToolStripButton = True Then
            Dim btn As ToolStripButton = CType(e.Instance, ToolStripButton)

            ' The checks run in order: a missing camera is reported first, then the acquisition or
            ' recording state. If no branch matches, the tip's disabled texts stay empty.
            If btn.Tag.Equals("Start Acquisition") Then
                If Not btn.Enabled Then
                    If SelectedCamera Is Nothing Then
                        e.Tip.DisabledMessage = "Start Acquisition is not available!"
                        e.Tip.DisabledText = "Please select a camera in the camera tree-view!"
                    ElseIf (SelectedCamera.IsAcquisitionRunning = True) Then
                        e.Tip.DisabledMessage = "Acquisition is already started!"
                        e.Tip.DisabledText = "Please stop or pause the acquisition before restarting it!"
                    End If
                End If
            ElseIf btn.Tag.Equals("Pause/Snap") Then
                If Not btn.Enabled Then
                    If SelectedCamera Is Nothing Then
                        e.Tip.DisabledMessage = "Pause/Snap is not available!"
                        e.Tip.DisabledText = "Please select a camera in the camera tree-view!"
                    End If
                End If
            ElseIf btn.Tag.Equals("Stop Acquisition") Then
                If Not btn.Enabled Then
                    If SelectedCamera Is Nothing Then
                        e.Tip.DisabledMessage = "Stop Acquisition is not available!"
                        e.Tip.DisabledText = "Please select a camera in the camera tree-view and start acquisition!"
                    ElseIf (SelectedCamera.IsAcquisitionRunning = False) Then
                        e.Tip.DisabledMessage = "Acquisition is not started yet!"
                        e.Tip.DisabledText = "Please start the acquisition or press Pause/Snap button first!"
                    End If
                End If
            ElseIf btn.Tag.Equals("Save Last Image") Then
                If Not btn.Enabled Then
                    If SelectedCamera Is Nothing Then
                        e.Tip.DisabledMessage = "Save Last Image is not available!"
                        e.Tip.DisabledText = "Please select a camera in the camera tree-view and start acquisition!"
                    ElseIf (SelectedCamera.IsLastFrameAvailable = False) Then
                        e.Tip.DisabledMessage = "Save Last Image is not available!"
                        e.Tip.DisabledText = "Please start acquisition and wait for an image to be acquired!"
                    End If
                End If
            End If
        ElseIf TypeOf (e.Instance) Is ToolStripSplitButton = True Then
            Dim btn As ToolStripSplitButton = CType(e.Instance, ToolStripSplitButton)

            If btn.Tag.Equals("Start Image Recording") Then
                If Not btn.Enabled Then
                    If SelectedCamera Is Nothing Then
                        e.Tip.DisabledMessage = "Image Recording is not available!"
                        e.Tip.DisabledText = "Please select a camera in the camera tree-view!"
                    End If
                End If
            End If
        ElseIf TypeOf (e.Instance) Is ToolStripMenuItem = True Then
            ' Menu items use the same pattern. Replay, Save and Delete all check the camera state
            ' in the same order: no camera, then recording still running, then zero recorded
            ' images.
            Dim btn As ToolStripMenuItem = CType(e.Instance, ToolStripMenuItem)
            If btn.Tag.Equals("Stop Image Recording") Then
                If Not btn.Enabled Then
                    If SelectedCamera Is Nothing Then
                        e.Tip.DisabledMessage = "Image Recording not available!"
                        e.Tip.DisabledText = "Please select a camera in the camera tree-view!"
                    ElseIf (SelectedCamera.IsAsyncImageRecordingRunning = False) Then
                        e.Tip.DisabledMessage = "Stop Image Recording not available!"
                        e.Tip.DisabledText = "Please press Start Image Recording!"
                    End If
                End If
            ElseIf btn.Tag.Equals("Replay Recorded Images") Then
                If Not btn.Enabled Then
                    If SelectedCamera Is Nothing Then
                        e.Tip.DisabledMessage = "Replay not available!"
                        e.Tip.DisabledText = "Please select a camera in the camera tree-view!"
                    ElseIf (SelectedCamera.IsAsyncImageRecordingRunning = True) Then
                        e.Tip.DisabledMessage = "Replay not available!"
                        e.Tip.DisabledText = "Please Stop Image Recording before replay!"
                    ElseIf (SelectedCamera.TotalAsyncImagesRecordedCount <= 0) Then
                        e.Tip.DisabledMessage = "Replay not available!"
                        e.Tip.DisabledText = "No images has been recorded yet!"
                    End If
                End If
            ElseIf btn.Tag.Equals("Save Recorded Images") Then
                If Not btn.Enabled Then
                    If SelectedCamera Is Nothing Then
                        e.Tip.DisabledMessage = "Save Recorded Images not available!"
                        e.Tip.DisabledText = "Please select a camera in the camera tree-view!"
                    ElseIf (SelectedCamera.IsAsyncImageRecordingRunning = True) Then
                        e.Tip.DisabledMessage = "Save Recorded Images not available!"
                        e.Tip.DisabledText = "Please Stop Image Recording before save!"
                    ElseIf (SelectedCamera.TotalAsyncImagesRecordedCount <= 0) Then
                        e.Tip.DisabledMessage = "Save Recorded Images not available!"
                        e.Tip.DisabledText = "No images has been recorded yet!"
                    End If
                End If
            ElseIf btn.Tag.Equals("Delete Recorded Images") Then
                If Not btn.Enabled Then
                    If SelectedCamera Is Nothing Then
                        e.Tip.DisabledMessage = "Delete not available!"
                        e.Tip.DisabledText = "Please select a camera in the camera tree-view!"
                    ElseIf (SelectedCamera.IsAsyncImageRecordingRunning = True) Then
                        e.Tip.DisabledMessage = "Delete not available!"
                        e.Tip.DisabledText = "Please Stop Image Recording before delete!"
                    ElseIf (SelectedCamera.TotalAsyncImagesRecordedCount <= 0) Then
                        e.Tip.DisabledMessage = "Delete not available!"
                        e.Tip.DisabledText = "No images has been recorded yet!"
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub FeaturePropertyGrid_MouseHover_1(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Hovering over the feature property grid only plays the system beep. It has no other
        ' effect.
        Console.Beep()
    End Sub

End Class
End Namespace
