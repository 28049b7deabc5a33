' Applies edited user settings and feature-grid edits to the main form, the connected cameras, the
' factory's logging and the saved settings file, and runs the periodic and keyboard handlers that
' keep toolbar and menu state current. UpdateUISettings compares each NewSettings field with
' mySettings and acts only on those that differ, copying most of them into mySettings as it goes;
' it reports through the ByRef bRescanForDevices flag whether the caller should rescan. The
' feature grid handler turns specific label edits into mySettings changes, saves them to
' Settings.xml and may trigger a full hardware reload. A keyboard sequence toggles factory mode,
' which is stored in the current user's registry and read back by GetFactorySettingsEnable.
#Region "Imports"
Imports System.IO
Imports System.IO.Ports
Imports System.Threading
Imports System.ComponentModel
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Net.NetworkInformation
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Management

Imports Elvimex_FactoryDotNET
Imports Elvimex_FactoryDotNET.Elvimex_FactoryWrapper
Imports Elvimex_FactoryDotNET.PropertyGridEx


Imports TelriVex.MiscFuncs
Imports TelriVex.NodeComparer
Imports TelriVex.ColorHelper
Imports TelriVex.Win32Support

Imports Microsoft.Win32
#End Region

Namespace TelriVex
Partial Public Class TelriVexForm
    Inherits Form
#Region "Functions"

#Region "UpdateUISettings"

    '*******************************************************************************************************************
    ' Sub:		UpdateUISettings
    ' Purpose:  Applies changed user settings to the UI and the devices
    '*******************************************************************************************************************
    Private Sub UpdateUISettings(ByVal NewSettings As Settings, ByRef bRescanForDevices As Boolean)

        'Save the current cursor type
        Dim OldCursor As Cursor = Cursor.Current

        'Set the new cursor type
        Cursor.Current = Cursors.WaitCursor

        'If visibility changed
        If NewSettings.Visibility <> mySettings.Visibility Then

            'Change to new visibility
            VisibilityToolStripComboBox.Text = NewSettings.Visibility.ToString()

            'For each root tree node
            For Each cameratreeNode As TreeNode In CameraTreeView.Nodes

                'Get the local device
                Dim Camera As CCamera = TryCast(cameratreeNode.Tag, CCamera)

                'Force an update
                If (Not Camera Is Nothing) Then
                    ' Clearing Tag drops the camera's cached state so the next refresh rebuilds it
                    ' under the new visibility level.
                    Camera.Tag = Nothing
                End If

            Next

            ' Runs the combo box handler directly with no sender or arguments, so the tree and
            ' grid are rebuilt at once instead of waiting for a user selection.
            VisibilityToolStripComboBox_SelectedIndexChanged(Nothing, Nothing)

        End If

        'If there's a change in any formatting settings
        If NewSettings.HexDisplay <> mySettings.HexDisplay Then

            'Save new format value
            mySettings.HexDisplay = NewSettings.HexDisplay

            'Force an update of UI when hex display setting changes
            If (Not SelectedCamera Is Nothing) Then
                ' Passing True reopens the camera already selected so the grid redraws its values
                ' in the new format; each of the three format settings does this on its own, so
                ' two changed values reopen the camera twice.
                OpenNewSelectedCamera(SelectedCamera, True)
            End If
        End If

        If NewSettings.DisplayNotation <> mySettings.DisplayNotation Then

            'Save new setting value
            mySettings.DisplayNotation = NewSettings.DisplayNotation

            'Force an update of UI when setting changes
            If (Not SelectedCamera Is Nothing) Then
                OpenNewSelectedCamera(SelectedCamera, True)
            End If

        End If

        If NewSettings.DisplayPrecision <> mySettings.DisplayPrecision Then

            'Save new setting value
            mySettings.DisplayPrecision = NewSettings.DisplayPrecision

            'Force an update of UI when setting changes
            If (Not SelectedCamera Is Nothing) Then
                OpenNewSelectedCamera(SelectedCamera, True)
            End If

        End If

        ' A change in driver type or automatic Force IP invalidates every open device, so the
        ' selection is cleared and the caller is told to rescan; other settings never reset
        ' bRescanForDevices, which keeps the caller's value.
        If (NewSettings.PreferredDriverType <> mySettings.PreferredDriverType) OrElse (NewSettings.EnableAutomaticForceIP <> mySettings.EnableAutomaticForceIP) Then

            If NewSettings.PreferredDriverType <> mySettings.PreferredDriverType Then
                mySettings.PreferredDriverType = NewSettings.PreferredDriverType
            End If

            If NewSettings.EnableAutomaticForceIP <> mySettings.EnableAutomaticForceIP Then
                mySettings.EnableAutomaticForceIP = NewSettings.EnableAutomaticForceIP
            End If

            ' The selection and grid are emptied before UpdateSearchList so nothing still points
            ' at a device that the rescan will replace.
            SelectedTreeNodeObject = Nothing
            SelectedCamera = Nothing

            FeaturePropertyGrid.SelectedObject = Nothing
            FeaturePropertyGrid.Refresh()

            're-enumerate the search list
            UpdateSearchList()

            'tell user to rescan
            bRescanForDevices = True

            ' The factory may not exist yet; once it does, it gets the saved Force IP value so the
            ' next enumeration uses it.
            If Not factory Is Nothing Then
                factory.EnableAutoForceIP = mySettings.EnableAutomaticForceIP
            End If

        End If

        ' Logging is turned off as soon as its settings differ; the block further down turns it
        ' back on from NewSettings if EnableLogging is set.
        If mySettings.LoggingProperties <> NewSettings.LoggingProperties Then
            Elvimex_FactoryWrapper.J_DisableLogging()

            'Tell the user to rescan
            Dim logDialogResult As DialogResult
            logDialogResult = MessageBox.Show(Me, "The logging settings have been changed!" & vbLf & "Do you want to close all devices and rescan" & vbLf & "to allow the change to take effect?", "Camvex Control Tool", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            ' Only a Yes answer requests a rescan; with No the new logging settings still take
            ' effect below, without closing devices.
            If logDialogResult = DialogResult.Yes Then
               bRescanForDevices = True
            End If

        End If

        ' Only the toolbar button follows EnablePlugins here; mySettings.EnablePlugins is left as
        ' it was.
        If mySettings.EnablePlugins <> NewSettings.EnablePlugins Then

            'Enable/Disable toolstrip buttons
            ShowPluginsToolStripButton.Visible = NewSettings.EnablePlugins
            ShowPluginsToolStripButton.Enabled = NewSettings.EnablePlugins
        End If

        ' TopMost is applied at once, and PauseSnapStripButton_Click reapplies it from mySettings
        ' whenever acquisition starts.
        If mySettings.ControlToolIsTopMostWindow <> NewSettings.ControlToolIsTopMostWindow Then
            mySettings.ControlToolIsTopMostWindow = NewSettings.ControlToolIsTopMostWindow
            Me.TopMost = NewSettings.ControlToolIsTopMostWindow

        End If

        ' This block runs on every call, not only when logging settings changed, so logging is
        ' re-enabled each time the settings dialog is applied while EnableLogging is True.
        If NewSettings.LoggingProperties.EnableLogging Then

            ' A custom properties file takes priority over the individual flags; an empty path
            ' only adds a warning to the error form and leaves logging off.
            If NewSettings.LoggingProperties.UseCustomPropertiesFile Then
                If String.Empty <> NewSettings.LoggingProperties.CustomPropertiesFilePath Then
                    If EFactoryError.Error_NoError <> Elvimex_FactoryWrapper.J_EnableLoggingFromFile(NewSettings.LoggingProperties.CustomPropertiesFilePath) Then

                        If Not myErrorStatusForm Is Nothing Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Log_Warning, 0, String.Empty, DateTime.UtcNow, "Error enabling logging.")
                        End If
                    End If
                Else
                    If Not myErrorStatusForm Is Nothing Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Log_Warning, 0, String.Empty, DateTime.UtcNow, "Error enabling logging - CustomPropertiesFilePath not specified.")
                    End If
                End If

            Else
                ' With no output path nothing is enabled and no warning is added, so logging stays
                ' disabled.
                If String.Empty <> NewSettings.LoggingProperties.OutputLogFilePath Then

                    ' The old file is deleted only when at least one of GenApi, GenTL or
                    ' ClProtocol is on and AppendToFile is off. Example: GenApi on, Append off
                    ' gives True and deletes; the same with Append on gives False and keeps it.
                    ' EnableUSB alone never deletes the file.
                    Dim bDeleteLogFile As Boolean = (NewSettings.LoggingProperties.EnableGenApi OrElse NewSettings.LoggingProperties.EnableGenTL OrElse NewSettings.LoggingProperties.EnableClProtocol) AndAlso (Not NewSettings.LoggingProperties.AppendToFile)

                    If bDeleteLogFile Then
                        'Remove old log file
                        Try
                            ' The buffer and its 4096 capacity go to
                            ' J_ReplaceEnvironmentVariables, and the text left in the buffer is
                            ' the path that is checked and deleted; J_EnableLogging below still
                            ' receives the unexpanded path.
                            Dim expandedPath As New StringBuilder(4096)
                            expandedPath.Append(NewSettings.LoggingProperties.OutputLogFilePath)
                            J_ReplaceEnvironmentVariables(expandedPath, 4096UI)
                            Dim myFileInfo As New FileInfo(expandedPath.ToString)

                            ' Any failure while expanding or deleting is swallowed by the empty
                            ' Catch, so a locked or missing file does not stop logging from being
                            ' enabled.
                            If myFileInfo.Exists Then
                                myFileInfo.Delete()
                            End If
                        Catch
                        End Try

                    End If

                    ' LogLevel is passed as its enum name through ToString; a non-success return
                    ' only adds a warning and does not change any setting.
                    If EFactoryError.Error_NoError <> Elvimex_FactoryWrapper.J_EnableLogging(NewSettings.LoggingProperties.EnableGenApi, NewSettings.LoggingProperties.EnableGenTL, NewSettings.LoggingProperties.EnableClProtocol, NewSettings.LoggingProperties.EnableUSB, NewSettings.LoggingProperties.OutputLogFilePath, NewSettings.LoggingProperties.LogLevel.ToString(), NewSettings.LoggingProperties.FormatString) Then
                        If Not myErrorStatusForm Is Nothing Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Log_Warning, 0, String.Empty, DateTime.UtcNow, "Error enabling logging.")
                        End If
                    End If
                End If

            End If


        Else

            ' Reached when EnableLogging is off, so logging is disabled even if the logging
            ' settings did not change.
            Elvimex_FactoryWrapper.J_DisableLogging()
        End If

        'Update enable/disable camera image display
        If NewSettings.EnableDisplayDuringAcquisition <> mySettings.EnableDisplayDuringAcquisition Then

            'Update settings text value for each connected camera
            For Each cameratreeNode As TreeNode In CameraTreeView.Nodes
                'Get the local device
                Dim Camera As CCamera = TryCast(cameratreeNode.Tag, CCamera)

                'Force an update
                If (Not Camera Is Nothing) Then
                    ' Every root node holding a CCamera gets the new value; mySettings is updated
                    ' inside the loop, so it changes only if at least one camera node exists.
                    Camera.EnableDisplayDuringAcquisition = NewSettings.EnableDisplayDuringAcquisition
                    mySettings.EnableDisplayDuringAcquisition = NewSettings.EnableDisplayDuringAcquisition
                End If
            Next
        End If

        'Change the cursor back
        Cursor.Current = OldCursor
    End Sub


#End Region

    ''' <summary>
    ''' Starts image acquisition: with Ctrl held, on every connected camera that is not already
    ''' acquiring, otherwise on the selected camera only. It then resets the toolbar buttons and
    ''' refreshes the grid and processing panels.
    ''' </summary>
    Public Sub PauseSnapStripButton_Click(ByVal sender As Object, ByVal e As EventArgs)

        'Start the two timers
        Timer1.Enabled = True
        ' Both timers are switched on at every start, whether or not any camera actually begins
        ' acquiring.
        Timer2.Enabled = True

        ' Reapplies TopMost from the saved setting in case the window lost that state.
        If mySettings.ControlToolIsTopMostWindow Then
            Me.TopMost = True
        End If

        ' The wait cursor stays until the end of the method, covering every camera start.
        Dim OldCursor As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor

        '******************************************************************************
        ' Check to see if the ctrl-key is pressed and start all cameras if it is
        '******************************************************************************

        Dim KeyState As Short = GetKeyState(VirtualKey.VK_CONTROL)

        'Is key down
        If (KeyState And 128) <> 0 Then 'it is pressed

            ' GetKeyState returns a Short; the test checks its bit of value 128. A pressed key
            ' gives a negative value such as -128 (hex FF80), which has that bit set, while 0 or 1
            ' do not.
            For Each mCamera As CCamera In factory.CameraList

                'For each camera
                If (mCamera.ConnectionStatus = EDeviceConnectionType.Device_Connected) AndAlso (Not mCamera.IsAcquisitionRunning) Then

                    ' A count of 0 or UInteger.MaxValue is replaced by 1 before starting. Example:
                    ' 0 becomes 1; 5 stays 5.
                    If (mCamera.AcquisitionCount = 0) OrElse (UInteger.MaxValue = mCamera.AcquisitionCount) Then
                        mCamera.AcquisitionCount = 1
                    End If

                    ' The navigation form is shown only when the live video is stretched and zoom
                    ' navigation is enabled.
                    If (mCamera.StretchLiveVideo) AndAlso (mySettings.ShowZoomNavigation) Then
                        myNavigationForm.Show()
                    End If

                    ' The info window opens only when it is enabled and mouse zoom or cursor
                    ' display is on, and only if it is not already visible.
                    If (mySettings.ShowInfoWindow) Then
                        If (mySettings.EnableMouseZoom) OrElse (mySettings.EnableMouseCursorDisplay) Then
                            If Not myInfoForm.Visible Then
                                myInfoForm.Show()
                            End If
                        End If
                    End If


                    '******************************************************************************
                    ' Start the image acquisition
                    '******************************************************************************

                    If (mCamera.EnableMulticasting) Then
                        ' Multicast cameras start with their multicast address; the rest pass 0UI
                        ' in the same position.
                        mCamera.StartImageAcquisition(True, mCamera.AcquisitionBufferCount, mCamera.MulticastIPAddress)
                    Else
                        mCamera.StartImageAcquisition(True, mCamera.AcquisitionBufferCount, 0UI)
                    End If

                End If
            Next

            'Update toolstrip button states
            If Not SelectedCamera Is Nothing Then

                ' Button states are recomputed only from the selected camera, even though several
                ' cameras may have been started.
                StartAcquisitionToolStripButton.Enabled = ((SelectedCamera.ConnectionStatus = EDeviceConnectionType.Device_Connected) AndAlso (Not SelectedCamera.IsAcquisitionRunning))
                PauseSnapStripButton.Enabled = ((SelectedCamera.ConnectionStatus = EDeviceConnectionType.Device_Connected) AndAlso (SelectedCamera.IsAcquisitionRunning))
                StopAcquisitionToolStripButton.Enabled = ((SelectedCamera.ConnectionStatus = EDeviceConnectionType.Device_Connected) AndAlso (SelectedCamera.IsAcquisitionRunning))
                SnapToolStripButton.Enabled = ((SelectedCamera.ConnectionStatus = EDeviceConnectionType.Device_Connected) AndAlso (SelectedCamera.IsAcquisitionRunning))

                'Make the PropertyGrid is updated to reflect the current setting
                FeaturePropertyGrid.Refresh()

                'Update white balance values
                UpdateWhiteBalanceValues()
                UpdateProcessing()

            End If
        Else
            ' Without Ctrl held, nothing happens unless a camera is selected.
            If Not SelectedCamera Is Nothing Then
                '******************************************************************************
                ' Start the image acquisition
                '******************************************************************************
                If (SelectedCamera.AcquisitionCount = 0) OrElse (UInteger.MaxValue = SelectedCamera.AcquisitionCount) Then
                    SelectedCamera.AcquisitionCount = 1
                End If

                If (SelectedCamera.StretchLiveVideo) AndAlso (mySettings.ShowZoomNavigation) Then
                    myNavigationForm.Show()
                End If

                If (mySettings.ShowInfoWindow) Then
                    If (mySettings.EnableMouseZoom) OrElse (mySettings.EnableMouseCursorDisplay) Then

                        If Not myInfoForm.Visible Then
                            myInfoForm.Show()
                        End If

                    End If
                End If

                'if show video in tab pages
                If (myUseVideoTabPages) Then

                    ' In tab-page mode each camera's video lives in a tab page whose Tag holds
                    ' that camera, and the page is created the first time.
                    Dim bTabPageFound As Boolean = False
                    Dim mCurrentTabPage As TabPage = Nothing

                    ' The scan does not stop early; if several pages hold the same camera, the
                    ' last one wins.
                    For tabIndex As Integer = 0 To (tabControl1.TabPages.Count - 1) Step 1

                        ' CType throws on any Tag that is neither Nothing nor a CCamera, so every
                        ' tab page must hold one of those.
                        If (CType(tabControl1.TabPages(tabIndex).Tag, CCamera) Is SelectedCamera) Then
                            bTabPageFound = True
                            mCurrentTabPage = tabControl1.TabPages(tabIndex)
                        End If
                    Next

                    ' A new page is titled with the model name, plus the user name when that name
                    ' is not empty.
                    If Not (bTabPageFound) Then
                        'Add a new Tab Control if needed
                        mCurrentTabPage = New TabPage("Video - " & SelectedCamera.ModelName)

                        If Not (SelectedCamera.UserName.Equals("")) Then
                            mCurrentTabPage.Text = mCurrentTabPage.Text & " - " & SelectedCamera.UserName
                        End If

                        ' Stretched video uses one PictureBox filling the page, so the image is
                        ' scaled to the page size.
                        If (SelectedCamera.StretchLiveVideo) Then
                            mCurrentTabPage.Controls.Add(New PictureBox())
                            mCurrentTabPage.Controls(0).Dock = DockStyle.Fill
                        Else
                            ' Unstretched video puts a full-size PictureBox inside an
                            ' auto-scrolling Panel, so scroll bars appear when the sensor is
                            ' larger than the page.
                            mCurrentTabPage.Controls.Add(New Panel())
                            mCurrentTabPage.Controls(0).Dock = DockStyle.Fill
                            CType(mCurrentTabPage.Controls(0), Panel).AutoScroll = True    'Scroll if needed
                            mCurrentTabPage.Controls(0).Controls.Add(New PictureBox())
                            ' The PictureBox is sized from the Max of the camera's Width and
                            ' Height nodes. Example: maxima of 2048 and 1536 give a 2048 by 1536
                            ' box.
                            mCurrentTabPage.Controls(0).Controls(0).Width = Convert.ToInt32(SelectedCamera.GetNode("Width").Max)
                            mCurrentTabPage.Controls(0).Controls(0).Height = Convert.ToInt32(SelectedCamera.GetNode("Height").Max)

                        End If
                        mCurrentTabPage.Tag = SelectedCamera
                        tabControl1.TabPages.Add(mCurrentTabPage)
                    End If

                    '******************************************************************************
                    ' Start the image acquisition
                    '******************************************************************************

                    SelectedCamera.StartImageAcquisition(True, SelectedCamera.AcquisitionBufferCount, mCurrentTabPage.Controls(0).Handle)

                    'Resize the window the fill the entire panel!
                    Dim newImageSize As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.RECT

                    ' Acquisition was started on Controls(0), which is the PictureBox when
                    ' stretched and the Panel otherwise. The child window is then sized to the
                    ' page, or to the sensor maxima such as RECT(0, 0, 2048, 1536).
                    If (SelectedCamera.StretchLiveVideo) Then
                        newImageSize = New Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.RECT(0, 0, mCurrentTabPage.Width, mCurrentTabPage.Height)

                    Else
                        newImageSize = New Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.RECT(0, 0, Convert.ToInt32(SelectedCamera.GetNode("Width").Max), Convert.ToInt32(SelectedCamera.GetNode("Height").Max))

                    End If

                    ' WindowHandle is read after StartImageAcquisition, so the resize targets the
                    ' window created for this acquisition.
                    Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_Image_ResizeChildWindow(SelectedCamera.WindowHandle, newImageSize)

                    ' Brings the camera's video page to the front once acquisition is running.
                    tabControl1.SelectedTab = mCurrentTabPage

                Else
                    ' Without tab pages, the call is the same as in the Ctrl branch: multicast
                    ' address or 0UI.
                    If (SelectedCamera.EnableMulticasting) Then
                        SelectedCamera.StartImageAcquisition(True, SelectedCamera.AcquisitionBufferCount, SelectedCamera.MulticastIPAddress)
                    Else
                        SelectedCamera.StartImageAcquisition(True, SelectedCamera.AcquisitionBufferCount, 0UI)
                    End If
                End If

                ' These four button states are recomputed after the start, from the selected
                ' camera's connection and running state.
                StartAcquisitionToolStripButton.Enabled = ((SelectedCamera.ConnectionStatus = EDeviceConnectionType.Device_Connected) AndAlso (SelectedCamera.IsAcquisitionRunning))
                PauseSnapStripButton.Enabled = ((SelectedCamera.ConnectionStatus = EDeviceConnectionType.Device_Connected) AndAlso (SelectedCamera.IsAcquisitionRunning))
                StopAcquisitionToolStripButton.Enabled = ((SelectedCamera.ConnectionStatus = EDeviceConnectionType.Device_Connected) AndAlso (SelectedCamera.IsAcquisitionRunning))
                SnapToolStripButton.Enabled = ((SelectedCamera.ConnectionStatus = EDeviceConnectionType.Device_Connected) AndAlso (SelectedCamera.IsAcquisitionRunning))

                'Make the PropertyGrid is updated to reflect the current setting
                FeaturePropertyGrid.Refresh()

                'Update white balance values
                UpdateWhiteBalanceValues()
                UpdateProcessing()

            End If
        End If

        'Reset the cursor type
        Cursor.Current = OldCursor

    End Sub

    ''' <summary>
    ''' Keeps the grid's nested properties expanded after an edit by reselecting an ancestor of the
    ''' edited item.
    ''' </summary>
    Private Sub NodePropertyGridEx_PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs)

        'Get the selected grid item
        Dim item As GridItem = NodePropertyGridEx.SelectedGridItem

        'When this event fires, the item passed in is "deselected",
        'if it's a sub-item, we want to make sure we stay expanded,
        'so track up the tree to it's parent and select that instead
        If item.GridItemType = GridItemType.Property Then
            ' Climbs while the parent is a property or a category and stops below the root.
            ' Example: a sub-property of a property inside a category ends on that category.
            Do While item.Parent.GridItemType = GridItemType.Property OrElse item.Parent.GridItemType = GridItemType.Category
                item = item.Parent
            Loop
        End If
        ' Restoring the selection to the ancestor keeps the expanded branch open.
        If Not item Is Nothing Then
            NodePropertyGridEx.SelectedGridItem = item
        End If
    End Sub

    ''' <summary>
    ''' Turns edits to specific feature-grid labels into mySettings changes, saves them for the
    ''' selected tree object and, for some labels, offers to reload all hardware. Labels that are
    ''' not listed only resync the selected object and refresh the grid.
    ''' </summary>
    Private Sub FeaturePropertyGrid_PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs)


        Dim strMessage As String = ""
        Dim bWarningRequired As Boolean = False
        Dim bResetLayer As Boolean = False
        ' The handler blocks the UI thread for 500 ms before acting on any edit; setting this to 0
        ' skips the wait.
        Dim iSleepMilliseconds As Integer = 500

        If (iSleepMilliseconds > 0) Then
            Thread.Sleep(iSleepMilliseconds)

        End If

        'Update the tree view if a user ID is changed
        If e.ChangedItem.Label.Equals("Device User ID") Then
            ' A new user ID changes the node text, so the tree is rebuilt.
            UpdateTreeView()

            'Did the Preferred Driver type change?
        ElseIf e.ChangedItem.Label.Equals("Preferred Driver Type") Then
            ' Driver type, Force IP and access mode all set both flags: settings are saved and the
            ' reload prompt at the end is shown.
            bResetLayer = True
            bWarningRequired = True

            ' The value is matched by its text; any other text leaves PreferredDriverType
            ' unchanged.
            If e.ChangedItem.Value.ToString() = "FilterDriver" Then
                mySettings.PreferredDriverType = CFactory.EDriverType.FilterDriver

            ElseIf e.ChangedItem.Value.ToString() = "SocketDriver" Then
                mySettings.PreferredDriverType = CFactory.EDriverType.SocketDriver
            End If

        ElseIf e.ChangedItem.Label.Equals("Enable Automatic Force IP?") Then
            bResetLayer = True
            bWarningRequired = True
            ' Convert.ToBoolean accepts the grid's Boolean value or its True/False text.
            mySettings.EnableAutomaticForceIP = Convert.ToBoolean(e.ChangedItem.Value)


        ElseIf e.ChangedItem.Label.Equals("Preferred Device Access Mode") Then
            bResetLayer = True
            bWarningRequired = True

            ' The grid value is a CNode.IEnumValue; its Value goes through UInt32 before being
            ' cast to EDeviceAccessFlags.
            Dim DeviceAccessMode As CNode.IEnumValue = CType(e.ChangedItem.Value, CNode.IEnumValue)
            mySettings.PreferredDeviceAccessMode = CType(Convert.ToUInt32(DeviceAccessMode.Value), EDeviceAccessFlags)


        ElseIf e.ChangedItem.Label.Equals("Enable Subnet Conflict Warning?") Then
            ' This sets a message but not bWarningRequired, so no prompt is shown; the setting is
            ' only saved.
            bResetLayer = True
            strMessage = "Change will take effect the next time the application is started."
            mySettings.EnableSubnetConflictWarning = Convert.ToBoolean(e.ChangedItem.Value)
        ElseIf e.ChangedItem.Label.Equals("Manifest Entry Selector") Then
            bResetLayer = False

            ' The value goes through its text to a UInteger, so a non-numeric entry throws here.
            Dim newEntrySelector As UInteger = Convert.ToUInt32(e.ChangedItem.Value.ToString())

            ' The selector is applied to the selected camera and to its parent local device, and
            ' only the local device's settings are saved.
            Dim tempCamera As CCamera = TryCast(CameraTreeView.SelectedNode.Tag, CCamera)

            If (Not tempCamera Is Nothing) Then
                tempCamera.ManifestEntrySelector = newEntrySelector

                Dim tempLocalDevice As CLocalDevice = tempCamera.m_ParentLocalDevice

                If (Not tempLocalDevice Is Nothing) Then
                    tempLocalDevice.ManifestEntrySelector = newEntrySelector
                    ' The local device's settings are saved before the prompt, so they persist
                    ' even if the user declines to reload.
                    tempLocalDevice.SaveSettings()
                    strMessage = "All hardware must be closed and re-opened " + vbLf + "in order for change to take effect." + vbLf + vbLf + "Close and reload all hardware?"

                    Dim mDialogResult As DialogResult = MessageBox.Show(strMessage, "Setting change warning!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)

                    ' Returning on No skips the resync, the settings save and the grid refresh
                    ' below; Yes reloads hardware and then continues.
                    If mDialogResult = DialogResult.No Then
                        Return
                    Else
                        'close and update hardware
                        searchForCamerasToolStripMenuItem_Click(Nothing, Nothing)
                    End If

                End If


            End If


        ElseIf e.ChangedItem.Label.Equals("Install USB Driver") Then
            bResetLayer = True


            ' For this label the edited grid value is not used; the installation type comes from
            ' the selected interface layer's node.
            Dim TempInterfaceLayer As CInterfaceLayer = TryCast(CameraTreeView.SelectedNode.Tag, CInterfaceLayer)
            If Not TempInterfaceLayer Is Nothing Then

                ' If the selected node is not an interface layer, or it lacks this node,
                ' UsbInstallationType keeps its previous value.
                Dim TempNode As CNode = CNodeHandler.GetNode(TempInterfaceLayer.ItemHandle, "ElvimexUsbInstallType")

                If Not TempNode Is Nothing Then

                    ' The installation type is read from the interface layer's ElvimexUsbInstallType
                    ' node, not from the edited grid item.
                    mySettings.UsbInstallationType = CType(CType(TempNode.Value, CNode.IEnumValue).Value, UInteger)
                End If

            End If

            ' The error list is emptied after an install request whether or not a type was read.
            myErrorStatusForm.Clear()
        ElseIf e.ChangedItem.Label.Equals("Installation Type") Then
            bResetLayer = True

            ' Here the edited value itself is an IEnumValue, and its Value becomes the stored
            ' installation type.
            mySettings.UsbInstallationType = CType(CType(e.ChangedItem.Value, CNode.IEnumValue).Value, UInteger)

        End If


        ' A selected camera is resynced into its local device; a selected local device has its
        ' features rebuilt, is copied into the camera and saved.
        If Not CameraTreeView.SelectedNode Is Nothing AndAlso Not CameraTreeView.SelectedNode.Tag Is Nothing Then

            Dim tempCamera As CCamera = TryCast(CameraTreeView.SelectedNode.Tag, CCamera)
            Dim tempLocalDevice As CLocalDevice = TryCast(CameraTreeView.SelectedNode.Tag, CLocalDevice)

            If (Not tempCamera Is Nothing) Then

                'Update node object info
                SyncLocalDeviceWithCamera(tempCamera)

            ElseIf (Not tempLocalDevice Is Nothing) Then

                'Update node object info
                tempLocalDevice.Tag = Nothing
                ' Clearing Tag before UpdateGenicamFeatures makes the features be read again
                ' instead of taken from the cached Tag.
                UpdateGenicamFeatures(tempLocalDevice)

                SyncCameraWithLocalDevice(tempLocalDevice)
                tempLocalDevice.SaveSettings()


                FeaturePropertyGrid.Refresh()

            End If

            ' Settings are written only when bResetLayer is set and the selected object is an
            ' ITaggedObject. If ELVIMEX_SDK_DATA is not set, GetEnvironmentVariable returns Nothing
            ' and the path becomes \Settings.xml at the root of the current drive.
            If bResetLayer Then

                ' The same Tag reset and rebuild is applied to any ITaggedObject before mySettings
                ' is written to disk.
                Dim itemObject As ITaggedObject = TryCast(CameraTreeView.SelectedNode.Tag, ITaggedObject)

                If (Not itemObject Is Nothing) Then
                    'Update node object info
                    itemObject.Tag = Nothing
                    UpdateGenicamFeatures(itemObject)
                    Settings.SaveSettings(mySettings, Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") + "\Settings.xml")
                End If

            End If

        End If

        'Refresh the property grid
        FeaturePropertyGrid.Refresh()

        ' Only driver type, Force IP and access mode reach this prompt; No leaves the new settings
        ' saved without reloading hardware.
        If bWarningRequired Then

            strMessage = "All hardware must be closed and re-opened " + vbLf + "in order for change to take effect." + vbLf + vbLf + "Close and reload all hardware?"

            Dim mDialogResult As DialogResult = MessageBox.Show(strMessage, "Setting change warning!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)

            ' Button2 is the default, so pressing Enter answers No and avoids an accidental
            ' reload.
            If mDialogResult = DialogResult.No Then
                Return
            Else
                'close and update hardware
                searchForCamerasToolStripMenuItem_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the feature tree tab tidy while a camera is selected: named groups are collapsed once
    ''' bCollapseNodePropertyGrid is set, and the image acquisition group is expanded or collapsed
    ''' by camera type.
    ''' </summary>
    Private Sub timer2_Tick(ByVal sender As Object, ByVal e As EventArgs)

        'Get the selected camera
        Dim mCamera As CCamera = SelectedCamera

        'Make sure it's not null before using it
        If Not mCamera Is Nothing Then

            'If the feature window is selected
            If Me.tabControl1.SelectedTab.Text.Equals("Feature Tree Information") AndAlso NodePropertyGridEx.SelectedGridItem IsNot Nothing Then

                ' The flag is set by the Ctrl+Shift+F11 sequence in factory mode and is never
                ' cleared here, so these groups are collapsed again on every tick.
                If bCollapseNodePropertyGrid Then
                    'Collapse the group if needed
                    Dim mGroup As New ArrayList()
                    mGroup.Add("Asynchronous Image Recording")
                    mGroup.Add("Camera")
                    mGroup.Add("Camera configuration information (from XML-file)")
                    mGroup.Add("Camera information")
                    mGroup.Add("Device Layer")
                    mGroup.Add("Image Display")

                    ' Groups are matched by their displayed titles, so these strings must equal
                    ' the grid's category names exactly.
                    ExpandCollapseGroup(mGroup, False)
                End If

                'Expand the group if needed
                Dim mGroup2 As New ArrayList()
                mGroup2.Add("GigE Image Acquisition")

                ' Generic cameras get the acquisition group collapsed; all others get it expanded.
                If mCamera.IsGeneric Then
                    ExpandCollapseGroup(mGroup2, False)
                Else
                    ExpandCollapseGroup(mGroup2, True)
                End If

                ' The grid is refreshed only while the selected item is read-only or has no
                ' descriptor, so a value being edited is not overwritten mid-edit.
                If NodePropertyGridEx.SelectedGridItem.PropertyDescriptor Is Nothing OrElse NodePropertyGridEx.SelectedGridItem.PropertyDescriptor.IsReadOnly Then
                    NodePropertyGridEx.Refresh()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Drives blinking icons and keeps status and recording controls in step with the selected
    ''' camera and the error form.
    ''' </summary>
    Private Sub timer3_Tick(ByVal sender As Object, ByVal e As EventArgs)
        ' Toggle flips on each tick, so the icons alternate on every other tick while recording.
        Toggle = Not Toggle
        RefreshTreeViewIcons(CameraTreeView.Nodes)

        'Show red dot when recording 
        'Show script icon when not recording
        If isScriptRecording Then
            If Toggle = True Then
                createScriptToolStripSplitButton.Image = Properties.Resources.red_ball
            Else
                createScriptToolStripSplitButton.Image = Properties.Resources.scroll
            End If
        Else
            createScriptToolStripSplitButton.Image = Properties.Resources.scroll
        End If

        ' The status image changes only when the highest log type changes; values outside the
        ' three cases leave it as it was.
        If Not myErrorStatusForm Is Nothing Then
            ' myLastLogType remembers the last value shown so the image is not reassigned on every
            ' tick.
            If myErrorStatusForm.m_HighestLogType <> myLastLogType Then
                myLastLogType = myErrorStatusForm.m_HighestLogType

                Select Case myLastLogType
                    Case ElvimexLog4netAppender.LogType.Log_None
                        StatusLabel.Image = Nothing

                    Case ElvimexLog4netAppender.LogType.Log_Warning
                        StatusLabel.Image = Properties.Resources.warning

                    Case ElvimexLog4netAppender.LogType.Log_Error
                        StatusLabel.Image = Properties.Resources.red_triang

                End Select

            End If
        End If

        ' Each control is assigned only when its current state differs from the computed one,
        ' avoiding redundant UI updates every tick.
        If Not SelectedCamera Is Nothing Then

            If stopImageRecordingToolStripMenuItem.Enabled <> SelectedCamera.IsAsyncImageRecordingRunning Then
                stopImageRecordingToolStripMenuItem.Enabled = SelectedCamera.IsAsyncImageRecordingRunning
            End If

            ' Replay, save and delete are enabled only when recording has stopped and at least one
            ' image was recorded.
            If replayRecordedImagesToolStripMenuItem.Enabled <> ((Not SelectedCamera.IsAsyncImageRecordingRunning) AndAlso (SelectedCamera.TotalAsyncImagesRecordedCount > 0)) Then
                replayRecordedImagesToolStripMenuItem.Enabled = (Not SelectedCamera.IsAsyncImageRecordingRunning) AndAlso (SelectedCamera.TotalAsyncImagesRecordedCount > 0)
            End If

            If saveRecordeImagesToolStripMenuItem.Enabled <> ((Not SelectedCamera.IsAsyncImageRecordingRunning) AndAlso (SelectedCamera.TotalAsyncImagesRecordedCount > 0)) Then
                saveRecordeImagesToolStripMenuItem.Enabled = (Not SelectedCamera.IsAsyncImageRecordingRunning) AndAlso (SelectedCamera.TotalAsyncImagesRecordedCount > 0)
            End If

            If deleteRecordedImagesToolStripMenuItem.Enabled <> ((Not SelectedCamera.IsAsyncImageRecordingRunning) AndAlso (SelectedCamera.TotalAsyncImagesRecordedCount > 0)) Then
                deleteRecordedImagesToolStripMenuItem.Enabled = (Not SelectedCamera.IsAsyncImageRecordingRunning) AndAlso (SelectedCamera.TotalAsyncImagesRecordedCount > 0)
            End If

            If recordingToolStripProgressBar.Visible <> ((SelectedCamera.IsAsyncImageRecordingRunning) OrElse (SelectedCamera.TotalAsyncImagesRecordedCount > 0)) Then
                recordingToolStripProgressBar.Visible = (SelectedCamera.IsAsyncImageRecordingRunning) OrElse (SelectedCamera.TotalAsyncImagesRecordedCount > 0)
            End If
            ' The value is clamped to the bar's Maximum. Example: 1200 recorded images with
            ' Maximum 1000 show 1000.
            recordingToolStripProgressBar.Value = Math.Min(SelectedCamera.TotalAsyncImagesRecordedCount, recordingToolStripProgressBar.Maximum)

            ' While recording, the button alternates between the two record images and offers to
            ' stop; otherwise it shows the normal image and offers to start.
            If SelectedCamera.IsAsyncImageRecordingRunning Then
                If Toggle = True Then

                    If Not recordImagesToolStripSplitButton.Image.Equals(Properties.Resources.record_button) Then
                        recordImagesToolStripSplitButton.Image = Properties.Resources.record_button
                    End If

                Else
                    If Not recordImagesToolStripSplitButton.Image.Equals(Properties.Resources.record_button_green) Then
                        recordImagesToolStripSplitButton.Image = Properties.Resources.record_button_green
                    End If

                End If
                recordImagesToolStripSplitButton.Text = "Stop image recording"

            Else
                If Not recordImagesToolStripSplitButton.Image.Equals(Properties.Resources.record_button) Then
                    recordImagesToolStripSplitButton.Image = Properties.Resources.record_button
                End If
                recordImagesToolStripSplitButton.Text = "Start image recording"

            End If
        Else
            ' Without a selected camera the record button is disabled; this handler never enables
            ' it again.
            recordImagesToolStripSplitButton.Enabled = False

        End If
    End Sub

    ''' <summary>
    ''' Watches for Ctrl+Shift+F12 followed by a fixed key sequence from FactoryKeyCode to switch
    ''' factory mode on or off. In factory mode Ctrl+Shift+F11 followed by the same sequence sets
    ''' bCollapseNodePropertyGrid. Escape cancels Camera Link probing when no sequence is pending.
    ''' </summary>
    Private Sub TelriVexForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        'If the user has not yet logged in
        If Not bFactorySettings Then
            'Did the user start a sequence?
            If Not bWaitingForCode Then
                'if yes -- Set the Enable factory settings state flag
                If (e.KeyCode = Keys.F12) AndAlso (e.Control) AndAlso (e.Shift) Then
                    'Starting the sequence
                    bWaitingForCode = True
                    ' A new start always resets the index, so a second Ctrl+Shift+F12 restarts the
                    ' sequence from the beginning.
                    iCodeIndex = 0
                    _ElvimexKeyCodeType = ElvimexKeyCodeType.FactoryMode

                ElseIf (e.KeyCode = Keys.Escape) AndAlso (ConfigureCameraLinkDevices.IsProbing()) Then
                    ConfigureCameraLinkDevices.CancelProbing()
                End If
            Else
                'We've started the process and are waiting for the code sequence to finish
                Dim codeIndex As Integer = iCodeIndex
                ' The index is incremented before the comparison, so the key is compared against
                ' the old position. Example: after the start, the first key is compared with entry
                ' 0 and the index becomes 1.
                iCodeIndex += 1
                ' Any mismatching key cancels the sequence, and the start combination must be
                ' pressed again.
                If (e.KeyCode = FactoryKeyCode(codeIndex)) Then
                    ' Three matching keys in a row, entries 0 to 2, bring the index to 3 and
                    ' complete the sequence.
                    If (iCodeIndex >= 3) Then

                        'check to see what keycodetype we are waiting for next
                        If (_ElvimexKeyCodeType = ElvimexKeyCodeType.FactoryMode) Then
                            'Update user access
                            bFactorySettings = True
                            bWaitingForCode = False

                            StatusLabel.Text = "User entered password correctly! Switching to Factory Settings Mode."
                            If Not myErrorStatusForm Is Nothing Then
                                myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Log_None, 0, String.Empty, DateTime.UtcNow, StatusLabel.Text)
                            End If


                            'Setup the Factory Settings UI mode
                            'set currently selected camera
                            OpenNewSelectedCamera(SelectedCamera, True)

                            ' The title suffix is added only once, even if factory mode is entered
                            ' repeatedly.
                            If Not Me.Text.Contains(" - Factory Settings Mode Enabled!") Then
                                Me.Text &= " - Factory Settings Mode Enabled!"
                            End If

                            SetFactorySettingsEnable(bFactorySettings)

                        End If

                        ' The refresh button is shown only when a camera is selected, in both
                        ' modes.
                        If Not (SelectedCamera Is Nothing) Then
                            RefreshToolStripButton.Visible = True
                        Else
                            RefreshToolStripButton.Visible = False
                        End If

                    End If
                Else    'key not part of sequence
                    ' On a mismatch the index is left as it is; it is reset only when a new
                    ' sequence starts.
                    bWaitingForCode = False
                End If
            End If
        Else   'We are already in factory mode
            'Did the user start a sequence?
            If Not bWaitingForCode Then
                'if yes -- Set the Enable factory settings state flag
                If (e.KeyCode = Keys.F12) AndAlso (e.Control) AndAlso (e.Shift) Then
                    'Starting the sequence
                    bWaitingForCode = True
                    iCodeIndex = 0
                    _ElvimexKeyCodeType = ElvimexKeyCodeType.FactoryMode
                ElseIf (e.KeyCode = Keys.F11) AndAlso (e.Control) AndAlso (e.Shift) Then
                    'Starting the sequence
                    bWaitingForCode = True
                    iCodeIndex = 0
                    ' The same key sequence serves both purposes; the type chosen here decides
                    ' what happens when it completes.
                    _ElvimexKeyCodeType = ElvimexKeyCodeType.CollapseNodePropertyGrid
                ElseIf (e.KeyCode = Keys.Escape) AndAlso (ConfigureCameraLinkDevices.IsProbing()) Then
                    ConfigureCameraLinkDevices.CancelProbing()
                End If
            Else
                'We've started the process and are waiting for the code sequence to finish
                Dim codeIndex As Integer = iCodeIndex
                iCodeIndex += 1
                If (e.KeyCode = FactoryKeyCode(codeIndex)) Then
                    ' In factory mode, completing a FactoryMode sequence leaves factory mode;
                    ' completing a CollapseNodePropertyGrid sequence only sets the collapse flag.
                    If (iCodeIndex >= 3) Then

                        'check to see what keycodetype we are waiting for next
                        If (_ElvimexKeyCodeType = ElvimexKeyCodeType.FactoryMode) Then
                            'if YES-- Update user access
                            bFactorySettings = False
                            bWaitingForCode = False

                            StatusLabel.Text = "User entered password correctly! Switching away from Factory Settings Mode."
                            If Not myErrorStatusForm Is Nothing Then
                                myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Log_None, 0, String.Empty, DateTime.UtcNow, StatusLabel.Text)
                            End If

                            'Setup the Factory Settings UI mode
                            'set currently selected camera
                            OpenNewSelectedCamera(SelectedCamera, True)
                            ' Leaving factory mode replaces the whole title with a fixed text,
                            ' which removes the factory suffix.
                            Me.Text = "Camvex Camera Control Tool"

                            SetFactorySettingsEnable(bFactorySettings)

                        Else
                            ' The flag stays set for the rest of the session and makes timer2_Tick
                            ' collapse the listed groups on every tick.
                            bCollapseNodePropertyGrid = True
                            bWaitingForCode = False
                        End If

                        If Not (SelectedCamera Is Nothing) Then
                            RefreshToolStripButton.Visible = True
                        Else
                            RefreshToolStripButton.Visible = False
                        End If

                    End If
                Else    'key not part of sequence
                    bWaitingForCode = False
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Saves the factory mode state as DWORD 1 or 0 under FactoryMode in the current user's
    ''' Software\TelriVex key; CreateSubKey opens the key or creates it.
    ''' </summary>
    Private Sub SetFactorySettingsEnable(bFactorySettings As Boolean)
        Try
            Dim iDoEnable As Integer = 0
            If (bFactorySettings) Then
                iDoEnable = 1
            End If

            ' Every failure, including a denied registry write, is swallowed, so the stored state
            ' may not change without any message.
            Dim mRegistryHandle As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\TelriVex")

            If Not (mRegistryHandle Is Nothing) Then
                mRegistryHandle.SetValue("FactoryMode", iDoEnable)
                mRegistryHandle.Close()
            End If
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Reads back the value saved by SetFactorySettingsEnable; only a stored nonzero integer gives
    ''' True.
    ''' </summary>
    Private Function GetFactorySettingsEnable() As Boolean
        Dim bEnableFactorySettings As Boolean = False
        Dim mRegistryHandle As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\TelriVex")

        If Not (mRegistryHandle Is Nothing) Then
            Try
                ' A missing value makes GetValue return Nothing, which DirectCast turns into 0,
                ' giving False; a non-integer value throws and is caught, also giving False.
                Dim iDoEnable As Integer = DirectCast(mRegistryHandle.GetValue("FactoryMode"), Integer)
                If iDoEnable <> 0 Then
                    bEnableFactorySettings = True
                End If
            Catch
            End Try
            ' The key is closed after the read attempt, whether or not it failed.
            mRegistryHandle.Close()
        End If

        Return bEnableFactorySettings
    End Function


#End Region

End Class
End Namespace
