' Lets the user browse cameras and GenICam-style feature nodes in two tree views, edit node values
' through a property grid, tune image processing and the LUT, and close every device. Selecting a
' camera, by keyboard through CameraTreeView_AfterSelect or by left click through
' CameraTreeView_MouseClick and HandleCameraTreeView_MouseClick, opens it and rebuilds the toolbar
' state, white balance and the processing panel. Property grid edits go through bag_SetValue,
' which clamps or snaps the value, writes it to the node, reports warnings to myErrorStatusForm
' and, while a script is being recorded, appends the result through AddNodeValueToScript. Most
' methods share SelectedCamera, mySettings and the FirstTime flag, and CloseAllDevices clears that
' shared selection once all cameras and the factory are closed.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.IO
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization
Imports System.Management

Imports log4net
Imports log4net.Appender
Imports log4net.Layout
Imports log4net.Repository.Hierarchy

Imports ZedGraph

Imports Elvimex_FactoryDotNET
Imports Elvimex_FactoryDotNET.Elvimex_FactoryWrapper

Namespace TelriVex
    Partial Public Class TelriVexForm
        Inherits Form
        Implements ILoggingForm

#Region "Member Functions"

        ''' <summary>
        ''' Handles a property grid edit. It checks the new value against the node's limits, writes
        ''' either it or a corrected value to the node, and puts the corrected value back into
        ''' e.Value so the grid shows what was used. Long nodes are clamped to Min/Max and snapped
        ''' to the increment, Double nodes are only clamped, and other nodes are written as they
        ''' are. Each warning reaches the error status form at most once in a row per property.
        ''' </summary>
        Private Sub bag_SetValue(ByVal sender As Object, ByVal e As Ralvavan.Windows.Forms.PropertySpecEventArgs)
            Dim lNode As CNode
            Dim lWarning As String
            Dim lCameraName As String
            Dim lMin, lMax, lInc, lValue As Long
            Dim lDoubleMin, lDoubleMax, lDoubleInc, lDoubleValue As Double

            ' An empty lWarning means there is nothing to report; the final block below relies on
            ' this to decide whether to log.
            lWarning = ""
            ' The warnings name the selected camera, or none while no camera is selected.
            lCameraName = ""
            If SelectedCamera IsNot Nothing Then
                lCameraName = SelectedCamera.DisplayName
            End If

            ' Properties with no backing node are ignored entirely: nothing is written, recorded
            ' into the script or refreshed.
            If e.Property.Node Is Nothing Then
                Return
            End If

            lNode = e.Property.Node
            ' Integer nodes have three corrections, tried in order: below minimum, above maximum,
            ' then off the increment grid. Only a value that passes all three is written
            ' unchanged.
            If lNode.NodeValueType.Equals(GetType(Long)) Then
                lMin = Convert.ToInt64(lNode.Min)
                lMax = Convert.ToInt64(lNode.Max)
                lInc = Convert.ToInt64(lNode.Inc)
                lValue = Convert.ToInt64(e.Value)
                ' Example: with Min 0 and a typed value of -5, the node receives its own Min
                ' object and the grid shows 0.
                If lValue < lMin Then
                    Try
                        lNode.Value = lNode.Min
                    Catch ex As FactoryErrorException
                        ' A failed write is logged at once. It is then remembered as the
                        ' property's last warning, so the same failure repeated on the next edit
                        ' is not logged again.
                        lWarning = "Warning: Exception thrown during write of Value of Node '" & e.Property.Node.Name & "': " & ex.Message
                        If myErrorStatusForm IsNot Nothing AndAlso Not lWarning.Equals(e.Property.LastSetWarningOrErrorString) Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Error, 0,
                                                      lCameraName, DateTime.UtcNow,
                                                      lWarning)
                            e.Property.LastSetWarningOrErrorString = lWarning
                        End If
                    End Try
                    ' The grid value is set to the limit even if the write above threw, so the
                    ' grid and the node can differ after a failure.
                    e.Value = lNode.Min
                    ' This clamp warning replaces any exception text set above. It is reported by
                    ' the shared block at the end of the method.
                    lWarning = "Warning: The new value '" & lValue.ToString() & "' for Node '" & lNode.Name &
                               "' is below minimum value '" & lMin.ToString() &
                               "'! The minimum value is used instead."
                ElseIf lValue > lMax Then
                    Try
                        lNode.Value = lNode.Max
                    Catch ex As FactoryErrorException
                        lWarning = "Warning: Exception thrown during write of Value of Node '" & e.Property.Node.Name & "': " & ex.Message
                        If myErrorStatusForm IsNot Nothing AndAlso Not lWarning.Equals(e.Property.LastSetWarningOrErrorString) Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Error, 0,
                                                      lCameraName, DateTime.UtcNow,
                                                      lWarning)
                            e.Property.LastSetWarningOrErrorString = lWarning
                        End If
                    End Try
                    e.Value = lNode.Max
                    lWarning = "Warning: The new value '" & lValue.ToString() & "' for Node '" & lNode.Name &
                               "' is above maximum value '" & lMax.ToString() &
                               "'! The maximum value is used instead."
                ElseIf (((lValue - lMin) Mod lInc) <> 0) Then
                    Try
                        ' Special treat for int64 values that should be divided by a special increment
                        '   e.g. for a SFNC value of 16 and an increment of 8, the only allowed values are 16, 24, 32, ..., (n*8)
                        lNode.Value = lMin + lInc * ((lValue - lMin) \ lInc)
                    Catch ex As FactoryErrorException
                        lWarning = "Warning: Exception thrown during write of Value of Node '" & e.Property.Node.Name & "': " & ex.Message
                        If myErrorStatusForm IsNot Nothing AndAlso Not lWarning.Equals(e.Property.LastSetWarningOrErrorString) Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Error, 0,
                                                      lCameraName, DateTime.UtcNow,
                                                      lWarning)
                            e.Property.LastSetWarningOrErrorString = lWarning
                        End If
                    End Try
                    ' The grid receives the same snapped value that was computed for the node
                    ' write.
                    e.Value = lMin + lInc * ((lValue - lMin) \ lInc)
                    lWarning = "Warning: The new value '" & lValue.ToString() & "' for Node '" & lNode.Name &
                               "' is not using the correct increment value '" & lInc.ToString() &
                               "'! The correct increment value is used instead."
                Else
                    ' The value is valid and written as given. Any exception warning here has
                    ' already been logged and stored, so the final block's comparison keeps it
                    ' from being logged twice.
                    Try
                        lNode.Value = e.Value
                    Catch ex As FactoryErrorException
                        lWarning = "Warning: Exception thrown during write of Value of Node '" & e.Property.Node.Name & "': " & ex.Message
                        If myErrorStatusForm IsNot Nothing AndAlso Not lWarning.Equals(e.Property.LastSetWarningOrErrorString) Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Error, 0,
                                                      lCameraName, DateTime.UtcNow,
                                                      lWarning)
                            e.Property.LastSetWarningOrErrorString = lWarning
                        End If
                    End Try
                End If
            ElseIf lNode.NodeValueType.Equals(GetType(Double)) Then
                lDoubleMin = Convert.ToDouble(lNode.Min)
                lDoubleMax = Convert.ToDouble(lNode.Max)
                lDoubleInc = Convert.ToDouble(lNode.Inc)
                lDoubleValue = Convert.ToDouble(e.Value)
                ' Example: Min 0.5 and a typed 0.1 write Min to the node and show 0.5 in the grid,
                ' with a warning quoting both numbers.
                If lDoubleValue < lDoubleMin Then
                    Try
                        lNode.Value = lNode.Min
                    Catch ex As FactoryErrorException
                        lWarning = "Warning: Exception thrown during write of Value of Node '" & e.Property.Node.Name & "': " & ex.Message
                        If myErrorStatusForm IsNot Nothing AndAlso Not lWarning.Equals(e.Property.LastSetWarningOrErrorString) Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Error, 0,
                                                      lCameraName, DateTime.UtcNow,
                                                      lWarning)
                            e.Property.LastSetWarningOrErrorString = lWarning
                        End If
                    End Try
                    e.Value = lNode.Min
                    lWarning = "Warning: The new value '" & lDoubleValue.ToString() & "' for Node '" & lNode.Name &
                               "' is below minimum value '" & lDoubleMin.ToString() &
                               "'! The minimum value is used instead."
                ElseIf lDoubleValue > lDoubleMax Then
                    Try
                        lNode.Value = lNode.Max
                    Catch ex As FactoryErrorException
                        lWarning = "Warning: Exception thrown during write of Value of Node '" & e.Property.Node.Name & "': " & ex.Message
                        If myErrorStatusForm IsNot Nothing AndAlso Not lWarning.Equals(e.Property.LastSetWarningOrErrorString) Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Error, 0,
                                                      lCameraName, DateTime.UtcNow,
                                                      lWarning)
                            e.Property.LastSetWarningOrErrorString = lWarning
                        End If
                    End Try
                    e.Value = lNode.Max
                    lWarning = "Warning: The new value '" & lDoubleValue.ToString() & "' for Node '" & lNode.Name &
                               "' is above maximum value '" & lDoubleMax.ToString() &
                               "'! The maximum value is used instead."
                Else
                    Try
                        lNode.Value = e.Value
                    Catch ex As FactoryErrorException
                        lWarning = "Warning: Exception thrown during write of Value of Node '" & e.Property.Node.Name & "': " & ex.Message
                        If myErrorStatusForm IsNot Nothing AndAlso Not lWarning.Equals(e.Property.LastSetWarningOrErrorString) Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Error, 0,
                                                      lCameraName, DateTime.UtcNow,
                                                      lWarning)
                            e.Property.LastSetWarningOrErrorString = lWarning
                        End If
                    End Try
                End If
            Else
                ' Enumerations, strings, booleans and other types are written directly. Command
                ' nodes are skipped here because they have no value to set, but they still reach
                ' the script recording below.
                Try
                    If lNode.NodeType <> EConfNodeType.McEConfNodeTypeCommand Then
                        lNode.Value = e.Value
                    End If
                Catch ex As FactoryErrorException
                    lWarning = "Warning: Exception thrown during write of Value of Node '" & e.Property.Node.Name & "': " & ex.Message
                    If myErrorStatusForm IsNot Nothing AndAlso Not lWarning.Equals(e.Property.LastSetWarningOrErrorString) Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Error, 0,
                                                  lCameraName, DateTime.UtcNow,
                                                  lWarning)
                        e.Property.LastSetWarningOrErrorString = lWarning
                    End If
                End Try
            End If

            ' Reports the range or increment warning only if it is new for this property. Example:
            ' entering the same too-large value twice in a row logs the above-maximum warning only
            ' the first time.
            If myErrorStatusForm IsNot Nothing AndAlso Not lWarning.Equals("") AndAlso Not lWarning.Equals(e.Property.LastSetWarningOrErrorString) Then
                ' Add warning to error status window
                myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Error, 0,
                                          lCameraName, DateTime.UtcNow,
                                          lWarning)
                e.Property.LastSetWarningOrErrorString = lWarning
            End If

            ' Recording happens after the write, so the script captures the node's value as it is
            ' after clamping or snapping.
            If isScriptRecording Then
                AddNodeValueToScript(SelectedCamera, lNode)
            End If

            ' Optional full refresh, so dependent nodes whose values or limits changed with this
            ' write are shown again.
            If mySettings.RefreshPropertyGridAfterEdit Then
                FeaturePropertyGrid.Refresh()
            End If
        End Sub

        ''' <summary>
        ''' Appends the node's current value to the script being recorded, and first the values of
        ''' the nodes that select it. This puts the selector settings ahead of the selected value in
        ''' the command list, so a replay sets them first.
        ''' </summary>
        Private Sub AddNodeValueToScript(ByVal camera As CCamera, ByVal node As CNode)
            ' Nothing is recorded until a script object exists, even if recording is switched on.
            If currentScript Is Nothing Then
                Return
            End If

            ' Recursive: each selecting node is recorded with its own selectors first, so a chain
            ' of selectors is written outermost first.
            If node.SelectingNodeNames.Count > 0 Then
                For Each lSelectingNodeName As String In node.SelectingNodeNames
                    AddNodeValueToScript(camera, camera.GetNode(lSelectingNodeName))
                Next
            End If

            ' Only the last command is compared. An identical name and value right after itself is
            ' dropped, but A, B, A still records A twice.
            If currentScript.CommandList.Count > 0 Then
                If currentScript.CommandList(currentScript.CommandList.Count - 1).FeatureName.Equals(node.Name) AndAlso
                        currentScript.CommandList(currentScript.CommandList.Count - 1).FeatureValue.Equals(node.Value.ToString()) Then
                    ' Duplicate - Do not add it
                Else
                    ' Command nodes have no value to store, so a fixed marker is recorded in place
                    ' of one.
                    If node.NodeType <> EConfNodeType.McEConfNodeTypeCommand Then
                        currentScript.CommandList.Add(New CCamera.Command(node.Name, node.Value.ToString()))
                    Else
                        currentScript.CommandList.Add(New CCamera.Command(node.Name, "#EXECUTE_COMMAND"))
                    End If
                End If
            Else
                ' The first entry of an empty script is always appended, with the same
                ' command/value distinction as above.
                If node.NodeType <> EConfNodeType.McEConfNodeTypeCommand Then
                    currentScript.CommandList.Add(New CCamera.Command(node.Name, node.Value.ToString()))
                Else
                    currentScript.CommandList.Add(New CCamera.Command(node.Name, "#EXECUTE_COMMAND"))
                End If
            End If

        End Sub

        ''' <summary>
        ''' Keyboard selection path of the camera tree. It opens a selected camera and rebuilds the
        ''' UI like the mouse path, without that path's local-device and plugin synchronisation.
        ''' </summary>
        Private Sub CameraTreeView_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
            ' The first AfterSelect after FirstTime was set only clears the flag, so that
            ' automatic selection does not open a camera. A left mouse click also clears the flag.
            If FirstTime Then
                ' Do not open camera...
                FirstTime = False
            Else
                ' Only keyboard-driven selections are handled here. Mouse selections go through
                ' CameraTreeView_MouseClick, so a click is not processed twice.
                If CameraTreeSelectAction = TreeViewAction.ByKeyboard Then
                    SelectedTreeNodeObject = CameraTreeView.SelectedNode.Tag
                    SelectedCamera = TryCast(CameraTreeView.SelectedNode.Tag, CCamera)
                    ' A tag that is not a camera may be another tagged object, whose features are
                    ' then shown instead.
                    Dim lWidget As ITaggedObject = TryCast(CameraTreeView.SelectedNode.Tag, ITaggedObject)
                    If SelectedCamera IsNot Nothing Then
                        ' Opening comes first because the context menu, white balance, processing
                        ' panel and button states below all read the opened camera.
                        OpenNewSelectedCamera(SelectedCamera, False)

                        UpdateTreeViewContextMenu()
                        UpdateWhiteBalanceValues()
                        UpdateProcessing()

                        ' Start needs a stopped acquisition and at least one data stream, pause
                        ' needs streams on a writable camera, and snap needs a captured last
                        ' frame. A closed camera disables all five controls.
                        If SelectedCamera.IsOpen Then
                            StartAcquisitionToolStripButton.Enabled = Not SelectedCamera.IsAcquisitionRunning AndAlso SelectedCamera.NumOfDataStreams <> 0
                            StopAcquisitionToolStripButton.Enabled = SelectedCamera.IsAcquisitionRunning
                            PauseSnapStripButton.Enabled = SelectedCamera.NumOfDataStreams > 0 AndAlso Not SelectedCamera.IsReadOnly
                            SnapToolStripButton.Enabled = SelectedCamera.IsLastFrameAvailable
                            recordImagesToolStripSplitButton.Enabled = True
                        Else
                            StartAcquisitionToolStripButton.Enabled = False
                            StopAcquisitionToolStripButton.Enabled = False
                            PauseSnapStripButton.Enabled = False
                            SnapToolStripButton.Enabled = False
                            recordImagesToolStripSplitButton.Enabled = False
                        End If

                        ' Zoom navigation and info window
                        If SelectedCamera.IsAcquisitionRunning AndAlso
                           SelectedCamera.StretchLiveVideo AndAlso
                           mySettings.ShowZoomNavigation Then
                            ' The navigation window is shown only while live video is running and
                            ' stretched and the setting allows it; in every other case it is
                            ' hidden.
                            If Not myNavigationForm.Visible Then
                                myNavigationForm.Show()
                            End If
                        Else
                            myNavigationForm.Hide()
                        End If

                        If SelectedCamera.IsAcquisitionRunning AndAlso
                           mySettings.ShowInfoWindow AndAlso
                           (mySettings.EnableMouseZoom OrElse mySettings.EnableMouseCursorDisplay) Then
                            ' The info window needs running acquisition, the setting turned on,
                            ' and either mouse zoom or cursor display enabled.
                            If Not myInfoForm.Visible Then
                                myInfoForm.Show()
                            End If
                        Else
                            myInfoForm.Hide()
                        End If

                        If SelectedCamera IsNot Nothing Then
                            RefreshToolStripButton.Visible = True
                        Else
                            RefreshToolStripButton.Visible = False
                        End If

                        ' An open register access window is switched to the newly selected camera;
                        ' one that is already disposed is left alone.
                        If myRegisterAccessForm IsNot Nothing Then
                            If Not myRegisterAccessForm.IsDisposed Then
                                myRegisterAccessForm.SetCamera(SelectedCamera)
                            End If
                        End If

                    ElseIf lWidget IsNot Nothing Then
                        ' Non-camera objects only refresh the feature view; the acquisition
                        ' buttons keep their previous state.
                        UpdateGenicamFeatures(lWidget)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Syncs the transformation and LUT panel with SelectedCamera. It loads the per-camera LUT
        ''' settings, rebuilds the LUT according to the stored mode, and redraws the graph. With no
        ''' camera selected, it disables the panel and draws a LUT that is allocated and freed
        ''' within this call.
        ''' </summary>
        Private Sub UpdateProcessing()
            Dim lUT As Elvimex_FactoryWrapper.LUTInfo = New Elvimex_FactoryWrapper.LUTInfo()
            Dim lImageInfo As Elvimex_FactoryWrapper.ImageInfo

            If SelectedCamera IsNot Nothing Then
                TransformationGroupBox.Enabled = True
                LUTgroupBox.Enabled = True ' Enable groupbox.

                ' Combo index 0 means no rotation. Every other index is the camera's rotate type
                ' plus one, so rotate type 0 selects index 1.
                If SelectedCamera.RotateImage Then
                    ImageRotationComboBox.SelectedIndex = Convert.ToInt32(SelectedCamera.ImageRotateType) + 1
                Else
                    ImageRotationComboBox.SelectedIndex = 0
                End If

                FlipHorizontallyCheckBox.Checked = SelectedCamera.FlipImageHorizontally
                FlipVerticallyCheckBox.Checked = SelectedCamera.FlipImageVertically

                ' LUT settings are stored per camera in a file named after the camera's MAC
                ' address, inside the folder given by the ELVIMEX_SDK_DATA environment variable.
                LUTSettings.LoadSettings(myLUTSettings, Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA") & "\LUT_" & SelectedCamera.MACAddress & ".lutSettings")
                ' Update the camera LUT class.
                SelectedCamera.EnableLUT = myLUTSettings.Enable
                ' LUTMode picks how the LUT is rebuilt: 1 clear, 2 invert, 3 gamma, 4 linear, 5
                ' knee, 6 from file. Mode 0 or any other value leaves the camera's LUT as it is.
                If myLUTSettings.LUTMode > 0 Then
                    If myLUTSettings.LUTMode = 1 Then
                        ClearLUTButton_Click(Nothing, Nothing)
                    ElseIf myLUTSettings.LUTMode = 2 Then
                        InvertLUTButton_Click(Nothing, Nothing)
                    ElseIf myLUTSettings.LUTMode = 3 Then
                        ' Gamma is stored per channel; only the channel chosen by myColorIndex is
                        ' loaded into the control before the gamma handler applies it.
                        If myColorIndex = 0 Then
                            GammaNumericUpDown.Value = Convert.ToDecimal(myLUTSettings.GammaR)
                        ElseIf myColorIndex = 1 Then
                            GammaNumericUpDown.Value = Convert.ToDecimal(myLUTSettings.GammaG)
                        ElseIf myColorIndex = 2 Then
                            GammaNumericUpDown.Value = Convert.ToDecimal(myLUTSettings.GammaB)
                        End If
                        GammaNumericUpDown_ValueChanged(Nothing, Nothing)
                    ElseIf myLUTSettings.LUTMode = 4 Then
                        LinearLUTButton_Click(Nothing, Nothing)
                    ElseIf myLUTSettings.LUTMode = 5 Then
                        KneeLUTButton_Click(Nothing, Nothing)
                    ElseIf myLUTSettings.LUTMode = 6 Then
                        LoadLutFromFile()
                    End If
                End If

                ' A single-channel LUT forces channel 0 and locks the channel selector, so later
                ' edits cannot address a channel that does not exist.
                If SelectedCamera.LUT.Colors > 1 Then
                    colorIndexComboBox.Enabled = True ' Enable colorIndex.
                Else
                    myColorIndex = 0
                    colorIndexComboBox.SelectedIndex = CInt(myColorIndex)
                    colorIndexComboBox.Enabled = False ' Disable colorIndex
                End If

                ' A LUT with zero entries hides the LUT group and the graph instead of drawing an
                ' empty curve.
                If SelectedCamera.LUT.LUTEntries <> 0 Then
                    ' The linear and knee points are this camera's, from the settings just loaded.
                    CreateLUTPointsFromRelativeLUTPoints(SelectedCamera.LUT)
                    LUTgroupBox.Visible = True
                    zedGraphControl1.Enabled = True
                Else
                    LUTgroupBox.Visible = False
                    zedGraphControl1.Enabled = False
                End If
                EnableLUTcheckBox.Checked = SelectedCamera.EnableLUT

                UpdateGraphControl(SelectedCamera.LUT)

                ' Histogram options need an open camera. Max contrast is offered only once red
                ' histogram data has been allocated, shown by a non-zero pointer.
                updateHistogramCheckBox.Enabled = SelectedCamera.IsOpen
                RAWhistogramCheckBox.Enabled = updateHistogramCheckBox.Enabled
                maxContrastButton.Enabled = myHistogramInfo.HistR <> IntPtr.Zero
            Else
                ' No camera: every processing control is disabled and the channel is reset to 0.
                TransformationGroupBox.Enabled = False
                LUTgroupBox.Enabled = False
                LUTgroupBox.Visible = False
                zedGraphControl1.Enabled = False
                myColorIndex = 0
                colorIndexComboBox.SelectedIndex = CInt(myColorIndex)
                colorIndexComboBox.Enabled = False ' Disable colorIndex
                ' A temporary RGB8 planar LUT is allocated only to draw a default curve. It is
                ' freed right after UpdateGraphControl has used it.
                lUT = New Elvimex_FactoryWrapper.LUTInfo()
                lImageInfo = New Elvimex_FactoryWrapper.ImageInfo()
                lImageInfo.PixelFormat = Elvimex_FactoryWrapper.EPixelFormatType.PFNC_RGB8_Planar
                Elvimex_FactoryWrapper.J_Image_MallocLUT(lImageInfo, lUT)
                UpdateGraphControl(lUT)
                Elvimex_FactoryWrapper.J_Image_Free(lImageInfo)
                Elvimex_FactoryWrapper.J_Image_FreeLUT(lUT)
            End If

        End Sub

        ''' <summary>
        ''' Loads the LUT file named in the current settings and converts it into a LUT sized for
        ''' the camera's current pixel format. The converted LUT becomes the camera's LUT.
        ''' </summary>
        Private Sub LoadLutFromFile()
            Dim lLUT As Elvimex_FactoryWrapper.LUTInfo
            Dim lImageInfo As Elvimex_FactoryWrapper.ImageInfo
            Dim lNode As CNode
            Dim lError As Elvimex_FactoryWrapper.EFactoryError

            If SelectedCamera IsNot Nothing Then
                lLUT = New Elvimex_FactoryWrapper.LUTInfo()
                ' On a load error the user sees the factory's error text and the camera's LUT
                ' stays unchanged.
                lError = Elvimex_FactoryWrapper.J_Image_LoadLUT(lLUT, myLUTSettings.LUTFile)
                If lError <> EFactoryError.FactoryNoError Then
                    MessageBox.Show(Me, Elvimex_FactoryWrapper.GetFactoryErrorString(lError),
                                    "Error during Load of LUT file '" & myLUTSettings.LUTFile & "'!",
                                    MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If
                lImageInfo = New Elvimex_FactoryWrapper.ImageInfo()
                ' The target format comes from the camera's PixelFormat enumeration node; cameras
                ' without that node get a Mono8 LUT.
                lNode = SelectedCamera.GetNode("PixelFormat")
                If lNode IsNot Nothing Then
                    lImageInfo.PixelFormat = CType(CType(lNode.Value, CNode.IEnumValue).Value, EPixelFormatType)
                Else
                    ' Set it to mono8 and convert the lut
                    lImageInfo.PixelFormat = EPixelFormatType.PFNC_Mono8
                End If
                ' The file LUT is converted into a freshly allocated LUT of the camera's layout.
                ' The loaded LUT is then freed, and the converted one is handed to the camera and
                ' not freed here.
                Dim lTempLUT As Elvimex_FactoryWrapper.LUTInfo = New Elvimex_FactoryWrapper.LUTInfo()
                Elvimex_FactoryWrapper.J_Image_MallocLUT(lImageInfo, lTempLUT)
                Elvimex_FactoryWrapper.J_Image_ConvertLUT(lLUT, lTempLUT)
                Elvimex_FactoryWrapper.J_Image_FreeLUT(lLUT)
                SelectedCamera.LUT = lTempLUT
                UpdateGraphControl(lTempLUT)
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the feature tree for a non-camera tagged object. A Nothing widget just clears
        ''' the tree.
        ''' </summary>
        Private Sub PopulateTreeView(ByVal a_Widget As ITaggedObject)
            Dim lMainFeatureTreeNode As TreeNode = Nothing

            If a_Widget IsNot Nothing Then
                FeatureTreeView.Nodes.Clear()
                ' The root node shows the object's name, holds its feature hierarchy from the
                ' "Root" category down, is tagged with the object and starts selected.
                lMainFeatureTreeNode = New TreeNode(a_Widget.Name, CreateNodeTree(a_Widget, "Root"))
                lMainFeatureTreeNode.Tag = a_Widget
                FeatureTreeView.Nodes.Add(lMainFeatureTreeNode)
                FeatureTreeView.SelectedNode = lMainFeatureTreeNode
            Else
                FeatureTreeView.Nodes.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Camera overload: rebuilds the feature tree for SelectedCamera, or clears it when no
        ''' camera is selected.
        ''' </summary>
        Private Sub PopulateTreeView()
            Dim lMainFeatureTreeNode As TreeNode = Nothing

            If SelectedCamera IsNot Nothing Then
                FeatureTreeView.Nodes.Clear()
                ' Generic cameras are labelled by Name, all others by ModelName; the tree content
                ' is the same either way.
                If SelectedCamera.IsGeneric Then
                    lMainFeatureTreeNode = New TreeNode(SelectedCamera.Name, CreateNodeTree(SelectedCamera, "Root"))
                Else
                    lMainFeatureTreeNode = New TreeNode(SelectedCamera.ModelName, CreateNodeTree(SelectedCamera, "Root"))
                End If
                lMainFeatureTreeNode.Tag = SelectedCamera
                FeatureTreeView.Nodes.Add(lMainFeatureTreeNode)
                FeatureTreeView.SelectedNode = lMainFeatureTreeNode
            Else
                FeatureTreeView.Nodes.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Builds tree nodes for the sub-features of one category of a tagged object, through
        ''' CNodeHandler and the object's ItemHandle. It calls itself for each nested category.
        ''' </summary>
        Private Function CreateNodeTree(ByVal c As ITaggedObject, ByVal featureName As String) As TreeNode()
            Dim lFeatureList As List(Of CNode) = CNodeHandler.GetSubFeatures(c.ItemHandle, featureName)
            Dim lFeaturesTreeNodeList As List(Of TreeNode) = New List(Of TreeNode)()
            Dim lTreeNode As TreeNode = Nothing
            For Each lFeature As CNode In lFeatureList
                ' Only features at or below the configured visibility level that are implemented
                ' and available are shown. A filtered category hides its whole subtree.
                If lFeature.Visibility <= mySettings.Visibility AndAlso
                   lFeature.IsImplemented = True AndAlso
                   lFeature.IsAvailable = True Then
                    lTreeNode = Nothing
                    ' Categories recurse by their Name, while other features become leaves. Each
                    ' tree node carries its CNode in Tag for the feature view to use.
                    If lFeature.NodeType = EConfNodeType.McEConfNodeTypeCategory Then
                        lTreeNode = New TreeNode(lFeature.DisplayName, CreateNodeTree(c, lFeature.Name))
                    Else
                        lTreeNode = New TreeNode(lFeature.DisplayName)
                    End If
                    lTreeNode.Tag = lFeature
                    lFeaturesTreeNodeList.Add(lTreeNode)
                End If
            Next

            Return lFeaturesTreeNodeList.ToArray()
        End Function

        ''' <summary>
        ''' Same recursion and filtering as the tagged-object overload, but the feature list comes
        ''' from the camera itself.
        ''' </summary>
        Private Function CreateNodeTree(ByVal c As CCamera, ByVal featureName As String) As TreeNode()
            Dim lFeatureList As List(Of CNode) = c.GetSubFeatures(featureName)
            Dim lFeaturesTreeNodeList As List(Of TreeNode) = New List(Of TreeNode)()
            Dim lTreeNode As TreeNode = Nothing
            For Each lFeature As CNode In lFeatureList
                If lFeature.Visibility <= mySettings.Visibility AndAlso
                   lFeature.IsImplemented = True AndAlso
                   lFeature.IsAvailable = True Then
                    lTreeNode = Nothing
                    If lFeature.NodeType = EConfNodeType.McEConfNodeTypeCategory Then
                        lTreeNode = New TreeNode(lFeature.DisplayName, CreateNodeTree(c, lFeature.Name))
                    Else
                        lTreeNode = New TreeNode(lFeature.DisplayName)
                    End If
                    lTreeNode.Tag = lFeature
                    lFeaturesTreeNodeList.Add(lTreeNode)
                End If
            Next

            Return lFeaturesTreeNodeList.ToArray()
        End Function

        ''' <summary>
        ''' Diagnostic handler that only writes the event arguments to the console.
        ''' </summary>
        Private Sub FeaturePropertyGrid_MouseHover(ByVal sender As Object, ByVal e As EventArgs)
            Console.Out.WriteLine(e.ToString())
        End Sub

        ''' <summary>
        ''' Handles a left-click selection in the camera tree. For a camera it does everything the
        ''' keyboard path does, and also syncs local-device handles, the plugin window and the local
        ''' device. For a tagged object it shows that object's features and syncs a camera from it
        ''' when it is a local device.
        ''' </summary>
        Private Sub HandleCameraTreeView_MouseClick(ByVal node As TreeNode)
            Dim lWidget As ITaggedObject
            Dim lWidgetTreeNode As TreeNode
            Dim lLocalDevice As CLocalDevice

            CameraTreeView.SelectedNode = node

            If CameraTreeView.SelectedNode Is Nothing Then
                Return
            End If

            ' The raw tag is stored first, whatever its type, so other code can see what object is
            ' selected.
            SelectedTreeNodeObject = CameraTreeView.SelectedNode.Tag

            If TypeOf CameraTreeView.SelectedNode.Tag Is CCamera Then
                SelectedCamera = TryCast(CameraTreeView.SelectedNode.Tag, CCamera)
                If SelectedCamera Is Nothing Then
                    Return
                End If

                ' Opening comes first because everything below reads the opened camera's state.
                OpenNewSelectedCamera(SelectedCamera, False)

                UpdateTreeViewContextMenu()
                UpdateWhiteBalanceValues()
                UpdateProcessing()

                If SelectedCamera.IsOpen Then
                    StartAcquisitionToolStripButton.Enabled = Not SelectedCamera.IsAcquisitionRunning AndAlso
                                                              SelectedCamera.NumOfDataStreams <> 0
                    StopAcquisitionToolStripButton.Enabled = SelectedCamera.IsAcquisitionRunning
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

                ' Zoom navigation and info window
                If SelectedCamera.IsAcquisitionRunning AndAlso
                   SelectedCamera.StretchLiveVideo AndAlso
                   mySettings.ShowZoomNavigation Then
                    If Not myNavigationForm.Visible Then
                        myNavigationForm.Show()
                    End If
                Else
                    myNavigationForm.Hide()
                End If

                If SelectedCamera.IsAcquisitionRunning AndAlso
                   mySettings.ShowInfoWindow AndAlso
                   (mySettings.EnableMouseZoom OrElse mySettings.EnableMouseCursorDisplay) Then
                    If Not myInfoForm.Visible Then
                        myInfoForm.Show()
                    End If
                Else
                    myInfoForm.Hide()
                End If

                If SelectedCamera IsNot Nothing Then
                    RefreshToolStripButton.Visible = True
                Else
                    RefreshToolStripButton.Visible = False
                End If

                If myRegisterAccessForm IsNot Nothing Then
                    If Not myRegisterAccessForm.IsDisposed Then
                        myRegisterAccessForm.SetCamera(SelectedCamera)
                    End If
                End If

                ' Update pointers to local devices
                If SelectedCamera.m_ParentLocalDevice Is Nothing Then
                    ' The parent local device is filled in only when it is still missing, so later
                    ' clicks reuse it.
                    Fill_Nodes_In_Reverse(SelectedCamera, True)
                End If

                lWidgetTreeNode = CameraTreeView.SelectedNode
                ' The first child node whose label contains "Device Layer: " is given the camera's
                ' parent local-device handle, so selecting that child later addresses the same
                ' device. Only that first match is updated.
                For i As Integer = 0 To lWidgetTreeNode.Nodes.Count - 1
                    If lWidgetTreeNode.Nodes(i).Text.Contains("Device Layer: ") Then
                        Dim lLocalDev As CLocalDevice = TryCast(lWidgetTreeNode.Nodes(i).Tag, CLocalDevice)
                        If lLocalDev.ItemHandle <> SelectedCamera.m_ParentLocalDevice.ItemHandle Then
                            lLocalDev.ItemHandle = SelectedCamera.m_ParentLocalDevice.ItemHandle
                        End If

                        Exit For
                    End If
                Next

                If myPluginContainerForm IsNot Nothing Then
                    myPluginContainerForm.SetCamera(SelectedCamera)
                End If
                ' The plugin window and the local device follow the camera, so the other views
                ' show this camera after a click.
                SyncLocalDeviceWithCamera(SelectedCamera)
            ElseIf TypeOf CameraTreeView.SelectedNode.Tag Is ITaggedObject Then
                lWidget = TryCast(CameraTreeView.SelectedNode.Tag, ITaggedObject)
                If lWidget IsNot Nothing Then
                    UpdateGenicamFeatures(lWidget)
                    lLocalDevice = TryCast(lWidget, CLocalDevice)
                    If lLocalDevice IsNot Nothing Then
                        ' Selecting a local device pushes its state to the camera side, the
                        ' reverse of SyncLocalDeviceWithCamera in the camera branch.
                        SyncCameraWithLocalDevice(lLocalDevice)
                    End If
                    If SelectedCamera Is Nothing Then
                        ' Do we have a camera selected or not...
                        StartAcquisitionToolStripButton.Enabled = False
                        PauseSnapStripButton.Enabled = False
                        StopAcquisitionToolStripButton.Enabled = False
                        SnapToolStripButton.Enabled = False
                        recordImagesToolStripSplitButton.Enabled = False
                    End If

                End If
            End If
        End Sub

        Private Sub CameraTreeView_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
            If e.Button = MouseButtons.Left Then
                ' Clearing FirstTime here means the AfterSelect caused by this click does not
                ' swallow a later keyboard selection.
                If FirstTime Then
                    FirstTime = False
                End If
                ' Update the selected node with the one selected using the mouse click event.
                ' Normally the treeview uses a mouse up for selection instead of a mouse down
                ' as it is for the treeview control.
                CameraTreeView.SelectedNode = CameraTreeView.GetNodeAt(e.Location)
                ' A click on empty space has no node, so nothing is selected or handled.
                If CameraTreeView.SelectedNode Is Nothing Then
                    Return
                End If
                HandleCameraTreeView_MouseClick(CameraTreeView.SelectedNode)
            ElseIf e.Button = MouseButtons.Right Then
                ' A right click only opens the context menu and does not change the handled
                ' selection.
                HandleContextMenuStrip()
            End If

        End Sub

        ''' <summary>
        ''' The toggle button's checked state decides whether to start or stop live acquisition on
        ''' the selected camera.
        ''' </summary>
        Private Sub WiewToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            If SelectedCamera IsNot Nothing Then
                If WiewToolStripButton.Checked Then
                    ' Multicast cameras receive their multicast address; otherwise 0 is passed as
                    ' the address.
                    If SelectedCamera.EnableMulticasting Then
                        SelectedCamera.StartImageAcquisition(True, SelectedCamera.AcquisitionBufferCount, SelectedCamera.MulticastIPAddress)
                    Else
                        SelectedCamera.StartImageAcquisition(True, SelectedCamera.AcquisitionBufferCount, 0UI)
                    End If
                Else
                    SelectedCamera.StopImageAcquisition()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Shuts everything down. It closes each camera in the factory's list with its event
        ''' handlers detached, closes the factory, and then resets the selection, toolbar, property
        ''' grid and search list.
        ''' </summary>
        Public Sub CloseAllDevices()
            Cursor.Current = Cursors.WaitCursor

            ' The tree is cleared first, so no node still points to a camera while it is being
            ' closed.
            CameraTreeView.Nodes.Clear()

            For Each cam As CCamera In factory.CameraList
                ' Each camera becomes SelectedCamera in turn, so its display name is used in the
                ' status log entries.
                SelectedCamera = cam
                If SelectedCamera IsNot Nothing Then

                    StatusLabel.Text = "Please Wait! Closing the selected camera connection"
                    ' DoEvents lets the status label repaint before the blocking Close call.
                    Application.DoEvents()
                    Try
                        If myErrorStatusForm IsNot Nothing Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Info, 0, SelectedCamera.DisplayName, DateTime.UtcNow, StatusLabel.Text)
                        End If

                        ' All four callbacks are detached before Close, so no connection, GEV,
                        ' node or view window event reaches this form while the camera is closing
                        ' or afterwards.
                        RemoveHandler SelectedCamera.NewConnectionStatusDelegate, AddressOf myLocalNewConnectionStatusFunction
                        RemoveHandler SelectedCamera.GEVEventDelegate, AddressOf myLocalNewGEVEventFunction
                        RemoveHandler SelectedCamera.NodeEventDelegate, AddressOf myLocalNodeEventFunction
                        RemoveHandler SelectedCamera.ViewWindowEventDelegate, AddressOf myLocalViewWindowCallbackFunction

                        SelectedCamera.Close()
                        StatusLabel.Text = "Done"
                        Application.DoEvents()
                        If myErrorStatusForm IsNot Nothing Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Info, 0, SelectedCamera.DisplayName, DateTime.UtcNow, StatusLabel.Text)
                        End If
                    Catch
                    End Try

                    ' The camera's Tag is cleared whether or not Close succeeded.
                    SelectedCamera.Tag = Nothing
                End If
            Next

            If factory IsNot Nothing Then
                ' The factory is closed only after all its cameras have been closed.
                factory.Close()
            End If

            ' The selection is reset after the loop, which used SelectedCamera as its loop
            ' variable.
            SelectedTreeNodeObject = Nothing
            SelectedCamera = Nothing

            ' Script and print actions need a camera, so they are disabled until a new selection
            ' is made.
            createScriptToolStripSplitButton.Enabled = False
            printToolStripSplitButton.Enabled = False
            printFeatureTreeToolStripSplitButton.Enabled = False

            ' Clearing the grid's object drops any remaining reference to a closed camera's nodes.
            FeaturePropertyGrid.SelectedObject = Nothing
            FeaturePropertyGrid.Refresh()

            ' Update search list...
            UpdateSearchList()

            Cursor.Current = Cursors.Default
        End Sub

#End Region

    End Class

End Namespace
