' Device handling for the main form: it runs camera searches, opens a chosen CCamera, closes
' cameras, and keeps the toolbar, script menu and helper windows in step with the selected device.
' Opening tries the default access first and falls back to monitor access on Access_Denied. It
' then attaches four form handlers to the camera's event delegates. Closing removes those same
' handlers before Close and clears the camera's Tag. The Tag caches the PropertyBag built from the
' camera's feature tree, so the feature grid is rebuilt only when Tag is empty, and the Shared
' SelectedCamera field, read by the close, double-click and open paths, holds the device all of
' them act on.
#Region " Imports "
Imports Elvimex_FactoryDotNET
Imports Ralvavan.Windows.Forms
Imports System.IO
Imports ZedGraph
Imports log4net
Imports System.Management
#End Region

Namespace TelriVex
Partial Public Class TelriVexForm
    Inherits System.Windows.Forms.Form
    Implements ILoggingForm

#Region " Members "
    ''' <summary>
    ''' Written into the camera's IsFactorySettings node as 1 or 0 at the end of every successful
    ''' open or forced refresh.
    ''' </summary>
    Private bFactorySettings As Boolean

    '==============================================================================================================================
    'our private member viariables
    Private Shared SelectedCamera As CCamera

    Public myErrorStatusForm As ErrorStatusForm
    Public myNavigationForm As NavigationForm
    Public myInfoForm As InfoForm
    Public mySettings As Settings

    ''' <summary>
    ''' True while a script is being recorded; closing or switching cameras asks whether to stop it,
    ''' and the Enabled states of the four script menu items follow it.
    ''' </summary>
    Private isScriptRecording As Boolean
    ''' <summary>
    ''' Nothing until the first ExpandCollapseGroup call; after that it holds the last requested
    ''' expand state, so repeating that state does nothing.
    ''' </summary>
    Private bLastExpanded As Nullable(Of Boolean)

    Private CameraTreeView As System.Windows.Forms.TreeView
    Private FeaturePropertyGrid As PropertyGridEx.PropertyGridEx
    Private StartAcquisitionToolStripButton As System.Windows.Forms.ToolStripButton
    Private StopAcquisitionToolStripButton As System.Windows.Forms.ToolStripButton
    Private StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Private SnapToolStripButton As System.Windows.Forms.ToolStripButton
    Private NodePropertyGridEx As PropertyGridEx.PropertyGridEx
    Private PauseSnapStripButton As System.Windows.Forms.ToolStripButton
    Private RefreshToolStripButton As System.Windows.Forms.ToolStripButton
    Private createScriptToolStripSplitButton As System.Windows.Forms.ToolStripSplitButton
    Private recordScriptToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private stopRecordToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private appendScritpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private addScriptDelayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private recordImagesToolStripSplitButton As System.Windows.Forms.ToolStripSplitButton
    Private StartupTimer As System.Windows.Forms.Timer
    Private printToolStripSplitButton As System.Windows.Forms.ToolStripSplitButton
    Private printFeatureTreeToolStripSplitButton As System.Windows.Forms.ToolStripSplitButton

    ''' <summary>
    ''' Passed to CameraTreeView.GetNodeAt when closing from the context menu, so it has to be in
    ''' the tree view's client coordinates.
    ''' </summary>
    Private LastMousePosition As System.Drawing.Point
#End Region

#Region " Device Control Events and Methods "
    ''' <summary>
    ''' Overrides the camera-link probe setting for this one search only, then puts the user's
    ''' stored value back, so the saved preference is left unchanged.
    ''' </summary>
    Public Sub SearchForCameras(ByVal bProbeForCameraLinkDevices As Boolean)

        Dim bAutomaticallyProbeForCameraLink As Boolean = mySettings.AutomaticallyProbeForCameraLink

        mySettings.AutomaticallyProbeForCameraLink = bProbeForCameraLinkDevices
        ' The timer's tick handler runs the search here, while the requested probe flag is set.
        StartupTimer_Tick(Me.StartupTimer, EventArgs.Empty)
        mySettings.AutomaticallyProbeForCameraLink = bAutomaticallyProbeForCameraLink

    End Sub

    ''' <summary>
    ''' Searches with the stored probe setting, showing the wait cursor for the whole
    ''' close-and-search and restoring it afterwards.
    ''' </summary>
    Private Sub searchForCamerasToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim OriginalMousePointer As Windows.Forms.Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor

        ' Clean up our Treeview, PropertyGrid and camera arraylist before searching for new cameras!
        CloseAllDevices()

        SearchForCameras(mySettings.AutomaticallyProbeForCameraLink)

        Cursor.Current = OriginalMousePointer

    End Sub

    ''' <summary>
    ''' Closes the camera on the tree node under the last mouse position, or SelectedCamera when no
    ''' node lies there. Nothing is closed while SelectedCamera is Nothing, even if a camera node
    ''' was clicked. When the camera being closed is the selected one, the feature grid is emptied
    ''' and any script recording is resolved first.
    ''' </summary>
    Private Sub closeSelectedCameraToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)

        Dim NodeSelected As TreeNode = CameraTreeView.GetNodeAt(LastMousePosition)
        Dim NodeCamera As CCamera = Nothing

        If NodeSelected IsNot Nothing Then
            ' A node whose Tag is not a CCamera gives Nothing; then no camera is closed, but the
            ' tree names are still refreshed and the node's children are cleared.
            NodeCamera = TryCast(NodeSelected.Tag, CCamera)
        Else
            If Not (SelectedCamera Is Nothing) Then
                NodeCamera = SelectedCamera
            End If

        End If

        If NodeCamera IsNot Nothing Then
            If Not (SelectedCamera Is Nothing) Then
                If NodeCamera Is SelectedCamera Then
                    FeaturePropertyGrid.SelectedObject = Nothing
                    FeaturePropertyGrid.Refresh()

                    UpdateSearchList()
                    If isScriptRecording Then
                        ' Yes hands over to the stop-record handler; No drops the flag and returns
                        ' the four script menu items to their not-recording state.
                        If (MessageBox.Show(Me, "A Script file is currently being recorded!" & vbLf & "Do you want to save the Script file before closing the camera?", "Script recording warning!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes) Then
                            stopRecordToolStripMenuItem_Click(Nothing, Nothing)
                        Else
                            isScriptRecording = False

                            recordScriptToolStripMenuItem.Enabled = Not isScriptRecording
                            stopRecordToolStripMenuItem.Enabled = isScriptRecording
                            appendScritpToolStripMenuItem.Enabled = isScriptRecording
                            addScriptDelayToolStripMenuItem.Enabled = isScriptRecording
                        End If
                    End If
                    createScriptToolStripSplitButton.Enabled = False
                    printToolStripSplitButton.Enabled = False
                    printFeatureTreeToolStripSplitButton.Enabled = False
                End If
                '*****************************************************************************************************************************************************
                If Not NodeCamera Is Nothing Then
                    StatusLabel.Text = "Closing camera"
                    If myErrorStatusForm IsNot Nothing Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Info, 0, NodeCamera.DisplayName, DateTime.UtcNow, StatusLabel.Text)
                    End If
                    ' The four handlers are removed before Close because each open adds them again
                    ' with AddHandler; if they were left in place, a reopened camera would call
                    ' every handler twice.
                    RemoveHandler NodeCamera.NewConnectionStatusDelegate, AddressOf Me.myLocalNewConnectionStatusFunction
                    RemoveHandler NodeCamera.GEVEventDelegate, AddressOf Me.myLocalNewGEVEventFunction
                    RemoveHandler NodeCamera.NodeEventDelegate, AddressOf Me.myLocalNodeEventFunction


                    RemoveHandler NodeCamera.ViewWindowEventDelegate, AddressOf Me.myLocalViewWindowCallbackFunction

                    NodeCamera.Close()
                    ' Clearing Tag drops the cached PropertyBag, so the next open builds the
                    ' feature grid again from the device.
                    NodeCamera.Tag = Nothing

                    StatusLabel.Text = "Done"
                    If myErrorStatusForm IsNot Nothing Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Info, 0, NodeCamera.DisplayName, DateTime.UtcNow, StatusLabel.Text)
                    End If
                End If

                ' SelectedCamera is still the same object here, so these buttons follow whatever
                ' state it now reports. For example, with NumOfDataStreams 0, Start and Pause/Snap
                ' stay disabled even while the camera is open.
                If SelectedCamera.IsOpen Then
                    StartAcquisitionToolStripButton.Enabled = (Not SelectedCamera.IsAcquisitionRunning) AndAlso (SelectedCamera.NumOfDataStreams <> 0)
                    StopAcquisitionToolStripButton.Enabled = SelectedCamera.IsAcquisitionRunning

                    PauseSnapStripButton.Enabled = (SelectedCamera.NumOfDataStreams > 0) AndAlso Not SelectedCamera.IsReadOnly
                    SnapToolStripButton.Enabled = SelectedCamera.IsLastFrameAvailable

                    recordImagesToolStripSplitButton.Enabled = True
                Else
                    StartAcquisitionToolStripButton.Enabled = False

                    PauseSnapStripButton.Enabled = False
                    StopAcquisitionToolStripButton.Enabled = False
                    SnapToolStripButton.Enabled = False

                    recordImagesToolStripSplitButton.Enabled = False
                End If

                ' The navigation window needs running acquisition, stretched live video and
                ' ShowZoomNavigation all at once; if any one is false, it is hidden.
                If SelectedCamera.IsAcquisitionRunning AndAlso SelectedCamera.StretchLiveVideo AndAlso mySettings.ShowZoomNavigation Then
                    If Not myNavigationForm.Visible Then
                        myNavigationForm.Show()
                    End If
                Else
                    myNavigationForm.Hide()
                End If

                ' The info window needs running acquisition, ShowInfoWindow, and either mouse zoom
                ' or cursor display; otherwise it is hidden.
                If SelectedCamera.IsAcquisitionRunning AndAlso mySettings.ShowInfoWindow AndAlso (mySettings.EnableMouseZoom OrElse mySettings.EnableMouseCursorDisplay) Then
                    If Not myInfoForm.Visible Then
                        myInfoForm.Show()
                    End If
                Else
                    myInfoForm.Hide()
                End If

                RefreshToolStripButton.Visible = False

                createScriptToolStripSplitButton.Enabled = False
                printToolStripSplitButton.Enabled = False
                printFeatureTreeToolStripSplitButton.Enabled = False
            End If

            UpdateWhiteBalanceValues()
            UpdateProcessing()
        End If
        ' Tree names are refreshed on every path, including when nothing was closed.
        UpdateCameraTreeViewCameraNames()

        If Not SelectedCamera Is Nothing Then
            RefreshToolStripButton.Visible = True
        Else
            RefreshToolStripButton.Visible = False
        End If

        If NodeSelected IsNot Nothing Then
            ' Drops the child nodes of the clicked camera node; PopulateTreeView fills the tree
            ' again on the next open.
            NodeSelected.Nodes.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Selects the node under the pointer, then opens whatever SelectedCamera holds at that moment,
    ''' without a forced reload. It then brings the context menu, white balance, processing and
    ''' toolbar in line with that camera. Nothing happens while no camera is selected.
    ''' </summary>
    Private Sub CameraTreeView_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs)

        CameraTreeView.SelectedNode = CameraTreeView.GetNodeAt(e.Location)

        If SelectedCamera Is Nothing Then
            Exit Sub
        End If

        OpenNewSelectedCamera(SelectedCamera, False)
        UpdateTreeViewContextMenu()

        UpdateWhiteBalanceValues()
        UpdateProcessing()

        If SelectedCamera.IsOpen Then
            ' Start needs an open, idle camera with at least one data stream; Pause/Snap needs a
            ' stream and a writable device; Snap needs a last frame.
            StartAcquisitionToolStripButton.Enabled = (Not SelectedCamera.IsAcquisitionRunning) AndAlso (SelectedCamera.NumOfDataStreams <> 0)
            StopAcquisitionToolStripButton.Enabled = SelectedCamera.IsAcquisitionRunning

            PauseSnapStripButton.Enabled = (SelectedCamera.NumOfDataStreams > 0) AndAlso Not SelectedCamera.IsReadOnly
            SnapToolStripButton.Enabled = SelectedCamera.IsLastFrameAvailable

            recordImagesToolStripSplitButton.Enabled = True
        Else
            StartAcquisitionToolStripButton.Enabled = False

            PauseSnapStripButton.Enabled = False
            StopAcquisitionToolStripButton.Enabled = False
            SnapToolStripButton.Enabled = False

            recordImagesToolStripSplitButton.Enabled = False
        End If

        If Not (SelectedCamera Is Nothing) Then
            RefreshToolStripButton.Visible = True
        Else
            RefreshToolStripButton.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Open camera driver
    ''' </summary>
    ''' <param name="NewSelectedGenericDevice">The generic device to open</param>
    ''' <param name="ForceUpdate">Should the device be reloaded</param>
    ''' <returns>true if succesfull, false otherwise</returns>
    Private Function OpenNewSelectedGenericDevice(ByVal NewSelectedGenericDevice As CCamera, ByVal ForceUpdate As Boolean) As Boolean
        Dim OriginalMousePointer As Windows.Forms.Cursor = Cursor.Current
        Dim OpenError As Elvimex_FactoryWrapper.EFactoryError
        ' A Nothing device counts as success and leaves the selection, grid and toolbar untouched.
        If NewSelectedGenericDevice Is Nothing Then
            Return True
        End If
        Cursor.Current = Cursors.WaitCursor

        '***********************************************************************************************************************************************
        ' Did the user press the refresh button?
        If ForceUpdate = False Then
            ' Here the device differs from SelectedCamera. A previous camera with a different Name
            ' is not closed here; it is only replaced as the selection once the new one opens.
            If (NewSelectedGenericDevice IsNot SelectedCamera) Then
                'The user selected a different camera, in the treeview, than the one presently open.
                FeaturePropertyGrid.SelectedObject = Nothing
                FeaturePropertyGrid.Refresh()

                'reset the searchlist
                UpdateSearchList()
                If isScriptRecording Then
                    If (MessageBox.Show(Me, "A Script file is currently being recorded!" & vbLf & "Do you want to save the Script file before selecting another camera?", "Script recording warning!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes) Then
                        stopRecordToolStripMenuItem_Click(Nothing, Nothing)
                    Else
                        isScriptRecording = False

                        recordScriptToolStripMenuItem.Enabled = Not isScriptRecording
                        stopRecordToolStripMenuItem.Enabled = isScriptRecording
                        appendScritpToolStripMenuItem.Enabled = isScriptRecording
                        addScriptDelayToolStripMenuItem.Enabled = isScriptRecording
                    End If
                End If

                ' Does the user select the same camera but from a different driver type (Filter driver verses genericSDK driver, etc...)?
                If (SelectedCamera IsNot Nothing) AndAlso (SelectedCamera.Name.Equals(NewSelectedGenericDevice.Name)) Then
                    'we first close the already selected and open camera (other driver)
                    StatusLabel.Text = "Closing camera because the it is being re-opened again via different driver!"
                    If myErrorStatusForm IsNot Nothing Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Info, 0, SelectedCamera.Name, DateTime.UtcNow, StatusLabel.Text)
                    End If
                    ' Handlers come off the old object before Close, so its later events no longer
                    ' reach this form.
                    RemoveHandler SelectedCamera.NewConnectionStatusDelegate, AddressOf Me.myLocalNewConnectionStatusFunction
                    RemoveHandler SelectedCamera.GEVEventDelegate, AddressOf Me.myLocalNewGEVEventFunction
                    RemoveHandler SelectedCamera.NodeEventDelegate, AddressOf Me.myLocalNodeEventFunction

                    RemoveHandler SelectedCamera.ViewWindowEventDelegate, AddressOf Me.myLocalViewWindowCallbackFunction

                    SelectedCamera.Close()
                    ' Clearing Tag discards the PropertyBag built for the old driver.
                    SelectedCamera.Tag = Nothing

                    StatusLabel.Text = "Done"
                    If myErrorStatusForm IsNot Nothing Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Info, 0, SelectedCamera.Name, DateTime.UtcNow, StatusLabel.Text)
                    End If
                End If

                ' Prompt user to what device we'll be opening.
                If NewSelectedGenericDevice.IsGeneric Then
                    StatusLabel.Text = "Opening " & NewSelectedGenericDevice.DisplayName
                Else
                    StatusLabel.Text = "Opening " & NewSelectedGenericDevice.DisplayName & " using " & NewSelectedGenericDevice.DriverType.ToString() & "..."
                End If
                ' Lets the status label repaint before Open blocks the UI thread; it also
                ' processes any other queued messages, which is why the wait cursor is set again
                ' afterwards.
                Application.DoEvents()
                Cursor.Current = Cursors.WaitCursor

                ' Open our selected camera
                If myErrorStatusForm IsNot Nothing Then
                    myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Info, 0, NewSelectedGenericDevice.Name, DateTime.UtcNow, StatusLabel.Text)
                End If

                ' Access_Denied is the starting value so that the fallback below runs. With
                ' Monitor as the preferred mode, the default Open is skipped and the device opens
                ' straight in Monitor mode. With any other mode, a default Open that returns
                ' Access_Denied is retried once in Monitor mode, and any other result is kept as
                ' it is.
                OpenError = Elvimex_FactoryWrapper.EFactoryError.Access_Denied
                If mySettings.PreferredDeviceAccessMode <> Elvimex_FactoryWrapper.EDeviceAccessFlags.Monitor Then
                    OpenError = NewSelectedGenericDevice.Open()
                End If

                If OpenError = Elvimex_FactoryWrapper.EFactoryError.Access_Denied Then
                    OpenError = NewSelectedGenericDevice.Open(Elvimex_FactoryWrapper.EDeviceAccessFlags.Monitor, 0UI)
                End If

                ' On failure the function returns False before any handler is attached, and
                ' SelectedCamera keeps its previous value.
                If OpenError <> Elvimex_FactoryWrapper.EFactoryError.FactoryNoError Then
                    Dim ErrorMessage As [String] = ""
                    ' For a device whose CameraID contains "Elvimex_VirtualIF", ACCESS_DENIED is only
                    ' written to the log and status label, with no dialog. Every other error is
                    ' shown through DisplayFactoryError, whose text goes to the log and status
                    ' label.
                    If OpenError = Elvimex_FactoryWrapper.EFactoryError.Access_Denied AndAlso NewSelectedGenericDevice.CameraID.Contains("Elvimex_VirtualIF") Then
                        ErrorMessage = Elvimex_FactoryWrapper.GetFactoryErrorString(OpenError)
                    Else
                        ErrorMessage = DisplayFactoryError(OpenError)
                    End If
                    If myErrorStatusForm IsNot Nothing Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Error, 0, NewSelectedGenericDevice.Name, DateTime.UtcNow, ErrorMessage)
                    End If
                    StatusLabel.Text = ErrorMessage
                    Return False
                End If

                ' Handlers are attached only after a successful Open, matching the RemoveHandler
                ' calls made when a camera is closed.
                AddHandler NewSelectedGenericDevice.NewConnectionStatusDelegate, AddressOf Me.myLocalNewConnectionStatusFunction
                AddHandler NewSelectedGenericDevice.GEVEventDelegate, AddressOf Me.myLocalNewGEVEventFunction
                AddHandler NewSelectedGenericDevice.NodeEventDelegate, AddressOf Me.myLocalNodeEventFunction

                AddHandler NewSelectedGenericDevice.ViewWindowEventDelegate, AddressOf Me.myLocalViewWindowCallbackFunction

                StatusLabel.Text = "Done"
                If myErrorStatusForm IsNot Nothing Then
                    myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Info, 0, NewSelectedGenericDevice.DisplayName, DateTime.UtcNow, StatusLabel.Text)
                End If

                ' Update our CCamera handle.
                SelectedCamera = NewSelectedGenericDevice

                createScriptToolStripSplitButton.Enabled = True
                printToolStripSplitButton.Enabled = True
                printFeatureTreeToolStripSplitButton.Enabled = True
            Else
                ' Open camera if not already open
                If (NewSelectedGenericDevice IsNot Nothing) AndAlso Not NewSelectedGenericDevice.IsOpen Then
                    StatusLabel.Text = "Opening " & NewSelectedGenericDevice.DisplayName & "..."
                    Application.DoEvents()
                    Cursor.Current = Cursors.WaitCursor

                    If (myErrorStatusForm IsNot Nothing) Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Info, 0, NewSelectedGenericDevice.Name, DateTime.UtcNow, StatusLabel.Text)
                    End If

                    OpenError = Elvimex_FactoryWrapper.EFactoryError.Access_Denied
                    If mySettings.PreferredDeviceAccessMode <> Elvimex_FactoryWrapper.EDeviceAccessFlags.Monitor Then
                        OpenError = NewSelectedGenericDevice.Open()
                    End If

                    If OpenError = Elvimex_FactoryWrapper.EFactoryError.Access_Denied Then
                        OpenError = NewSelectedGenericDevice.Open(Elvimex_FactoryWrapper.EDeviceAccessFlags.Monitor, 0UI)
                    End If

                    If OpenError <> Elvimex_FactoryWrapper.EFactoryError.FactoryNoError Then
                        Dim ErrorMessage As [String] = ""
                        ' Same rule as the first-open path: a virtual-interface device denied
                        ' access gets no dialog.
                        If OpenError = Elvimex_FactoryWrapper.EFactoryError.Access_Denied AndAlso NewSelectedGenericDevice.CameraID.Contains("Elvimex_VirtualIF") Then
                            ErrorMessage = Elvimex_FactoryWrapper.GetFactoryErrorString(OpenError)
                        Else
                            ErrorMessage = DisplayFactoryError(OpenError)
                        End If
                        If myErrorStatusForm IsNot Nothing Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Error, 0, NewSelectedGenericDevice.Name, DateTime.UtcNow, ErrorMessage)
                        End If
                        StatusLabel.Text = ErrorMessage
                        Return False
                    End If

                    AddHandler NewSelectedGenericDevice.NewConnectionStatusDelegate, AddressOf Me.myLocalNewConnectionStatusFunction
                    AddHandler NewSelectedGenericDevice.GEVEventDelegate, AddressOf Me.myLocalNewGEVEventFunction
                    AddHandler NewSelectedGenericDevice.NodeEventDelegate, AddressOf Me.myLocalNodeEventFunction

                    AddHandler NewSelectedGenericDevice.ViewWindowEventDelegate, AddressOf Me.myLocalViewWindowCallbackFunction
                    StatusLabel.Text = "Done"
                    If myErrorStatusForm IsNot Nothing Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Info, 0, NewSelectedGenericDevice.Name, DateTime.UtcNow, StatusLabel.Text)
                    End If
                End If
            End If
        Else
            ' Forced refresh: nothing is opened or hooked here. Clearing Tag makes the code below
            ' build a fresh PropertyBag from the device's current feature tree.
            FeaturePropertyGrid.SelectedObject = Nothing
            FeaturePropertyGrid.Refresh()
            UpdateSearchList()

            If NewSelectedGenericDevice IsNot Nothing Then
                SelectedCamera = NewSelectedGenericDevice
                SelectedCamera.Tag = Nothing
            End If
        End If
        '*****************************************************************************************************************************************************
        If SelectedCamera IsNot Nothing Then
            createScriptToolStripSplitButton.Enabled = True
            printToolStripSplitButton.Enabled = True
            printFeatureTreeToolStripSplitButton.Enabled = True

            ' Only devices that expose an IsFactorySettings node get the form's bFactorySettings
            ' flag written, as 1 or 0.
            Dim pn As CNode = SelectedCamera.GetNode("IsFactorySettings")
            If pn IsNot Nothing Then
                If bFactorySettings = True Then
                    pn.Value = 1
                Else
                    pn.Value = 0
                End If
            End If

            Dim bag As PropertyBag
            ' Tag serves as the cache for the camera's PropertyBag; a Tag of any other type is
            ' replaced by a new bag.
            If SelectedCamera.Tag IsNot Nothing AndAlso TypeOf (SelectedCamera.Tag) Is PropertyBag Then
                bag = TryCast(SelectedCamera.Tag, PropertyBag)
            Else
                bag = New PropertyBag()
                SelectedCamera.Tag = bag
                ' Subscribe to GetValue() and SetValue() events
                AddHandler bag.GetValue, AddressOf Me.bag_GetValue
                AddHandler bag.SetValue, AddressOf Me.bag_SetValue

                ' Add properites to our propertygrid
                Dim NodeList As List(Of CNode) = SelectedCamera.GetSubFeatures("Root")
                Dim level As Integer = 0 'Depth of the node walk, back to 0 after it
                Dim categoryPrefix As Char = "a"c 'Order of the class or custom entries

                ' Walks the feature tree from Root into the bag; for this top-level call, level
                ' starts at 0 and categoryPrefix at 'a'.
                AddNodeListToPropertyBag(NodeList, "root", bag, level, categoryPrefix)

                bag.camera = SelectedCamera

                'Fix up Multiple ROI Selection (HPCamera shows roi of invalid rois otherwise)
                'For boths ROI and Area of Interest Selection Expert
                Dim listOfRemovableNodeNames As New List(Of String)

                ' Properties of sub-bags owned by selector nodes are collected first and removed
                ' afterwards, so bag.Properties is not changed while it is being enumerated. Each
                ' key is Category;Name; for example, a sub-bag entry in category Region named
                ' Width becomes the key Region;Width and is removed from the top-level bag.
                For Each p As PropertySpec In bag.Properties
                    If (TypeOf (p.BaseObject) Is PropertyBag) AndAlso (p.Node IsNot Nothing) AndAlso p.Node.IsSelector Then
                        Dim tmpBag As PropertyBag = TryCast(p.BaseObject, PropertyBag)

                        For Each tmpP As PropertySpec In tmpBag.Properties
                            listOfRemovableNodeNames.Add(tmpP.Category & ";" & tmpP.Name)
                        Next

                    End If
                Next

                If listOfRemovableNodeNames.Count > 0 Then
                    For Each singleCatNamePair As String In listOfRemovableNodeNames
                        ' parts(0) is the category and parts(1) the name; any further pieces are
                        ' ignored.
                        Dim parts() As String = singleCatNamePair.Split(";"c)

                        bag.Properties.Remove(parts(0), parts(1))
                    Next
                End If

            End If

            #Region "FeaturePropertyGrid.SelectedObject = CurrentCamera"
            ' The grid is given a one-element array holding only the bag, not the camera itself.
            Dim cameras As ArrayList = New ArrayList()
            cameras.Add(bag)
            If FeaturePropertyGrid IsNot Nothing Then
                FeaturePropertyGrid.SelectedObjects = cameras.ToArray()
            End If
            #End Region

            #Region "Populate CameraTreeView"
            PopulateTreeView(SelectedCamera)
            #End Region

            #Region "Update Search List"
            ' Update our search list with the present cameras
            UpdateSearchList()
            #End Region

            Cursor.Current = OriginalMousePointer

            '*****************************************************************************************************************************************************
            '// Update our status message to the user based on the device opened.
            Dim stringStatus As String = SelectedCamera.Name
            ' Read-only devices are flagged in the status text; for example, a camera named Cam1
            ' shows as Cam1 (ReadOnly).
            If SelectedCamera.IsReadOnly Then
                stringStatus += " (ReadOnly)"
            End If


            StatusLabel.Text = stringStatus


            '**********************************************************************
            UpdateCameraTreeViewCameraNames()
            If Not SelectedCamera Is Nothing Then
                RefreshToolStripButton.Visible = True
            Else
                RefreshToolStripButton.Visible = False
            End If

            ' Set our acquisition to continuous mode
            SelectedCamera.AcquisitionCount = UInt32.MaxValue

            'The default is to display while the acquisition status is running.
            SelectedCamera.StretchLiveVideo = mySettings.StretchLiveVideo
            ' Like StretchLiveVideo above, these display and processing settings are copied from
            ' mySettings on every successful open or refresh, so a settings change reaches the
            ' camera at its next open.
            SelectedCamera.RestoreLiveVideoWindow = mySettings.RestoreLiveVideoWindow
            SelectedCamera.SkipImageDisplayWhenBusy = mySettings.SkipImageDisplayWhenBusy
            SelectedCamera.EnableColorInterpolation = mySettings.EnableColorInterpolation
            SelectedCamera.ColorInterpolationAlgorithm = mySettings.ColorInterpolationAlgorithm
            SelectedCamera.EnableMouseZoom = mySettings.EnableMouseZoom
            SelectedCamera.EnableMouseCursorDisplay = mySettings.EnableMouseCursorDisplay
            SelectedCamera.EnableDisplayDuringAcquisition = mySettings.EnableDisplayDuringAcquisition
            SelectedCamera.ParallelProcessingMode = mySettings.ParallelProcessingMode
            SelectedCamera.EnableMultiSpectralDisplay = mySettings.EnableMultiSpectralDisplay
            Return True
        End If
        Cursor.Current = OriginalMousePointer
        Return True
    End Function

    ''' <summary>
    ''' Expands or collapses the top-level categories in the node grid whose labels are in
    ''' groupNames. The first call always goes ahead: with bLastExpanded Nothing the comparison
    ''' yields Nothing, which If treats as False.
    ''' </summary>
    Private Sub ExpandCollapseGroup(ByVal groupNames As ArrayList, ByVal bExpand As Boolean)

        If bExpand = bLastExpanded Then
            Exit Sub
        End If

        ' Recorded before the selection check, so a call that finds no selected item still counts,
        ' and a later call with the same flag returns at once.
        bLastExpanded = bExpand


        Dim itemChecked As GridItem = NodePropertyGridEx.SelectedGridItem

        If itemChecked Is Nothing Then
            Exit Sub
        End If

        ' Climbs from the selected item to the grid's root, so every top-level category is visited
        ' whichever row is selected.
        While itemChecked.Parent IsNot Nothing
            itemChecked = itemChecked.Parent
        End While

        If itemChecked IsNot Nothing Then
            For Each catItem As GridItem In itemChecked.GridItems
                ' Only category rows whose label matches an entry exactly are changed; property
                ' rows are skipped.
                If catItem.GridItemType = GridItemType.Category AndAlso groupNames.Contains(catItem.Label) Then
                    catItem.Expanded = bExpand
                End If
            Next
        End If

    End Sub
#End Region

End Class

End Namespace
