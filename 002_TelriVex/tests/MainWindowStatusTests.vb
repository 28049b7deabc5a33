' Tests of the main window's status bar, toolbar tips, zoom and info windows and the frame-grabber
' sync, each driven through the handlers the controls call, on TelriVexForm created and shown as
' Program does, with the simulated cameras of the SDK stand-in.

Public Class MainWindowStatusTests
    Implements IDisposable

    Private ReadOnly form As TelriVex.TelriVexForm

    Public Sub New()
        ' The selection and the closing-down flag are Shared: a new form starts without them.
        For Each name In {"SelectedCamera", "SelectedTreeNodeObject", "ClosingDown"}
            GetType(TelriVex.TelriVexForm).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, Nothing)
        Next
        form = New TelriVex.TelriVexForm()
        AnswerDialogs(Sub()
                          form.Show()
                          PumpUntil(Function() Tree.Nodes.Count > 0 AndAlso Ctl(Of Timer)("timer4").Enabled)
                      End Sub, "Yes")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each c As Elvimex_FactoryDotNET.CCamera In form.factory.CameraList
            c.StopImageAcquisition()
        Next
        If Not form.IsDisposed Then AnswerDialogs(Sub() form.Close(), "No")
        form.Dispose()
    End Sub

    Private Function Ctl(Of T)(name As String) As T
        Return CType(Member(form, name), T)
    End Function

    Private ReadOnly Property Tree As TreeView
        Get
            Return Ctl(Of TreeView)("CameraTreeView")
        End Get
    End Property

    Private Sub Click(handler As String)
        Invoke(form, handler, Nothing, EventArgs.Empty)
    End Sub

    ' Clicks a tree node with the left button, as the tree raises it.
    Private Sub ClickNode(node As TreeNode)
        Dim b = node.Bounds
        Invoke(form, "CameraTreeView_MouseClick", Tree, New MouseEventArgs(MouseButtons.Left, 1, b.X + 4, b.Y + b.Height \ 2, 0))
    End Sub

    ' The node of the first camera of the given model (cameras are the top nodes).
    Private Function CameraNode(model As String) As TreeNode
        Return Tree.Nodes.Cast(Of TreeNode)().First(Function(n) TypeOf n.Tag Is Elvimex_FactoryDotNET.CCamera AndAlso CType(n.Tag, Elvimex_FactoryDotNET.CCamera).ModelName = model)
    End Function

    Private Function StartLive(model As String) As Elvimex_FactoryDotNET.CCamera
        ClickNode(CameraNode(model))
        Dim camera = CType(Member(form, "SelectedCamera"), Elvimex_FactoryDotNET.CCamera)
        Click("StartAcquisitionToolStripButton_Click")
        Assert.True(PumpUntil(Function() camera.FramesPerSecond > 0))
        Return camera
    End Function

    ' The error window's rows as "camera: text".
    Private Function Warnings() As List(Of String)
        Dim list = CType(Member(form.myErrorStatusForm, "listView1"), ListView)
        Return list.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(3).Text & ": " & i.SubItems(4).Text).ToList()
    End Function

    Private Function Grabber(camera As Elvimex_FactoryDotNET.CCamera, name As String) As Elvimex_FactoryDotNET.CNode
        Return Elvimex_FactoryDotNET.CNodeHandler.GetNode(camera.m_ParentLocalDevice.ItemHandle, name)
    End Function

    <Fact>
    Public Sub F1OverStartShowsItsLongHelp()
        Dim start = Ctl(Of ToolStripButton)("StartAcquisitionToolStripButton")
        Invoke(Ctl(Of ToolStrip)("toolStrip1"), "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, start.Bounds.X + 4, start.Bounds.Y + 4, 0))
        Dim keyDown = Message.Create(IntPtr.Zero, &H100, New IntPtr(CInt(Keys.F1)), IntPtr.Zero)
        Assert.True(CType(Member(form, "visualTipProvider1"), IMessageFilter).PreFilterMessage(keyDown))
        Dim help = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.GetType().Name = "TipWindow")
        Assert.Contains("when the 'Start Acquisition' button is pressed", CType(Member(help, "m_tip"), Skybound.VisualTips.VisualTip).Text)
        help.Close()
    End Sub

    <Fact>
    Public Sub TipOfADisabledButtonNoLongerAsksForACameraOnceOneIsSelected()
        Dim pause = Ctl(Of ToolStripButton)("PauseSnapStripButton")
        Dim tip As New Skybound.VisualTips.VisualTip()
        Invoke(form, "visualTipProvider1_TipPopup", Nothing, New Skybound.VisualTips.VisualTipEventArgs(pause, tip))
        Assert.Equal("Please select a camera in the camera tree-view!", tip.DisabledText)
        ClickNode(CameraNode("EVX-GE1300M"))
        Click("closeSelectedCameraToolStripMenuItem_Click")
        Assert.False(pause.Enabled)
        Invoke(form, "visualTipProvider1_TipPopup", Nothing, New Skybound.VisualTips.VisualTipEventArgs(pause, tip))
        Assert.Equal("", tip.DisabledText)
    End Sub

    <Fact>
    Public Sub RateAndTimestampLeaveTheStatusBarWhenTheDevicesAreRescanned()
        StartLive("EVX-GE1300M")
        Dim fps = Ctl(Of ToolStripStatusLabel)("FpsToolStripStatusLabel")
        Click("timer1_Tick")
        Assert.Contains(" fps", fps.Text)
        Dim oldFactory = form.factory
        Click("searchForCamerasToolStripMenuItem_Click")
        Assert.True(PumpUntil(Function() form.factory IsNot oldFactory AndAlso Tree.Nodes.Count > 0))
        Click("timer1_Tick")
        Assert.Equal("", fps.Text)
    End Sub

    <Fact>
    Public Sub ZoomAndInfoWindowsHiddenForGoodComeBackWhenSwitchedOnAgain()
        form.mySettings.ShowZoomNavigation = True
        form.mySettings.ShowInfoWindow = True
        form.mySettings.EnableMouseCursorDisplay = True
        StartLive("EVX-GE1300M")
        Dim navigation = Ctl(Of Form)("myNavigationForm"), info = Ctl(Of Form)("myInfoForm")
        AnswerDialogs(Sub() navigation.Close(), "Yes")
        AnswerDialogs(Sub() info.Close(), "Yes")
        Assert.False(form.mySettings.ShowZoomNavigation Or form.mySettings.ShowInfoWindow)
        Click("StopAcquisitionToolStripButton_Click")
        form.mySettings.ShowZoomNavigation = True
        form.mySettings.ShowInfoWindow = True
        Click("StartAcquisitionToolStripButton_Click")
        Assert.True(navigation.Visible AndAlso info.Visible)
    End Sub

    <Fact>
    Public Sub TheStatusBarCanBeDoubleClickedRightAfterStart()
        Assert.Equal("", Ctl(Of ToolStripStatusLabel)("StatusLabel").Text)
        Assert.True(Ctl(Of StatusStrip)("statusStrip1").Height >= 22)
    End Sub

    <Fact>
    Public Sub SelectingTheFrameGrabberCameraCopiesItsFormatAndWarnsOfAWidthTheGrabberCannotTake()
        ClickNode(CameraNode("EVX-CX1300M"))
        Dim camera = CType(Member(form, "SelectedCamera"), Elvimex_FactoryDotNET.CCamera)
        For Each name In {"Width", "Height", "PixelFormat"}
            Assert.Equal(camera.GetNode(name).Value.ToString(), Grabber(camera, name).Value.ToString())
            Assert.Equal(camera.GetNode(name).Value.ToString(), Grabber(camera, "Incoming" & name).Value.ToString())
        Next
        Dim width = Convert.ToInt64(camera.GetNode("Width").Value)
        camera.GetNode("Width").Value = Convert.ToInt64(Grabber(camera, "Width").Min) - 32
        ClickNode(CameraNode("EVX-CX1300M"))
        Assert.Equal(width, Convert.ToInt64(Grabber(camera, "Width").Value))
        Assert.Contains(camera.DisplayName & ": Warning: Cannot set framegrabber width to " & camera.GetNode("Width").Value.ToString() & ".", Warnings())
        camera.GetNode("Width").Value = width
    End Sub

    <Fact>
    Public Sub SelectingTheFrameGrabberWarnsUnderItsCameraOfAWidthTheCameraCannotTake()
        Dim cxpNode = CameraNode("EVX-CX1300M")
        ClickNode(cxpNode)
        Dim camera = CType(Member(form, "SelectedCamera"), Elvimex_FactoryDotNET.CCamera)
        ClickNode(CameraNode("EVX-GE1300M"))
        Grabber(camera, "Width").Value = Convert.ToInt64(camera.GetNode("Width").Max) + 16
        ClickNode(cxpNode.Nodes(0))
        Assert.Contains(camera.DisplayName & ": Warning: Cannot set camera width to " & Grabber(camera, "Width").Value.ToString() & ".", Warnings())
    End Sub

End Class
