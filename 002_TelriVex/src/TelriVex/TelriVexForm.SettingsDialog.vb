Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Text
Imports System.IO
Imports System.Windows.Forms
Imports Elvimex_FactoryDotNET


Namespace TelriVex
Partial Public Class TelriVexForm
    Inherits Form
    Implements ILoggingForm

    ''' <summary>
    ''' The device factory; SettingsToolStripButton_Click closes it before a rescan, checking for
    ''' Nothing first, and StartupTimer restarts the scan afterwards.
    ''' </summary>
    Public factory As CFactory

#Region "Main control tool variables"
    ''' <summary>
    ''' The 32-bit and 64-bit transport layer lists live in separate registries. When the settings
    ''' dialog changes one of the lists, that registry is written to its own XML file
    ''' (Registry_32.xml or Registry_64.xml) under the ELVIMEX_SDK_DATA folder.
    ''' </summary>
    Public myTransportRegistry32 As TransportRegistry
    Public myTransportRegistry64 As TransportRegistry

#End Region


#Region "Control Tool Form setup and Initialization"

    ''' <summary>
    ''' Reused for every snap; SnapToolStripButton_Click resets its suggested name, default
    ''' extension and filter from the current save format before each ShowDialog, so values from an
    ''' earlier snap do not carry over.
    ''' </summary>
    Private saveFileDialog1 As System.Windows.Forms.SaveFileDialog

    ''' <summary>
    ''' Set on each timer1_Tick to the frame rates and timestamp of the selected camera, or cleared
    ''' to an empty string when there is nothing acquiring.
    ''' </summary>
    Private FpsToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel

    ''' <summary>
    ''' Its SelectedIndex picks the white balance area. Index 0 is the full frame, and 1 to 9 are
    ''' the cells of a 3 x 3 grid, numbered row by row from the top left.
    ''' </summary>
    Private AWBAreaComboBox As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Works out a pixel rectangle from the selected camera's Width and Height and the area chosen
    ''' in AWBAreaComboBox, and asks the camera to run white balance over it. The displayed values
    ''' are refreshed afterwards in any case.
    ''' </summary>
    Private Sub AutoWhiteBalanceButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Call the Auto White Balance command
        If Not (SelectedCamera Is Nothing) Then
            ' All four values stay 0 when SelectedIndex lies outside 0 to 9, for example -1 with
            ' nothing chosen, so ExecuteWhiteBalance then receives a zero-sized area at the
            ' origin.
            Dim AWBAreaOffsetX As Int32 = 0
            Dim AWBAreaOffsetY As Int32 = 0
            Dim AWBAreaSizeX As Int32 = 0
            Dim AWBAreaSizeY As Int32 = 0

            ' Width and Height come back as node values and are parsed from their string form. A
            ' value that does not parse as an Int32 makes Int32.Parse throw before any white
            ' balance call.
            Dim FullWidth As Int32 = Int32.Parse(SelectedCamera.GetNodeValue("Width").ToString())
            Dim FullHeight As Int32 = Int32.Parse(SelectedCamera.GetNodeValue("Height").ToString())

            ' Worked example for a 1920 x 1080 frame: each cell is 640 x 360, index 5 (centre)
            ' starts at (640, 360), and index 9 (bottom right) starts at (1280, 720). Integer
            ' division drops remainders, so for a width of 1000 the cells are 333 wide and the
            ' last two columns of pixels fall outside every cell.
            Select Case (AWBAreaComboBox.SelectedIndex)
                Case 0
                    AWBAreaOffsetX = 0
                    AWBAreaOffsetY = 0
                    AWBAreaSizeX = FullWidth
                    AWBAreaSizeY = FullHeight
                Case 1
                    AWBAreaOffsetX = 0
                    AWBAreaOffsetY = 0
                    AWBAreaSizeX = FullWidth \ 3
                    AWBAreaSizeY = FullHeight \ 3
                Case 2
                    AWBAreaOffsetX = FullWidth \ 3
                    AWBAreaOffsetY = 0
                    AWBAreaSizeX = FullWidth \ 3
                    AWBAreaSizeY = FullHeight \ 3
                Case 3
                    ' Multiplying before the integer division keeps the two-thirds offset as large
                    ' as possible: for a width of 1001 this gives 2002 \ 3 = 667, while 2 * (1001
                    ' \ 3) would give 666.
                    AWBAreaOffsetX = FullWidth * 2 \ 3
                    AWBAreaOffsetY = 0
                    AWBAreaSizeX = FullWidth \ 3
                    AWBAreaSizeY = FullHeight \ 3
                Case 4
                    AWBAreaOffsetX = 0
                    AWBAreaOffsetY = FullHeight \ 3
                    AWBAreaSizeX = FullWidth \ 3
                    AWBAreaSizeY = FullHeight \ 3
                Case 5
                    AWBAreaOffsetX = FullWidth \ 3
                    AWBAreaOffsetY = FullHeight \ 3
                    AWBAreaSizeX = FullWidth \ 3
                    AWBAreaSizeY = FullHeight \ 3
                Case 6
                    AWBAreaOffsetX = FullWidth * 2 \ 3
                    AWBAreaOffsetY = FullHeight \ 3
                    AWBAreaSizeX = FullWidth \ 3
                    AWBAreaSizeY = FullHeight \ 3
                Case 7
                    AWBAreaOffsetX = 0
                    AWBAreaOffsetY = FullHeight * 2 \ 3
                    AWBAreaSizeX = FullWidth \ 3
                    AWBAreaSizeY = FullHeight \ 3
                Case 8
                    AWBAreaOffsetX = FullWidth \ 3
                    AWBAreaOffsetY = FullHeight * 2 \ 3
                    AWBAreaSizeX = FullWidth \ 3
                    AWBAreaSizeY = FullHeight \ 3
                Case 9
                    AWBAreaOffsetX = FullWidth * 2 \ 3
                    AWBAreaOffsetY = FullHeight * 2 \ 3
                    AWBAreaSizeX = FullWidth \ 3
                    AWBAreaSizeY = FullHeight \ 3
            End Select

            ' Only reached with a camera selected; offsets and sizes are in pixels of the full
            ' Width and Height read above.
            SelectedCamera.ExecuteWhiteBalance(AWBAreaOffsetX, AWBAreaOffsetY, AWBAreaSizeX, AWBAreaSizeY)
        End If

        ' Called outside the camera check, so it also runs when no camera is selected and no white
        ' balance was executed.
        UpdateWhiteBalanceValues()

    End Sub '  AutoWhiteBalanceButton_Click

    ''' <summary>
    ''' Saves the last frame to a fixed temporary name, _SnappedImage, under ELVIMEX_SDK_DATA in the
    ''' configured format. It then lets the user choose a target and moves the temporary file there.
    ''' If the user cancels, the temporary file stays where it was written.
    ''' </summary>
    Private Sub SnapToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim snapFilename As String = ""
        ' Each known format sets the dialog's suggested name, default extension and filter
        ' together with a matching temporary file extension. Any other format value falls back to
        ' TIFF for all of these, while SaveLastFrame still receives mySettings.SaveFileFormat
        ' unchanged.
        Select Case mySettings.SaveFileFormat
            Case Elvimex_FactoryWrapper.ESaveFileFormat.FILE_FORMAT_TIFF
                saveFileDialog1.FileName = "FileName.tif"
                saveFileDialog1.DefaultExt = "tif"
                saveFileDialog1.Filter = "Tiff Image Files(*.tif;*.tiff)|*.tif;*.tiff|All files (*.*)|*.*"
                ' If ELVIMEX_SDK_DATA is not set, Nothing joins as an empty string, and the path
                ' starts at the root of the current drive.
                snapFilename = System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") + "\_SnappedImage.tif"
            Case Elvimex_FactoryWrapper.ESaveFileFormat.FILE_FORMAT_JPG
                saveFileDialog1.FileName = "FileName.jpg"
                saveFileDialog1.DefaultExt = "jpg"
                saveFileDialog1.Filter = "Jpeg Image Files(*.jpg;*.jpeg)|*.jpg;*.jpeg|All files (*.*)|*.*"
                snapFilename = System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") + "\_SnappedImage.jpg"
            Case Elvimex_FactoryWrapper.ESaveFileFormat.FILE_FORMAT_BMP
                saveFileDialog1.FileName = "FileName.bmp"
                saveFileDialog1.DefaultExt = "bmp"
                saveFileDialog1.Filter = "Bitmap Image Files(*.bmp)|*.bmp|All files (*.*)|*.*"
                snapFilename = System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") + "\_SnappedImage.bmp"
            Case Elvimex_FactoryWrapper.ESaveFileFormat.FILE_FORMAT_ELVIMEX_RAW
                saveFileDialog1.FileName = "FileName.elvimex"
                saveFileDialog1.DefaultExt = "elvimex"
                saveFileDialog1.Filter = "Raw Image Files with header information(*.elvimex)|*.elvimex|All files (*.*)|*.*"
                snapFilename = System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") + "\_SnappedImage.elvimex"
            Case Elvimex_FactoryWrapper.ESaveFileFormat.FILE_FORMAT_RAW
                saveFileDialog1.FileName = "FileName.raw"
                saveFileDialog1.DefaultExt = "raw"
                saveFileDialog1.Filter = "Raw Image Files(*.raw)|*.raw|All files (*.*)|*.*"
                snapFilename = System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") + "\_SnappedImage.raw"
            Case Else
                saveFileDialog1.FileName = "FileName.tif"
                saveFileDialog1.DefaultExt = "tif"
                saveFileDialog1.Filter = "Tiff Image Files(*.tif;*.tiff)|*.tif;*.tiff|All files (*.*)|*.*"
                snapFilename = System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") + "\_SnappedImage.tif"
        End Select

        If Not (SelectedCamera Is Nothing) Then
            ' Passes the format and encoder parameter from settings; the temporary path's
            ' extension was picked above to match that format.
            SelectedCamera.SaveLastFrame(snapFilename, mySettings.SaveFileFormat, mySettings.SaveFileEncoderParameter)
        End If
        ' AndAlso keeps the dialog from opening when no camera is selected. Since SaveLastFrame
        ' ran just before, a selected camera means the temporary file was requested before the
        ' user picks a name.
        If Not (SelectedCamera Is Nothing) AndAlso saveFileDialog1.ShowDialog(Me) = DialogResult.OK Then
            ' File.Move throws when the destination already exists, so an existing file at the
            ' chosen path is deleted first.
            If System.IO.File.Exists(saveFileDialog1.FileName) Then
                System.IO.File.Delete(saveFileDialog1.FileName)
            End If
            ' Moving rather than copying means the temporary file no longer exists after a
            ' successful save.
            System.IO.File.Move(snapFilename, saveFileDialog1.FileName)
        End If
    End Sub ' SnapToolStripButton_Click

    ''' <summary>
    ''' Shows the tag of the chosen feature node in NodePropertyGridEx. A CNode is shown directly.
    ''' An ITaggedObject is shown and then the grid's selection is moved to the first child of the
    ''' root item. Tags of any other type leave the grid as it was, but the search list is refreshed
    ''' for every selection.
    ''' </summary>
    Private Sub FeatureTreeView_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
        If (TypeOf e.Node.Tag Is CNode) Then
            NodePropertyGridEx.SelectedObject = TryCast(e.Node.Tag, CNode)
        ElseIf (TypeOf e.Node.Tag Is ITaggedObject) Then
            NodePropertyGridEx.SelectedObject = e.Node.Tag

            'Select the root item
            Dim ParentGridItem As GridItem
            ' The loop climbs until the item's parent is the root and then steps once more, so
            ' ParentGridItem ends at the root however deep the current selection was; an item that
            ' is already the root is kept.
            ParentGridItem = NodePropertyGridEx.SelectedGridItem ' The current selected item
            If (ParentGridItem.GridItemType <> GridItemType.Root) Then
                While (ParentGridItem.Parent.GridItemType <> GridItemType.Root)
                    ParentGridItem = ParentGridItem.Parent
                End While
                ParentGridItem = ParentGridItem.Parent
            End If

            ' Set the selection to a child item
            If Not ParentGridItem Is Nothing Then
                ' GridItems(0) is the first child directly under the root item.
                NodePropertyGridEx.SelectedGridItem = ParentGridItem.GridItems(0)
            End If

        End If

        ' Update the search list and the selection there
        UpdateNodeSearchList()

    End Sub

    ''' <summary>
    ''' Builds the status text from the selected camera's acquired and displayed frame rates,
    ''' followed by a timestamp in the format chosen in mySettings.TimestampDisplayFormat.
    ''' </summary>
    Private Sub timer1_Tick(ByVal sender As Object, ByVal e As EventArgs)
        ' Read once into a local so every check and read during this tick refers to the same
        ' camera, even if the selection changes meanwhile.
        Dim myCamera As CCamera = SelectedCamera
        ' The label is cleared when no camera is selected or the selected one is not acquiring.
        If Not (myCamera Is Nothing) Then
            If (myCamera.IsAcquisitionRunning) Then
                Dim TimeStampString As String = ""
                Dim dTimestamp As Double
                Select Case mySettings.TimestampDisplayFormat
                    Case Settings.ETimestampDisplayFormat.MSec
                        ' TimeStamp counts ticks, so multiplying by 1000 and dividing by
                        ' TickFrequency gives milliseconds. For example, 2,500,000 ticks at
                        ' 1,000,000 ticks per second shows as 2500.000 ms.
                        dTimestamp = Convert.ToDouble(myCamera.TimeStamp) * 1000 / Convert.ToDouble(myCamera.TickFrequency)
                        TimeStampString = ", Timestamp = " + dTimestamp.ToString("0.000") + " ms"
                        Exit Select
                    Case Settings.ETimestampDisplayFormat.PTP
                        TimeStampString = ", Timestamp = " + myCamera.TimeStampPTP.ToString()
                        Exit Select
                    Case Else
                        TimeStampString = ", Timestamp = " + myCamera.TimeStamp.ToString() + " ticks"
                        Exit Select
                End Select

                ' When the two rates are equal only one is shown, for example "30.0 fps, Timestamp
                ' = ..."; otherwise both appear, as in "30.0 fps (12.5 fps displayed)".
                If myCamera.FramesPerSecond = myCamera.FramesDisplayedPerSecond Then
                    FpsToolStripStatusLabel.Text = myCamera.FramesPerSecond.ToString("0.0") & " fps" & TimeStampString
                Else
                    FpsToolStripStatusLabel.Text = myCamera.FramesPerSecond.ToString("0.0") + " fps (" + myCamera.FramesDisplayedPerSecond.ToString("0.0") + " fps displayed)" & TimeStampString
                End If
            Else
                FpsToolStripStatusLabel.Text = ""
            End If
        Else
            FpsToolStripStatusLabel.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Reopens the error status form if one exists, restoring it to a normal window state and
    ''' bringing it in front of the main window.
    ''' </summary>
    Private Sub statusStrip1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        If Not (Me.myErrorStatusForm Is Nothing) Then
            Me.myErrorStatusForm.Show()
            Me.myErrorStatusForm.BringToFront()
            Me.myErrorStatusForm.WindowState = FormWindowState.Normal
        End If
    End Sub

    Private Sub CameraTreeView_BeforeSelect(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs)
        ' CameraTreeView_AfterSelect acts on the action of the selection kept here.
        CameraTreeSelectAction = e.Action
        ' While FirstTime is set, every selection change in the camera tree is cancelled, whether
        ' it comes from mouse, keyboard or code.
        If (FirstTime) Then
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' Settings1 is the instance the dialog edits, and OldSettingsCopy is a second instance kept
    ''' only for the transport layer list comparison afterwards. Nothing is applied unless the
    ''' dialog returns OK, so a cancelled dialog leaves mySettings as it was.
    ''' </summary>
    Private Sub SettingsToolStripButton_Click(sender As Object, ByVal e As EventArgs)
        Dim Settings1 As New Settings(Me.mySettings)
        Dim OldSettingsCopy As New Settings(Me.mySettings)
        Dim DlgSettings As New SettingsForm(Settings1)

        Dim DlgResult As DialogResult = DlgSettings.ShowDialog(Me)
        If (DlgResult = System.Windows.Forms.DialogResult.OK) Then
            Dim bRescanForDevices As Boolean = False
            ' Order matters here. Both calls compare Settings1 against the still-unchanged
            ' mySettings, so they run before mySettings is replaced.
            ' UpdateCameraSettingsWithSettingsChanges can set bRescanForDevices through its ByRef
            ' parameter.
            UpdateUISettings(Settings1, bRescanForDevices)
            UpdateCameraSettingsWithSettingsChanges(Settings1, bRescanForDevices)

            ' The new Settings is built from Settings1, which includes any color interpolation
            ' algorithm adjusted by UpdateCameraSettingsWithSettingsChanges.
            Me.mySettings = New Settings(Settings1)
            Dim bPromtForTransportLayerListChanges As Boolean = False

            ' The lists are compared with Equals. When they differ, the registry takes the new
            ' list and is saved at once, before any prompt. If both lists changed, the user is
            ' still asked only once below.
            If Not (OldSettingsCopy.TransportLayerList32.Equals(Settings1.TransportLayerList32)) Then
                Me.myTransportRegistry32.TransportLayerList = Me.mySettings.TransportLayerList32
                TransportRegistry.SaveSettings(myTransportRegistry32, System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") + "\Registry_32.xml")
                bPromtForTransportLayerListChanges = True
            End If

            If Not (OldSettingsCopy.TransportLayerList64.Equals(Settings1.TransportLayerList64)) Then
                Me.myTransportRegistry64.TransportLayerList = Me.mySettings.TransportLayerList64
                TransportRegistry.SaveSettings(myTransportRegistry64, System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") + "\Registry_64.xml")
                bPromtForTransportLayerListChanges = True
            End If

            If (bPromtForTransportLayerListChanges) Then
                ' Yes adds a rescan; No does not cancel a rescan already requested by an earlier
                ' setting prompt.
                If (MessageBox.Show(Me, "The Transport layer list has been changed! Do you want to close all devices and rescan?", "ELVIMEX Control Tool", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes) Then
                    bRescanForDevices = True
                End If
            End If

            ' Devices are closed before the factory, and re-enabling StartupTimer starts the
            ' device scan again from its tick.
            If (bRescanForDevices) Then
                CloseAllDevices() ' Close all devices
                If Not (factory Is Nothing) Then
                    factory.Close()
                End If
                Me.StartupTimer.Enabled = True ' Retrigger the device scan
            End If

            ' Refresh the tree view
            UpdateTreeView()
            ' The tree view and its context menu are refreshed whether or not a rescan was
            ' started.
            UpdateTreeViewContextMenu()
        End If
    End Sub

    ''' <summary>
    ''' For each setting that differs between NewSettings and mySettings, asks whether to apply it
    ''' to the camera on every top-level node of CameraTreeView. Child nodes are not visited, and
    ''' tags that are not CCamera are skipped. Settings that need a rescan only ever set
    ''' bRescanForDevices to True and never reset it. mySettings must still hold the old values on
    ''' entry. The color interpolation block can rewrite both NewSettings and mySettings, and the
    ''' ParallelProcessingMode block reads that result.
    ''' </summary>
    Private Sub UpdateCameraSettingsWithSettingsChanges(ByVal NewSettings As Settings, _
                                                        ByRef bRescanForDevices As Boolean)

        ' Every prompt block assigns DlgResult before reading it, so this starting value is never
        ' the one tested.
        Dim DlgResult As DialogResult = DialogResult.Yes

        ' Video Display: Stretch live video
        If (NewSettings.StretchLiveVideo <> mySettings.StretchLiveVideo) Then
            DlgResult = MessageBox.Show(Me, "You just changed the setting for 'Video Display->Stretch Live Video' to '" + _
                                        NewSettings.StretchLiveVideo.ToString() & _
                                        "'." & vbLf & "Do you want to update this setting for all the cameras found by the Control Tool?", _
                                        "Settings changed!", _
                                        MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Question, _
                                        MessageBoxDefaultButton.Button1)

            If (DlgResult = DialogResult.Yes) Then
                ' Update Stretch Live Video in all cameras in tree view
                For Each TopLevelNode As TreeNode In CameraTreeView.Nodes
                    Dim myCamera As CCamera = TryCast(TopLevelNode.Tag, CCamera)
                    If Not (myCamera Is Nothing) Then
                        myCamera.StretchLiveVideo = NewSettings.StretchLiveVideo
                    End If
                Next
            End If
        End If

        ' Image Display: Restore live video window position
        If (NewSettings.RestoreLiveVideoWindow <> mySettings.RestoreLiveVideoWindow) Then
            DlgResult = MessageBox.Show(Me, "You just changed the setting for 'Video Display->Restore Live Video Window' to '" + _
                                       NewSettings.RestoreLiveVideoWindow.ToString() & _
                                       "'." & vbLf & "Do you want to update this setting for all the cameras found by the Control Tool?", _
                                       "Settings changed!", _
                                       MessageBoxButtons.YesNo, _
                                       MessageBoxIcon.Question, _
                                       MessageBoxDefaultButton.Button1)

            If (DlgResult = DialogResult.Yes) Then
                ' Update Restore Live Video Window in all cameras in tree view
                For Each TopLevelNode As TreeNode In CameraTreeView.Nodes
                    Dim myCamera As CCamera = TryCast(TopLevelNode.Tag, CCamera)
                    If Not (myCamera Is Nothing) Then
                        myCamera.RestoreLiveVideoWindow = NewSettings.RestoreLiveVideoWindow
                    End If
                Next
            End If
        End If

        ' Image Display: Skip image display when busy
        If (NewSettings.SkipImageDisplayWhenBusy <> mySettings.SkipImageDisplayWhenBusy) Then
            DlgResult = MessageBox.Show(Me, "You just changed the setting for 'Video Display->Skip image display when busy' to '" + _
                                       NewSettings.SkipImageDisplayWhenBusy.ToString() & _
                                       "'." & vbLf & "Do you want to update this setting for all the cameras found by the Control Tool?", _
                                       "Settings changed!", _
                                       MessageBoxButtons.YesNo, _
                                       MessageBoxIcon.Question, _
                                       MessageBoxDefaultButton.Button1)

            If (DlgResult = DialogResult.Yes) Then
                ' Update Skip Image Display When Busy in all cameras in tree view
                For Each TopLevelNode As TreeNode In CameraTreeView.Nodes
                    Dim myCamera As CCamera = TryCast(TopLevelNode.Tag, CCamera)
                    If Not (myCamera Is Nothing) Then
                        myCamera.SkipImageDisplayWhenBusy = NewSettings.SkipImageDisplayWhenBusy
                    End If
                Next
            End If
        End If

        If (NewSettings.EnableColorInterpolation <> mySettings.EnableColorInterpolation) Then
            'promt the user wheater to upate this cameras are not
            DlgResult = MessageBox.Show(Me, "You just changed the setting for 'Video Display->Enable Color Interpolation' to '" + NewSettings.EnableColorInterpolation.ToString() + "'." & vbLf & "Do you want to update this setting for all the cameras found by the Control Tool?", _
                                            "Settings changed!", _
                                            MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                            MessageBoxDefaultButton.Button1)
            If DlgResult = DialogResult.Yes Then
                'update Color interpolation in all cameras in tree view
                For Each TopLevelNode As TreeNode In CameraTreeView.Nodes
                    Dim myCamera As CCamera = TryCast(TopLevelNode.Tag, CCamera)
                    If Not (myCamera Is Nothing) Then
                        myCamera.EnableColorInterpolation = NewSettings.EnableColorInterpolation
                    End If
                Next
            End If
        End If

        Dim ColorInterpolationAlgorithmResult As Elvimex_FactoryWrapper.EColorInterpolationAlgorithm
        Dim ColorInterpolationAlgorithm As Elvimex_FactoryWrapper.EColorInterpolationAlgorithm
        ' The chosen algorithm is mapped to fit the parallel mode chosen in this dialog.
        ' Under Default_1 the NN variants become their _Neon forms, under OpenMP_2 the _Neon forms
        ' become plain NN, and Off keeps the choice.
        If (NewSettings.ColorInterpolationAlgorithm <> mySettings.ColorInterpolationAlgorithm) Then
            ' Start from the algorithm the user picked; when no inner case matches, including mode
            ' Off, it is applied unchanged.
            ColorInterpolationAlgorithm = NewSettings.ColorInterpolationAlgorithm
            Select Case (NewSettings.ParallelProcessingMode)
                Case Elvimex_FactoryWrapper.EParallelProcessingMode.Default_1
                    Select Case (NewSettings.ColorInterpolationAlgorithm)
                        Case Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.NN
                            ColorInterpolationAlgorithm = Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.NN_Neon
                        Case Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Optimized_NN
                            ColorInterpolationAlgorithm = Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Optimized_NN_Neon
                        Case Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Simple_NN
                            ColorInterpolationAlgorithm = Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Simple_NN_Neon
                        Case Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Optimized_Simple_NN
                            ColorInterpolationAlgorithm = Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Optimized_Simple_NN_Neon
                    End Select
                Case Elvimex_FactoryWrapper.EParallelProcessingMode.OpenMP_2
                    Select Case (NewSettings.ColorInterpolationAlgorithm)
                        Case Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.NN_Neon
                            ColorInterpolationAlgorithm = Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.NN
                        Case Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Optimized_NN_Neon
                            ColorInterpolationAlgorithm = Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Optimized_NN
                        Case Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Simple_NN_Neon
                            ColorInterpolationAlgorithm = Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Simple_NN
                        Case Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Optimized_Simple_NN_Neon
                            ColorInterpolationAlgorithm = Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Optimized_Simple_NN
                    End Select
                Case Elvimex_FactoryWrapper.EParallelProcessingMode.Off
            End Select
            ' When the mapping kept the user's choice, the plain prompt is shown. Otherwise the
            ' prompt adds a note naming the algorithm that will actually be applied; for example,
            ' choosing NN with Default_1 applies NN_Neon.
            If (ColorInterpolationAlgorithm = NewSettings.ColorInterpolationAlgorithm) Then
                DlgResult = MessageBox.Show(Me, "You just changed the setting for 'Video Display->Color Interpolation' to '" + NewSettings.ColorInterpolationAlgorithm.ToString() + "'." & vbLf & "Do you want to update this setting for all the cameras found by the Control Tool?", _
                                            "Settings changed!", _
                                            MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                            MessageBoxDefaultButton.Button1)
            Else
                If (Elvimex_FactoryWrapper.EParallelProcessingMode.Off = NewSettings.ParallelProcessingMode) Then
                    DlgResult = MessageBox.Show(Me, "You just changed the setting for 'Video Display->Color Interpolation' to '" + NewSettings.ColorInterpolationAlgorithm.ToString() + "'." & vbLf & "Do you want to update this setting for all the cameras found by the Control Tool?", _
                                            "Settings changed!", _
                                            MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                            MessageBoxDefaultButton.Button1)
                Else
                    Dim sb As New StringBuilder(512)
                    sb.Append("You just changed the setting for 'Video Display->Color Interpolation' to '" + NewSettings.ColorInterpolationAlgorithm.ToString() + "' ." & vbLf)
                    sb.Append(vbLf & "NOTE: The color interpolation algorithm was automatically changed to '" + ColorInterpolationAlgorithm.ToString() + "' to match the 'ParallelProcessingMode'." & vbLf & vbLf)
                    sb.Append("Do you want to update this setting for all the cameras found by the Control Tool?")

                    DlgResult = MessageBox.Show(Me, sb.ToString(), _
                                            "Settings changed!", _
                                            MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                            MessageBoxDefaultButton.Button1)
                End If
            End If
            If DlgResult = DialogResult.Yes Then
                'update Color interpolation in all cameras in tree view
                For Each TopLevelNode As TreeNode In CameraTreeView.Nodes
                    Dim myCamera As CCamera = TryCast(TopLevelNode.Tag, CCamera)
                    If Not (myCamera Is Nothing) Then
                        ' Cameras receive the mapped algorithm, which can differ from the one
                        ' shown as the user's choice in the first line of the prompt.
                        myCamera.ColorInterpolationAlgorithm = ColorInterpolationAlgorithm
                    End If
                Next
                ' Writing the mapped value into both mySettings and NewSettings lets the
                ' ParallelProcessingMode block below start from it, and makes the caller store it
                ' as the new mySettings.
                If Not (Elvimex_FactoryWrapper.EParallelProcessingMode.Off = NewSettings.ParallelProcessingMode) Then
                    mySettings.ColorInterpolationAlgorithm = ColorInterpolationAlgorithm
                    NewSettings.ColorInterpolationAlgorithm = ColorInterpolationAlgorithm
                End If
            End If
        End If

        ' ParallelProcessingMode
        If (NewSettings.ParallelProcessingMode <> mySettings.ParallelProcessingMode) Then
            'promt the user wheater to upate this cameras are not
            ColorInterpolationAlgorithmResult = mySettings.ColorInterpolationAlgorithm
            ' The current algorithm in mySettings, possibly updated just above, is mapped to the
            ' new mode with the same table. For example, switching to OpenMP_2 while
            ' Simple_NN_Neon is set yields Simple_NN, and switching to Off keeps the algorithm.
            Select Case (NewSettings.ParallelProcessingMode)
                Case Elvimex_FactoryWrapper.EParallelProcessingMode.Default_1
                    Select Case (mySettings.ColorInterpolationAlgorithm)
                        Case Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.NN
                            ColorInterpolationAlgorithmResult = Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.NN_Neon
                        Case Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Optimized_NN
                            ColorInterpolationAlgorithmResult = Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Optimized_NN_Neon
                        Case Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Simple_NN
                            ColorInterpolationAlgorithmResult = Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Simple_NN_Neon
                        Case Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Optimized_Simple_NN
                            ColorInterpolationAlgorithmResult = Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Optimized_Simple_NN_Neon
                    End Select
                Case Elvimex_FactoryWrapper.EParallelProcessingMode.OpenMP_2
                    Select Case (mySettings.ColorInterpolationAlgorithm)
                        Case Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.NN_Neon
                            ColorInterpolationAlgorithmResult = Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.NN
                        Case Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Optimized_NN_Neon
                            ColorInterpolationAlgorithmResult = Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Optimized_NN
                        Case Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Simple_NN_Neon
                            ColorInterpolationAlgorithmResult = Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Simple_NN
                        Case Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Optimized_Simple_NN_Neon
                            ColorInterpolationAlgorithmResult = Elvimex_FactoryWrapper.EColorInterpolationAlgorithm.Optimized_Simple_NN
                    End Select
                Case Elvimex_FactoryWrapper.EParallelProcessingMode.Off
            End Select

            ' An unchanged algorithm gives the plain prompt; a mapped one adds a note with the
            ' algorithm name that will be stored.
            If (ColorInterpolationAlgorithmResult = mySettings.ColorInterpolationAlgorithm) Then
                DlgResult = MessageBox.Show(Me, "You just changed the setting for 'ParallelProcessingMode' to '" + NewSettings.ParallelProcessingMode.ToString() + "'." & vbLf & "Do you want to update this setting for all the cameras found by the Control Tool?", _
                                        "Settings changed!", _
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                        MessageBoxDefaultButton.Button1)
            Else
                Dim sb As New StringBuilder(512)
                sb.Append("You just changed the setting for 'ParallelProcessingMode' to '" + NewSettings.ParallelProcessingMode.ToString() + "' ." & vbLf)
                sb.Append(vbLf & "NOTE: The color interpolation algorithm was automatically changed to '" + ColorInterpolationAlgorithmResult.ToString() + "' to match the 'ParallelProcessingMode'." & vbLf & vbLf)
                sb.Append("Do you want to update this setting for all the cameras found by the Control Tool?")

                DlgResult = MessageBox.Show(Me, sb.ToString(), _
                                        "Settings changed!", _
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                        MessageBoxDefaultButton.Button1)
            End If

            If DlgResult = DialogResult.Yes Then
                'update ParallelProcessingMode in all cameras in tree view
                For Each TopLevelNode As TreeNode In CameraTreeView.Nodes
                    Dim myCamera As CCamera = TryCast(TopLevelNode.Tag, CCamera)
                    If Not (myCamera Is Nothing) Then
                        myCamera.ParallelProcessingMode = NewSettings.ParallelProcessingMode
                    End If
                Next
                If Not (Elvimex_FactoryWrapper.EParallelProcessingMode.Off = NewSettings.ParallelProcessingMode) Then
                    ' This block sets only ParallelProcessingMode on the cameras. The mapped
                    ' algorithm goes into NewSettings alone, which the caller then stores as
                    ' mySettings.
                    NewSettings.ColorInterpolationAlgorithm = ColorInterpolationAlgorithmResult
                End If
                ' Passes the new mode to the wrapper's J_Image_EnableParallelProcessing once,
                ' after the per-camera loop, and only when the user answered Yes.
                Elvimex_FactoryWrapper.J_Image_EnableParallelProcessing(NewSettings.ParallelProcessingMode)
            End If
        End If

        ' Enable Mouse left down Zoom
        If (NewSettings.EnableMouseZoom <> mySettings.EnableMouseZoom) Then
            'promt the user wheater to upate this cameras are not
            DlgResult = MessageBox.Show(Me, "You just changed the setting for 'Video Display->Enable Mouse Zoom' to '" + NewSettings.EnableMouseZoom.ToString() + "'." & vbLf & "Do you want to update this setting for all the cameras found by the Control Tool?", _
                                            "Settings changed!", _
                                            MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                            MessageBoxDefaultButton.Button1)
            If DlgResult = DialogResult.Yes Then
                'update Mouse zoom in all cameras in tree view
                For Each TopLevelNode As TreeNode In CameraTreeView.Nodes
                    Dim myCamera As CCamera = TryCast(TopLevelNode.Tag, CCamera)
                    If Not (myCamera Is Nothing) Then
                        myCamera.EnableMouseZoom = NewSettings.EnableMouseZoom
                    End If
                Next
            End If
        End If

        ' Enable Mouse cursor display
        If (NewSettings.EnableMouseCursorDisplay <> mySettings.EnableMouseCursorDisplay) Then
            'promt the user wheater to upate this cameras are not
            DlgResult = MessageBox.Show(Me, "You just changed the setting for 'Video Display->Enable Mouse Cursor Display' to '" + NewSettings.EnableMouseCursorDisplay.ToString() + "'." & vbLf & "Do you want to update this setting for all the cameras found by the Control Tool?", _
                                            "Settings changed!", _
                                            MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                            MessageBoxDefaultButton.Button1)
            If DlgResult = DialogResult.Yes Then
                'update mouse cursor display in all cameras in tree view
                For Each TopLevelNode As TreeNode In CameraTreeView.Nodes
                    Dim myCamera As CCamera = TryCast(TopLevelNode.Tag, CCamera)
                    If Not (myCamera Is Nothing) Then
                        myCamera.EnableMouseCursorDisplay = NewSettings.EnableMouseCursorDisplay
                    End If
                Next
            End If
        End If

        ' Camera Link: Automatically Probe For Camera Link Cameras
        If (NewSettings.AutomaticallyProbeForCameraLink <> mySettings.AutomaticallyProbeForCameraLink) Then
            'promt the user wheater to upate this cameras are not
            DlgResult = MessageBox.Show(Me, "You just changed the setting for 'Camera Link->Automatically Probe for Camera Link® cameras' to '" + NewSettings.AutomaticallyProbeForCameraLink.ToString() + "'." & vbLf & "Do you want to close all devices and rescan?", _
                                            "Settings changed!", _
                                            MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                            MessageBoxDefaultButton.Button1)
            ' This block changes no camera; answering Yes only requests a rescan through
            ' bRescanForDevices.
            If DlgResult = DialogResult.Yes Then
                bRescanForDevices = True
            End If
        End If

        ' Unlike the other settings, the cameras are updated before any question is asked, and the
        ' prompt only decides whether to rescan.
        If (NewSettings.SyncRemoteAndLocalDevices <> mySettings.SyncRemoteAndLocalDevices) Then
            ' Update all cameras in tree view
            For Each TopLevelNode As TreeNode In CameraTreeView.Nodes
                Dim myCamera As CCamera = TryCast(TopLevelNode.Tag, CCamera)
                If Not (myCamera Is Nothing) Then
                    myCamera.SyncRemoteAndLocalDevices = NewSettings.SyncRemoteAndLocalDevices
                End If
            Next

            'promt the user wheater to upate this cameras are not
            DlgResult = MessageBox.Show(Me, "You just changed the setting for 'CXP->Sync Remote And Local Devices' to '" + NewSettings.SyncRemoteAndLocalDevices.ToString() + "'." & vbLf & "Do you want to close all devices and rescan?", _
                                            "Settings changed!", _
                                            MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                            MessageBoxDefaultButton.Button1)

            If (DlgResult = DialogResult.Yes) Then
                bRescanForDevices = True
            End If
        End If

        ' Multi Spectral Display
        If (NewSettings.EnableMultiSpectralDisplay <> mySettings.EnableMultiSpectralDisplay) Then
            ' Applied without a prompt. mySettings is updated here directly, even though the
            ' caller replaces mySettings with the new settings afterwards.
            mySettings.EnableMultiSpectralDisplay = NewSettings.EnableMultiSpectralDisplay

            For Each TopLevelNode As TreeNode In CameraTreeView.Nodes
                Dim myCamera As CCamera = TryCast(TopLevelNode.Tag, CCamera)
                If Not (myCamera Is Nothing) Then
                    myCamera.EnableMultiSpectralDisplay = NewSettings.EnableMultiSpectralDisplay
                End If
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Shared, so one value is common to every TelriVexForm instance; while it is True,
    ''' CameraTreeView_BeforeSelect cancels each camera tree selection.
    ''' </summary>
    Private Shared FirstTime As Boolean

    ''' <summary>
    ''' Holds the TreeViewAction (mouse, keyboard, collapse, expand or unknown) from the latest
    ''' BeforeSelect in the camera tree, so CameraTreeView_AfterSelect can tell how the selection
    ''' was made.
    ''' </summary>
    Private CameraTreeSelectAction As TreeViewAction

End Class
End Namespace
