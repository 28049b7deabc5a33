' Drives the main form's property-grid and tree context menus, toolbar actions, script recording,
' running and validation, zoom and pan forwarding, and register-level unlock and save commands for
' the selected camera. Most handlers act on SelectedCamera, do nothing when it is Nothing, and
' refresh FeaturePropertyGrid after changing the device. Recording state is shared through
' isScriptRecording and currentScript. Record creates an empty script and sets the flag, append
' and delay add to it only while the flag is set, and stop clears the flag and offers to save.
' timer4 polls script progress and, after a run ends, handles the tree node under
' LastMousePosition again. Register commands report to myErrorStatusForm when it exists, and most
' also show a message box.
Imports System.Runtime.InteropServices
Imports Elvimex_FactoryDotNET
Imports ZedGraph

Namespace TelriVex
Partial Public Class TelriVexForm
    Inherits System.Windows.Forms.Form
    Implements ILoggingForm

    ''' <summary>
    ''' Resets the selected grid property to its default through its descriptor, but only when the
    ''' descriptor allows a reset. It then refreshes the grid so the new value is displayed. The
    ''' Opening handler below cancels the menu unless a reset is possible, so this normally runs
    ''' with an item selected.
    ''' </summary>
    Private Sub restoreToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim selectedItem As GridItem = Me.FeaturePropertyGrid.SelectedGridItem
        If selectedItem.PropertyDescriptor.CanResetValue(FeaturePropertyGrid.SelectedObject) Then
            selectedItem.PropertyDescriptor.ResetValue(FeaturePropertyGrid.SelectedObject)
            Me.FeaturePropertyGrid.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Lets the reset menu open only when three things hold: a grid item is selected, its
    ''' descriptor is a PropertySpecDescriptor, and that descriptor can reset the value. In every
    ''' other case e.Cancel is set and the menu stays closed.
    ''' </summary>
    Private Sub ResetValueContextMenuStrip_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        If Me.FeaturePropertyGrid.SelectedGridItem IsNot Nothing Then
            Dim selectedItem As GridItem = Me.FeaturePropertyGrid.SelectedGridItem

            Dim pd As Ralvavan.Windows.Forms.PropertyBag.PropertySpecDescriptor = TryCast(selectedItem.PropertyDescriptor, Ralvavan.Windows.Forms.PropertyBag.PropertySpecDescriptor)

            If pd IsNot Nothing Then
                If pd.CanResetValue(Me.FeaturePropertyGrid.SelectedObject) Then
                    ' The caption shows the default that a reset will apply. For example, a
                    ' default value of 100 gives "Reset -> (100)".
                    Me.restoreToolStripMenuItem.Text = "Reset -> (" & pd.item.DefaultValue.ToString() & ")"
                    Me.restoreToolStripMenuItem.Enabled = True
                Else
                    Me.restoreToolStripMenuItem.Enabled = False
                    ' Disabling the item alone would still show a menu with nothing usable, so
                    ' opening is cancelled as well.
                    e.Cancel = True
                End If
            Else
                e.Cancel = True
            End If
        Else
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Load only enables StartupTimer, so whatever that timer's tick does runs after Load has
    ''' returned rather than inside it.
    ''' </summary>
    Private Sub TelriVexForm_Load(ByVal sender As Object, ByVal e As EventArgs)
        Me.StartupTimer.Enabled = True
    End Sub

    Private Sub AboutToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim about As New AboutBox1()

        ' Shown modeless with this form as owner, so the main window stays usable while the box is
        ' open.
        about.Show(Me)
    End Sub

    ''' <summary>Used by the NodeInfoForm when it gets closed directly on the controlbox</summary>
    Friend Sub SetNodeInfoFormState(ByVal p As Boolean)
        NodeInfoToolStripButton.Checked = p
    End Sub

    Private Sub RefreshToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If SelectedCamera IsNot Nothing Then
            ' The camera's nodes are invalidated through its handle before the grid is refreshed.
            ' With no camera selected, neither step runs.
            Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_Camera_InvalidateNodes(SelectedCamera.CameraHandle)
            Me.FeaturePropertyGrid.Refresh()
        End If
    End Sub

    Private Sub TreeViewContextMenuStrip_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Menu state is rebuilt each time the menu opens, so it reflects the node selected at that
        ' moment.
        HandleContextMenuStrip()
    End Sub

    ''' <summary>
    ''' Sets tree menu items from the type of the selected node's Tag. A camera Tag enables Open or
    ''' Close according to IsOpen, and enables the action-command item only for non-generic cameras.
    ''' Any other Tag disables all three camera items. With no node or no Tag, the factory items are
    ''' shown or hidden from bFactorySettings and the camera items are disabled. Factory item
    ''' visibility changes only on that last path.
    ''' </summary>
    Private Sub HandleContextMenuStrip()
        If CameraTreeView.SelectedNode IsNot Nothing AndAlso CameraTreeView.SelectedNode.Tag IsNot Nothing Then
            Dim cam As CCamera = TryCast(CameraTreeView.SelectedNode.Tag, CCamera)
            If cam IsNot Nothing Then
                ' When the same Tag also casts to CLocalDevice, Open and Close both stay disabled
                ' whatever IsOpen says.
                Dim LocalDevice As CLocalDevice = TryCast(Me.CameraTreeView.SelectedNode.Tag, CLocalDevice)
                If LocalDevice Is Nothing Then
                    If cam.IsOpen Then
                        Me.closeSelectedCameraToolStripMenuItem.Enabled = True
                        Me.OpenSelectedCameraToolStripMenuItem.Enabled = False
                    Else
                        Me.closeSelectedCameraToolStripMenuItem.Enabled = False
                        Me.OpenSelectedCameraToolStripMenuItem.Enabled = True
                    End If
                Else
                    Me.closeSelectedCameraToolStripMenuItem.Enabled = False
                    Me.OpenSelectedCameraToolStripMenuItem.Enabled = False
                End If

                ' Generic cameras never get the action-command item, whether they are open or not.
                If cam.IsGeneric Then
                    Me.sendActionCommandToolStripMenuItem.Enabled = False
                Else
                    Me.sendActionCommandToolStripMenuItem.Enabled = True
                End If
            Else
                Me.closeSelectedCameraToolStripMenuItem.Enabled = False
                Me.OpenSelectedCameraToolStripMenuItem.Enabled = False
                Me.sendActionCommandToolStripMenuItem.Enabled = False

                Dim xport As CTransportLayer = TryCast(CameraTreeView.SelectedNode.Tag, CTransportLayer)
                If xport IsNot Nothing AndAlso xport IsNot Nothing Then
                    Return
                End If

                Dim ifl As CInterfaceLayer = TryCast(CameraTreeView.SelectedNode.Tag, CInterfaceLayer)
                If ifl IsNot Nothing Then
                    Return
                End If
            End If
        Else
            '-------------------------------------------------------------------------
            ' Don't show Factory Settings menu items if they are not enabled...
            If Not bFactorySettings Then
                Me.factorySettingsToolStripSeparator.Visible = False
                Me.readWriteRegisterToolStripMenuItem.Visible = False
                Me.unlockToolStripMenuItem.Visible = False
                Me.saveFactoryToolStripMenuItem.Visible = False
                saveInAllUserAreasToolStripMenuItem.Visible = False
            Else
                Me.factorySettingsToolStripSeparator.Visible = True
                Me.readWriteRegisterToolStripMenuItem.Visible = True
                Me.unlockToolStripMenuItem.Visible = True
                Me.saveFactoryToolStripMenuItem.Visible = True
                saveInAllUserAreasToolStripMenuItem.Visible = True
            End If
            '-------------------------------------------------------------------------

            Me.closeSelectedCameraToolStripMenuItem.Enabled = False
            Me.OpenSelectedCameraToolStripMenuItem.Enabled = False
            Me.sendActionCommandToolStripMenuItem.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs a user-chosen script file on SelectedCamera under a wait cursor and a temporary status
    ''' suffix. It then refreshes the grid and shows GetScriptErrorString when the result is not
    ''' SUCCESS. The original cursor and status text are restored on every path, including when the
    ''' dialog is cancelled.
    ''' </summary>
    Private Sub runScriptToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim old_cursor As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor

        If Me.scriptOpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Dim oldStatusText As String = Me.StatusLabel.Text
            Me.StatusLabel.Text = Me.StatusLabel.Text & " - Loading script file..."
            ' DoEvents processes pending messages so the suffixed status text is painted before
            ' RunScript is called on this thread.
            System.Windows.Forms.Application.DoEvents()
            ' Message processing can reset Cursor.Current, so after the dialog and DoEvents the
            ' wait cursor is set again.
            Cursor.Current = Cursors.WaitCursor

            Dim res As CCamera.RunScriptResult = SelectedCamera.RunScript(Me.scriptOpenFileDialog1.FileName)
            Me.FeaturePropertyGrid.Refresh()
            If res <> CCamera.RunScriptResult.SUCCESS Then
                MessageBox.Show(Me, SelectedCamera.GetScriptErrorString(), "Run Script error detected!")
            End If

            Me.StatusLabel.Text = oldStatusText
            Application.DoEvents()
        End If

        Cursor.Current = old_cursor
    End Sub

    ''' <summary>
    ''' Polls script progress. While GetScriptProgress is not -1, a run is treated as active: the
    ''' progress bar and last-command label are shown, and bTickTimer4Stopped records that a run was
    ''' seen. On the first tick after progress returns to -1, the flag is cleared and the tree node
    ''' under LastMousePosition goes through HandleCameraTreeView_MouseClick once.
    ''' </summary>
    Private Sub timer4_Tick(ByVal sender As Object, ByVal e As EventArgs)
        If SelectedCamera IsNot Nothing AndAlso SelectedCamera.GetScriptProgress() <> -1 Then
            Me.bTickTimer4Stopped = True

            Try
                Me.scriptProgressBar.Visible = True
                ' Progress is read a second time here, so it can differ from the value tested
                ' above. A value outside the bar's Minimum to Maximum range raises
                ' ArgumentOutOfRangeException, which is caught and skips the rest of this tick.
                Me.scriptProgressBar.Value = SelectedCamera.GetScriptProgress()

                Me.scriptLastCommand.Visible = True
                Dim lastcmd As CCamera.Command = SelectedCamera.GetScriptLastCommand()

                ' With no command yet, the label keeps whatever text it last had.
                If lastcmd IsNot Nothing Then
                    Me.scriptLastCommand.Text = "Last command: '" & lastcmd.FeatureName.ToString() & "' = '" & lastcmd.FeatureValue.ToString() & "'"
                End If
            Catch ex As System.IndexOutOfRangeException
            Catch ex As System.ArgumentOutOfRangeException
            End Try
        Else
            Me.scriptProgressBar.Visible = False
            Me.scriptLastCommand.Visible = False
            ' The flag limits the tree re-click to once per run instead of repeating it on every
            ' idle tick.
            If Me.bTickTimer4Stopped Then
                Me.bTickTimer4Stopped = False
                If SelectedCamera IsNot Nothing Then
                    Dim node As TreeNode = Me.CameraTreeView.GetNodeAt(Me.LastMousePosition)
                    Me.HandleCameraTreeView_MouseClick(node)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens a helper dialog chosen by the name of the node behind the selected grid item. LUTIndex
    ''' and LUTValue open the LUT editor, the five trigger names open the trigger wizard,
    ''' ExposureMode opens the other trigger wizard, and GevSCPD or PacketDelay open the
    ''' inter-packet delay dialog. Any other name does nothing. Each dialog is modal and is disposed
    ''' once it closes.
    ''' </summary>
    Private Sub WizardToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Fetch selected GridItem
        Dim gi As GridItem = Me.FeaturePropertyGrid.SelectedGridItem

        If gi IsNot Nothing Then ' Validate selected griditem is available
            ' Get GridItem property descriptor
            Dim selectedItem As Ralvavan.Windows.Forms.PropertyBag.PropertySpecDescriptor = CType(gi.PropertyDescriptor, Ralvavan.Windows.Forms.PropertyBag.PropertySpecDescriptor)
            Dim node As CNode

            If selectedItem IsNot Nothing Then ' Validate selected GridItem property descriptor is available
                node = selectedItem.item.Node ' Fetch the CNode

                If node IsNot Nothing Then ' Validate selected CNode is available
                    ' String.Equals with a single argument compares ordinally, so the names must
                    ' match exactly, including letter case.
                    If node.Name.Equals("LUTIndex") OrElse node.Name.Equals("LUTValue") Then
                        ' Open LUT Editor Form when LUTIndex or LUTValue node is selected in GridView`s GridItem
                        If Me.SelectedCamera IsNot Nothing Then
                            Dim LUTEditor As New LUTEditorForm(Me.SelectedCamera)
                            LUTEditor.ShowDialog()
                            LUTEditor.Dispose()
                        End If
                    ElseIf node.Name.Equals("TriggerSelector") OrElse node.Name.Equals("TriggerMode") OrElse node.Name.Equals("TriggerSoftware") OrElse node.Name.Equals("TriggerSource") OrElse node.Name.Equals("TriggerActivation") Then
                        If Me.SelectedCamera IsNot Nothing Then
                            Dim wizardForm As New SFNCTriggerWizardForm(Me, Me.SelectedCamera)
                            wizardForm.ShowDialog()
                            wizardForm.Dispose()
                        End If
                    ElseIf node.Name.Equals("ExposureMode") Then
                        If Me.SelectedCamera IsNot Nothing Then
                            Dim wizardForm As New ELVIMEXTriggerWizardForm(Me, Me.SelectedCamera)
                            wizardForm.ShowDialog()
                            wizardForm.Dispose()
                        End If
                    ElseIf node.Name.Equals("GevSCPD") OrElse node.Name.Equals("PacketDelay") Then
                        If Me.SelectedCamera IsNot Nothing Then
                            Dim interpacketDelayForm As New InterPacketDelayForm(Me.SelectedCamera)
                            If interpacketDelayForm.ShowDialog() = DialogResult.OK Then
                                ' The dialog's InterPacketDelay is written to the node only on OK;
                                ' cancelling leaves the node unchanged.
                                selectedItem.item.Node.Value = interpacketDelayForm.InterPacketDelay
                                ' Refresh the gridview that displays the GridItems
                                Me.FeaturePropertyGrid.Refresh()
                            End If
                            interpacketDelayForm.Dispose()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

#Region "Scripting Functionality"
    ''' <summary>
    ''' Starts a fresh recording. currentScript is replaced with an empty script, so an unsaved
    ''' earlier recording is dropped. The split button turns red and the menu flips so that only
    ''' stop, append and delay are enabled. Without a selected camera nothing changes.
    ''' </summary>
    Private Sub recordScriptToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        If SelectedCamera IsNot Nothing Then
            createScriptToolStripSplitButton.Image = Properties.Resources.red_ball
            currentScript = New CCamera.Script()
            isScriptRecording = True

            recordScriptToolStripMenuItem.Enabled = Not isScriptRecording
            stopRecordToolStripMenuItem.Enabled = isScriptRecording
            appendScritpToolStripMenuItem.Enabled = isScriptRecording
            addScriptDelayToolStripMenuItem.Enabled = isScriptRecording
        End If
    End Sub

    ''' <summary>
    ''' Ends recording and offers to save when at least one command was recorded; an empty script
    ''' only produces a warning. The menu items are reset after the If even when no recording was
    ''' active, so the menu always ends in the not-recording state.
    ''' </summary>
    Private Sub stopRecordToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        If isScriptRecording Then
            isScriptRecording = False
            If currentScript.CommandList.Count > 0 Then
                If Me.scriptSaveFileDialog.ShowDialog(Me) = DialogResult.OK Then
                    CCamera.Script.SaveScript(Me.scriptSaveFileDialog.FileName, currentScript)
                End If
            Else
                MessageBox.Show(Me, "No commands has been recorded in the Script!" & ChrW(10) & "No Script file will be saved.", "Script recording warning!")
            End If
        End If

        recordScriptToolStripMenuItem.Enabled = Not isScriptRecording
        stopRecordToolStripMenuItem.Enabled = isScriptRecording
        appendScritpToolStripMenuItem.Enabled = isScriptRecording
        addScriptDelayToolStripMenuItem.Enabled = isScriptRecording
    End Sub

    ''' <summary>
    ''' Follows the same steps as runScriptToolStripMenuItem_Click, with one addition:
    ''' UpdateTreeView is called after the run and before the status text is restored.
    ''' </summary>
    Private Sub runScriptToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim old_cursor As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor

        If Me.scriptOpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Dim oldStatusText As String = Me.StatusLabel.Text
            Me.StatusLabel.Text = Me.StatusLabel.Text & " - Loading script file..."
            System.Windows.Forms.Application.DoEvents()
            Cursor.Current = Cursors.WaitCursor

            Dim res As CCamera.RunScriptResult = SelectedCamera.RunScript(Me.scriptOpenFileDialog1.FileName)
            Me.FeaturePropertyGrid.Refresh()
            If res <> CCamera.RunScriptResult.SUCCESS Then
                MessageBox.Show(Me, SelectedCamera.GetScriptErrorString(), "Run Script error detected!")
            End If

            UpdateTreeView()
            Me.StatusLabel.Text = oldStatusText
            Application.DoEvents()
        End If

        Cursor.Current = old_cursor
    End Sub

    ''' <summary>
    ''' Loads a script file, checks it with ValidateScript and, when it passes, offers to run it. A
    ''' passing script can still leave text in GetScriptErrorString, and that text is shown as
    ''' warnings first. The run question defaults to No (Button2), so pressing Enter does not start
    ''' the script.
    ''' </summary>
    Private Sub validateScriptToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        If SelectedCamera IsNot Nothing Then
            If Me.scriptOpenFileDialog1.ShowDialog(Me) = DialogResult.OK Then
                ' LoadScript returning Nothing is reported as a failure to read the file.
                Dim script As CCamera.Script = CCamera.Script.LoadScript(Me.scriptOpenFileDialog1.FileName)

                If script IsNot Nothing Then
                    If SelectedCamera.ValidateScript(script) Then
                        ' It may be a valid script, but write a warning if there may be problems with the script.
                        If Not SelectedCamera.GetScriptErrorString().Equals("") Then
                            MessageBox.Show(Me, SelectedCamera.GetScriptErrorString(), "Script warning(s) detected!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If

                        Dim dRes As DialogResult = MessageBox.Show(Me, "The Script is valid to be run on the selected camera!" & ChrW(10) & "Do you want to run the Script now?", _
                                                                   "Script validation", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)

                        If dRes = DialogResult.Yes Then
                            ' This overload runs the already loaded Script object rather than
                            ' re-reading the file.
                            Dim res As CCamera.RunScriptResult = SelectedCamera.RunScript(script)
                            Me.FeaturePropertyGrid.Refresh()

                            If res <> CCamera.RunScriptResult.SUCCESS Then
                                MessageBox.Show(Me, SelectedCamera.GetScriptErrorString(), "Script error(s) detected!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                        End If
                    Else
                        MessageBox.Show(Me, SelectedCamera.GetScriptErrorString(), "Script validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Else
                    MessageBox.Show(Me, "Unable to load Script file from disk!", "Script validation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' While recording, adds the commands of a validated script file to the end of currentScript in
    ''' their file order. A file that fails to load or validate adds nothing, and warnings are shown
    ''' without stopping the append.
    ''' </summary>
    Private Sub appendScritpToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        If isScriptRecording AndAlso currentScript IsNot Nothing AndAlso Me.scriptOpenFileDialog1.ShowDialog() = DialogResult.OK Then
            Dim script As CCamera.Script = CCamera.Script.LoadScript(Me.scriptOpenFileDialog1.FileName)

            If script IsNot Nothing Then
                If SelectedCamera.ValidateScript(script) Then
                    ' It may be a valid script, but write a warning if there may be problems with the script.
                    If Not SelectedCamera.GetScriptErrorString().Equals("") Then
                        MessageBox.Show(Me, SelectedCamera.GetScriptErrorString(), "Script warning(s) detected!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                    ' AddRange appends, so commands recorded earlier keep their place ahead of the
                    ' imported ones.
                    currentScript.CommandList.AddRange(script.CommandList)
                Else
                    MessageBox.Show(Me, SelectedCamera.GetScriptErrorString(), "Script validation error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Else
                MessageBox.Show(Me, "Unable to load Script file from disk!", "Script load error!", MessageBoxButtons.OK, MessageBoxIcon.[Error])
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends a delay of the dialog's DelayMs value to the script being recorded. This happens
    ''' only during a recording and only when the user confirms.
    ''' </summary>
    Private Sub addScriptDelayToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        If currentScript IsNot Nothing AndAlso isScriptRecording Then
            Dim addDelayForm As New AddDelayForm()
            If addDelayForm.ShowDialog(Me) = DialogResult.OK Then
                currentScript.AppendDelay(addDelayForm.DelayMs)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clicking the button face toggles recording by calling the stop or record handler directly.
    ''' Those handlers never read sender or e, so passing Nothing is enough.
    ''' </summary>
    Private Sub createScriptToolStripSplitButton_ButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        If isScriptRecording Then
            stopRecordToolStripMenuItem_Click(Nothing, Nothing)
        Else
            recordScriptToolStripMenuItem_Click(Nothing, Nothing)
        End If
    End Sub

#End Region

    ' Implement Zooming functionality
    Public Sub ZoomIn()
        ' ModifierKeys is read at call time: with Shift held, 10 is passed to the camera's zoom
        ' overload, otherwise the parameterless overload is used.
        If SelectedCamera IsNot Nothing Then
            If (ModifierKeys And Keys.Shift) = Keys.Shift Then
                SelectedCamera.ZoomIn(10)
            Else
                SelectedCamera.ZoomIn()
            End If
        End If
    End Sub
    Public Sub ZoomOut()
        If SelectedCamera IsNot Nothing Then
            If (ModifierKeys And Keys.Shift) = Keys.Shift Then
                SelectedCamera.ZoomOut(10)
            Else
                SelectedCamera.ZoomOut()
            End If
        End If
    End Sub

    Public Sub ZoomReset()
        ' Reset has no Shift variant; it always calls the single ZoomReset.
        If SelectedCamera IsNot Nothing Then
            SelectedCamera.ZoomReset()
        End If
    End Sub

    ' Implement Panning functionality
    Friend Sub NavigateLeftUp()
        ' Every pan method below follows the zoom pattern: Shift calls the overload with 10, no
        ' Shift calls the parameterless one, and no camera means no action.
        If SelectedCamera IsNot Nothing Then
            If (ModifierKeys And Keys.Shift) = Keys.Shift Then
                SelectedCamera.NavigateLeftUp(10)
            Else
                SelectedCamera.NavigateLeftUp()
            End If
        End If
    End Sub
    Friend Sub NavigateUp()
        If SelectedCamera IsNot Nothing Then
            If (ModifierKeys And Keys.Shift) = Keys.Shift Then
                SelectedCamera.NavigateUp(10)
            Else
                SelectedCamera.NavigateUp()
            End If
        End If
    End Sub
    Friend Sub NavigateRightUp()
        If SelectedCamera IsNot Nothing Then
            If (ModifierKeys And Keys.Shift) = Keys.Shift Then
                SelectedCamera.NavigateRightUp(10)
            Else
                SelectedCamera.NavigateRightUp()
            End If
        End If
    End Sub
    Friend Sub NavigateLeft()
        If SelectedCamera IsNot Nothing Then
            If (ModifierKeys And Keys.Shift) = Keys.Shift Then
                SelectedCamera.NavigateLeft(10)
            Else
                SelectedCamera.NavigateLeft()
            End If
        End If
    End Sub
    Friend Sub NavigateCenter()
        ' Centering takes no step size, so Shift is ignored here.
        If SelectedCamera IsNot Nothing Then
            SelectedCamera.NavigateCenter()
        End If
    End Sub
    Friend Sub NavigateRight()
        If SelectedCamera IsNot Nothing Then
            If (ModifierKeys And Keys.Shift) = Keys.Shift Then
                SelectedCamera.NavigateRight(10)
            Else
                SelectedCamera.NavigateRight()
            End If
        End If
    End Sub
    Friend Sub NavigateLeftDown()
        If SelectedCamera IsNot Nothing Then
            If (ModifierKeys And Keys.Shift) = Keys.Shift Then
                SelectedCamera.NavigateLeftDown(10)
            Else
                SelectedCamera.NavigateLeftDown()
            End If
        End If
    End Sub
    Friend Sub NavigateDown()
        If SelectedCamera IsNot Nothing Then
            If (ModifierKeys And Keys.Shift) = Keys.Shift Then
                SelectedCamera.NavigateDown(10)
            Else
                SelectedCamera.NavigateDown()
            End If
        End If
    End Sub
    Friend Sub NavigateRightDown()
        If SelectedCamera IsNot Nothing Then
            If (ModifierKeys And Keys.Shift) = Keys.Shift Then
                SelectedCamera.NavigateRightDown(10)
            Else
                SelectedCamera.NavigateRightDown()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a script from the camera's current settings and offers to save it under a default
    ''' name of model, MAC address and "_Settings.script". For example, model "X" with MAC "M" gives
    ''' "X_M_Settings.script". An empty script shows the same warning used for an empty recording.
    ''' </summary>
    Private Sub saveSettingsMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        If SelectedCamera IsNot Nothing Then
            Dim OldCursor As Cursor = Cursor.Current
            Cursor.Current = Cursors.WaitCursor

            Dim script As CCamera.Script = SelectedCamera.CreateSettingsScript()

            If script.CommandList.Count > 0 Then
                ' Only the file name is set, so the dialog's folder is left as it is.
                Me.scriptSaveFileDialog.FileName = SelectedCamera.ModelName & "_" & SelectedCamera.MACAddress.ToString() & "_Settings.script"

                If Me.scriptSaveFileDialog.ShowDialog(Me) = DialogResult.OK Then
                    CCamera.Script.SaveScript(Me.scriptSaveFileDialog.FileName, script)
                End If
            Else
                MessageBox.Show(Me, "No commands has been recorded in the Script!" & ChrW(10) & "No Script file will be saved.", "Script recording warning!")
            End If

            Cursor.Current = OldCursor
        End If
    End Sub

    Private Sub readWriteRegisterToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Keeps a single register form. A new one is created when none exists or the previous one
        ' was disposed by closing; otherwise the existing one is retargeted with SetCamera.
        If myRegisterAccessForm Is Nothing Then
            myRegisterAccessForm = New RegisterAccessForm(SelectedCamera)
        ElseIf myRegisterAccessForm.IsDisposed Then
            myRegisterAccessForm = New RegisterAccessForm(SelectedCamera)
        Else
            myRegisterAccessForm.SetCamera(SelectedCamera)
        End If


        If myRegisterAccessForm IsNot Nothing Then
            ' Shown modeless with this form as owner, so register access and the main window can
            ' be used together.
            myRegisterAccessForm.Show(Me)
        End If
    End Sub

    ''' <summary>
    ''' Uses the FUnlock feature when the camera has one. Only when it is absent does it fall back
    ''' to the register write, and only for manufacturers whose name contains "ELVIMEX" in any letter
    ''' case. Any other camera without FUnlock gets no action and no message.
    ''' </summary>
    Private Sub unlockToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        If SelectedCamera IsNot Nothing Then
            Dim unlockNode As CNode = SelectedCamera.GetNode("FUnlock")

            If unlockNode IsNot Nothing Then
                ' XML Feature exists, so use this one
                Try
                    ' On this path only failures are logged; success writes no log entry and shows
                    ' no message, unlike the register path below.
                    unlockNode.Value = "Unlocked"
                Catch exc As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.FactoryErrorException
                    If myErrorStatusForm IsNot Nothing AndAlso SelectedCamera IsNot Nothing Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.WARNING_TYPE, 0, SelectedCamera.DisplayName, System.DateTime.UtcNow, "Error occurred when unlocking the camera via the GenICam feature 'FUnlock'! (" & exc.Message & ")")
                    End If
                End Try
            Else
                Dim sManufacturer As String = SelectedCamera.Manufacturer.ToUpper()
                If sManufacturer.Contains("ELVIMEX") Then
                    ' The register address and value are passed as given. The returned code
                    ' chooses between an info log with a success message and a warning log
                    ' carrying the library's error text, with no message box on failure.
                    Dim res As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError = SelectedCamera.WriteRegister(&HF004, CType(&H4400165, UInt32))
                    If res = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.Success Then
                        If myErrorStatusForm IsNot Nothing AndAlso SelectedCamera IsNot Nothing Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.INFO_TYPE, 0, SelectedCamera.DisplayName, System.DateTime.UtcNow, "Camera sucessfully unlocked!")
                        End If
                        MessageBox.Show(Me, "Camera sucessfully unlocked!", "Save Status", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        If myErrorStatusForm IsNot Nothing AndAlso SelectedCamera IsNot Nothing Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.WARNING_TYPE, 0, SelectedCamera.DisplayName, System.DateTime.UtcNow, "Error occurred when Unlocking the camera! (" & Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.GetFactoryErrorString(res) & ")")
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes 0 to register &amp;HF000 and reports the returned code. Success gives an info log and
    ''' a message box; failure gives an error log and a message box, both with GetFactoryErrorString
    ''' text.
    ''' </summary>
    Private Sub saveFactoryToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        If SelectedCamera IsNot Nothing Then
            Dim res As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError = SelectedCamera.WriteRegister(&HF000, 0UI)

            If res = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.Success Then
                If myErrorStatusForm IsNot Nothing AndAlso SelectedCamera IsNot Nothing Then
                    myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.INFO_TYPE, 0, SelectedCamera.DisplayName, System.DateTime.UtcNow, "Settings sucessfully saved in Factory Area!")

                End If
                MessageBox.Show(Me, "Settings sucessfully saved in Factory Area!", "Save Status", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                If myErrorStatusForm IsNot Nothing AndAlso SelectedCamera IsNot Nothing Then
                    myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.ERROR_TYPE, 0, SelectedCamera.DisplayName, System.DateTime.UtcNow, "Error occurred when the settings were saved in Factory Area! (" & Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.GetFactoryErrorString(res) & ")")
                End If

                MessageBox.Show(Me, "Error occurred when the settings were saved in Factory Area! (" & Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.GetFactoryErrorString(res) & ")", "Save Status", _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves every UserSetSelector entry except value 0 by selecting it and executing UserSetSave,
    ''' then writes register &amp;HF000 as the factory save does. Any failure sets alluserareastored
    ''' to False, and the final success report appears only when every step succeeded.
    ''' </summary>
    Private Sub saveInAllUserAreasToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Starts True and only ever moves to False, so one failed step anywhere suppresses the
        ' final success report.
        Dim alluserareastored As Boolean = True

        If SelectedCamera IsNot Nothing Then
            Dim cmd_save As CNode = SelectedCamera.GetNode("UserSetSave")
            Dim sel_set As CNode = SelectedCamera.GetNode("UserSetSelector")

            If sel_set IsNot Nothing AndAlso cmd_save IsNot Nothing Then
                For Each item As CNode.IEnumValue In sel_set.EnumValues
                    ' Entries whose value is 0 are skipped and never selected or saved.
                    If item.Value = 0 Then
                        Continue For
                    End If

                    Try
                        ' Each pass selects the entry first and then executes the command. An
                        ' exception from either call reaches the same Catch, which reports that
                        ' entry and lets the loop continue with the next one.
                        sel_set.Value = item.Value
                        cmd_save.ExecuteCommand()
                    Catch exc As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.FactoryErrorException
                        If myErrorStatusForm IsNot Nothing AndAlso SelectedCamera IsNot Nothing Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.ERROR_TYPE, 0, SelectedCamera.DisplayName, System.DateTime.UtcNow, "Error occurred when the settings were saved in All Areas! (" & exc.Message & ")")
                        End If

                        MessageBox.Show(Me, "Error occurred when the settings were saved in All Areas! (" & exc.Message & ")", "Save Status", _
                                      MessageBoxButtons.OK, MessageBoxIcon.Error)
                        alluserareastored = False
                    End Try
                Next
            Else
                ' The two missing nodes are checked separately, so a camera lacking both gets two
                ' log entries and two message boxes.
                If sel_set Is Nothing Then
                    If myErrorStatusForm IsNot Nothing AndAlso SelectedCamera IsNot Nothing Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.ERROR_TYPE, 0, SelectedCamera.DisplayName, System.DateTime.UtcNow, "Error occurred when the settings were saved in All Areas! Unable to find GenICam node with the name 'UserSetSelector'")
                    End If

                    MessageBox.Show(Me, "Error occurred when the settings were saved in All Areas! Unable to find GenICam node with the name 'UserSetSelector'", "Save Status", _
                                  MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                If cmd_save Is Nothing Then
                    If myErrorStatusForm IsNot Nothing AndAlso SelectedCamera IsNot Nothing Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.ERROR_TYPE, 0, SelectedCamera.DisplayName, System.DateTime.UtcNow, "Error occurred when the settings were saved in All Areas! Unable to find GenICam node with the name 'UserSetSave'")
                    End If

                    MessageBox.Show(Me, "Error occurred when the settings were saved in All Areas! Unable to find GenICam node with the name 'UserSetSave'", "Save Status", _
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If

                alluserareastored = False
            End If

            ' The Do ... Loop While False body runs exactly once, and Exit Do leaves it early
            ' after a failed write. The register write runs even when user-set saving was skipped
            ' or failed.
            Do
                Dim res As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError = SelectedCamera.WriteRegister(&HF000, 0UI)

                If res <> Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError.Success Then
                    If myErrorStatusForm IsNot Nothing AndAlso SelectedCamera IsNot Nothing Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.ERROR_TYPE, 0, SelectedCamera.DisplayName, System.DateTime.UtcNow, "Error occurred when the settings were saved in Factory Area! (" & Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.GetFactoryErrorString(res) & ")")
                    End If

                    MessageBox.Show(Me, "Error occurred when the settings were saved in Factory Area! (" & Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.GetFactoryErrorString(res) & ")", "Save Status", _
                                  MessageBoxButtons.OK, MessageBoxIcon.Error)

                    alluserareastored = False
                    Exit Do
                End If
            Loop While False

            ' If not all areas stored...
            If alluserareastored = False Then
                ' Each failure was already reported when it happened, so nothing more is shown
                ' here.
                Exit Sub
            Else
                If myErrorStatusForm IsNot Nothing AndAlso SelectedCamera IsNot Nothing Then
                    myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.INFO_TYPE, 0, SelectedCamera.DisplayName, System.DateTime.UtcNow, "Settings sucessfully saved in All Areas!")
                End If
                MessageBox.Show(Me, "Settings sucessfully saved in All Areas!", "Save Status", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

End Class
End Namespace
