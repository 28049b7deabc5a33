' Handles the camera-acquisition side of the main control form: opening the camera under the mouse
' or the current selection, starting and stopping image acquisition, and shutting everything down
' when the form closes. It also keeps the toolbar, the tree context menu and the white balance tab
' in step with camera state. The tree view's MouseMove records LastMousePosition, which the open
' handler and the context-menu updater use to find the target camera before falling back to
' SelectedCamera. Start and stop act on every connected camera when Ctrl is held, and otherwise on
' SelectedCamera alone, optionally hosting its video in a tab page and adding the step to a script
' being recorded. The red, green and blue gains share three fields that are always written to the
' camera together and are shown in the spinners divided by 4096.
Imports System.ComponentModel
Imports System.Text
Imports System.Windows.Forms.ControlPaint
Imports System.IO
Imports System.Runtime.InteropServices
Imports Elvimex_FactoryDotNET
Imports Ralvavan.Windows.Forms
Imports System.Threading
Imports Elvimex_FactoryDotNET.Elvimex_FactoryWrapper
Imports ZedGraph
Imports SkyboundSoftware.VisualTips
Imports IWizardInterface
Imports log4net
Imports System.Management

Namespace TelriVex
    Partial Public Class TelriVexForm
        Inherits Form
        Implements ILoggingForm

        ''' <summary>
        ''' Maps a factory error code to readable text and returns it. Every case listed by name
        ''' also shows a modal error box owned by this form. Any other code, including Success,
        ''' falls to Case Else: it takes the wrapper's own error string and shows no dialog. This
        ''' means a caller can always use the return value, but must not expect a message box for
        ''' every code.
        ''' </summary>
        Private Function DisplayFactoryError(ByVal openerror As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError) As String

            ' Starts empty, but every path through the Select assigns it, so the function never
            ' returns this initial value.
            Dim ErrorStr As String = ""
            Select Case openerror
                Case Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.Buffersize
                    ErrorStr = "Invalid Buffer Size!"
                    MessageBox.Show(Me, ErrorStr, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.Invalid_Handle
                    ErrorStr = "Invalid Handle!"
                    MessageBox.Show(Me, ErrorStr, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.Invalid_ID
                    ErrorStr = "Invalid ID!"
                    MessageBox.Show(Me, ErrorStr, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.Access_Denied
                    ' Lf alone splits the message into two lines inside the message box.
                    ErrorStr = "Access is denied!" & _
                    ControlChars.Lf & _
                    "The camera is most likely controlled by another application!"
                    MessageBox.Show(Me, ErrorStr, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.No_Data
                    ErrorStr = "No Data!"
                    MessageBox.Show(Me, ErrorStr, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.Error
                    ErrorStr = "Generic Error!"
                    MessageBox.Show(Me, ErrorStr, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.Invalid_Parameter
                    ErrorStr = "Invalid Parameter!"
                    MessageBox.Show(Me, ErrorStr, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.Timeout
                    ErrorStr = "Timeout!"
                    MessageBox.Show(Me, ErrorStr, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.Invalid_FileName
                    ErrorStr = "Invalid File Name!"
                    MessageBox.Show(Me, ErrorStr, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.Invalid_Address
                    ErrorStr = "Invalid Address!"
                    MessageBox.Show(Me, ErrorStr, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.IOerror
                    ErrorStr = "File IO error!"
                    MessageBox.Show(Me, ErrorStr, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.NotAvailable
                    ErrorStr = "Camera is not available!"
                    MessageBox.Show(Me, ErrorStr, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Case Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.GenICamError
                    ' For GenICam failures the code alone does not say what went wrong, so the
                    ' wrapper is asked for the failing node name and description.
                    Dim ErrorInfo As New Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.GenICamErrorInfo
                    Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_Factory_GetGenICamErrorInfo(ErrorInfo)
                    ErrorStr = "GenICam Error: Node=" & ErrorInfo.NodeName & ", " & ErrorInfo.Description
                    MessageBox.Show(Me, ErrorStr, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)

                Case Else
                    ' Case Else is the only branch with no dialog; the caller decides whether and
                    ' how to show this text.
                    ErrorStr = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.GetFactoryErrorString(openerror)
            End Select

            Return ErrorStr
        End Function

        ''' <summary>
        ''' Opens the camera the user right-clicked in the tree, then refreshes the context menu,
        ''' white balance controls, processing and toolbar to match the new state.
        ''' </summary>
        Private Sub OpenSelectedCameraToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

            'Find the camera we are acting onto
            Dim targetnode As TreeNode = CameraTreeView.GetNodeAt(LastMousePosition)
            ' The node comes from the last recorded mouse position rather than the tree's selected
            ' node, so the menu acts on whatever was under the pointer when it opened.
            Dim TargetCamera As CCamera = Nothing

            If Not targetnode Is Nothing Then

                ' TryCast gives Nothing when the node's Tag is not a camera, for example a group
                ' node.
                TargetCamera = TryCast(targetnode.Tag, CCamera)

                ' SelectedCamera follows the clicked node even when the cast gave Nothing. In that
                ' case the selection is cleared and the toolbar below ends up fully disabled.
                SelectedCamera = TargetCamera

            Else

                ' With no node under the pointer the menu was opened on empty space, so the
                ' current selection is used instead.
                TargetCamera = SelectedCamera

            End If

            If Not TargetCamera Is Nothing Then

                ' The second argument is passed as False; its meaning lies in
                ' OpenNewSelectedCamera.
                OpenNewSelectedCamera(TargetCamera, False)
                ' Called after opening because the Open/Close items swap their enabled state once
                ' IsOpen changes.
                UpdateTreeViewContextMenu()
                UpdateWhiteBalanceValues()
                UpdateProcessing()

            End If

            If Not SelectedCamera Is Nothing Then

                If SelectedCamera.IsOpen Then

                    ' Start needs an open camera that is idle and exposes at least one data
                    ' stream. Stop is the mirror image and is enabled only while acquisition runs.
                    StartAcquisitionToolStripButton.Enabled = Not SelectedCamera.IsAcquisitionRunning AndAlso SelectedCamera.NumOfDataStreams <> 0
                    StopAcquisitionToolStripButton.Enabled = SelectedCamera.IsAcquisitionRunning
                    ' Pause needs a data stream and write access to the camera. Snap depends only
                    ' on a previous frame being available, not on acquisition running.
                    PauseSnapStripButton.Enabled = SelectedCamera.NumOfDataStreams > 0 AndAlso Not SelectedCamera.IsReadOnly
                    SnapToolStripButton.Enabled = SelectedCamera.IsLastFrameAvailable
                    recordImagesToolStripSplitButton.Enabled = True

                Else

                    StartAcquisitionToolStripButton.Enabled = False
                    PauseSnapStripButton.Enabled = False
                    StopAcquisitionToolStripButton.Enabled = False
                    SnapToolStripButton.Enabled = False
                    recordImagesToolStripSplitButton.Enabled = False

                End If

            Else

                ' Nothing selected, so no acquisition control can act on anything.
                StartAcquisitionToolStripButton.Enabled = False
                PauseSnapStripButton.Enabled = False
                StopAcquisitionToolStripButton.Enabled = False
                SnapToolStripButton.Enabled = False
                recordImagesToolStripSplitButton.Enabled = False

            End If


            ' The refresh button is shown exactly when a camera is selected, whether or not that
            ' camera is open.
            If Not SelectedCamera Is Nothing Then

                RefreshToolStripButton.Visible = True

            Else

                RefreshToolStripButton.Visible = False

            End If

        End Sub


        ''' <summary>
        ''' Sets visibility and enabled state of the tree context-menu items for the camera under
        ''' the last mouse position, or SelectedCamera if no node is there. When neither gives a
        ''' camera, nothing is changed and the items keep their previous state.
        ''' </summary>
        Private Sub UpdateTreeViewContextMenu()

            'Find the camera we are acting onto
            Dim targetnode As TreeNode = CameraTreeView.GetNodeAt(LastMousePosition)
            Dim TargetCamera As CCamera = Nothing

            If Not targetnode Is Nothing Then

                TargetCamera = TryCast(targetnode.Tag, CCamera)

            Else

                TargetCamera = SelectedCamera

            End If

            If Not TargetCamera Is Nothing Then

                'Show factory read/write register menu?
                If Me.bFactorySettings = True Then
                    ' The factory register items and their separator are shown or hidden together,
                    ' driven only by the bFactorySettings flag and not by camera state.
                    factorySettingsToolStripSeparator.Visible = True
                    Me.readWriteRegisterToolStripMenuItem.Visible = True
                    Me.unlockToolStripMenuItem.Visible = True
                    Me.saveFactoryToolStripMenuItem.Visible = True
                    Me.saveInAllUserAreasToolStripMenuItem.Visible = True
                Else
                    factorySettingsToolStripSeparator.Visible = False
                    Me.readWriteRegisterToolStripMenuItem.Visible = False
                    Me.unlockToolStripMenuItem.Visible = False
                    Me.saveFactoryToolStripMenuItem.Visible = False
                    Me.saveInAllUserAreasToolStripMenuItem.Visible = False
                End If

                If Not TargetCamera Is Nothing Then

                    If TargetCamera.IsOpen Then

                        ' Open and Close are mutually exclusive. Script, register access, unlock
                        ' and the factory save items need an open camera, because they talk to the
                        ' device.
                        OpenSelectedCameraToolStripMenuItem.Enabled = False
                        closeSelectedCameraToolStripMenuItem.Enabled = True
                        runScriptToolStripMenuItem.Enabled = True
                        runScriptToolStripMenuItem1.Enabled = True
                        Me.readWriteRegisterToolStripMenuItem.Enabled = True
                        Me.unlockToolStripMenuItem.Enabled = True
                        Me.saveFactoryToolStripMenuItem.Enabled = True
                        Me.saveInAllUserAreasToolStripMenuItem.Enabled = True


                    Else

                        OpenSelectedCameraToolStripMenuItem.Enabled = True
                        closeSelectedCameraToolStripMenuItem.Enabled = False
                        runScriptToolStripMenuItem.Enabled = False
                        runScriptToolStripMenuItem1.Enabled = False
                        Me.readWriteRegisterToolStripMenuItem.Enabled = False
                        Me.unlockToolStripMenuItem.Enabled = False
                        Me.saveFactoryToolStripMenuItem.Enabled = False
                        Me.saveInAllUserAreasToolStripMenuItem.Enabled = False

                    End If

                Else

                    OpenSelectedCameraToolStripMenuItem.Enabled = False
                    closeSelectedCameraToolStripMenuItem.Enabled = False
                    runScriptToolStripMenuItem.Enabled = False
                    runScriptToolStripMenuItem1.Enabled = False
                    Me.readWriteRegisterToolStripMenuItem.Enabled = False
                    Me.unlockToolStripMenuItem.Enabled = False
                    Me.saveFactoryToolStripMenuItem.Enabled = False
                    Me.saveInAllUserAreasToolStripMenuItem.Enabled = False

                End If

            End If


        End Sub

        ''' <summary>
        ''' Records the pointer position on every move and rebuilds the context menu from it. This
        ''' way, by the time a right-click opens the menu, its items already match the node under
        ''' the pointer.
        ''' </summary>
        Private Sub CameraTreeView_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

            ' e.Location is in tree-view client coordinates, which is what GetNodeAt expects.
            Me.LastMousePosition = e.Location
            Me.UpdateTreeViewContextMenu()


        End Sub

        ''' <summary>
        ''' Starts image acquisition and returns the cursor to its previous shape on every exit
        ''' path. With Ctrl held it starts every connected, idle camera in the factory's list.
        ''' Otherwise it starts only SelectedCamera, either inside a video tab page or in the
        ''' wrapper's own window, and may add the step to a script being recorded.
        ''' </summary>
        Public Sub StartAcquisitionToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)


            'Remember to update the Timestamp for the camera (string typed in to camera)
            timer1.Enabled = True

            'Allow default image updates again due to camera resets etc.
            timer2.Enabled = True

            'Show control tool on top when running acquisition

            If mySettings.ControlToolIsTopMostWindow = True Then
                ' TopMost is only ever set to True here. It is cleared again only on the error
                ' paths below, not when acquisition succeeds.
                TopMost = True
            End If


            ' The original cursor is saved so that each early Exit Sub and the normal end can put
            ' it back.
            Dim srcCursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' GetKeyState sets bit &H80 while the key is down. The And gives a nonzero Integer in
            ' that case, which VB treats as True.
            If Win32Support.GetKeyState( _
                Win32Support.VirtualKey.VK_CONTROL) And &H80 Then
                'Make sure all open cameras is stopped
                For Each cam As Elvimex_FactoryDotNET.CCamera In factory.CameraList
                    ' Cameras that are not connected, or are already running, are skipped, so a
                    ' second Ctrl+Start does not restart anything.
                    If cam.ConnectionStatus = EDeviceConnectionType.Ok Then
                        If Not cam.IsAcquisitionRunning Then

                            ' Set to the largest UInteger value before each start, in this path
                            ' and in the single-camera path.
                            cam.AcquisitionCount = UInteger.MaxValue

                            If cam.StretchLiveVideo = True Then
                                If mySettings.ShowZoomNavigation = True Then
                                    myNavigationForm.Show()
                                End If
                            End If
                            If mySettings.ShowInfoWindow = True Then
                                ' The condition is true when mouse zoom or mouse cursor display is
                                ' enabled. The info window stays hidden only when both are off.
                                If Not (mySettings.EnableMouseZoom = False And mySettings.EnableMouseCursorDisplay = False) Then

                                    If Not myInfoForm.Visible Then
                                        myInfoForm.Show()
                                    End If

                                End If
                            End If
                            ' In the all-cameras path no tab pages are created. Each camera is
                            ' started with either its multicast address or 0 as the third
                            ' argument.
                            If cam.EnableMulticasting Then
                                cam.StartImageAcquisition(True, cam.AcquisitionBufferCount, cam.MulticastIPAddress)
                            Else
                                cam.StartImageAcquisition(True, cam.AcquisitionBufferCount, 0)
                            End If
                        End If
                    End If
                Next
                ' The buttons reflect only the selected camera, even though many cameras may have
                ' been started. No script step is recorded in this path.
                If Not SelectedCamera Is Nothing Then
                    StartAcquisitionToolStripButton.Enabled = SelectedCamera.ConnectionStatus = EDeviceConnectionType.Ok AndAlso Not SelectedCamera.IsAcquisitionRunning
                    PauseSnapStripButton.Enabled = SelectedCamera.ConnectionStatus = EDeviceConnectionType.Ok AndAlso SelectedCamera.IsAcquisitionRunning
                    StopAcquisitionToolStripButton.Enabled = SelectedCamera.ConnectionStatus = EDeviceConnectionType.Ok AndAlso SelectedCamera.IsAcquisitionRunning
                    SnapToolStripButton.Enabled = SelectedCamera.ConnectionStatus = EDeviceConnectionType.Ok AndAlso SelectedCamera.IsAcquisitionRunning
                    FeaturePropertyGrid.Refresh()

                    UpdateWhiteBalanceValues()
                    UpdateProcessing()
                End If


            Else
                ' Single-camera path; nothing happens at all when no camera is selected, apart
                ' from the timers and TopMost set above.
                If Not SelectedCamera Is Nothing Then


                    SelectedCamera.AcquisitionCount = UInteger.MaxValue

                    If Me.SelectedCamera.StretchLiveVideo = True Then
                        If mySettings.ShowZoomNavigation = True Then
                            myNavigationForm.Show()
                        End If
                    End If
                    If mySettings.ShowInfoWindow = True Then
                        If Not (mySettings.EnableMouseZoom = False And mySettings.EnableMouseCursorDisplay = False) Then

                            If Not myInfoForm.Visible Then
                                myInfoForm.Show()
                            End If
                        End If

                    End If

                    ' In tab-page mode the video is drawn into a control inside a tab page of
                    ' tabControl1, and that control's window handle is passed to the wrapper.
                    If Me.myUseVideoTabPages = True Then
                        'Check if the selected camera is already opened... To avoid duplicates in the TabPages                            
                        Dim CamIsOpen As Boolean = False
                        Dim videoTabPage As TabPage = Nothing

                        ' The loop has no Exit For, so if several pages carry the same camera in
                        ' Tag, the last one found is reused.
                        For TabIndex As Integer = 0 To tabControl1.TabPages.Count - 1
                            If CType(tabControl1.TabPages.Item(TabIndex).Tag, CCamera) Is SelectedCamera Then
                                CamIsOpen = True
                                videoTabPage = tabControl1.TabPages.Item(TabIndex)
                            End If
                        Next

                        If Not CamIsOpen Then
                            ' The title is "Video - " plus the model name. For a camera with model
                            ' "X" and user name "Lab", the next lines turn it into "Video - X -
                            ' Lab".
                            videoTabPage = New TabPage("Video - " & SelectedCamera.ModelName)

                            'Add User name if not nothing
                            If Not SelectedCamera.UserName.Equals("") Then
                                videoTabPage.Text = "Video - " & SelectedCamera.ModelName & " - " & SelectedCamera.UserName
                            End If

                            ' Stretched video fills the page with one PictureBox. Unstretched
                            ' video puts an auto-scrolling Panel around a PictureBox sized to the
                            ' largest Width and Height the camera reports, so a full-size frame
                            ' can be scrolled.
                            If SelectedCamera.StretchLiveVideo = True Then
                                'Add a stretch PictureBox
                                videoTabPage.Controls.Add(New PictureBox())
                                videoTabPage.Controls.Item(0).Dock = DockStyle.Fill
                            Else
                                'Add a scrollable panel
                                videoTabPage.Controls.Add(New Panel())
                                videoTabPage.Controls.Item(0).Dock = DockStyle.Fill
                                DirectCast(videoTabPage.Controls.Item(0), Panel).AutoScroll = True

                                'Add a child PictureBox in original size
                                videoTabPage.Controls.Item(0).Controls.Add(New PictureBox())
                                videoTabPage.Controls.Item(0).Controls.Item(0).Width = Convert.ToInt32(SelectedCamera.GetNode("Width").Max)
                                videoTabPage.Controls.Item(0).Controls.Item(0).Height = Convert.ToInt32(SelectedCamera.GetNode("Height").Max)
                            End If

                            'Tag the Camera
                            videoTabPage.Tag = SelectedCamera

                            tabControl1.TabPages.Add(videoTabPage)
                        End If

                        ' Controls(0) is the PictureBox in stretch mode and the scrolling Panel
                        ' otherwise; its handle is what the wrapper is given to draw into.
                        Dim tempError As EFactoryError = SelectedCamera.StartImageAcquisition( _
                                    True, _
                                    SelectedCamera.AcquisitionBufferCount, _
                                    videoTabPage.Controls(0).Handle)

                        ' On failure the problem is logged as a warning, not shown in a dialog.
                        ' The stop handler is then run to undo the partial start, and with Ctrl
                        ' released it also removes the tab page just added.
                        If tempError <> Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.Success Then

                            Dim tempWarning As String = "Warning: Error starting image acquisition for '" & Me.SelectedCamera.Name & "': " & tempError.ToString

                            If Me.myErrorStatusForm IsNot Nothing Then
                                myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Warning, 0, Me.SelectedCamera.ModelName, System.DateTime.UtcNow, tempWarning)
                            End If

                            Me.StopAcquisitionToolStripButton_Click(Nothing, Nothing)
                            ' These two lines undo the TopMost and wait cursor set above, because
                            ' Exit Sub skips the cursor restore at the end of the method.
                            Me.TopMost = False
                            System.Windows.Forms.Cursor.Current = srcCursor
                            Exit Sub

                        Else

                            'Set the Zoom to full size
                            Dim myResize As RECT
                            ' The child window is sized to the tab page when stretched. Otherwise
                            ' it gets the camera's maximum Width and Height, so the image appears
                            ' at one pixel per sensor pixel inside the scrolling panel.
                            If SelectedCamera.StretchLiveVideo = True Then
                                myResize = New RECT(0, 0, videoTabPage.Width, videoTabPage.Height)
                            Else
                                myResize = New RECT(0, 0, Convert.ToInt32(SelectedCamera.GetNode("Width").Max), Convert.ToInt32(SelectedCamera.GetNode("Height").Max))
                            End If

                            J_Image_ResizeChildWindow(SelectedCamera.WindowHandle, _
                                    myResize)

                            ' Brings the new or reused video tab to the front once acquisition is
                            ' running.
                            tabControl1.SelectedTab = videoTabPage

                        End If

                    Else

                        'Start selected camera
                        Dim tempError As EFactoryError = EFactoryError.Success

                        ' Without tab pages the third argument is the multicast address when
                        ' multicasting is on, and 0 otherwise.
                        If SelectedCamera.EnableMulticasting Then
                            tempError = SelectedCamera.StartImageAcquisition( _
                                    True, _
                                    SelectedCamera.AcquisitionBufferCount, SelectedCamera.MulticastIPAddress)
                        Else
                            tempError = SelectedCamera.StartImageAcquisition( _
                                    True, _
                                    SelectedCamera.AcquisitionBufferCount, _
                                    0)
                        End If


                        ' Same failure handling as the tab-page branch: log a warning, undo
                        ' through the stop handler, reset TopMost and the cursor, and leave.
                        If tempError <> Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.Success Then

                            Dim tempWarning As String = "Warning: Error starting image acquisition for'" & Me.SelectedCamera.Name & "': " & tempError.ToString

                            If Me.myErrorStatusForm IsNot Nothing Then
                                myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Warning, 0, Me.SelectedCamera.ModelName, System.DateTime.UtcNow, tempWarning)
                            End If

                            Me.StopAcquisitionToolStripButton_Click(Nothing, Nothing)
                            Me.TopMost = False
                            System.Windows.Forms.Cursor.Current = srcCursor
                            Exit Sub

                        End If

                    End If


                    ' Button states are read back from the camera after starting, so a start that
                    ' returned Success but did not leave acquisition running keeps Start enabled.
                    StartAcquisitionToolStripButton.Enabled = SelectedCamera.ConnectionStatus = EDeviceConnectionType.Ok AndAlso Not SelectedCamera.IsAcquisitionRunning
                    PauseSnapStripButton.Enabled = SelectedCamera.ConnectionStatus = EDeviceConnectionType.Ok AndAlso SelectedCamera.IsAcquisitionRunning
                    StopAcquisitionToolStripButton.Enabled = SelectedCamera.ConnectionStatus = EDeviceConnectionType.Ok AndAlso SelectedCamera.IsAcquisitionRunning
                    SnapToolStripButton.Enabled = SelectedCamera.ConnectionStatus = EDeviceConnectionType.Ok AndAlso SelectedCamera.IsAcquisitionRunning
                    FeaturePropertyGrid.Refresh()

                    UpdateWhiteBalanceValues()
                    UpdateProcessing()

                    ' The start step is added to a script only when a script exists and recording
                    ' is on. Only the buffer count is recorded, not the multicast or window
                    ' choice.
                    If Not currentScript Is Nothing Then

                        If isScriptRecording Then

                            currentScript.AppendStartImageAcquisition(True, SelectedCamera.AcquisitionBufferCount)

                        End If

                    End If

                End If

            End If
            System.Windows.Forms.Cursor.Current = srcCursor

        End Sub

        ''' <summary>
        ''' Has an empty body; it takes the image info by reference and does nothing with it.
        ''' </summary>
        Private Sub myLocalNewImageFunction(ByRef ImageInfo As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ImageInfo)

        End Sub

        ''' <summary>
        ''' Reads the current gains from a Bayer camera into the three gain fields and shows them.
        ''' It also enables the white balance controls for an open Bayer camera, and shows the white
        ''' balance tab only while that camera is acquiring. Errors raised by the factory wrapper
        ''' are logged to the status form; any other exception passes to the caller.
        ''' </summary>
        Private Sub UpdateWhiteBalanceValues()

            If Not Me.SelectedCamera Is Nothing Then


                Try


                    'Update White Balance values
                    If SelectedCamera.IsBayerCamera Then
                        ' GetGain fills the three shared gain fields, which the gain properties
                        ' also write. This keeps them in line with the camera before any one
                        ' channel is changed.
                        SelectedCamera.GetGain(_redGain, _greenGain, _blueGain)

                        Dim GainValue As Decimal = New Decimal(0)

                        Try

                            ' A raw gain of 4096 shows as 1.0 in the spinner, and 6144 shows as
                            ' 1.5; the value-changed handlers multiply by &H1000 to go back.
                            GainValue = Convert.ToDecimal(_redGain) / 4096
                            ' Setting Value throws when the result lies outside the spinner's
                            ' Minimum/Maximum. The empty Catch then skips the track bar line too,
                            ' and leaves the other channels unaffected. Changing Value also raises
                            ' the spinner's ValueChanged event.
                            RedGainNumericUpDown.Value = GainValue
                            RedGainTrackBar.Value = _redGain

                        Catch

                        End Try

                        Try

                            GainValue = Convert.ToDecimal(_greenGain) / 4096
                            GreenGainNumericUpDown.Value = GainValue
                            GreenGainTrackBar.Value = _greenGain

                        Catch

                        End Try

                        Try

                            GainValue = Convert.ToDecimal(_blueGain) / 4096
                            BlueGainNumericUpDown.Value = GainValue
                            BlueGainTrackBar.Value = _blueGain

                        Catch

                        End Try

                    End If

                    'Set enable/disable status on White balance
                    RedGainNumericUpDown.Enabled = SelectedCamera.IsBayerCamera AndAlso SelectedCamera.IsOpen
                    RedGainTrackBar.Enabled = SelectedCamera.IsBayerCamera AndAlso SelectedCamera.IsOpen
                    GreenGainNumericUpDown.Enabled = SelectedCamera.IsBayerCamera AndAlso SelectedCamera.IsOpen
                    GreenGainTrackBar.Enabled = SelectedCamera.IsBayerCamera AndAlso SelectedCamera.IsOpen
                    BlueGainNumericUpDown.Enabled = SelectedCamera.IsBayerCamera AndAlso SelectedCamera.IsOpen
                    BlueGainTrackBar.Enabled = SelectedCamera.IsBayerCamera AndAlso SelectedCamera.IsOpen
                    AutoWhiteBalanceButton.Enabled = SelectedCamera.IsBayerCamera AndAlso SelectedCamera.IsOpen

                    ' The tab is tied to a stricter condition than the controls: it appears only
                    ' while acquisition runs.
                    If SelectedCamera.IsBayerCamera AndAlso SelectedCamera.IsOpen AndAlso SelectedCamera.IsAcquisitionRunning Then

                        ' The IndexOf check keeps the tab from being inserted twice when this
                        ' method runs repeatedly.
                        If tabControl1.TabPages.IndexOf(WhiteBalanceTabPage) = -1 Then

                            ' The tab shown before the insert stays the selected one.
                            Dim shownTabPage As TabPage = tabControl1.SelectedTab
                            ' Index 1 places the white balance tab directly after the first tab.
                            tabControl1.TabPages.Insert(1, WhiteBalanceTabPage)
                            tabControl1.SelectedTab = shownTabPage

                        End If

                    Else

                        'Remove the White balance tab
                        tabControl1.TabPages.Remove(WhiteBalanceTabPage)
                        ' The tab now selected in its place shows its page.
                        tabControl1.SelectedTab.Show()

                    End If

                Catch ex As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.FactoryErrorException

                    ' The status form may not exist yet, so the error is dropped rather than shown
                    ' when it is Nothing.
                    If Me.myErrorStatusForm IsNot Nothing Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Error, 0, Me.SelectedCamera.DisplayName, System.DateTime.UtcNow, ex.Message)
                    End If

                End Try

            Else

                ' With no camera selected, every white balance control is disabled and the tab is
                ' taken away, the same as for a non-Bayer camera.
                RedGainNumericUpDown.Enabled = False
                RedGainTrackBar.Enabled = False
                GreenGainNumericUpDown.Enabled = False
                GreenGainTrackBar.Enabled = False
                BlueGainNumericUpDown.Enabled = False
                BlueGainTrackBar.Enabled = False
                AutoWhiteBalanceButton.Enabled = False
                tabControl1.TabPages.Remove(WhiteBalanceTabPage)
                tabControl1.SelectedTab.Show()

            End If


        End Sub

        ''' <summary>
        ''' Stops image acquisition and restores the cursor afterwards. With Ctrl held it stops
        ''' every connected camera but leaves their video tab pages in place. Otherwise it stops
        ''' SelectedCamera, removes and disposes its video tab, and adds a stop step to a script
        ''' being recorded. StartAcquisitionToolStripButton_Click also calls it, with Nothing
        ''' arguments, to undo a failed start.
        ''' </summary>
        Public Sub StopAcquisitionToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

            Dim srcCursor As Cursor = System.Windows.Forms.Cursor.Current
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' Same Ctrl test as in the start handler: bit &H80 of GetKeyState is set while the key
            ' is down.
            If Win32Support.GetKeyState( _
                Win32Support.VirtualKey.VK_CONTROL) And &H80 Then
                'Stop all opened cameras
                For Each cam As Elvimex_FactoryDotNET.CCamera In factory.CameraList
                    ' Only connected cameras are told to stop; cameras that are not running are
                    ' not filtered out here.
                    If cam.ConnectionStatus = EDeviceConnectionType.Ok Then
                        cam.StopImageAcquisition()
                    End If
                Next
                ' The navigation and info windows are hidden, not closed, so a later start can
                ' Show them again.
                If myNavigationForm.Visible = True Then
                    myNavigationForm.Hide()
                End If
                If myInfoForm.Visible = True Then
                    myInfoForm.Hide()
                End If

                If Not SelectedCamera Is Nothing Then
                    ' After a stop, Start depends only on the camera being connected with at least
                    ' one data stream, and Stop is always disabled.
                    StartAcquisitionToolStripButton.Enabled = SelectedCamera.ConnectionStatus = EDeviceConnectionType.Ok AndAlso SelectedCamera.NumOfDataStreams <> 0

                    PauseSnapStripButton.Enabled = SelectedCamera.ConnectionStatus = EDeviceConnectionType.Ok AndAlso SelectedCamera.NumOfDataStreams > 0 AndAlso Not SelectedCamera.IsReadOnly
                    StopAcquisitionToolStripButton.Enabled = False
                    SnapToolStripButton.Enabled = SelectedCamera.IsLastFrameAvailable
                    FeaturePropertyGrid.Refresh()

                    UpdateWhiteBalanceValues()
                    UpdateProcessing()
                End If
            Else

                If Not SelectedCamera Is Nothing Then


                    ' Acquisition is stopped before the tab is disposed, so the window handle
                    ' given to the wrapper at start is released only after the camera stops using
                    ' it.
                    SelectedCamera.StopImageAcquisition()

                    'Remove PictureBox from TabsList?
                    Dim CamIsOpen As Boolean = False
                    Dim tabtoremove As TabPage = Nothing
                    ' Finds the video tab by the camera stored in Tag. As in the start handler,
                    ' with duplicate pages only the last match is removed.
                    For TabIndex As Integer = 0 To tabControl1.TabPages.Count - 1
                        If CType(tabControl1.TabPages.Item(TabIndex).Tag, CCamera) Is SelectedCamera Then
                            CamIsOpen = True
                            tabtoremove = tabControl1.TabPages.Item(TabIndex)
                        End If
                    Next
                    If CamIsOpen Then
                        tabControl1.TabPages.Remove(tabtoremove)
                        ' Removing a page from the collection does not free it, so Dispose
                        ' releases the page and its PictureBox or Panel.
                        tabtoremove.Dispose()
                    End If

                    If myNavigationForm.Visible = True Then
                        myNavigationForm.Hide()
                    End If
                    If myInfoForm.Visible = True Then
                        myInfoForm.Hide()
                    End If

                    StartAcquisitionToolStripButton.Enabled = SelectedCamera.ConnectionStatus = EDeviceConnectionType.Ok AndAlso SelectedCamera.NumOfDataStreams <> 0

                    PauseSnapStripButton.Enabled = SelectedCamera.ConnectionStatus = EDeviceConnectionType.Ok AndAlso SelectedCamera.NumOfDataStreams > 0 AndAlso Not SelectedCamera.IsReadOnly
                    StopAcquisitionToolStripButton.Enabled = False
                    SnapToolStripButton.Enabled = SelectedCamera.IsLastFrameAvailable
                    FeaturePropertyGrid.Refresh()
                    UpdateWhiteBalanceValues()
                    UpdateProcessing()

                    ' The stop step is added only while a script is being recorded.
                    If Not currentScript Is Nothing Then

                        If isScriptRecording Then

                            currentScript.AppendStopImageAcquisition()

                        End If

                    End If

                End If

            End If
            System.Windows.Forms.Cursor.Current = srcCursor


        End Sub

        ''' <summary>
        ''' Keeps the node info window and the wizard button in step with the property grid
        ''' selection. It acts only on rows backed by a PropertySpecDescriptor; other rows leave
        ''' both unchanged.
        ''' </summary>
        Private Sub FeaturePropertyGrid_SelectedGridItemChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.SelectedGridItemChangedEventArgs)

            If TypeOf e.NewSelection.PropertyDescriptor Is Ralvavan.Windows.Forms.PropertyBag.PropertySpecDescriptor Then

                Dim TempProperty As Ralvavan.Windows.Forms.PropertyBag.PropertySpecDescriptor = TryCast(e.NewSelection.PropertyDescriptor, Ralvavan.Windows.Forms.PropertyBag.PropertySpecDescriptor)

                If Not TempProperty Is Nothing Then

                    ' Rows whose item has no node leave the node info window and the wizard button
                    ' as they were.
                    If Not TempProperty.item.Node Is Nothing Then

                        If Not myNodeInfoForm Is Nothing Then
                            myNodeInfoForm.UpdateDisplay(TempProperty.item.Node)
                        End If

                        ' The wizard button is enabled only for properties whose item has a
                        ' wizard.
                        If TempProperty.item.HasWizard Then

                            WizardToolStripButton.Enabled = True

                        Else

                            WizardToolStripButton.Enabled = False

                        End If

                    End If

                Else

                    If Not myNodeInfoForm Is Nothing Then
                        myNodeInfoForm.UpdateDisplay(Nothing)
                    End If

                    WizardToolStripButton.Enabled = False

                End If

            End If

        End Sub

        ''' <summary>
        ''' Runs as the main form closes. In order, it deals with an active script recording, offers
        ''' to save changed settings, closes the child forms while logging a stop message, and
        ''' finally closes the factory layer. Closing the factory last means no form is still using
        ''' a camera when the layer goes away.
        ''' </summary>
        Private Sub TelriVexForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)

            ' The grid is cleared before anything else so that it no longer holds the camera
            ' feature objects during shutdown.
            Me.FeaturePropertyGrid.SelectedObjects = Nothing
            UpdateSearchList()

            ' Answering Yes runs the normal stop-record handler, which handles the saving.
            ' Answering No drops the recording and resets the four script menu items to their
            ' not-recording state.
            If isScriptRecording Then
                'Warn user!
                If MessageBox.Show(Me, "A Script file is currently being recorded!" & ControlChars.Lf & _
                "Do you want to save the Script file before terminating the application?", "Script recording warning!", _
                MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                    'Stop recording the Script stream
                    stopRecordToolStripMenuItem_Click(Nothing, Nothing)
                Else
                    'Stop recording the Script stream, without saving file by force!
                    isScriptRecording = False
                    recordScriptToolStripMenuItem.Enabled = Not isScriptRecording
                    stopRecordToolStripMenuItem.Enabled = isScriptRecording
                    appendScritpToolStripMenuItem.Enabled = isScriptRecording
                    addScriptDelayToolStripMenuItem.Enabled = isScriptRecording
                End If
            End If

            ' Changed settings are saved only if the user answers Yes. The transport registry
            ' files are written only on that Yes, and only for the 32-bit or 64-bit list whose own
            ' Changes flag is set.
            If mySettings.Changes = True Then

                If MessageBox.Show(Me, "The Settings has been changed! Do you want to save settings to disk?", _
                                    "Camera Control Tool", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Windows.Forms.MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then

                    ' The path comes from the ELVIMEX_SDK_DATA environment variable. If that variable
                    ' is unset, the concatenation yields "\Settings.xml" at the root of the
                    ' current drive.
                    Settings.SaveSettings(mySettings, System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\Settings.xml")

                    If mySettings.TransportLayerList32.Changes = True Then
                        ' The edited transport layer list is copied into the registry object
                        ' first, because SaveSettings writes the registry object and not the
                        ' settings.
                        myTransportRegistry32.TransportLayerList = mySettings.TransportLayerList32
                        TransportRegistry.SaveSettings(myTransportRegistry32, System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\Registry_32.xml")
                    End If
                    If mySettings.TransportLayerList64.Changes = True Then
                        myTransportRegistry64.TransportLayerList = mySettings.TransportLayerList64
                        TransportRegistry.SaveSettings(myTransportRegistry64, System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\Registry_64.xml")
                    End If

                End If

            End If

            ' The flag is set before the child forms close, so any code that reads it during the
            ' Close calls below already sees shutdown in progress.
            ClosingDown = True

            'Close down all forms
            If Not myNodeInfoForm Is Nothing Then myNodeInfoForm.Close()
            If Not myNavigationForm Is Nothing Then myNavigationForm.Close()
            If Not myInfoForm Is Nothing Then myInfoForm.Close()
            ' The stop message, with product name, assembly version and computer name, is added to
            ' the status form before that form is closed, so it is its last entry.
            If Not myErrorStatusForm Is Nothing Then
                myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Information, 0, "", System.DateTime.UtcNow, System.Windows.Forms.Application.ProductName & " version: " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString & " stopping on " & System.Windows.Forms.SystemInformation.ComputerName)
                ' Any exception from closing the status form is swallowed so that the remaining
                ' forms and the factory still get closed.
                Try
                    myErrorStatusForm.Close()
                Catch

                End Try
            End If
            ' These two forms may already have been closed and disposed by the user; calling Close
            ' on a disposed form is avoided.
            If Not myRegisterAccessForm Is Nothing Then
                If myRegisterAccessForm.IsDisposed = False Then myRegisterAccessForm.Close()
            End If
            If Not myActionCommandForm Is Nothing Then
                If myActionCommandForm.IsDisposed = False Then myActionCommandForm.Close()
            End If


            'Close down factory layer
            If Not factory Is Nothing Then factory.Close()

        End Sub

#Region "White Balance"

        ''' <summary>
        ''' Stores the red gain and writes all three gains to the selected camera in one SetGain
        ''' call, then reloads the values and controls from the camera. If no camera is selected the
        ''' value is kept only in the field, and is sent with the next gain change.
        ''' </summary>
        Public WriteOnly Property RedGainValue() As UInteger

            Set(ByVal value As UInteger)

                _redGain = value

                If Not Me.SelectedCamera Is Nothing Then

                    SelectedCamera.SetGain(_redGain, _greenGain, _blueGain)


                End If

                UpdateWhiteBalanceValues()

            End Set

        End Property

        ''' <summary>
        ''' Same as the red gain, for the green channel: store the field, send all three gains,
        ''' refresh.
        ''' </summary>
        Public WriteOnly Property GreenGainValue() As UInteger

            Set(ByVal value As UInteger)

                _greenGain = value

                If Not Me.SelectedCamera Is Nothing Then

                    SelectedCamera.SetGain(_redGain, _greenGain, _blueGain)


                End If

                UpdateWhiteBalanceValues()

            End Set

        End Property

        ''' <summary>
        ''' Same as the red gain, for the blue channel: store the field, send all three gains,
        ''' refresh.
        ''' </summary>
        Public WriteOnly Property BlueGainValue() As UInteger

            Set(ByVal value As UInteger)

                _blueGain = value

                If Not Me.SelectedCamera Is Nothing Then

                    SelectedCamera.SetGain(_redGain, _greenGain, _blueGain)


                End If

                UpdateWhiteBalanceValues()

            End Set

        End Property

        ''' <summary>
        ''' Turns the spinner's value back into a raw gain by multiplying by &amp;H1000 (4096). For
        ''' example 1.25 becomes 5120. Convert.ToUInt32 rounds any fraction to the nearest integer,
        ''' so 1.0001 gives 4096.
        ''' </summary>
        Private Sub RedGainNumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

            ' CType assumes the sender is a NumericUpDown; the value is read from the sender, not
            ' from the red spinner field.
            Dim GainValue As Decimal = CType(sender, NumericUpDown).Value * &H1000

            RedGainValue = System.Convert.ToUInt32(GainValue)

        End Sub

        Private Sub GreenGainNumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

            Dim GainValue As Decimal = CType(sender, NumericUpDown).Value * &H1000

            GreenGainValue = System.Convert.ToUInt32(GainValue)

        End Sub

        Private Sub BlueGainNumericUpDown_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

            Dim GainValue As Decimal = CType(sender, NumericUpDown).Value * &H1000

            BlueGainValue = System.Convert.ToUInt32(GainValue)

        End Sub

        ''' <summary>
        ''' The track bar works in raw gain units, so its position is passed through unscaled. A
        ''' position of 4096 appears as 1.0 in the spinner once UpdateWhiteBalanceValues runs.
        ''' </summary>
        Private Sub RedGainTrackBar_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)

            ' The Integer position is turned into text and parsed as a UInteger; a negative
            ' position would make the parse throw.
            RedGainValue = UInteger.Parse(CType(sender, TrackBar).Value.ToString)

        End Sub

        ''' <summary>
        ''' Raw green gain from the track bar, passed through unscaled as for red.
        ''' </summary>
        Private Sub GreenGainTrackBar_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)

            GreenGainValue = UInteger.Parse(CType(sender, TrackBar).Value.ToString)

        End Sub

        ''' <summary>
        ''' Raw blue gain from the track bar, passed through unscaled as for red.
        ''' </summary>
        Private Sub BlueGainTrackBar_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)

            BlueGainValue = UInteger.Parse(CType(sender, TrackBar).Value.ToString)

        End Sub

#End Region

    End Class

End Namespace
