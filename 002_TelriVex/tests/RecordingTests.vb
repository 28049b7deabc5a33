' Tests of the asynchronous image recording jobs of the main window (record, replay, save, AVI,
' delete, settings), driven through the handlers of the controls on TelriVexForm created as Program
' does, with the first simulated camera (Mono8, 1280 x 1024, 30 fps) acquiring.

Public Class RecordingTests
    Implements IDisposable

    Private ReadOnly form As TelriVexForm
    Private ReadOnly camera As CCamera
    ''' <summary>
    ''' Each test gets a fresh instance, so every test writes into its own empty folder under the
    ''' temp path, and Dispose removes it afterwards.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "RecordingTests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(folder)
        form = ShowMainWindow()
        Dim tree = Ctl(Of TreeView)("CameraTreeView")
        ' The user clicks the camera in the tree.
        Dim node = tree.Nodes.Cast(Of TreeNode)().First(Function(n) TypeOf n.Tag Is CCamera)
        ' The point lies 4 pixels inside the node's left edge and halfway down its row. It is sent
        ' as a move and then a click, the order a real mouse produces, so the click lands on the
        ' camera node.
        Dim click As New MouseEventArgs(MouseButtons.Left, 1, node.Bounds.X + 4, node.Bounds.Y + node.Bounds.Height \ 2, 0)
        Invoke(form, "CameraTreeView_MouseMove", tree, click)
        Invoke(form, "CameraTreeView_MouseClick", tree, click)
        camera = CType(node.Tag, CCamera)
        ' The simulated camera keeps what earlier tests set: back to free-running Mono8, full size, 30 fps.
        For Each setting In {("TriggerSelector", CObj("FrameStart")), ("TriggerMode", "Off"), ("ExposureMode", "Timed"), ("PixelFormat", "Mono8"), ("Width", 1280L), ("Height", 1024L), ("AcquisitionFrameRate", 30.0)}
            camera.GetNode(setting.Item1).Value = setting.Item2
        Next
        ' Acquisition must run before any test records, or no frames would reach the recording
        ' job.
        form.StartAcquisitionToolStripButton_Click(Nothing, EventArgs.Empty)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The window closes before the folder is deleted. The deletion is recursive, so it also
        ' takes the "replay" subfolders.
        CloseMainWindow(form)
        Directory.Delete(folder, True)
    End Sub

    Private Function Ctl(Of T)(name As String) As T
        ' Member looks up the form's member by name, and the cast fails if that member has a
        ' different type.
        Return CType(Member(form, name), T)
    End Function

    ' Clicks the record button or a menu item as a user does, once it is enabled.
    Private Sub Press(name As String)
        Dim item = Ctl(Of ToolStripItem)(name)
        ' PerformClick does nothing on a disabled item, so the test waits for Enabled and fails
        ' instead of silently clicking nothing.
        Assert.True(PumpUntil(Function() item.Enabled))
        ' On a split button, PerformButtonClick clicks the button part rather than opening its
        ' drop-down.
        If TypeOf item Is ToolStripSplitButton Then CType(item, ToolStripSplitButton).PerformButtonClick() Else item.PerformClick()
    End Sub

    ' Records count images with the record button (skip count and mode as set) and waits for the end.
    Private Function Record(count As UInteger) As List(Of ImageInfo)
        ' The count is written to the form's settings, which the record button reads when it
        ' starts the job.
        form.mySettings.AsyncImageRecordingCount = count
        Press("recordImagesToolStripSplitButton")
        ' The wait needs both conditions, because the count can reach its target before the job
        ' reports that it is no longer running.
        Assert.True(PumpUntil(Function() camera.TotalAsyncImagesRecordedCount = count AndAlso Not camera.IsAsyncImageRecordingRunning))
        Return camera.GetAsyncRecordedImages()
    End Function

    ' Opens the replay window through its menu item, runs the steps in it, then closes it.
    Private Sub InReplay(steps As Action(Of ReplayForm))
        ' The flag proves that the replay window opened and the steps ran. Without it, a window
        ' that never appeared would pass silently.
        Dim ran = False
        WhileShown(Of ReplayForm)(Sub(replay)
                                      ran = True
                                      steps(replay)
                                  End Sub,
                                  Sub() Press("replayRecordedImagesToolStripMenuItem"))
        Assert.True(ran)
    End Sub

    Private Shared Function Pixel(image As ImageInfo, x As Integer, y As Integer) As Byte
        ' This assumes one byte per pixel and rows exactly SizeX bytes long. For example, x 7, y
        ' 300 and SizeX 1280 read offset 300 * 1280 + 7 = 384007.
        Return Runtime.InteropServices.Marshal.ReadByte(image.ImageBuffer, y * CInt(image.SizeX) + x)
    End Function

    ' The AVI header fields the tests read: frame rate (dwRate / dwScale of the stream header),
    ' frame count, bits per pixel of the frames.
    Private Shared Function AviHeader(file As String) As (Rate As Double, Frames As Integer, Bits As Integer)
        Dim b = IO.File.ReadAllBytes(file)
        Assert.Equal("RIFF", Text.Encoding.ASCII.GetString(b, 0, 4))
        Assert.Equal("AVI ", Text.Encoding.ASCII.GetString(b, 8, 4))
        ' The offsets assume the standard RIFF layout: avih first, then the first stream's strh
        ' and strf. Frames is dwTotalFrames of avih, and Bits is biBitCount of the stream format.
        ' VB's / turns dwRate 10 and dwScale 1 into 10.0.
        Return (BitConverter.ToInt32(b, 132) / BitConverter.ToInt32(b, 128), BitConverter.ToInt32(b, 48), BitConverter.ToInt16(b, 186))
    End Function

    ' Answers Yes to stopping the AVI export and No to playing the file written; other dialogs get
    ' their default button.
    Private Shared Function NoPlayer(caption As String) As String
        Return If(caption = "AVI-file creation", "Yes", If(caption = "Recorded Image save", "No", Nothing))
    End Function

    <Fact>
    Public Sub RecordButtonRecordsWithTheSettingsShowsProgressAndStopsAgain()
        ' A skip count of 1 keeps every second frame, but the four images are still recorded.
        form.mySettings.AsyncImageRecordingSkipCount = 1
        Record(4)
        Dim bar = Ctl(Of ToolStripProgressBar)("recordingToolStripProgressBar")
        ' The bar counts recorded images, so its value and maximum both reach the requested 4.
        Assert.True(PumpUntil(Function() bar.Visible AndAlso bar.Value = 4))
        Assert.Equal(4, bar.Maximum)

        ' A cyclic recording keeps going until the button stops it.
        form.mySettings.AsyncImageRecordingMode = CCamera.AsyncImageRecordingMode.amCyclic
        Press("recordImagesToolStripSplitButton")
        Assert.True(PumpUntil(Function() camera.TotalAsyncImagesRecordedCount = 4 AndAlso Ctl(Of ToolStripMenuItem)("stopImageRecordingToolStripMenuItem").Enabled))
        Assert.True(camera.IsAsyncImageRecordingRunning)
        Press("recordImagesToolStripSplitButton")
        ' This is checked right after the press, so stopping must take effect synchronously in the
        ' click.
        Assert.False(camera.IsAsyncImageRecordingRunning)
        Assert.True(PumpUntil(Function() Ctl(Of ToolStripMenuItem)("replayRecordedImagesToolStripMenuItem").Enabled))
    End Sub

    <Fact>
    Public Sub ReplayStepsPlaysAndShowsTheFramesWithLutRotationAndFlip()
        Dim images = Record(3)
        Invoke(form, "InvertLUTButton_Click", Nothing, EventArgs.Empty)
        camera.EnableLUT = True
        camera.RotateImage = True
        camera.ImageRotateType = ERotateType.Rotate_90_CW
        camera.FlipImageHorizontally = True
        InReplay(Sub(replay)
                     ' The frame is read again at each call because the window replaces iiClone
                     ' whenever it shows another frame.
                     Dim shown = Function() CType(Member(replay, "iiClone"), ImageInfo)
                     Assert.StartsWith("Replay (1/3)", replay.Text)
                     ' Rotated 90 degrees clockwise, then flipped left-right: the frame transposed, and inverted by the LUT.
                     Assert.Equal(1024UI, shown().SizeX)
                     Assert.Equal(255 - Pixel(images(0), 7, 300), CInt(Pixel(shown(), 300, 7)))
                     ' A key goes, as the user's keys do, to the control with the focus (the window when none has it).
                     Dim press = Sub(key As Keys) Invoke(If(replay.ActiveControl, CType(replay, Control)), "OnKeyDown", New KeyEventArgs(key))
                     press(Keys.End)
                     Assert.StartsWith("Replay (3/3)", replay.Text)
                     press(Keys.Left)
                     Assert.StartsWith("Replay (2/3)", replay.Text)
                     ' Each button is pressed in turn from frame 2. The expected frames are 1, 2,
                     ' 3 and then 2, which leaves playback to start from frame 2.
                     For Each button In {("toolStripFirstButton", 1), ("toolStripNextButton", 2), ("toolStripLastButton", 3), ("toolStripPrevButton", 2)}
                         CType(Member(replay, button.Item1), ToolStripButton).PerformClick()
                         Assert.StartsWith("Replay (" & button.Item2 & "/3)", replay.Text)
                     Next
                     Dim timer1 = CType(Member(replay, "timer1"), Timer)
                     CType(Member(replay, "toolStripPlayButton"), ToolStripButton).PerformClick()
                     ' Playback runs on timer1 and stops it at the last frame, so a disabled timer
                     ' means the playback reached frame 3 of 3.
                     Assert.True(PumpUntil(Function() Not timer1.Enabled))
                     Assert.StartsWith("Replay (3/3)", replay.Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub SaveWritesTheShownFrameAndAllRecordedImagesToAFolder()
        Record(3)
        form.mySettings.SaveFileFormat = ESaveFileFormat.FILE_FORMAT_BMP
        InReplay(Sub(replay)
                     CType(Member(replay, "saveFileDialog1"), SaveFileDialog).InitialDirectory = folder
                     ' The empty array scripts no answers, so NoPlayer alone decides the dialogs
                     ' that open during the save.
                     AnswerDialogs(Sub() CType(Member(replay, "toolStripSaveButton"), ToolStripButton).PerformClick(), {}, answerFor:=AddressOf NoPlayer)
                     Assert.True(IO.File.Exists(Path.Combine(folder, "FileName.bmp")))
                     ' The folder is created before it is given to the folder browser, which
                     ' expects an existing path.
                     Directory.CreateDirectory(Path.Combine(folder, "replay"))
                     CType(Member(replay, "folderBrowserDialog1"), FolderBrowserDialog).SelectedPath = Path.Combine(folder, "replay")
                     AnswerDialogs(Sub() CType(Member(replay, "toolStripSaveAllButton"), ToolStripButton).PerformClick(), {}, answerFor:=AddressOf NoPlayer)
                     ' Save all writes one file per recorded image, so three.
                     Assert.Equal(3, Directory.GetFiles(Path.Combine(folder, "replay"), "RecordedImage_*.bmp").Length)
                 End Sub)

        Ctl(Of FolderBrowserDialog)("recordedImagesFolderBrowserDialog").SelectedPath = folder
        AnswerDialogs(Sub() Press("saveRecordeImagesToolStripMenuItem"), {}, answerFor:=AddressOf NoPlayer)
        ' GetFiles searches only the top folder, and the pattern excludes FileName.bmp. Only the
        ' main window's three files are counted, not those in "replay".
        Dim files = Directory.GetFiles(folder, "RecordedImage_*.bmp")
        Assert.Equal(3, files.Length)
        Using bitmap As New Drawing.Bitmap(files(0))
            ' The BMP is read back through GDI+ to check that it holds the full 1280-pixel width.
            Assert.Equal(1280, bitmap.Width)
        End Using
    End Sub

    <Fact>
    Public Sub AviExportFromTheMenuAndTheReplayWindowWritesAllFramesAndTheProgressBarCancelsIt()
        Dim dialog = Ctl(Of SaveFileDialog)("saveAVIFileDialog")
        dialog.InitialDirectory = folder
        Record(4)
        AnswerDialogs(Sub() Press("saveAsAVIfileToolStripMenuItem"), {}, answerFor:=AddressOf NoPlayer)
        ' The dialog keeps the file name it was answered with, so the header is read from the file
        ' just written.
        Assert.Equal(4, AviHeader(dialog.FileName).Frames)

        InReplay(Sub(replay)
                     Dim replayDialog = CType(Member(replay, "saveAVIFileDialog"), SaveFileDialog)
                     ' CreateDirectory returns the new directory, and its full path becomes the
                     ' replay dialog's start folder.
                     replayDialog.InitialDirectory = Directory.CreateDirectory(Path.Combine(folder, "replay")).FullName
                     AnswerDialogs(Sub() CType(Member(replay, "toolStripSaveAVIButton"), ToolStripButton).PerformClick(), {}, answerFor:=AddressOf NoPlayer)
                     Assert.Equal(4, AviHeader(replayDialog.FileName).Frames)
                 End Sub)

        ' A click on the progress bar, answered Yes, ends the export after the current frame.
        IO.File.Delete(dialog.FileName)
        Record(30)
        Dim bar = Ctl(Of ToolStripProgressBar)("saveProgressToolStripProgressBar")
        ' The timer ticks on the UI thread while AnswerDialogs pumps messages. It waits until the
        ' bar appears, which shows the export has begun, then stops itself so that only one click
        ' is sent.
        Dim clicker As New Timer With {.Interval = 10}
        AddHandler clicker.Tick, Sub()
                                     If Not bar.Visible Then Return
                                     clicker.Stop()
                                     ' A mouse click reaches the bar's hosted control.
                                     Invoke(bar.ProgressBar, "OnClick", EventArgs.Empty)
                                 End Sub
        clicker.Start()
        AnswerDialogs(Sub() Press("saveAsAVIfileToolStripMenuItem"), {}, answerFor:=AddressOf NoPlayer)
        clicker.Dispose()
        ' With 30 images, at least 1 and at most 29 frames show that the export stopped partway.
        Assert.InRange(AviHeader(dialog.FileName).Frames, 1, 29)
    End Sub

    <Fact>
    Public Sub TheReplayWindowsProgressBarTakesAClickThatCancelsItsAviExport()
        Record(30)
        InReplay(Sub(replay)
                     Dim dialog = CType(Member(replay, "saveAVIFileDialog"), SaveFileDialog)
                     dialog.InitialDirectory = folder
                     Dim bar = CType(Member(replay, "toolStripSaveProgressBar"), ToolStripProgressBar)
                     Dim clickable = False
                     Dim clicker As New Timer With {.Interval = 10}
                     AddHandler clicker.Tick, Sub()
                                                  If Not bar.Visible Then Return
                                                  clicker.Stop()
                                                  ' Here the bar can be visible before it is enabled.
                                                  ' The test waits briefly for Enabled, and the later
                                                  ' assertion fails if the bar never took a click.
                                                  clickable = PumpUntil(Function() bar.Enabled, 1)
                                                  If clickable Then Invoke(bar.ProgressBar, "OnClick", EventArgs.Empty)
                                              End Sub
                     clicker.Start()
                     AnswerDialogs(Sub() CType(Member(replay, "toolStripSaveAVIButton"), ToolStripButton).PerformClick(), {}, answerFor:=AddressOf NoPlayer)
                     clicker.Dispose()
                     Assert.True(clickable)
                     Assert.InRange(AviHeader(dialog.FileName).Frames, 1, 29)
                 End Sub)
    End Sub

    <Fact>
    Public Sub AviFrameRateComesFromTheTimestampsOfTheRecordedImages()
        form.mySettings.AsyncImageRecordingSkipCount = 2
        Dim images = Record(5)
        Dim dialog = Ctl(Of SaveFileDialog)("saveAVIFileDialog")
        dialog.InitialDirectory = folder
        AnswerDialogs(Sub() Press("saveAsAVIfileToolStripMenuItem"), {}, answerFor:=AddressOf NoPlayer)
        ' Four intervals over the time the timestamps span, rounded: at most 10 fps (every third
        ' frame at 30 fps, fewer on a busy machine), not the 30 fps kept for a single image.
        Dim seconds = (images(4).TimeStamp - images(0).TimeStamp) / camera.TickFrequency
        Assert.Equal(Math.Round(4 / seconds), AviHeader(dialog.FileName).Rate)
        Assert.InRange(AviHeader(dialog.FileName).Rate, 1, 11)
    End Sub

    <Fact>
    Public Sub Mono8ImagesGoIntoTheAviAs8BitFramesOnlyWithTheOptimization()
        Dim images = Record(2)
        Dim dialog = Ctl(Of SaveFileDialog)("saveAVIFileDialog")
        dialog.InitialDirectory = folder
        ' The same two images are exported once with the Mono8 optimization and once without, into
        ' the same file name.
        For Each optimize In {True, False}
            form.mySettings.OptimizeAviFileCreationForMono8 = optimize
            AnswerDialogs(Sub() Press("saveAsAVIfileToolStripMenuItem"), {}, answerFor:=AddressOf NoPlayer)
            Dim header = AviHeader(dialog.FileName)
            ' With the optimization the frames stay 8-bit grayscale; without it they are written
            ' as 32-bit frames.
            Assert.Equal(If(optimize, 8, 32), header.Bits)
            ' Each export is deleted so that the next pass writes and reads a new file.
            IO.File.Delete(dialog.FileName)
        Next
    End Sub

    <Fact>
    Public Sub DeleteFreesTheRecordedImages()
        Record(2)
        Press("deleteRecordedImagesToolStripMenuItem")
        ' The count is checked right after the press, so deletion empties the camera's list
        ' synchronously.
        Assert.Equal(0, camera.TotalAsyncImagesRecordedCount)
        Assert.True(PumpUntil(Function() Not Ctl(Of ToolStripMenuItem)("deleteRecordedImagesToolStripMenuItem").Enabled AndAlso Not Ctl(Of ToolStripProgressBar)("recordingToolStripProgressBar").Visible))
    End Sub

    <Fact>
    Public Sub RecordingSettingsItemOpensTheSettingsDialogAndKeepsItsChanges()
        WhileShown(Of SettingsForm)(Sub(dialog)
                                        ' The change goes into the dialog's working copy, which OK
                                        ' carries over into the form's settings.
                                        CType(Member(dialog, "myCurrentSettingsCopy"), Settings).AsyncImageRecordingCount = 2
                                        ' Setting DialogResult on a modal form closes it with that
                                        ' result.
                                        dialog.DialogResult = DialogResult.OK
                                    End Sub,
                                    Sub() Press("changeRecordingSettingsToolStripMenuItem"))
        Assert.Equal(2UI, form.mySettings.AsyncImageRecordingCount)
    End Sub

End Class
