' Runs the form's one-shot startup sequence and handles several per-camera display controls. On
' the startup timer's tick, the code disables that timer and optionally checks for subnet
' conflicts. It then configures logging from the saved settings, detects factory-settings mode,
' opens the factory object, probes for Camera Link devices when that transport layer is present,
' builds the camera list and copies display settings onto each camera. Finally it refreshes the
' tree view and enables timer4. The status label and Application.DoEvents calls keep the window
' painted between these blocking steps. The remaining handlers push control states onto the
' selected camera, resize native video child windows and show one reusable action command form.
#Region " Imports "
Imports System
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Resources
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.IO
Imports System.Threading
Imports System.Math
Imports Elvimex_FactoryDotNET
Imports Elvimex_FactoryDotNET.Elvimex_FactoryWrapper
#End Region ' Imports 

Namespace TelriVex
Partial Public Class TelriVexForm
    Inherits Form
    Implements ILoggingForm

#Region " Class Data "

    ''' <summary>
    ''' Kept across clicks of the menu item: it is reused while it exists and recreated only after
    ''' it has been disposed, so repeated clicks bring back one window instead of creating several.
    ''' </summary>
    Public myActionCommandForm As ActionCommandForm

#End Region ' Class Data 

#Region " Windows Form Designer generated code "

    Private tabControl1 As TabControl

    Private timer4 As System.Windows.Forms.Timer
    Private FlipVerticallyCheckBox As CheckBox
    Private FlipHorizontallyCheckBox As CheckBox
    Private ImageRotationComboBox As ComboBox
    Private EnableLUTcheckBox As CheckBox

#End Region

#Region " Class Data "

    Private FactoryKeyCode As Keys()

#End Region ' Class Data 

#Region " Form Members "

    ''' <summary>
    ''' Updated and written to disk by the LUT checkbox handler on every toggle, so it has to be
    ''' assigned before that handler can run.
    ''' </summary>
    Private myLUTSettings As LUTSettings

#End Region ' Form Members 

#Region " Form Methods "


    Private Sub StartupTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' The caller's cursor is saved here and restored at the very end, and the wait cursor is
        ' set again after each DoEvents below because message pumping can let it revert.
        Dim myPrevCursor As Cursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
        ' Disabled first so that the long work below, which pumps messages through DoEvents,
        ' cannot re-enter this handler on a later tick.
        StartupTimer.Enabled = False

        If mySettings.EnableSubnetConflictWarning Then
            ' First check for potential Subnet Conflicts
            StatusLabel.Text = "Please Wait! Checking for potential Subnet Conflicts!"
            ' Lets the status text paint before the conflict check blocks the UI thread.
            Application.DoEvents()
            ' Times only the conflict check itself, because the stopwatch is stopped before the
            ' warning dialog appears and the time spent reading it is not counted.
            Dim mySw As Stopwatch = New Stopwatch()
            mySw.Start()
            If CheckForSubnetConflict() Then
                mySw.Stop()
                Dim answer As DialogResult = MessageBox.Show(Me, "Warning: Multiple Network Interface Cards are configured " & _
                                                             "to have the same subnet." & vbLf & "If GigE Vision cameras " & _
                                                             "are connected to multiple NIC's with identical subnet only cameras " & _
                                                             "on one of the NIC's will be accessible!" & vbLf & "Do you want " & _
                                                             "to continue anyhow?", "ELVIMEX Control Tool Warning", _
                                                             MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If answer = DialogResult.No Then
                    ' Returning here skips logging setup, opening the factory and starting timer4,
                    ' so the form closes without touching any device.
                    Me.Close()
                    Return
                End If
            Else
                mySw.Stop()
            End If
            ' The limit is 60000 ms, so a check that takes 75000 ms leads to this prompt.
            ' Answering Yes clears the flag and writes Settings.xml into the folder named by the
            ' SDK data environment variable, and later startups skip the check.
            If mySw.ElapsedMilliseconds > 60000 Then
                Dim message As String = "The subnet conflict check took a very long time to complete (> 1 minute)!" & _
                    vbLf & "Do you want to switch off this check whenever the Control Tool is starting up?"
                Dim answer As DialogResult = _
                    MessageBox.Show(Me, message, "ELVIMEX Control Tool Warning", _
                    MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                If answer = DialogResult.Yes Then
                    mySettings.EnableSubnetConflictWarning = False
                    Settings.SaveSettings(mySettings, _
                      System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") + "\Settings.xml")
                End If
            End If
        End If

        ' Checking logging settings from the Control Tool Settings file and enable logging
        If (mySettings.LoggingProperties.EnableLogging) Then
            ' The two branches are exclusive: a custom properties file configures logging on its
            ' own, otherwise the individual flags are passed to J_EnableLogging. Failures are
            ' reported only when the error status form exists and are otherwise dropped.
            If (mySettings.LoggingProperties.UseCustomPropertiesFile) Then
                If (String.Empty <> mySettings.LoggingProperties.CustomPropertiesFilePath) Then
                    Dim enableLoggingError As EFactoryError = _
                        J_EnableLoggingFromFile(mySettings.LoggingProperties.CustomPropertiesFilePath)
                    If (enableLoggingError <> EFactoryError.Success) Then
                        If (myErrorStatusForm IsNot Nothing) Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.ERROR, 0, "", _
                                                      DateTime.UtcNow, "Error enabling logging.")
                        End If
                    End If
                Else
                    If (myErrorStatusForm IsNot Nothing) Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.ERROR, 0, "", _
                                                  DateTime.UtcNow, _
                                                  "Error enabling logging - CustomPropertiesFilePath not specified.")
                    End If
                End If
            Else
                ' If logging to file is requested remove any existing log file.
                Dim myEnableAnyLogging As Boolean = mySettings.LoggingProperties.EnableGenApi OrElse _
                    mySettings.LoggingProperties.EnableGenTL OrElse _
                    mySettings.LoggingProperties.EnableClProtocol
                ' The old log is removed only when GenApi, GenTL or CL protocol logging is on, a
                ' path is set and appending is off, so each run starts a fresh file.
                If (myEnableAnyLogging AndAlso String.Empty <> mySettings.LoggingProperties.OutputLogFilePath _
                    AndAlso (Not mySettings.LoggingProperties.AppendToFile)) Then
                    ' Any failure while expanding or deleting is swallowed, so startup continues
                    ' and logging is still enabled below.
                    Try
                        ' The configured path may contain environment variables, which are
                        ' expanded in place within the 4096-character buffer before FileInfo sees
                        ' it.
                        Dim logFilePath As StringBuilder = New StringBuilder(4096)
                        logFilePath.Append(mySettings.LoggingProperties.OutputLogFilePath)
                        J_ReplaceEnvironmentVariables(logFilePath, 4096)
                        Dim fiLogFilePath As FileInfo = New FileInfo(logFilePath.ToString())
                        If fiLogFilePath.Exists Then
                            fiLogFilePath.Delete()
                        End If
                    Catch
                    End Try
                End If
                ' Receives the path exactly as stored in the settings, and the log level is sent
                ' as the name of its enum value.
                Dim enableLoggingError = J_EnableLogging(mySettings.LoggingProperties.EnableGenApi, _
                                                         mySettings.LoggingProperties.EnableGenTL, _
                                                         mySettings.LoggingProperties.EnableClProtocol, _
                                                         mySettings.LoggingProperties.EnableUSB, _
                                                         mySettings.LoggingProperties.OutputLogFilePath, _
                                                         mySettings.LoggingProperties.LogLevel.ToString(), _
                                                         mySettings.LoggingProperties.FormatString)
                If (enableLoggingError <> EFactoryError.Success) Then
                    If (myErrorStatusForm IsNot Nothing) Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.ERROR, 0, "", _
                                                  DateTime.UtcNow, "Error enabling logging.")
                    End If
                End If
            End If
        End If

        ' Create the key code array
        FactoryKeyCode(0) = Keys.J
        FactoryKeyCode(1) = Keys.A
        FactoryKeyCode(2) = Keys.I

        ' Read again on every startup, and the Contains check keeps the title suffix from being
        ' appended twice.
        bFactorySettings = GetFactorySettingsEnable()
        If (bFactorySettings) Then
            If Not Me.Text.Contains(" - Factory Settings Mode Enabled!") Then
                Me.Text += " - Factory Settings Mode Enabled!"
            End If
            If (myErrorStatusForm IsNot Nothing) Then
                myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.INFO, 0, "", DateTime.UtcNow, _
                                          "Switching to Factory Settings Mode based on registry setting!")
            End If
        End If

        StatusLabel.Text = "Please Wait! Opening the ELVIMEX SDK Factory object!"
        Application.DoEvents()

        ' All later handle-based calls depend on Open succeeding. If it fails, camera setup is
        ' skipped, but the status is still cleared, the tree view refreshed and timer4 started.
        factory = New CFactory()
        If factory.Open("") = EFactoryError.Success Then

            ' Pick up control tool specific settings.
            factory.EnableAutoForceIP = mySettings.EnableAutomaticForceIP
            ' Hmmm.. This one has to be done before updating device list.
            ConfigureCameraLinkDevices.AutomaticallyUseHighestBaudForCameraLink = mySettings.AutomaticallyUseHighestBaudForCameraLink
            ConfigureCameraLinkDevices.UseComPorts = mySettings.UseComPorts
            ConfigureCameraLinkDevices.UseFramegrabberPorts = mySettings.UseFramegrabberPorts

            ' Stays False when automatic probing is off, so the Camera Link search runs only if
            ' the setting is on and some transport layer's uppercased display name equals
            ' "JAICLTL".
            Dim IsCameraLinkTLAvailable As Boolean = False
            ' Make sure the Camera Link® Transport Layer is available before attempting to probe for J grabbers and cameras.
            If mySettings.AutomaticallyProbeForCameraLink Then
                Dim enumerateError As EFactoryError
                Dim numTLs As UInt32 = 0
                enumerateError = J_GenTL_GetNumberOfTransportLayers(factory.FactoryHandle, numTLs)
                ' A count of 0 gives no iterations. Each display name is read into a 512-character
                ' buffer, indices whose lookup fails are skipped, and the loop stops at the first
                ' match.
                For tlIndex As Integer = 0 To CInt(numTLs) - 1
                    Dim displayName As StringBuilder = New StringBuilder(512)
                    Dim displayNameSize As UInt32 = CUInt(displayName.Capacity)
                    Dim tlHandle As IntPtr = System.IntPtr.Zero
                    enumerateError = J_GenTL_GetTransportLayerByIndex(factory.FactoryHandle, CUInt(tlIndex), _
                                                                      tlHandle, displayName, displayNameSize)
                    If (enumerateError = EFactoryError.Success) Then
                        Dim displayNameString As String = displayName.ToString().ToUpper()
                        If "JAICLTL" = displayNameString Then
                            IsCameraLinkTLAvailable = True
                            Exit For
                        End If
                    End If
                Next
            End If

            If IsCameraLinkTLAvailable Then
                StatusLabel.Text = "Please Wait! Searching for Camera Link® compliant cameras (press ESC to cancel)!"
                Application.DoEvents()
                Cursor.Current = Cursors.WaitCursor
                ConfigureCameraLinkDevices.AutoProbe()
                ' Waits on the UI thread, pumping messages so ESC can be handled and reapplying
                ' the wait cursor, until probing reports that it has finished.
                While ConfigureCameraLinkDevices.IsProbing()
                    Application.DoEvents()
                    Cursor.Current = Cursors.WaitCursor
                End While
                Cursor.Current = Cursors.WaitCursor
                If ConfigureCameraLinkDevices.GetAutoProbeError() Then
                    If (myErrorStatusForm IsNot Nothing) Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.ERROR, 0, "Camera Link®", _
                                                  DateTime.UtcNow, "Error found probing for Camera Link® devices.")
                    End If
                End If
            End If

            StatusLabel.Text = "Please Wait! Searching for cameras!"
            Application.DoEvents()
            Cursor.Current = Cursors.WaitCursor
            ' Builds the lists with the preferred driver type, and the settings loop below applies
            ' to whatever cameras this yields.
            factory.UpdateDeviceList(mySettings.PreferredDriverType)

            ' Starting with SDK version 1.0.0.x J_GenTL_UpdateDeviceList will populate
            ' both device and camera lists.  Thus, either check can initiate the else clause.
            If factory.CameraList.Count = 0 AndAlso factory.CameraList.Count = 0 AndAlso _
                CFactory.EDriverType.FileFilter <> mySettings.PreferredDriverType Then
                ' Fallback: when no cameras were found and the preferred driver is not already the
                ' file filter, the camera list is built again with the file filter driver.
                factory.UpdateCameraList(CFactory.EDriverType.FileFilter)
            End If

            ' Every camera in the final list receives the same four display and processing options
            ' from the settings before the tree view shows it.
            For Each cameraIter As CCamera In factory.CameraList
                cameraIter.SyncRemoteAndLocalDevices = mySettings.SyncRemoteAndLocalDevices
                cameraIter.EnableDisplayDuringAcquisition = mySettings.EnableDisplayDuringAcquisition
                cameraIter.ParallelProcessingMode = mySettings.ParallelProcessingMode
                cameraIter.EnableMultiSpectralDisplay = mySettings.EnableMultiSpectralDisplay
            Next

            ' Hmmm.. It would be good to know of this call fails.
            J_Image_EnableParallelProcessing(mySettings.ParallelProcessingMode)
        Else
            MessageBox.Show("Unable to open the Factory")
        End If

        ' Clears the progress text whether or not the factory opened.
        StatusLabel.Text = ""
        UpdateTreeView()

        ' Started only after the camera list has been built, and also when the factory failed to
        ' open.
        timer4.Enabled = True

        ' Restore original cursor setting
        Cursor.Current = myPrevCursor

    End Sub

    ''' <summary>
    ''' Sizes each camera's native video child window. Tab pages whose Tag holds a CCamera get the
    ''' full page size when stretching is on, otherwise the maximum values of the camera's Width and
    ''' Height nodes, so the video keeps its native resolution. Pages without a camera in their Tag
    ''' are skipped.
    ''' </summary>
    Private Sub tabControl1_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If tabControl1 IsNot Nothing Then

            Dim windowRect As RECT
            For i As Integer = 0 To tabControl1.TabPages.Count - 1
                If tabControl1.TabPages(i).Tag IsNot Nothing Then
                    Dim myCamera As CCamera = TryCast(tabControl1.TabPages(i).Tag, CCamera)
                    If myCamera IsNot Nothing Then
                        If myCamera.StretchLiveVideo Then
                            windowRect = New RECT(0, 0, tabControl1.TabPages(i).Width, tabControl1.TabPages(i).Height)
                        Else
                            ' Set our rectangle native camera resolution
                            windowRect = New RECT(0, 0, Convert.ToInt32(myCamera.GetNode("Width").Max), _
                                            Convert.ToInt32(myCamera.GetNode("Height").Max))
                        End If
                        J_Image_ResizeChildWindow(myCamera.WindowHandle, windowRect)
                    End If
                End If
            Next
        End If

    End Sub

    Private Sub tabControl1_Move(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Reuses the resize logic, so the child windows are sized again whenever the tab control
        ' moves.
        tabControl1_Resize(sender, e)
    End Sub

#End Region ' Form Methods 

    Private Sub sendActionCommandToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If (myActionCommandForm Is Nothing) Then
            myActionCommandForm = New ActionCommandForm(factory)
        ElseIf (myActionCommandForm.IsDisposed) Then
            myActionCommandForm = New ActionCommandForm(factory)
        End If

        If (myActionCommandForm IsNot Nothing) Then
            myActionCommandForm.Show(Me)
        End If
    End Sub

    Private Sub RotateImageCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub FlipHorizontallyCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Applies only while a camera is selected. Otherwise the checkbox change is not stored
        ' anywhere.
        If (SelectedCamera IsNot Nothing) Then
            SelectedCamera.FlipImageHorizontally = FlipHorizontallyCheckBox.Checked
        End If
    End Sub

    Private Sub FlipVerticallyCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Same rule as the horizontal flip: without a selected camera the change is ignored.
        If (SelectedCamera IsNot Nothing) Then
            SelectedCamera.FlipImageVertically = FlipVerticallyCheckBox.Checked
        End If
    End Sub

    Private Sub ImageRotationComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If (SelectedCamera IsNot Nothing) Then
            ' Index 0 turns rotation off. Any other index is shifted down by one to give the
            ' ERotateType value, so index 2 selects value 1, which means the combo items must
            ' follow the enum order after the first entry.
            If (ImageRotationComboBox.SelectedIndex = 0) Then
                SelectedCamera.RotateImage = False
            Else
                SelectedCamera.RotateImage = True
                SelectedCamera.ImageRotateType = CType(ImageRotationComboBox.SelectedIndex - 1, ERotateType)
            End If
        End If
    End Sub

    Private Sub EnableLUTcheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If (SelectedCamera IsNot Nothing) Then
            SelectedCamera.EnableLUT = EnableLUTcheckBox.Checked
            ' Takes the value back from the camera rather than from the checkbox, so the saved
            ' settings record what the camera property holds after the assignment.
            myLUTSettings.Enable = SelectedCamera.EnableLUT
            ' Saved on every toggle to a per-camera file named by MAC address,
            ' ELVIMEX_SDK_DATA\LUT_<MAC>.lutSettings; myLUTSettings must already exist.
            LUTSettings.SaveSettings(myLUTSettings, System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") _
                                     + "\LUT_" + SelectedCamera.MACAddress + ".lutSettings")
        End If
    End Sub

End Class
End Namespace
