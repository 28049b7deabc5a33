' Tests of the main window's image jobs: acquisition, display, saving, zoom/pan, cursor info, white
' balance, rotate/flip, LUT, histogram and the two LUT editors, each driven through the handlers
' its controls call, on TelriVexForm created and shown as Program does, with the simulated cameras.

Public Class ImageJobsTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each Fact, so each test gets its own main window, shown in
    ''' the constructor and closed in Dispose.
    ''' </summary>
    Private ReadOnly form As TelriVexForm
    ''' <summary>
    ''' The simulated SDK's data folder; ELVIMEX_SDK_DATA must name an existing folder, or GetFiles
    ''' in the constructor throws.
    ''' </summary>
    Private ReadOnly data As String = Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA")
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "ImageJobs" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' Deleting the LUT_*.lutSettings files there keeps LUT settings saved by earlier tests or
        ' runs from being loaded into these.
        For Each f In Directory.GetFiles(data, "LUT_*.lutSettings")
            File.Delete(f)
        Next
        Directory.CreateDirectory(folder)
        form = ShowMainWindow()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseMainWindow(form)
        ' Deleted recursively, together with the images, LUT files and scripts the tests wrote
        ' into it.
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' Reads a private member of the main window by name; a wrong name or type fails here rather
    ''' than in the assert.
    ''' </summary>
    Private Function Ctl(Of T)(name As String) As T
        Return CType(Member(form, name), T)
    End Function

    ' Selects the index-th camera as a click on its tree node does.
    Private Function Open(index As Integer) As CCamera
        ' Flatten walks every level of the tree, so camera nodes below group nodes count too, in
        ' depth-first order.
        Dim nodes = Ctl(Of TreeView)("CameraTreeView").Nodes.Cast(Of TreeNode)().SelectMany(Function(n) Flatten(n))
        Dim b = nodes.Where(Function(n) TypeOf n.Tag Is CCamera).ElementAt(index).Bounds
        ' The click point is 4 pixels inside the node's left edge, at its vertical middle, so the
        ' handler's hit test lands on that node.
        Invoke(form, "CameraTreeView_MouseClick", Nothing, New MouseEventArgs(MouseButtons.Left, 1, b.X + 4, b.Y + b.Height \ 2, 0))
        Dim camera = CType(Member(form, "SelectedCamera"), CCamera)
        ' Other tests may have left the simulated camera otherwise (even in its factory user set):
        ' what these tests rest on goes back to the camera's start values.
        For Each setting In {"TriggerSelector=FrameStart", "TriggerMode=Off", "AcquisitionMode=Continuous", "TestPattern=Off", "PixelFormat=", "ExposureMode="}
            ' "Name=" sets the node to its first enumeration entry, and the others set the value
            ' after "="; nodes the camera lacks are skipped.
            Dim node = camera.GetNode(setting.Split("="c)(0))
            If node IsNot Nothing Then node.Value = If(setting.EndsWith("="), node.EnumValues(0).Name, setting.Split("="c)(1))
        Next
        For Each name In {"Width", "Height"}
            ' Width and Height go to their Max, so the sizes the tests read back are those of the
            ' full image.
            camera.GetNode(name).Value = camera.GetNode(name).Max
        Next
        Return camera
    End Function

    Private Shared Function Flatten(n As TreeNode) As IEnumerable(Of TreeNode)
        ' Pre-order: each node comes before its children.
        Return {n}.Concat(n.Nodes.Cast(Of TreeNode)().SelectMany(Function(c) Flatten(c)))
    End Function

    Private Sub Click(handler As String)
        Press(form, handler)
    End Sub

    Private Shared Sub Press(target As Object, handler As String)
        Invoke(target, handler, Nothing, EventArgs.Empty)
    End Sub

    ' Runs the action with the modifier keys held, as the X11 keyboard of Windows Forms sees them.
    Private Shared Sub Holding(keys As Keys, action As Action)
        ' The X11 backend's keyboard keeps key state in a table indexed by virtual-key code,
        ' reached here through private members by reflection.
        Dim kb = GetType(Control).Assembly.GetType("System.Windows.Forms.XplatUIX11").GetField("Keyboard", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
        Dim table = CType(Member(kb, "key_state_table"), Byte())
        ' 16, 17 and 18 are the virtual-key codes for Shift, Control and Alt; only those named in
        ' keys are set, with &H80, the key-down bit.
        Dim codes = {Tuple.Create(Windows.Forms.Keys.Shift, 16), Tuple.Create(Windows.Forms.Keys.Control, 17), Tuple.Create(Windows.Forms.Keys.Alt, 18)}.Where(Function(c) (keys And c.Item1) <> 0).Select(Function(c) c.Item2).ToList()
        codes.ForEach(Sub(c) table(c) = &H80)
        Try
            action()
        Finally
            ' Cleared in Finally, so a failing action does not leave a key held for later tests.
            codes.ForEach(Sub(c) table(c) = 0)
        End Try
    End Sub

    Private Function StartLive(camera As CCamera) As CCamera
        Click("StartAcquisitionToolStripButton_Click")
        ' Waits for a delivered frame, a video window for the camera's handle, and at least one
        ' frame displayed in that window.
        Assert.True(PumpUntil(Function() camera.IsLastFrameAvailable AndAlso VideoOf(camera) IsNot Nothing AndAlso CInt(Member(VideoOf(camera), "DisplayedFrames")) > 0))
        Return camera
    End Function

    Private Shared Function VideoOf(camera As CCamera) As Control
        ' Returns Nothing when no control owns the handle, as after Stop, when WindowHandle is
        ' zero.
        Return Control.FromHandle(camera.WindowHandle)
    End Function

    Private Shared Function LutValue(lut As LUTInfo, index As UInteger, Optional color As UInteger = 0) As UInteger
        Dim v As UInteger
        ' The value is returned by reference; colour 0, the default, is the first channel.
        J_Image_GetLUTValue(lut, color, index, v)
        Return v
    End Function

    <Fact>
    Public Sub StartShowsLiveVideoWithItsWindowsAndTheStatusBarShowsRateAndTimestamp()
        ' The windows are asked for before Open, so they show when live video starts.
        form.mySettings.ShowZoomNavigation = True
        form.mySettings.ShowInfoWindow = True
        form.mySettings.EnableMouseCursorDisplay = True
        Dim camera = Open(0)
        camera.StretchLiveVideo = True
        StartLive(camera)
        Assert.True(VideoOf(camera).Visible)
        Assert.True(Ctl(Of NavigationForm)("myNavigationForm").Visible)
        Assert.True(Ctl(Of InfoForm)("myInfoForm").Visible)
        Assert.True(PumpUntil(Function() camera.FramesPerSecond > 0))
        ' The status bar is refreshed by this tick, which is called directly instead of waited
        ' for.
        Click("timer1_Tick")
        ' For example "12.3 fps..., Timestamp = 4711 ticks"; the rate has one decimal.
        Assert.Matches("^\d+\.\d fps.*, Timestamp = \d+ ticks$", Ctl(Of ToolStripStatusLabel)("FpsToolStripStatusLabel").Text)
        ' Start stays disabled while acquisition runs.
        Assert.False(Ctl(Of ToolStripButton)("StartAcquisitionToolStripButton").Enabled)
    End Sub

    <Fact>
    Public Sub StartAndStopWithCtrlActOnEveryCamera()
        ' All four simulated cameras are opened, which the following asserts over CameraList rely
        ' on.
        Open(0) : Open(1) : Open(2) : Open(3)
        Assert.All(form.factory.CameraList.Cast(Of CCamera)(), Sub(c) Assert.True(c.IsOpen))
        ' With Control held, Start acts on every camera rather than only on the selected one.
        Holding(Keys.Control, Sub() Click("StartAcquisitionToolStripButton_Click"))
        Assert.All(form.factory.CameraList.Cast(Of CCamera)(), Sub(c) Assert.True(c.IsAcquisitionRunning))
        Holding(Keys.Control, Sub() Click("StopAcquisitionToolStripButton_Click"))
        Assert.All(form.factory.CameraList.Cast(Of CCamera)(), Sub(c) Assert.False(c.IsAcquisitionRunning))
    End Sub

    <Fact>
    Public Sub StopEndsTheVideoAndPauseSnapTakesOneFrame()
        form.mySettings.ShowZoomNavigation = True
        Dim camera = Open(0)
        camera.StretchLiveVideo = True
        StartLive(camera)
        Click("StopAcquisitionToolStripButton_Click")
        Assert.False(camera.IsAcquisitionRunning)
        ' Stop releases the video window, and the camera's handle goes back to zero.
        Assert.Equal(IntPtr.Zero, camera.WindowHandle)
        Assert.False(Ctl(Of NavigationForm)("myNavigationForm").Visible)
        Assert.True(Ctl(Of ToolStripButton)("StartAcquisitionToolStripButton").Enabled)

        ' Taken after Stop, so only a new frame from the snap can change it.
        Dim before = camera.TimeStamp
        Click("PauseSnapStripButton_Click")
        ' A pause snap acquires one frame, and the acquisition then ends by itself.
        Assert.Equal(1UI, camera.AcquisitionCount)
        Assert.True(PumpUntil(Function() Not camera.IsAcquisitionRunning AndAlso camera.TimeStamp <> before))
    End Sub

    <Fact>
    Public Sub SaveLastImageWritesTheSettingsFormatWhereTheDialogSays()
        Dim camera = StartLive(Open(0))
        Dim w = CInt(camera.GetNode("Width").Value), h = CInt(camera.GetNode("Height").Value)
        Dim dialog = Ctl(Of SaveFileDialog)("saveFileDialog1")
        Dim formats = {ESaveFileFormat.FILE_FORMAT_TIFF, ESaveFileFormat.FILE_FORMAT_JPG, ESaveFileFormat.FILE_FORMAT_BMP, ESaveFileFormat.FILE_FORMAT_RAW, ESaveFileFormat.FILE_FORMAT_ELVIMEX_RAW}
        Dim names = {"FileName.tif", "FileName.jpg", "FileName.bmp", "FileName.raw", "FileName.elvimex"}
        For i = 0 To formats.Length - 1
            form.mySettings.SaveFileFormat = formats(i)
            dialog.InitialDirectory = folder
            ' The file goes to the temp folder as FileName plus the format's extension;
            ' AnswerDialogs presses Save in the dialog.
            AnswerDialogs(Sub() Click("SnapToolStripButton_Click"), "Save")
            Dim saved = Path.Combine(folder, names(i))
            Dim length = New FileInfo(saved).Length
            If formats(i) = ESaveFileFormat.FILE_FORMAT_RAW Then
                ' Raw holds only the pixels: w * h bytes, one per pixel for the first pixel format
                ' that Open set.
                Assert.Equal(w * h, length)
            ElseIf formats(i) = ESaveFileFormat.FILE_FORMAT_ELVIMEX_RAW Then
                ' The Elvimex raw format is only checked to be longer than the bare pixel bytes.
                Assert.True(length > w * h)
            Else
                ' Using disposes the image, which frees the file before Delete.
                Using image = Drawing.Image.FromFile(saved)
                    Assert.Equal(New Drawing.Size(w, h), image.Size)
                End Using
            End If
            File.Delete(saved)
        Next
    End Sub

    <Fact>
    Public Sub NavigationButtonsZoomAndPan()
        form.mySettings.ShowZoomNavigation = True
        form.mySettings.ShowInfoWindow = True
        form.mySettings.EnableMouseCursorDisplay = True
        Dim camera = Open(0)
        camera.StretchLiveVideo = True
        camera.EnableMouseCursorDisplay = True
        Dim view = VideoOf(StartLive(camera))
        Dim nav = Ctl(Of NavigationForm)("myNavigationForm")
        Dim info = CType(Member(Ctl(Of InfoForm)("myInfoForm"), "richTextBox1"), RichTextBox)
        ' Clicks the button, then reads the image position and zoom under one point of the view
        ' from the cursor information window.
        Dim after = Function(button As String) As Text.RegularExpressions.Match
                        CType(Member(nav, button), Button).PerformClick()
                        PumpUntil(Function() False, 0.2)
                        info.Clear()
                        Invoke(view, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 40, 40, 0))
                        Assert.True(PumpUntil(Function() info.Text.Contains("Zoom=")))
                        Return Text.RegularExpressions.Regex.Match(info.Text, "X=(\d+) Y=\d+ .*Zoom=(\d+)%")
                    End Function
        Dim start = after("CenterButton")
        ' Center leaves the zoom at 100 %.
        Assert.Equal("100", start.Groups(2).Value)
        Dim zoomed = after("ZoomInButton")
        ' One Zoom In step goes from 100 % to 105 %.
        Assert.Equal("105", zoomed.Groups(2).Value)
        Dim x = CInt(zoomed.Groups(1).Value)
        ' With the point under the mouse fixed, Right moves the image X there above the zoomed
        ' value, and Left brings it back to at most that value.
        Assert.True(CInt(after("RightButton").Groups(1).Value) > x)
        Assert.True(CInt(after("LeftButton").Groups(1).Value) <= x)
        Assert.Equal("100", after("ZoomOutButton").Groups(2).Value)
        Dim reset = after("ResetZoomButton")
        ' Reset gives back both the X and the zoom seen after Center.
        Assert.Equal(start.Groups(1).Value & "/" & start.Groups(2).Value, reset.Groups(1).Value & "/" & reset.Groups(2).Value)
    End Sub

    <Fact>
    Public Sub CursorInformationWindowShowsWhatIsUnderTheCursor()
        form.mySettings.ShowInfoWindow = True
        form.mySettings.EnableMouseCursorDisplay = True
        Dim camera = Open(0)
        camera.EnableMouseCursorDisplay = True
        Dim view = VideoOf(StartLive(camera))
        ' The info text begins with the camera's display name and then "X=".
        Invoke(view, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 3, 4, 0))
        Dim info = CType(Member(Ctl(Of InfoForm)("myInfoForm"), "richTextBox1"), RichTextBox)
        Assert.True(PumpUntil(Function() info.Text.StartsWith(camera.DisplayName & ": X=")), info.Text)
    End Sub

    <Fact>
    Public Sub WhiteBalanceGainsFollowTheBoxesAndTrackBars()
        Dim camera = StartLive(Open(2))
        Dim tabs = Ctl(Of TabControl)("tabControl1")
        Assert.Contains(Ctl(Of TabPage)("WhiteBalanceTabPage"), tabs.TabPages.Cast(Of TabPage)())
        Dim r, g, b As UInteger
        Ctl(Of NumericUpDown)("RedGainNumericUpDown").Value = 1.5D
        camera.GetGain(r, g, b)
        ' The box value 1.5 is 6144 raw and the track bar follows; 2048 raw reads 0.5 below, so
        ' 4096 is a gain of 1.
        Assert.Equal(6144UI, r)
        Assert.Equal(6144, Ctl(Of TrackBar)("RedGainTrackBar").Value)
        Ctl(Of TrackBar)("BlueGainTrackBar").Value = 2048
        ' Setting TrackBar.Value raises no Scroll event, so the handler is called by hand.
        Invoke(form, "BlueGainTrackBar_Scroll", Ctl(Of TrackBar)("BlueGainTrackBar"), EventArgs.Empty)
        camera.GetGain(r, g, b)
        Assert.Equal(2048UI, b)
        Assert.Equal(0.5D, Ctl(Of NumericUpDown)("BlueGainNumericUpDown").Value)
    End Sub

    <Fact>
    Public Sub AutoWhiteBalanceAreaIsTheWholeImageOrOneCellOfA3x3Grid()
        ' Sizes two above a multiple of 3 set apart 2 * w \ 3 from (w \ 3) * 2.
        Dim camera = Open(2)
        ' 608 = 3 * 202 + 2 and 464 = 3 * 154 + 2: for the third column 2 * 608 \ 3 = 405, while
        ' (608 \ 3) * 2 = 404.
        Dim w = 608, h = 464
        camera.GetNode("Width").Value = CLng(w)
        camera.GetNode("Height").Value = CLng(h)
        StartLive(camera).StopImageAcquisition()
        ' Ten areas: the whole image, then the 3x3 cells row by row, cell i at column i Mod 3 and
        ' row i \ 3, each w \ 3 by h \ 3.
        Dim areas = {New Drawing.Rectangle(0, 0, w, h)}.Concat(Enumerable.Range(0, 9).Select(Function(i) New Drawing.Rectangle(w * (i Mod 3) \ 3, h * (i \ 3) \ 3, w \ 3, h \ 3))).ToList()
        Dim seen As New HashSet(Of String)
        For i = 0 To 9
            Dim r, g, b, er, eg, eb As UInteger
            ' The expected gains come from the camera's own white balance over the area; all gains
            ' then go back to 4096, so the button starts from the same state.
            camera.ExecuteWhiteBalance(areas(i).X, areas(i).Y, areas(i).Width, areas(i).Height)
            camera.GetGain(er, eg, eb)
            camera.SetGain(4096, 4096, 4096)
            Ctl(Of ComboBox)("AWBAreaComboBox").SelectedIndex = i
            Click("AutoWhiteBalanceButton_Click")
            camera.GetGain(r, g, b)
            ' Only red and blue are compared; green is not checked.
            Assert.Equal({er, eb}, {r, b})
            seen.Add(r & "/" & b)
        Next
        ' Ten different red/blue pairs show that each area gave its own result, so a wrong cell
        ' would not pass unnoticed.
        Assert.Equal(10, seen.Count)
    End Sub

    <Fact>
    Public Sub RotateAndFlipChangeTheFrames()
        Dim camera = Open(0)
        Dim w = CUInt(camera.GetNode("Width").Value), h = CUInt(camera.GetNode("Height").Value)
        ' Rotation entry 2 gives ERotateType 1 on the camera.
        Ctl(Of ComboBox)("ImageRotationComboBox").SelectedIndex = 2
        Ctl(Of CheckBox)("FlipHorizontallyCheckBox").Checked = True
        Ctl(Of CheckBox)("FlipVerticallyCheckBox").Checked = True
        Assert.True(camera.RotateImage)
        Assert.Equal(CType(1, ERotateType), camera.ImageRotateType)
        Assert.True(camera.FlipImageHorizontally AndAlso camera.FlipImageVertically)
        StartLive(camera)
        Dim frame = camera.LastFrameCopy
        ' Rotated frames swap sides: SizeX is the height and SizeY the width.
        Assert.Equal({h, w}, {frame.SizeX, frame.SizeY})
        Ctl(Of ComboBox)("ImageRotationComboBox").SelectedIndex = 0
        Ctl(Of CheckBox)("FlipVerticallyCheckBox").Checked = False
        Assert.False(camera.RotateImage OrElse camera.FlipImageVertically)
    End Sub

    <Fact>
    Public Sub LUTButtonsBuildTheTableDrawItAndTheCameraGetsItBackWhenSelectedAgain()
        Dim camera = Open(0)
        Dim graph = Ctl(Of ZedGraph.ZedGraphControl)("zedGraphControl1")
        Dim group = Ctl(Of GroupBox)("LUTgroupBox")
        Ctl(Of TabControl)("tabControl1").SelectedTab = CType(group.Parent, TabPage)
        Assert.True(group.Visible AndAlso group.Enabled)
        ' Checking the box turns the camera's LUT on.
        Ctl(Of CheckBox)("EnableLUTcheckBox").Checked = True
        Assert.True(camera.EnableLUT)
        Click("InvertLUTButton_Click")
        ' top is the last table index; inverting maps 0 to top and top to 0, and the graph's first
        ' point follows.
        Dim top = camera.LUT.LUTEntries - 1UI
        Assert.Equal(top, LutValue(camera.LUT, 0))
        Assert.Equal(0UI, LutValue(camera.LUT, top))
        Assert.Equal(CDbl(top), graph.GraphPane.CurveList(0).Points(0).Y)
        Ctl(Of NumericUpDown)("GammaNumericUpDown").Value = 2D
        ' Gamma 2 rebuilds the table, so the middle entry no longer holds its index.
        Assert.NotEqual(top \ 2UI, LutValue(camera.LUT, top \ 2UI))
        Click("ClearLUTButton_Click")
        ' Clear also puts the gamma box back to 1.
        Assert.Equal(1D, Ctl(Of NumericUpDown)("GammaNumericUpDown").Value)
        Click("InvertLUTButton_Click")

        ' Another camera, then this one again: its enable and its inverted table come back.
        Open(1)
        ' While camera 1 is selected, camera 0's enable and its entry 0 are spoiled; selecting
        ' camera 0 again must bring both back from its own settings.
        Ctl(Of CheckBox)("EnableLUTcheckBox").Checked = False
        camera.EnableLUT = False
        J_Image_SetLUTValue(camera.LUT, 0, 0, 0)
        Open(0)
        Assert.True(camera.EnableLUT)
        Assert.True(Ctl(Of CheckBox)("EnableLUTcheckBox").Checked)
        Assert.Equal(top, LutValue(camera.LUT, 0))
        Ctl(Of CheckBox)("EnableLUTcheckBox").Checked = False
        Assert.False(camera.EnableLUT)

        ' After a change to a wider pixel format, the inverted curve spans the new table.
        camera.GetNode("PixelFormat").Value = "Mono12"
        Click("InvertLUTButton_Click")
        Assert.Equal({4095UI, 0UI}, {LutValue(camera.LUT, 0), LutValue(camera.LUT, 4095)})
    End Sub

    <Fact>
    Public Sub LinearAndKneePointsAreFractionsOfTheTopIndexAndShiftResetsThem()
        Dim camera = Open(0)
        Dim s = Ctl(Of LUTSettings)("myLUTSettings")
        ' Knee points given as fractions of the top index: (0.5, 0.25) and (0.75, 1).
        s.X1R = 0.5F : s.Y1R = 0.25F : s.X2R = 0.75F : s.Y2R = 1
        Click("LinearLUTButton_Click")
        Dim top = camera.LUT.LUTEntries - 1UI
        Dim p = Ctl(Of Drawing.Point())("myLUTPointsR")
        ' X1 uses round-half-to-even: a top of 255 gives 127.5, which becomes 128.
        Assert.Equal({New Drawing.Point(CInt(Math.Round(top * 0.5, MidpointRounding.ToEven)), CInt(top * 0.25)), New Drawing.Point(CInt(top * 0.75), CInt(top))}, p)
        ' Entry 0 holds the first point's Y, and the entry at the second point's X holds top.
        Assert.Equal(CUInt(p(0).Y), LutValue(camera.LUT, 0))
        Assert.Equal(top, LutValue(camera.LUT, CUInt(p(1).X)))
        ' The linear button records LUTMode 4 in the settings.
        Assert.Equal(4, Ctl(Of LUTSettings)("myLUTSettings").LUTMode)

        ' Shift+Left drags the second point to (204, 102), as the graph reports it.
        Dim curve = Ctl(Of ZedGraph.ZedGraphControl)("zedGraphControl1").GraphPane.CurveList(0)
        ' The graph's point 2, the dragged one, gets unrounded coordinates, which the handler
        ' rounds to (204, 102).
        curve.Points(2).X = 204.4 : curve.Points(2).Y = 101.6
        Invoke(form, "zedGraphControl1_PointEditEvent", Nothing, Nothing, curve, 2)
        Assert.Equal(New Drawing.Point(204, 102), p(1))
        ' With the second point at Y 102, the top entry holds 102 and the graph's last point
        ' follows.
        Assert.Equal(102UI, LutValue(camera.LUT, top))
        Assert.Equal(102.0, Ctl(Of ZedGraph.ZedGraphControl)("zedGraphControl1").GraphPane.CurveList(0).Points(3).Y)
        ' The settings keep the new X as a fraction: 204 / top.
        Assert.Equal(204.0F / top, Ctl(Of LUTSettings)("myLUTSettings").X2R)

        Click("KneeLUTButton_Click")
        ' Knee mode puts 0 at entry 0 and the first point's Y at its X.
        Assert.Equal(CUInt(p(0).Y), LutValue(camera.LUT, CUInt(p(0).X)))
        Assert.Equal(0UI, LutValue(camera.LUT, 0))
        ' Shift with Knee resets the points to the diagonal from (0, 0) to (top, top), where each
        ' entry holds its index, and sets LUTMode 5.
        Holding(Keys.Shift, Sub() Click("KneeLUTButton_Click"))
        Assert.Equal({New Drawing.Point(0, 0), New Drawing.Point(CInt(top), CInt(top))}, Ctl(Of Drawing.Point())("myLUTPointsR"))
        Assert.Equal(top \ 2UI, LutValue(camera.LUT, top \ 2UI))
        Assert.Equal(5, Ctl(Of LUTSettings)("myLUTSettings").LUTMode)
    End Sub

    <Fact>
    Public Sub AltDrawsOnTheGraphAndTheTableIsSavedAndLoaded()
        Dim camera = Open(0)
        Dim graph = Ctl(Of ZedGraph.ZedGraphControl)("zedGraphControl1")
        Click("ClearLUTButton_Click")
        Click("ManualLUTButton_Click")
        graph.AxisChange()
        ' Converts the axis point (100, 30) to pixel coordinates for the click.
        Dim at = graph.GraphPane.GeneralTransform(100, 30, ZedGraph.CoordType.AxisXYScale)
        Holding(Keys.Alt, Sub() Invoke(form, "zedGraphControl1_MouseClick", graph, New MouseEventArgs(MouseButtons.Left, 1, CInt(at.X), CInt(at.Y), 0)))
        ' An Alt-click draws entry 100 near 30; the range of 25 to 35 allows for pixel rounding.
        Assert.InRange(CInt(LutValue(camera.LUT, 100)), 25, 35)
        Assert.Equal(CDbl(LutValue(camera.LUT, 100)), graph.GraphPane.CurveList(0).Points(100).Y)

        Dim file = Path.Combine(folder, "table.lut")
        ' WithFile answers the dialog with this path.
        WithFile(Ctl(Of SaveFileDialog)("saveLUTFileDialog"), file, Sub() Click("SaveLUTButton_Click"))
        Assert.True(IO.File.Exists(file))
        Click("ClearLUTButton_Click")
        WithFile(Ctl(Of OpenFileDialog)("openLUTFileDialog"), file, Sub() Click("LoadLUTButton_Click"))
        Assert.InRange(CInt(LutValue(camera.LUT, 100)), 25, 35)
        ' Loading sets LUTMode 6 and keeps the file's path in the settings.
        Assert.Equal(6, Ctl(Of LUTSettings)("myLUTSettings").LUTMode)
        Assert.Equal(file, Ctl(Of LUTSettings)("myLUTSettings").LUTFile)
    End Sub

    <Fact>
    Public Sub HistogramOfTheLastFrameGreyOrPerColourAndLiveUpdate()
        Dim camera = StartLive(Open(0))
        Dim graph = Ctl(Of ZedGraph.ZedGraphControl)("zedGraphControl1")
        ' The histogram is taken from the last frame of the running camera.
        Click("histogramButton_Click")
        Assert.True(Ctl(Of Button)("maxContrastButton").Enabled)
        ' Camera 0 gives a single "MHistogram" curve, and Max contrast becomes available.
        Assert.Contains("MHistogram", graph.GraphPane.CurveList.Select(Function(c) CStr(c.Tag)))
        Click("StopAcquisitionToolStripButton_Click")

        ' Camera 2 gives one curve per colour next to the LUT curve.
        StartLive(Open(2))
        Ctl(Of CheckBox)("updateHistogramCheckBox").Checked = True
        ' Live update runs on histogramTimer; the assert waits for the blue curve to appear.
        Assert.True(Ctl(Of Timer)("histogramTimer").Enabled)
        Assert.True(PumpUntil(Function() graph.GraphPane.CurveList.Any(Function(c) CStr(c.Tag) = "BHistogram")))
        ' The LUT curve comes first, then red, green and blue.
        Assert.Equal({"LUT", "RHistogram", "GHistogram", "BHistogram"}, graph.GraphPane.CurveList.Select(Function(c) CStr(c.Tag)))
        Ctl(Of CheckBox)("updateHistogramCheckBox").Checked = False
        Assert.False(Ctl(Of Timer)("histogramTimer").Enabled)
        ' Unchecking stops the timer and leaves only the LUT curve.
        Assert.Equal(1, graph.GraphPane.CurveList.Count)
    End Sub

    <Fact>
    Public Sub MaximumContrastStretchesBetweenTheBinsAboveOnePercentOfThePeak()
        Dim camera = Open(0)
        Dim counts(255) As Integer
        ' The peak is 1000, so 1 % is 10: bins 50 and 201 hold exactly 10 and drop out, while 51
        ' and 200 hold 11 and become the stretch ends.
        counts(128) = 1000 : counts(50) = 10 : counts(51) = 11 : counts(200) = 11 : counts(201) = 10
        Dim hist As New HistogramInfo With {.HistEntries = 256, .Colors = 1, .HistR = Marshal.AllocHGlobal(256 * 4)}
        Marshal.Copy(counts, 0, hist.HistR, 256)
        Try
            ' The histogram and its peak are placed in private fields by reflection, as a
            ' histogram of the last frame would leave them.
            GetType(TelriVexForm).GetField("myHistogramInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(form, hist)
            GetType(TelriVexForm).GetField("myHistogramMaxValueR", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(form, 1000)
            Click("maxContrastButton_Click")
            Dim top = camera.LUT.LUTEntries - 1UI
            Assert.Equal({New Drawing.Point(51, 0), New Drawing.Point(200, CInt(top))}, Ctl(Of Drawing.Point())("myLUTPointsR"))
            Assert.Equal(0UI, LutValue(camera.LUT, 51))
            Assert.Equal(top, LutValue(camera.LUT, 200))
        Finally
            ' Freed and reset in Finally, so the form keeps no pointer to freed memory.
            Marshal.FreeHGlobal(hist.HistR)
            GetType(TelriVexForm).GetField("myHistogramInfo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(form, New HistogramInfo())
        End Try
    End Sub

    <Fact>
    Public Sub LUTEditorReadsEditsAndWritesTheCameraTableAndSavesAScript()
        Dim camera = Open(0)
        Dim index = camera.GetNode("LUTIndex"), value = camera.GetNode("LUTValue")
        SelectRow(Ctl(Of PropertyGrid)("FeaturePropertyGrid"), "LUTIndex")
        Dim script = Path.Combine(folder, "lut.script")
        WhileShown(Of LUTEditorForm)(
            Sub(editor)
                Dim values = CType(Member(editor, "myNewValues"), Integer())
                ' The editor holds 256 entries.
                Assert.Equal(256, values.Length)
                Press(editor, "linearButton_Click")
                ' Linear fills the table up to 4095 at entry 255.
                Assert.Equal(4095, values(255))
                Invoke(editor, "listView1_AfterLabelEdit", Nothing, New LabelEditEventArgs(10, "7"))
                Assert.Equal(7, values(10))
                WithFile(CType(Member(editor, "scriptSaveFileDialog"), SaveFileDialog), script, Sub() Press(editor, "saveScriptButton_Click"))
                ' Save and close writes the edited table to the camera.
                Press(editor, "saveAndCloseButton_Click")
            End Sub, Sub() Click("WizardToolStripButton_Click"))
        ' Each entry is read back by setting LUTIndex and then reading LUTValue.
        index.Value = 10L
        Assert.Equal(7L, Convert.ToInt64(value.Value))
        index.Value = 255L
        Assert.Equal(4095L, Convert.ToInt64(value.Value))
        Assert.True(File.Exists(script))
    End Sub

    <Fact>
    Public Sub LUTValueAllEditorSavesTheNodeAndLoadsOnlyAFileOfItsLength()
        Dim camera = Open(0)
        form.mySettings.Visibility = EConfVisibility.conf_vis_Guru
        ' Reopened with Guru visibility, so the grid has the LUTValueAll row.
        Invoke(form, "OpenNewSelectedCamera", camera, True)
        SelectRow(Ctl(Of PropertyGrid)("FeaturePropertyGrid"), "LUTValueAll")
        Dim row = Ctl(Of PropertyGrid)("FeaturePropertyGrid").SelectedGridItem
        Dim context = CType(row, ITypeDescriptorContext)
        ' The row's editor is called directly; the provider is Nothing, which LUTValueAllEditor
        ' does not use.
        Dim editor = CType(row.PropertyDescriptor.GetEditor(GetType(UITypeEditor)), UITypeEditor)
        Dim node = camera.GetNode("LUTValueAll")
        Dim file = Path.Combine(folder, "all.bin")
        ' edit opens the form through the editor, presses the button, answers its file dialog with
        ' the file, and answers other dialogs with reply.
        Dim edit = Sub(button As String, dialog As String, reply As String)
                       WhileShown(Of LUTValueAllEditorForm)(
                           Sub(f) WithFile(CType(Member(f, dialog), FileDialog), file, Sub() AnswerDialogs(Sub() Press(f, button), reply)),
                           Sub() editor.EditValue(context, Nothing, row.Value))
                   End Sub
        edit("SaveLUTButton_Click", "saveFileDialog1", "OK")
        Dim saved = IO.File.ReadAllBytes(file)
        ' The saved file is as long as the node.
        Assert.Equal(CLng(node.Length), saved.LongLength)

        Dim current = CType(node.Value, Byte()).ToArray()
        saved(4) = CByte(saved(4) Xor 1)
        ' A file four bytes short is refused, and the node keeps its bytes.
        IO.File.WriteAllBytes(file, saved.Take(saved.Length - 4).ToArray())
        edit("LoadLUTButton_Click", "openFileDialog1", "OK")
        Assert.Equal(current, CType(node.Value, Byte()))
        IO.File.WriteAllBytes(file, saved)
        edit("LoadLUTButton_Click", "openFileDialog1", "OK")
        ' The full-length file, with one bit changed, is loaded.
        Assert.Equal(saved, CType(node.Value, Byte()))
    End Sub

    <Fact>
    Public Sub WhiteBalanceTabComesAndGoesWithTheShownTabsPageDrawn()
        Dim tabs = Ctl(Of TabControl)("tabControl1")
        Dim lutTab = Ctl(Of TabPage)("processingTabPage")
        Dim camera = StartLive(Open(2))
        Click("StopAcquisitionToolStripButton_Click")
        ' The LUT page is selected while stopped; starting adds the white balance page without
        ' taking the selection.
        tabs.SelectedTab = lutTab
        StartLive(camera)
        Assert.Contains(Ctl(Of TabPage)("WhiteBalanceTabPage"), tabs.TabPages.Cast(Of TabPage)())
        Assert.Same(lutTab, tabs.SelectedTab)
        Assert.True(lutTab.Visible)

        ' Stopped while shown, the page goes and the next tab's page is drawn.
        tabs.SelectedTab = Ctl(Of TabPage)("WhiteBalanceTabPage")
        Click("StopAcquisitionToolStripButton_Click")
        Assert.Same(lutTab, tabs.SelectedTab)
        Assert.True(lutTab.Visible)
    End Sub

    ' Clicks Max contrast with a histogram of the given colours whose bins 60 to 180 hold 100 each.
    Private Sub MaxContrast(colors As UInteger)
        Dim counts(255) As Integer
        ' Bins 60 to 180 each hold 100, which is also the peak, so the stretch runs from 60 to
        ' 180.
        For i = 60 To 180
            counts(i) = 100
        Next
        Dim bins = Marshal.AllocHGlobal(256 * 4)
        Marshal.Copy(counts, 0, bins, 256)
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Try
            ' One buffer serves all three colours; colors chooses how many of them are read.
            GetType(TelriVexForm).GetField("myHistogramInfo", flags).SetValue(form, New HistogramInfo With {.HistEntries = 256, .Colors = colors, .HistR = bins, .HistG = bins, .HistB = bins})
            For Each c In {"R", "G", "B"}
                GetType(TelriVexForm).GetField("myHistogramMaxValue" & c, flags).SetValue(form, 100)
            Next
            Click("maxContrastButton_Click")
        Finally
            Marshal.FreeHGlobal(bins)
            GetType(TelriVexForm).GetField("myHistogramInfo", flags).SetValue(form, New HistogramInfo())
        End Try
    End Sub

    <Fact>
    Public Sub EachCameraKeepsItsOwnLUTPointsAcrossMaxContrast()
        ' Max contrast on camera 0's mono histogram, then on colour index 2 of camera 2.
        Open(0)
        MaxContrast(1)
        Dim camera = Open(2)
        Ctl(Of ComboBox)("colorIndexComboBox").SelectedIndex = 2
        MaxContrast(3)
        Open(0)
        Open(2)
        Dim top = camera.LUT.LUTEntries - 1UI
        ' Camera 2's channel 0 is still the identity at 0, 100 and top, so camera 0's stretch did
        ' not reach it; channel 2 has 0 at 60 from its own stretch.
        Assert.Equal({0UI, 100UI, top}, {LutValue(camera.LUT, 0), LutValue(camera.LUT, 100), LutValue(camera.LUT, top)})
        Assert.Equal(0UI, LutValue(camera.LUT, 60, 2))
    End Sub

    <Fact>
    Public Sub MaxContrastOnOneColourKeepsTheOtherColoursCurves()
        Dim camera = Open(2)
        Click("InvertLUTButton_Click")
        Ctl(Of ComboBox)("colorIndexComboBox").SelectedIndex = 2
        MaxContrast(3)
        Dim top = camera.LUT.LUTEntries - 1UI
        ' Channels 0 and 1 keep the inverted curve, with top at entry 0; channel 2 now runs from 0
        ' at 60 to top at 180.
        Assert.Equal({top, top}, {LutValue(camera.LUT, 0, 0), LutValue(camera.LUT, 0, 1)})
        Assert.Equal({0UI, top}, {LutValue(camera.LUT, 60, 2), LutValue(camera.LUT, 180, 2)})
    End Sub

End Class
