' Shows the images a camera recorded asynchronously in a child view window inside a picture box,
' and lets the user step through them, play them on a timer, and export the current frame, every
' frame, or an AVI video. The constructor stores the settings and camera, reads the colour gains,
' opens the view window, fetches the recorded image list and shows frame 0. Every display goes
' through ShowImage, which frees the previous working copy in iiClone, clones the selected frame,
' applies the camera's LUT, rotation and flips, and draws it. CurrentIndex is shared by the
' toolbar handlers, the key handler and timer1. timer2 keeps the toolbar buttons in step with
' playback and is stopped during AVI export.
Imports System
Imports System.Runtime.InteropServices
Imports Elvimex_FactoryDotNET.Elvimex_FactoryWrapper
Imports System.IO

Namespace TelriVex
Public Partial Class ReplayForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The camera and settings must be stored before anything else runs, because CreateViewWindow
    ''' and ShowImage read them. The viewer is set up only when a camera exists, recording has
    ''' stopped and at least one image was recorded. Otherwise the form opens empty with imageList
    ''' left Nothing, and every handler that checks imageList then does nothing.
    ''' </summary>
    Public Sub New(ByVal currentSettings As Settings, ByVal camera As Elvimex_FactoryDotNET.CCamera)
        'This call is required by the Windows Form Designer.
        mySettings = currentSettings
        myCamera = camera
        InitializeComponent()

        ' Window state is persisted under a key built from the product name and this form's name,
        ' in the user's application data folder.
        formPersistence = New UIPersistLib.FormPersistence(Me, System.Windows.Forms.Application.ProductName + "\" + Me.Name, UIPersistLib.PersistLocation.UserApplicationDataFolder)

        'Add any initialization after the InitializeComponent() call.
        If (Not myCamera Is Nothing) AndAlso (Not myCamera.IsAsyncImageRecordingRunning) AndAlso (myCamera.TotalAsyncImagesRecordedCount > 0) Then
            ' GetGain fills the three gain fields by reference and replaces their 4096 defaults.
            ' These values are then passed to every display, DIB and image conversion call in this
            ' form.
            myCamera.GetGain(RGain, GGain, BGain)
            CreateViewWindow()

            ' CreateViewWindow leaves WindowHandle at zero if it exits early, so the recorded
            ' images are fetched only once a window exists to show them.
            If (WindowHandle <> IntPtr.Zero) Then
                ' camera is the same object stored in myCamera above.
                imageList = camera.GetAsyncRecordedImages()
                If (Not imageList Is Nothing) AndAlso (imageList.Count > 0) Then
                    CurrentIndex = 0
                    ShowImage(CurrentIndex)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stays Nothing unless the constructor found recorded images. The navigation, timer, key and
    ''' save handlers test for Nothing before using it.
    ''' </summary>
    Dim imageList As List(Of Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ImageInfo)
    ''' <summary>
    ''' This is the form's own working copy of the displayed frame, already processed by the LUT,
    ''' rotation and flips. Its buffer is freed before each replacement and when the form closes. It
    ''' is also the source for the single-image save.
    ''' </summary>
    Dim iiClone As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ImageInfo
    ''' <summary>
    ''' Zero-based index of the shown frame. Every handler clamps it to the range 0 to
    ''' imageList.Count - 1, and the window title shows it plus one.
    ''' </summary>
    Dim CurrentIndex As Integer
    Dim myCamera As Elvimex_FactoryDotNET.CCamera
    Dim mySettings As Settings
    ''' <summary>
    ''' IntPtr.Zero means that no view window is open.
    ''' </summary>
    Dim WindowHandle As IntPtr = IntPtr.Zero
    ''' <summary>
    ''' These defaults remain in use only if the constructor never reaches GetGain.
    ''' </summary>
    Dim RGain As UInt32 = 4096
    Dim GGain As UInt32 = 4096
    Dim BGain As UInt32 = 4096
    Dim formPersistence As UIPersistLib.FormPersistence

    ''' <summary>
    ''' Opens a fresh view window that fills the picture box. The window is told the source image
    ''' size, taken from the maximum of the camera's Width and Height nodes and swapped for
    ''' 90-degree rotations. It is called from the constructor and on every resize.
    ''' </summary>
    Private Sub CreateViewWindow()
        If (myCamera Is Nothing) OrElse (mySettings Is Nothing) Then
            Exit Sub
        End If

        ' Closing the old window first keeps repeated resizes from stacking child windows inside
        ' the picture box.
        If WindowHandle <> IntPtr.Zero Then ' close previous window
            J_Image_CloseViewWindow(WindowHandle)
            WindowHandle = IntPtr.Zero
        End If
        ' These placeholder sizes are replaced further down, before the window is opened.
        Dim viewRect As New RECT(0, 0, 100, 100)
        Dim viewSize As New SIZE(100, 100)

        Dim sizeX As Integer = 0
        Dim sizeY As Integer = 0

        ' Get Camera ROI width and height and update main window
        Dim nodeWidth As Elvimex_FactoryDotNET.CNode = myCamera.GetNode("Width")
        Dim nodeHeight As Elvimex_FactoryDotNET.CNode = myCamera.GetNode("Height")

        ' The nodes' maximum values are used, not their current values. For example, node maxima
        ' of 1920 and 1080 give a 1920 x 1080 view size.
        sizeX = Convert.ToInt32(nodeWidth.Max)
        sizeY = Convert.ToInt32(nodeHeight.Max)

        Dim temp As Integer
        ' With a 90-degree rotation, 1920 x 1080 becomes 1080 x 1920, which matches the rotated
        ' frames that ShowImage hands to the window.
        If myCamera.RotateImage Then
            If (myCamera.ImageRotateType = ERotateType.Rotate_90_CW) Or (myCamera.ImageRotateType = ERotateType.Rotate_90_CCW) Then
                temp = sizeX
                sizeX = sizeY
                sizeY = temp
            End If
        End If

        ' The display area is the picture box's current size in pixels, so resizing the form
        ' changes it.
        viewRect = New RECT(0, 0, pictureBox1.Width, pictureBox1.Height)
        viewSize = New SIZE(sizeX, sizeY)
        ' The window is created as a child of the picture box, and its handle is written back into
        ' WindowHandle.
        J_Image_OpenViewWindowEx(EIVWWindowType.EIVW_CHILDWindow, "Replay", viewRect, viewSize, Me.pictureBox1.Handle, WindowHandle)

        Dim optionValue As New IVWOptionValue()
        optionValue.BooleanValue = True

        ' Auto-show is switched on for the new window, using the Boolean option value set just
        ' above.
        J_Image_SetViewWindowOption(WindowHandle, EIVWOptionType.EIVWO_AutoShowWindow, optionValue)
    End Sub

    Private Sub toolStripFirstButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The index is rewound to the first frame; ShowImage itself returns early when no images
        ' were loaded.
        CurrentIndex = 0
        ShowImage(CurrentIndex)
    End Sub

    ''' <summary>
    ''' Steps back one frame and stops at 0. This handler has no imageList check, so it relies on
    ''' the one in ShowImage.
    ''' </summary>
    Private Sub toolStripPrevButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        CurrentIndex = CurrentIndex - 1
        If (CurrentIndex < 0) Then
            CurrentIndex = 0
        End If
        ShowImage(CurrentIndex)
    End Sub

    ''' <summary>
    ''' When the last frame is showing, playback restarts from frame 0 so the timer has frames to
    ''' advance through. From then on, timer1_Tick moves forward one frame per tick.
    ''' </summary>
    Private Sub toolStripPlayButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If (imageList Is Nothing) Then
            Exit Sub
        End If

        If CurrentIndex = imageList.Count - 1 Then
            CurrentIndex = 0
            ShowImage(CurrentIndex)
        End If
        timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Allocates a buffer with the same layout as the original through J_Image_Malloc and copies
    ''' ImageSize bytes into it with RtlMoveMemory, so later processing never touches the recorded
    ''' buffer. The caller owns the result and must release it with J_Image_Free. If the allocation
    ''' reports an error, no bytes are copied and the structure is returned as the allocation left
    ''' it. It is Shared, so it needs no form instance.
    ''' </summary>
    Friend Shared Function CloneImage(ByVal originalImage As ImageInfo) As ImageInfo
        Dim clonedImage As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ImageInfo = New ImageInfo()
        ' The pointer starts at zero, which is the value the form's free checks treat as "nothing
        ' allocated".
        clonedImage.ImageBuffer = IntPtr.Zero
        Dim Status As EFactoryError = J_Image_Malloc(originalImage, clonedImage, 0)
        If (Status = EFactoryError.NoError) Then
            CopyMemory(clonedImage.ImageBuffer, originalImage.ImageBuffer, originalImage.ImageSize)
        End If
        Return clonedImage
    End Function

    ''' <summary>
    ''' The parameter shadows the CurrentIndex field, and every caller passes that field. Processing
    ''' runs on a fresh clone each time, in the order LUT, rotation, horizontal flip, vertical flip.
    ''' This is the same order Save All and the AVI export use, so exported frames match what is
    ''' displayed.
    ''' </summary>
    Private Sub ShowImage(ByVal CurrentIndex As Integer)
        If (imageList Is Nothing) Then
            Exit Sub
        End If
        ' A default ImageInfo has a zero buffer, so the first call has nothing to free and skips
        ' this step.
        If (iiClone.ImageBuffer <> IntPtr.Zero) Then
            J_Image_Free(iiClone)
        End If
        iiClone = CloneImage(imageList.Item(CurrentIndex))
        ' The LUT is applied only when it is enabled and its red table pointer is non-zero.
        If (myCamera.EnableLUT) AndAlso (Not myCamera.LUT.LutR = IntPtr.Zero) Then
            J_Image_LUT(iiClone, myCamera.LUT)
        End If
        If myCamera.RotateImage Then
            J_Image_Rotate(iiClone, myCamera.ImageRotateType)
        End If

        If myCamera.FlipImageHorizontally Then
            J_Image_Flip(iiClone, EFlipType.Flip_Horizontal)
        End If

        If myCamera.FlipImageVertically Then
            J_Image_Flip(iiClone, EFlipType.Flip_Vertical)
        End If

        Dim timestampString As String = ""
        ' In milliseconds mode, for example, a TimeStamp of 250,000,000 with a TickFrequency of
        ' 125,000,000 gives 250e6 * 1000 / 125e6 = 2000.000 ms.
        If (mySettings.DisplayTimestampAsMilliseconds = False) Then
            timestampString = ", Timestamp = " + iiClone.TimeStamp.ToString() + " ticks"
        Else
            Dim milliseconds As Double = Convert.ToDouble(iiClone.TimeStamp) * 1000.0 / Convert.ToDouble(myCamera.TickFrequency)
            timestampString = ", Timestamp = " + milliseconds.ToString("0.000") + " ms"
        End If

        ' The total comes from the camera's recorded count, not from imageList.Count. The third of
        ' 120 frames reads "Replay (3/120)" followed by the timestamp.
        Me.Text = "Replay (" + (CurrentIndex + 1).ToString() + "/" + myCamera.TotalAsyncImagesRecordedCount.ToString() + ")" + timestampString

        ' The processed clone is drawn into the view window with the current gains.
        J_Image_ShowImage(Me.WindowHandle, iiClone, RGain, GGain, BGain)
    End Sub

    Private Sub toolStripPauseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Only the timer is stopped, so CurrentIndex stays where it was and Play resumes from this
        ' frame.
        timer1.Enabled = False
    End Sub

    Private Sub toolStripStopButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Unlike Pause, Stop also rewinds to and redraws frame 0.
        timer1.Enabled = False
        CurrentIndex = 0
        ShowImage(CurrentIndex)
    End Sub

    ''' <summary>
    ''' Steps forward one frame and clamps at the end. With 5 images and index 4, the index becomes
    ''' 5 and is set back to 4.
    ''' </summary>
    Private Sub toolStripNextButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If (imageList Is Nothing) Then
            Exit Sub
        End If

        CurrentIndex = CurrentIndex + 1
        If (CurrentIndex >= imageList.Count) Then
            CurrentIndex = imageList.Count - 1
        End If
        ShowImage(CurrentIndex)
    End Sub

    Private Sub toolStripLastButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If (imageList Is Nothing) Then
            Exit Sub
        End If

        ' Jumps to the last loaded frame.
        CurrentIndex = imageList.Count - 1
        ShowImage(CurrentIndex)
    End Sub

    ''' <summary>
    ''' Releases the two unmanaged resources this form holds, the view window and the clone buffer.
    ''' WindowHandle is reset to zero to mark that no window is open any more.
    ''' </summary>
    Private Sub ReplayForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        If (WindowHandle <> IntPtr.Zero) Then
            J_Image_CloseViewWindow(WindowHandle)
        End If

        If (iiClone.ImageBuffer <> IntPtr.Zero) Then
            J_Image_Free(iiClone)
        End If
        WindowHandle = IntPtr.Zero
    End Sub

    Private Sub ReplayForm_ResizeEnd(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' The view window is recreated to fit the new picture box size, and because the new window is
    ''' empty, the current frame is cloned, processed and drawn again.
    ''' </summary>
    Private Sub ReplayForm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs)
        CreateViewWindow()
        ShowImage(CurrentIndex)
    End Sub

    ''' <summary>
    ''' Advances one frame per tick. At the end, the index is clamped to the last frame and the
    ''' timer is switched off, so playback stops on the final image.
    ''' </summary>
    Private Sub timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If (imageList Is Nothing) Then
            Exit Sub
        End If

        CurrentIndex = CurrentIndex + 1
        If (CurrentIndex >= imageList.Count) Then
            CurrentIndex = imageList.Count - 1
            timer1.Enabled = False
        End If
        ShowImage(CurrentIndex)
    End Sub

    ''' <summary>
    ''' Saves the frame currently on display. The toolbar is disabled while the dialog and the save
    ''' run, and it is re-enabled on both the OK and the cancel path.
    ''' </summary>
    Private Sub toolStripSaveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        toolStrip1.Enabled = False
        saveFileDialog1.FileName = "FileName"
        saveFileDialog1.DefaultExt = "tif"
        saveFileDialog1.AddExtension = True
        saveFileDialog1.Filter = "Tiff Image Files(*.tif;*.tiff)|*.tif;*.tiff|Jpeg Image Files(*.jpg;*.jpeg)|*.jpg;*.jpeg|Bitmap Image Files(*.bmp)|*.bmp|Raw Image Files with header information(*.elvimex)|*.elvimex|Raw Image Files(*.raw)|*.raw"
        ' FilterIndex is 1-based and follows the order of the filter string: tif 1, jpg 2, bmp 3,
        ' elvimex 4, raw 5. The last format used is therefore preselected, and unknown formats
        ' fall back to TIFF.
        Select Case mySettings.SaveFileFormat
            Case ESaveFileFormat.Tiff
                saveFileDialog1.FilterIndex = 1
            Case ESaveFileFormat.Jpeg
                saveFileDialog1.FilterIndex = 2
            Case ESaveFileFormat.Bmp
                saveFileDialog1.FilterIndex = 3
            Case ESaveFileFormat.Elvimex
                saveFileDialog1.FilterIndex = 4
            Case ESaveFileFormat.Raw
                saveFileDialog1.FilterIndex = 5
            Case Else
                saveFileDialog1.FilterIndex = 1
        End Select

        If saveFileDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            Dim iiTarget As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ImageInfo = New ImageInfo()
            ' The target is allocated to match iiClone. iiClone already carries the LUT, rotation
            ' and flips, so the saved file shows the frame as displayed.
            J_Image_Malloc(iiClone, iiTarget)
            ' The raw frame is converted to a displayable image using the configured colour
            ' interpolation algorithm and the current gains.
            J_Image_FromRawToImage(iiClone, iiTarget, mySettings.ColorInterpolationAlgorithm, RGain, GGain, BGain)
            Dim fileFormat As ESaveFileFormat = ESaveFileFormat.Tiff

            ' After the dialog closes, FilterIndex holds the user's choice, and it is mapped back
            ' to a format by the same 1 to 5 order.
            Select Case saveFileDialog1.FilterIndex
                Case 1
                    fileFormat = ESaveFileFormat.Tiff
                Case 2
                    fileFormat = ESaveFileFormat.Jpeg
                Case 3
                    fileFormat = ESaveFileFormat.Bmp
                Case 4
                    fileFormat = ESaveFileFormat.Elvimex
                Case 5
                    fileFormat = ESaveFileFormat.Raw
                Case Else
                    fileFormat = ESaveFileFormat.Tiff
            End Select

            J_Image_SaveFileEx(iiTarget, saveFileDialog1.FileName, fileFormat, mySettings.SaveFileEncoderParameter)
            ' The temporary converted image is freed right after writing. iiClone stays allocated
            ' for the display.
            J_Image_Free(iiTarget)

            ' The chosen format is remembered, so it is preselected next time and sets Save All's
            ' extension and format.
            mySettings.SaveFileFormat = fileFormat
        End If
        toolStrip1.Enabled = True
    End Sub

    ''' <summary>
    ''' Writes every loaded frame to a chosen folder. Each frame gets the same processing as the
    ''' display and is converted and saved in the format stored in the settings.
    ''' </summary>
    Private Sub toolStripSaveAllButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        toolStrip1.Enabled = False
        Dim fileExtension As String = ".tif"
        Select Case mySettings.SaveFileFormat
            Case ESaveFileFormat.Tiff
                fileExtension = ".tif"
            Case ESaveFileFormat.Jpeg
                fileExtension = ".jpg"
            Case ESaveFileFormat.Bmp
                fileExtension = ".bmp"
            Case ESaveFileFormat.Elvimex
                fileExtension = ".elvimex"
            Case ESaveFileFormat.Raw
                fileExtension = ".raw"
            Case Else
                fileExtension = ".tif"
        End Select

        ' These are the same preconditions the constructor uses: a camera, no recording in
        ' progress, and at least one recorded image.
        If (myCamera Is Nothing) OrElse (myCamera.IsAsyncImageRecordingRunning) OrElse (myCamera.TotalAsyncImagesRecordedCount <= 0) Then
            toolStrip1.Enabled = True
            Exit Sub
        End If

        If folderBrowserDialog1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            If (imageList Is Nothing) OrElse (imageList.Count <= 0) Then
                toolStrip1.Enabled = True
                Exit Sub
            End If

            toolStripSaveProgressBar.Visible = True
            toolStripSaveProgressBar.Maximum = myCamera.TotalAsyncImagesRecordedCount

            Dim imageIndex As Integer = 0

            ' Each frame's file name is built from the folder, model name, MAC address and a
            ' three-digit index. Index 7 gives a name ending in "_007" plus the extension, and
            ' indexes above 999 simply get more digits.
            For imageIndex = 0 To imageList.Count - 1
                toolStripSaveProgressBar.Value = imageIndex
                Dim sourceImage As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ImageInfo = CloneImage(imageList.Item(imageIndex))
                If (myCamera.EnableLUT) AndAlso (Not myCamera.LUT.LutR = IntPtr.Zero) Then
                    J_Image_LUT(sourceImage, myCamera.LUT)
                End If
                If myCamera.RotateImage Then
                    J_Image_Rotate(sourceImage, myCamera.ImageRotateType)
                End If

                If myCamera.FlipImageHorizontally Then
                    J_Image_Flip(sourceImage, EFlipType.Flip_Horizontal)
                End If

                If myCamera.FlipImageVertically Then
                    J_Image_Flip(sourceImage, EFlipType.Flip_Vertical)
                End If

                Dim iiTarget As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ImageInfo = New ImageInfo()
                J_Image_Malloc(sourceImage, iiTarget)
                ' This call omits the colour interpolation argument that the single-image save
                ' passes.
                J_Image_FromRawToImage(sourceImage, iiTarget, RGain, GGain, BGain)

                J_Image_SaveFileEx(iiTarget, folderBrowserDialog1.SelectedPath + "\RecordedImage_" + myCamera.ModelName _
                                    + "_" + myCamera.MACAddress.ToString() + "_" + imageIndex.ToString("000") + fileExtension, _
                                    mySettings.SaveFileFormat, _
                                    mySettings.SaveFileEncoderParameter)
                J_Image_Free(iiTarget)
                ' Both buffers are freed on every pass, so only one source and target pair is
                ' allocated at a time.
                J_Image_Free(sourceImage)
                ' DoEvents lets the progress bar repaint during the loop. The toolbar stays
                ' disabled, so its buttons cannot start another save meanwhile.
                System.Windows.Forms.Application.DoEvents()
            Next imageIndex
            toolStripSaveProgressBar.Visible = False
            System.Windows.Forms.MessageBox.Show(Me, "The recorded images have been saved!", "Recorded Image save", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End If
        toolStrip1.Enabled = True
    End Sub

    ' Define the Copymemory API in VB.NET (kernel32 exports it as RtlMoveMemory).
    <DllImport("kernel32.dll", EntryPoint:="RtlMoveMemory")> _
    Private Shared Sub CopyMemory(ByVal destination As IntPtr, ByVal source As IntPtr, ByVal length As UInt32)
    End Sub

    ''' <summary>
    ''' Cleared when an AVI export starts, set by a confirmed click on the progress bar, and checked
    ''' after each frame is written.
    ''' </summary>
    Private m_CancelAVIFileCreation As Boolean

    ''' <summary>
    ''' Exports the recorded frames as an AVI. It processes the first frame to learn the output
    ''' size, checks memory by allocating one 32-bit DIB, and chooses either the Mono8 raw path or
    ''' the DIB path. It then asks for a file name, works out the frame rate from the timestamps,
    ''' opens a video stream and appends each frame.
    ''' </summary>
    Private Sub toolStripSaveAVIButton_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim status As EFactoryError = EFactoryError.NoError
        Dim frameWidth As Integer, frameHeight As Integer, imageSize As Integer
        Dim aviErrorOccurred As Boolean = False
        toolStrip1.Enabled = False

        If (myCamera Is Nothing) OrElse (myCamera.IsAsyncImageRecordingRunning) OrElse (myCamera.TotalAsyncImagesRecordedCount <= 0) Then
            toolStrip1.Enabled = True
            Exit Sub
        End If

        Dim asyncImages As List(Of ImageInfo) = myCamera.GetAsyncRecordedImages()
        Dim iiDIBprev As New Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ImageInfo()
        iiDIBprev.ImageBuffer = IntPtr.Zero

        ' The first frame goes through the LUT, rotation and flips so that frameWidth and
        ' frameHeight describe frames as written. A rotated 1920 x 1080 frame, for example, gives
        ' 1080 x 1920.
        Dim firstImage As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ImageInfo = CloneImage(asyncImages(0))

        If (myCamera.EnableLUT) AndAlso (Not myCamera.LUT.LutR = IntPtr.Zero) Then
            status = J_Image_LUT(firstImage, myCamera.LUT)
        End If
        If myCamera.RotateImage Then
            status = J_Image_Rotate(firstImage, myCamera.ImageRotateType)
        End If

        If myCamera.FlipImageHorizontally Then
            status = J_Image_Flip(firstImage, EFlipType.Flip_Horizontal)
        End If

        If myCamera.FlipImageVertically Then
            status = J_Image_Flip(firstImage, EFlipType.Flip_Vertical)
        End If

        frameWidth = CType(firstImage.SizeX, Integer)
        frameHeight = CType(firstImage.SizeY, Integer)
        'The image size will be temporarely 4 bytes, so that we can validate that there is enough memory in the PC for the AVI-file creation.
        '(We will be using ELVIMEX_Factory's J_Image_MallocDIB to allocate memory for a 32-bit image when we create the AVI file)
        imageSize = frameWidth * frameHeight * 4

        ' Set the stream format.
        Dim bIsMono8Optimized As Boolean = mySettings.OptimizeAviFileCreationForMono8
        ' A DIB buffer is needed unless the recording is Mono8 and the optimization is on.
        If (asyncImages(0).PixelFormat <> EPixelType.Mono8) OrElse (bIsMono8Optimized = False) Then
            ' Create another buffers for the image conversion
            If (iiDIBprev.ImageBuffer = IntPtr.Zero) Then
                ' iiDIBprev is allocated once here and reused as the conversion target for every
                ' frame. It is freed after the export.
                status = J_Image_MallocDIB(firstImage, iiDIBprev)
            End If
            ' A zero buffer after J_Image_MallocDIB is treated as lack of memory.
            If (iiDIBprev.ImageBuffer = IntPtr.Zero) Then
                ' Was not able to malloc the iiDIBprev buffer to hold the bitmap image, possibly due to the PC running 
                ' out of memory because the amount of memory required is more than the amount of free physical memory in the PC
                If (asyncImages(0).PixelFormat = EPixelType.Mono8) Then
                    If MessageBox.Show(Me, "The amount of internal memory available for the AVI-file creation is too low!!" & vbLf & _
                                       "But since the recorded image are all Mono8 images then it might be possible to save the AVI-file if the Mono8 optimization is enabled!" & vbLf & _
                                       "Do you want to temporarily enable the Mono8 optimization during the AVI-file creation?", _
                                       "AVI-file Creation Error!", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                        ' This switches the optimization on for this export only; mySettings is
                        ' left unchanged.
                        bIsMono8Optimized = True
                    Else
                        toolStrip1.Enabled = True
                        ' firstImage is freed on every path that leaves early, and again after the
                        ' checks.
                        J_Image_Free(firstImage)
                        Exit Sub
                    End If
                Else
                    MessageBox.Show(Me, "The amount of internal memory available for the AVI-file creation is too low!!" & vbLf & _
                                    "Please use a PC with more memory available or reduce the number of recorded images!", _
                                    "AVI-file Creation Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    toolStrip1.Enabled = True
                    J_Image_Free(firstImage)
                    Exit Sub
                End If
            End If
        End If

        J_Image_Free(firstImage)

        ' The suggested file name is the model name and MAC address followed by ".avi".
        saveAVIFileDialog.FileName = myCamera.ModelName + "_" + myCamera.MACAddress.ToString() + ".avi"

        If saveAVIFileDialog.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            ' AviFile.dll (sourceforge)
            Dim avi As AviFile.AviManager = New AviFile.AviManager(saveAVIFileDialog.FileName, False, Me.Handle)

            If (Not avi Is Nothing) Then
                Dim palette As System.Drawing.Imaging.ColorPalette = Nothing

                Dim framesPerSecond As Double = 30 ' Default value - is only used if there is just one recorded image
                aviErrorOccurred = False
                If (Not asyncImages Is Nothing) AndAlso (asyncImages.Count > 0) Then
                    ' Calculate frame rate (round to nearest integer value)
                    Dim bitdepthFormat As System.Drawing.Imaging.PixelFormat = System.Drawing.Imaging.PixelFormat.Format32bppArgb
                    ' On the Mono8 path, frames are stored as 8-bit indexed images, so imageSize
                    ' drops to one byte per pixel; 640 x 480, for example, gives 307,200.
                    If (bIsMono8Optimized = True) AndAlso (asyncImages(0).PixelFormat = EPixelType.Mono8) Then
                        bitdepthFormat = System.Drawing.Imaging.PixelFormat.Format8bppIndexed
                        imageSize = frameWidth * frameHeight
                    End If

                    If (asyncImages.Count > 1) Then
                        ' Frame rate is intervals divided by elapsed time. For example, 31 images
                        ' whose first and last timestamps differ by 125,000,000 ticks at a
                        ' TickFrequency of 125,000,000 span 1 s, so 30 / 1 gives 30 fps.
                        Dim numberOfTicks As UInt64 = asyncImages.Item(asyncImages.Count - 1).TimeStamp - asyncImages.Item(0).TimeStamp
                        Dim totalNumberOfSeconds As Double = Convert.ToDouble(numberOfTicks) / Convert.ToDouble(myCamera.TickFrequency)
                        framesPerSecond = System.Math.Round(Convert.ToDouble(asyncImages.Count - 1) / totalNumberOfSeconds)
                    End If

                    Try
                        Dim videoStream As AviFile.VideoStream
                        ' The settings decide whether the user is asked to pick a codec. The
                        ' stream is opened with the frame size, byte size and pixel format chosen
                        ' above.
                        videoStream = avi.AddVideoStream(mySettings.PromptUserForAviCodec, framesPerSecond, imageSize, _
                                                         frameWidth, frameHeight, bitdepthFormat)
                        If (Not videoStream Is Nothing) Then
                            toolStripSaveProgressBar.Visible = True
                            ' The toolbar takes clicks again for the progress bar alone, whose
                            ' click asks to cancel; timer2 would enable the buttons, so it
                            ' waits until the export has ended.
                            timer2.Stop()
                            For Each item As ToolStripItem In toolStrip1.Items
                                item.Enabled = item Is toolStripSaveProgressBar
                            Next
                            toolStrip1.Enabled = True
                            toolStripSaveProgressBar.Maximum = myCamera.TotalAsyncImagesRecordedCount
                            Dim imageIndex As Integer = 0

                            m_CancelAVIFileCreation = False
                            ' save each image to stream one by one.
                            For imageIndex = 0 To myCamera.TotalAsyncImagesRecordedCount - 1
                                toolStripSaveProgressBar.Value = imageIndex
                                Dim frameImage As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ImageInfo = CloneImage(asyncImages(imageIndex))

                                If (frameImage.PixelFormat = EPixelType.Mono8) Then
                                    If (bIsMono8Optimized = True) Then
                                        Try
                                            ' Since the pixel format is Mono8 this means that we can just dump the raw buffer into the AVI-stream - without having to convert the image to a DIB.
                                            If (myCamera.EnableLUT) AndAlso (Not myCamera.LUT.LutR = IntPtr.Zero) Then
                                                status = J_Image_LUT(frameImage, myCamera.LUT)
                                            End If
                                            If myCamera.RotateImage Then
                                                status = J_Image_Rotate(frameImage, myCamera.ImageRotateType)
                                            End If

                                            If myCamera.FlipImageHorizontally Then
                                                status = J_Image_Flip(frameImage, EFlipType.Flip_Horizontal)
                                            End If

                                            If myCamera.FlipImageVertically Then
                                                status = J_Image_Flip(frameImage, EFlipType.Flip_Vertical)
                                            End If

                                            ' The raw Mono8 buffer is wrapped directly, using
                                            ' SizeX as the row stride. GDI+ requires a stride that
                                            ' is a multiple of 4, so a width such as 642 throws
                                            ' and ends in the Catch below.
                                            Dim bmp As System.Drawing.Bitmap = New System.Drawing.Bitmap(frameImage.SizeX, frameImage.SizeY, frameImage.SizeX, _
                                                                                                         System.Drawing.Imaging.PixelFormat.Format8bppIndexed, frameImage.ImageBuffer)


                                            If (Not bmp Is Nothing) Then
                                                ' The palette is built lazily on the first frame and
                                                ' reused for all later ones. Entry i is the grey
                                                ' colour (i, i, i), for i from 0 to 255.
                                                If (palette Is Nothing) Then
                                                    ' Replace greyscale color table with our own.
                                                    Dim bm As New System.Drawing.Bitmap(1, 1, System.Drawing.Imaging.PixelFormat.Format8bppIndexed)
                                                    palette = bm.Palette
                                                    bm.Dispose()
                                                    For index As Integer = 0 To 255
                                                        palette.Entries(index) = System.Drawing.Color.FromArgb(index, index, index)
                                                    Next
                                                End If
                                                bmp.Palette = palette

                                                If (Not videoStream Is Nothing) Then
                                                    videoStream.AddFrame(bmp)
                                                End If
                                                bmp.Dispose()
                                            Else
                                                MessageBox.Show(Me, "Unable to create Bitmap image to be added to the AVI file!!", "AVI-file creation error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                aviErrorOccurred = True
                                                J_Image_Free(frameImage)
                                                Exit For
                                            End If
                                            ' The jump skips the DIB path below, since this frame
                                            ' has already been written; the frame is freed at
                                            ' EndOfLoop.
                                            GoTo EndOfLoop
                                        Catch ex As Exception
                                            System.Windows.Forms.MessageBox.Show(Me, ex.Message + vbLf + "This error most likely happens because of the image size is too big to be handled by GDI+ or because the image width is not 4-byte aligned for the 8-bit monochrome bitmap format!", "AVI-file creation error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            aviErrorOccurred = True
                                            J_Image_Free(frameImage)
                                            Exit For
                                        End Try
                                    End If
                                End If


                                ' DIB path: the frame is processed in the same order as before,
                                ' then converted into the shared 32-bit buffer, which each frame
                                ' overwrites.
                                If (iiDIBprev.ImageBuffer <> IntPtr.Zero) Then
                                    If (myCamera.EnableLUT) AndAlso (Not myCamera.LUT.LutR = IntPtr.Zero) Then
                                        status = J_Image_LUT(frameImage, myCamera.LUT)
                                    End If
                                    If myCamera.RotateImage Then
                                        status = J_Image_Rotate(frameImage, myCamera.ImageRotateType)
                                    End If

                                    If myCamera.FlipImageHorizontally Then
                                        status = J_Image_Flip(frameImage, EFlipType.Flip_Horizontal)
                                    End If

                                    If myCamera.FlipImageVertically Then
                                        status = J_Image_Flip(frameImage, EFlipType.Flip_Vertical)
                                    End If

                                    ' The same gains as the display are used for the conversion,
                                    ' and a failure status sends the loop to the error branch
                                    ' below.
                                    status = J_Image_FromRawToDIB(frameImage, iiDIBprev, RGain, GGain, BGain)
                                    If (status = EFactoryError.NoError) Then
                                        Try
                                            ' The stride is SizeX * 4 for 32-bit pixels, which is
                                            ' always a multiple of 4.
                                            Dim bmp As System.Drawing.Bitmap = New System.Drawing.Bitmap(iiDIBprev.SizeX, iiDIBprev.SizeY, iiDIBprev.SizeX * 4, _
                                                System.Drawing.Imaging.PixelFormat.Format32bppArgb, iiDIBprev.ImageBuffer)

                                            If (Not bmp Is Nothing) Then
                                                If (Not videoStream Is Nothing) Then
                                                    videoStream.AddFrame(bmp)
                                                End If
                                                bmp.Dispose()
                                            Else
                                                MessageBox.Show(Me, "Unable to create Bitmap image to be added to the AVI file!!", "AVI-file creation error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                aviErrorOccurred = True
                                                J_Image_Free(frameImage)
                                                Exit For
                                            End If
                                        Catch ex As Exception
                                            If (iiClone.PixelFormat = EPixelType.Mono8) AndAlso (bIsMono8Optimized = False) Then
                                                System.Windows.Forms.MessageBox.Show(Me, ex.Message + vbLf + "This error most likely happens because of the image size is too big to be handled by GDI+. Please try to enable the Mono8 optimization and try again!", "AVI-file creation error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            Else
                                                System.Windows.Forms.MessageBox.Show(Me, ex.Message + vbLf + "This error most likely happens because of the image size is too big to be handled by GDI+.", "AVI-file creation error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            End If
                                            aviErrorOccurred = True
                                            J_Image_Free(frameImage)
                                            Exit For
                                        End Try
                                    Else
                                        MessageBox.Show(Me, "Unable to convert the image to be added to the AVI file!!", "AVI-file creation error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        aviErrorOccurred = True
                                        J_Image_Free(frameImage)
                                        Exit For
                                    End If
                                Else
                                    ' This branch is reached when a frame needs the DIB path but
                                    ' iiDIBprev was never allocated, for example a non-Mono8 frame
                                    ' in an export whose first frame selected the Mono8 path.
                                    MessageBox.Show(Me, "Unable to allocate memory for the image conversion required for the AVI-file creation!" & vbLf & _
                                                                    "This is most likely happening because the number of recorded images exceeds the memory capacity of the PC. Please lower the number of recorded images and try again!", "AVI-file creation error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    aviErrorOccurred = True
                                    J_Image_Free(frameImage)
                                    Exit For
                                End If

' Both frame paths finish here. Every Exit For above frees its frame itself before leaving the
' loop.
EndOfLoop:
                                J_Image_Free(frameImage)
                                ' DoEvents lets the progress bar click run and set the cancel
                                ' flag, which is read right after.
                                System.Windows.Forms.Application.DoEvents()
                                If (m_CancelAVIFileCreation) Then
                                    Exit For
                                End If
                            Next imageIndex
                            toolStripSaveProgressBar.Visible = False
                            If (aviErrorOccurred = False) Then
                                If MessageBox.Show(Me, "The recorded images have been sucessfully saved as an AVI file!" + vbLf + vbLf + "Do you want to play the AVI-file using the default video player?", "Recorded Image save", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                                    If (Not saveAVIFileDialog.FileName.Equals("")) Then
                                        Dim psi As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo()
                                        psi.Verb = "open"
                                        psi.FileName = saveAVIFileDialog.FileName
                                        ' Shell execution with the "open" verb starts the file
                                        ' with whatever program is registered for .avi files.
                                        psi.UseShellExecute = True
                                        System.Diagnostics.Process.Start(psi)
                                    End If
                                End If
                            End If
                        End If
                    Catch ae As Exception
                        ' This catches exceptions from stream creation, and from inside the frame
                        ' loop, that the inner Try blocks do not handle.
                        MessageBox.Show(Me, ae.Message, "AVI file creation error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try

                    If (Not avi Is Nothing) Then
                        ' The AVI file is closed after success, error or cancel alike.
                        avi.Close()
                        avi = Nothing
                    End If
                End If
            Else
                MessageBox.Show(Me, "Unable to create AVI Writer!", "AVI Error")
            End If
        End If
        ' The early exits above happen only while iiDIBprev is still zero, so every allocated DIB
        ' buffer is freed here.
        If (iiDIBprev.ImageBuffer <> IntPtr.Zero) Then
            J_Image_Free(iiDIBprev)
            iiDIBprev.ImageBuffer = IntPtr.Zero
        End If
        toolStrip1.Enabled = True
        ' timer2 is restarted so the buttons follow the playback state again, replacing the
        ' export-time layout in which only the progress bar was enabled.
        timer2.Start()
    End Sub

    Private Sub timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Each tick re-applies the button states, so they follow timer1 without every handler
        ' having to update them.
        UpdateButtonState()
    End Sub

    ''' <summary>
    ''' During playback only Pause and Stop are enabled. When playback is not running, every other
    ''' button and the progress bar are enabled instead.
    ''' </summary>
    Private Sub UpdateButtonState()
        toolStripFirstButton.Enabled = Not (timer1.Enabled)
        toolStripPrevButton.Enabled = Not (timer1.Enabled)
        toolStripPlayButton.Enabled = Not (timer1.Enabled)
        toolStripPauseButton.Enabled = timer1.Enabled
        toolStripStopButton.Enabled = timer1.Enabled
        toolStripNextButton.Enabled = Not (timer1.Enabled)
        toolStripLastButton.Enabled = Not (timer1.Enabled)
        toolStripSaveButton.Enabled = Not (timer1.Enabled)
        toolStripSaveAllButton.Enabled = Not (timer1.Enabled)
        toolStripSaveAVIButton.Enabled = Not (timer1.Enabled)

        toolStripSaveProgressBar.Enabled = Not (timer1.Enabled)
    End Sub

    Private Sub ReplayForm_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)

    End Sub

    ''' <summary>
    ''' The keys mirror the toolbar. Space toggles play and pause, Escape stops only during
    ''' playback, and the navigation keys work only while the timer is off. Each handled key sets
    ''' Handled.
    ''' </summary>
    Private Sub ReplayForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If (imageList Is Nothing) Then
            Exit Sub
        End If

        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Space
                If Not timer1.Enabled Then ' Start play
                    toolStripPlayButton_Click(Nothing, Nothing)
                    e.Handled = True
                Else ' Pause
                    toolStripPauseButton_Click(Nothing, Nothing)
                    e.Handled = True
                End If

            Case System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.Up
                If Not timer1.Enabled Then ' Next image
                    toolStripNextButton_Click(Nothing, Nothing)
                    e.Handled = True
                End If

            Case System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.Down
                If Not timer1.Enabled Then ' Previous image
                    toolStripPrevButton_Click(Nothing, Nothing)
                    e.Handled = True
                End If

            Case System.Windows.Forms.Keys.Home
                If Not timer1.Enabled Then ' First image
                    toolStripFirstButton_Click(Nothing, Nothing)
                    e.Handled = True
                End If

            Case System.Windows.Forms.Keys.End
                If Not timer1.Enabled Then ' Last image
                    toolStripLastButton_Click(Nothing, Nothing)
                    e.Handled = True
                End If

            Case System.Windows.Forms.Keys.PageUp
                If Not timer1.Enabled Then ' Jump back 10 images
                    ' Jumps back ten frames and stops at 0; index 4, for example, becomes -6 and
                    ' is clamped to 0.
                    CurrentIndex = CurrentIndex - 10
                    If (CurrentIndex < 0) Then
                        CurrentIndex = 0
                    End If
                    ShowImage(CurrentIndex)
                    e.Handled = True
                End If

            Case System.Windows.Forms.Keys.PageDown
                If Not timer1.Enabled Then ' Jump forward 10 images
                    ' Jumps forward ten frames and stops at the end. With 25 images and index 20,
                    ' the index becomes 30 and is clamped to 24.
                    CurrentIndex = CurrentIndex + 10
                    If (CurrentIndex >= imageList.Count) Then
                        CurrentIndex = imageList.Count - 1
                    End If
                    ShowImage(CurrentIndex)
                    e.Handled = True
                End If

            Case System.Windows.Forms.Keys.Escape
                If timer1.Enabled Then ' Stop
                    toolStripStopButton_Click(Nothing, Nothing)
                    e.Handled = True
                End If
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' A second click after cancelling is ignored. Otherwise the user confirms, and the flag stops
    ''' the AVI loop after the frame currently being written.
    ''' </summary>
    Private Sub toolStripSaveProgressBar_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If (m_CancelAVIFileCreation) Then
            Exit Sub
        End If

        If MessageBox.Show(Me, "Do you want to stop the AVI-file creation?", "AVI-file creation", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
            m_CancelAVIFileCreation = True
        End If
    End Sub
End Class
End Namespace
