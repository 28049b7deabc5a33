' Opens the camera the user picks, attaches the form's event handlers to it, and turns its tree of
' feature nodes into a PropertyBag shown in FeaturePropertyGrid. OpenNewSelectedCamera does the
' opening: a normal open first, then a monitor-mode retry, then the optional factory-settings
' unlock. It then builds the bag, or reuses the one cached in the camera's Tag.
' AddNodeListToPropertyBag walks the nodes recursively, and the two CreatePropertySpec overloads
' turn each node into a PropertySpec that carries editor and converter type names. SelectedCamera
' must already point at the new camera before the walk starts, because the walk reads it, and the
' shared SelectedTreeNodeObject decides where category sub-features come from.
Option Strict On


Imports System
Imports Microsoft.VisualBasic
Imports System.Windows.Forms

Imports System.IO
Imports System.Runtime.InteropServices

Imports System.Threading

Imports System.ComponentModel

Imports System.ComponentModel.Design

Imports Ralvavan.Windows.Forms

Imports Elvimex_FactoryDotNET
Imports System.Linq


Namespace TelriVex
    Partial Public Class TelriVexForm
        Inherits System.Windows.Forms.Form
        Implements Elvimex_FactoryDotNET.ILoggingForm


        ''' <summary>
        ''' Shared by every instance of the form and only read in this file.
        ''' AddNodeListToPropertyBag uses it to choose between the camera and a tagged tree item as
        ''' the source of sub-features, and CreatePropertySpec uses it to pick the name a read
        ''' warning is logged under.
        ''' </summary>
        Shared SelectedTreeNodeObject As Object



        ''' <summary>
        ''' A Nothing camera, or a generic device whose OpenNewSelectedGenericDevice call returns
        ''' False, ends the method before any UI is touched. With ForceUpdate False, a different
        ''' camera is opened with a monitor-mode fallback and the handlers are attached. If the same
        ''' camera is selected again, it is reopened only when it is closed. With ForceUpdate True
        ''' nothing is opened: SelectedCamera is rebound and its Tag is cleared so the property bag
        ''' is rebuilt. Every path that gets past the guards ends by loading the bag into the grid
        ''' and applying mySettings to the camera.
        ''' </summary>
        Private Sub OpenNewSelectedCamera(ByVal NewSelectedCamera As Elvimex_FactoryDotNET.CCamera, ByVal ForceUpdate As Boolean)
            If (NewSelectedCamera Is Nothing) Then
                Return
            End If

            If (NewSelectedCamera.IsGeneric) Then
                ' False is passed as the second argument; a False result leaves the current
                ' selection and grid untouched.
                If (OpenNewSelectedGenericDevice(NewSelectedCamera, False) = False) Then
                    Return
                End If
            End If

            Dim myCursor As Cursor
            ' Saved so the cursor can be put back after the wait cursor that is shown while
            ' opening.
            myCursor = Windows.Forms.Cursor.Current


            ' If not forcing the update of the UI then we need to check if it's a different
            ' device than the last selected.
            If (ForceUpdate = False) Then

                ' Only do this stuff if it's a different device than what's already open and selected.
                If (NewSelectedCamera Is SelectedCamera) = False Then


                    ' Remove all rows
                    FeaturePropertyGrid.SelectedObject = Nothing
                    ' The grid is emptied and the search list refreshed before the old camera is
                    ' handled, so no rows bound to the old bag stay on screen while the new camera
                    ' opens.
                    FeaturePropertyGrid.Refresh()
                    UpdateSearchList()


                    ' If Script Recording and another camera is selected, then we must either save it or stop recording.
                    If (isScriptRecording) Then
                        ' Yes saves through the stop-record click handler, called with Nothing for
                        ' sender and args. No throws the recording away and only resets the flag
                        ' and menu items.
                        Dim MessageResult As DialogResult = MessageBox.Show(Me, "A Script file is currently being recorded!" & ControlChars.Lf & "Do you want to save the Script file before selecting another camera?", "Script recording warning!", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)

                        If (MessageResult = DialogResult.Yes) Then
                            stopRecordToolStripMenuItem_Click(Nothing, Nothing)
                        Else
                            isScriptRecording = False
                            ' The four menu items follow isScriptRecording. After it becomes
                            ' False, Record is enabled and Stop, Append and Add Delay are
                            ' disabled.
                            recordScriptToolStripMenuItem.Enabled = Not isScriptRecording
                            stopRecordToolStripMenuItem.Enabled = isScriptRecording
                            appendScritpToolStripMenuItem.Enabled = isScriptRecording
                            addScriptDelayToolStripMenuItem.Enabled = isScriptRecording
                        End If
                    End If


                    ' Close the last selected camera if it is the same device opened via another driver
                    If (Not SelectedCamera Is Nothing) Then
                        ' The previous camera is closed only when its MACAddress equals the new
                        ' camera's MACAddress, which means the same device reached through another
                        ' driver. A different device stays open with its handlers attached.
                        If (SelectedCamera.MACAddress.Equals(NewSelectedCamera.MACAddress)) Then
                            StatusLabel.Text = "Closing camera because the it is being re-opened again via different driver!"
                            If (Not myErrorStatusForm Is Nothing) Then
                                myErrorStatusForm.AddItem(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Info, 0, SelectedCamera.DisplayName, DateTime.UtcNow, StatusLabel.Text)
                            End If
                            ' The handlers are detached before Close so the closing device's
                            ' events no longer reach the form. Clearing Tag drops the cached
                            ' property bag, so a later selection rebuilds it.
                            RemoveHandler SelectedCamera.NewConnectionStatusDelegate, AddressOf myLocalNewConnectionStatusFunction
                            RemoveHandler SelectedCamera.GEVEventDelegate, AddressOf myLocalNewGEVEventFunction
                            RemoveHandler SelectedCamera.NodeEventDelegate, AddressOf myLocalNodeEventFunction
                            RemoveHandler SelectedCamera.ViewWindowEventDelegate, AddressOf myLocalViewWindowCallbackFunction
                            SelectedCamera.Close()
                            SelectedCamera.Tag = Nothing
                            StatusLabel.Text = "Done"
                            If (Not myErrorStatusForm Is Nothing) Then
                                myErrorStatusForm.AddItem(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Info, 0, SelectedCamera.DisplayName, DateTime.UtcNow, StatusLabel.Text)
                            End If
                        End If
                    End If

                    ' Open the newly requested camera
                    If (NewSelectedCamera.IsGeneric) Then
                        StatusLabel.Text = "Opening " & NewSelectedCamera.DisplayName
                    Else
                        StatusLabel.Text = "Opening " & NewSelectedCamera.DisplayName & " using " & NewSelectedCamera.DriverType.ToString & "..."
                    End If

                    ' DoEvents lets the status label repaint before Open blocks the UI thread.
                    Windows.Forms.Application.DoEvents()
                    If (Not myErrorStatusForm Is Nothing) Then
                        myErrorStatusForm.AddItem(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Info, 0, NewSelectedCamera.DisplayName, DateTime.UtcNow, StatusLabel.Text)
                    End If

                    Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

                    ' Open the new requested camera
                    Dim error1 As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EFactoryError = Elvimex_FactoryWrapper.EFactoryError.BusyOrLocked
                    ' error1 starts as BusyOrLocked, so when the preferred access mode is Monitor
                    ' the normal Open is skipped and the check below goes straight to the
                    ' monitor-mode open. For example, PreferredDeviceAccessMode = Monitor means
                    ' Open() is never called, error1 stays BusyOrLocked, and Open(Monitor, 0UI)
                    ' runs.
                    If (mySettings.PreferredDeviceAccessMode <> Elvimex_FactoryWrapper.EDeviceAccessFlags.Monitor) Then
                        error1 = NewSelectedCamera.Open()
                    End If

                    If (error1 = Elvimex_FactoryWrapper.EFactoryError.BusyOrLocked) Then
                        ' If open failed, maybe it is due to it has been opened in another application
                        ' We now try to open it in monitor mode
                        ' Here is just a pure monitor connecting, all control is denied
                        error1 = NewSelectedCamera.Open(Elvimex_FactoryWrapper.EDeviceAccessFlags.Monitor, 0UI)
                    End If
                    ' Any result other than NoError after the retry ends the method. The message
                    ' is logged and shown, no handlers are attached, and SelectedCamera is not
                    ' reassigned.
                    If (error1 <> Elvimex_FactoryWrapper.EFactoryError.NoError) Then

                        Dim str As String = ""
                        ' A busy device whose CameraID contains the virtual-interface marker gets
                        ' the plain string from GetFactoryErrorString; every other failure goes
                        ' through DisplayFactoryError.
                        If (error1 = Elvimex_FactoryWrapper.EFactoryError.BusyOrLocked AndAlso NewSelectedCamera.CameraID.Contains("Elvimex_VirtualIF")) Then
                            str = Elvimex_FactoryWrapper.GetFactoryErrorString(error1)
                        Else
                            str = DisplayFactoryError(error1)
                        End If
                        If (Not myErrorStatusForm Is Nothing) Then
                            myErrorStatusForm.AddItem(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Error, 0, NewSelectedCamera.DisplayName, DateTime.UtcNow, str)
                        End If
                        StatusLabel.Text = str
                        Return
                    End If

                    ' Handlers are attached only after a successful open; they are the same four
                    ' that are removed when a camera with the same MACAddress is closed above.
                    AddHandler NewSelectedCamera.NewConnectionStatusDelegate, AddressOf myLocalNewConnectionStatusFunction
                    AddHandler NewSelectedCamera.GEVEventDelegate, AddressOf myLocalNewGEVEventFunction
                    AddHandler NewSelectedCamera.NodeEventDelegate, AddressOf myLocalNodeEventFunction
                    AddHandler NewSelectedCamera.ViewWindowEventDelegate, AddressOf myLocalViewWindowCallbackFunction

                    StatusLabel.Text = "Done"
                    If (Not myErrorStatusForm Is Nothing) Then
                        myErrorStatusForm.AddItem(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Info, 0, NewSelectedCamera.DisplayName, DateTime.UtcNow, StatusLabel.Text)
                    End If

                    ' Assigned only after a successful open. From here on SelectedCamera is what
                    ' the unlock, the bag build and AddNodeListToPropertyBag all read.
                    SelectedCamera = NewSelectedCamera

                    createScriptToolStripSplitButton.Enabled = True
                    printToolStripSplitButton.Enabled = True
                    printFeatureTreeToolStripSplitButton.Enabled = True

                Else
                    ' Camera is the same as before, make sure it's open
                    If (NewSelectedCamera Is Nothing = False) Then
                        ' The same camera was selected again, so a reopen is needed only when
                        ' IsOpen is False. An open camera goes straight on to the handle sync and
                        ' grid rebuild with no new handlers attached.
                        If (NewSelectedCamera.IsOpen = False) Then
                            If (NewSelectedCamera.IsGeneric) Then
                                StatusLabel.Text = "Opening " & NewSelectedCamera.DisplayName
                            Else
                                StatusLabel.Text = "Opening " & NewSelectedCamera.DisplayName & " using " & NewSelectedCamera.DriverType.ToString & "..."
                            End If

                            Windows.Forms.Application.DoEvents()
                            If (Not myErrorStatusForm Is Nothing) Then
                                myErrorStatusForm.AddItem(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Info, 0, NewSelectedCamera.DisplayName, DateTime.UtcNow, StatusLabel.Text)
                            End If

                            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

                            ' Open the new requested camera
                            Dim Error2 As Elvimex_FactoryWrapper.EFactoryError = Elvimex_FactoryWrapper.EFactoryError.NoError
                            ' When the device handle is IntPtr.Zero, it is first reopened on the
                            ' interface handle by name: Control access first, then Monitor access
                            ' if the device is BusyOrLocked. newLocalDevice is stored whatever the
                            ' result, and Error2 is checked afterwards.
                            If (NewSelectedCamera.LocalDevice = IntPtr.Zero) Then
                                Dim newLocalDevice As IntPtr = IntPtr.Zero
                                Error2 = Elvimex_FactoryWrapper.J_GenTL_IFOpenDevice(NewSelectedCamera.IFHandle, NewSelectedCamera.Name, Elvimex_FactoryWrapper.EDeviceAccessFlags.Control, newLocalDevice)
                                If (Error2 = Elvimex_FactoryWrapper.EFactoryError.BusyOrLocked) Then
                                    ' If open failed, maybe it is due to it has been opened in another application
                                    ' We now try to open it in monitor mode
                                    ' Here is just a pure monitor connecting, all control is denied
                                    Error2 = Elvimex_FactoryWrapper.J_GenTL_IFOpenDevice(NewSelectedCamera.IFHandle, NewSelectedCamera.Name, Elvimex_FactoryWrapper.EDeviceAccessFlags.Monitor, newLocalDevice)
                                    ' Only the monitor retry sets IsReadOnly, which later appends
                                    ' " (ReadOnly)" to the status label.
                                    NewSelectedCamera.IsReadOnly = True
                                End If
                                NewSelectedCamera.LocalDevice = newLocalDevice
                            End If

                            If (Error2 <> Elvimex_FactoryWrapper.EFactoryError.NoError) Then
                                Dim str As String = DisplayFactoryError(Error2)
                                If (Not myErrorStatusForm Is Nothing) Then
                                    myErrorStatusForm.AddItem(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Error, 0, NewSelectedCamera.DisplayName, DateTime.UtcNow, str)
                                End If
                                StatusLabel.Text = str
                                Return
                            End If

                            ' After the device handle step, the camera object itself is opened
                            ' with the same preferred-mode and monitor-fallback rules as a new
                            ' camera.
                            Dim error1 As Elvimex_FactoryWrapper.EFactoryError = Elvimex_FactoryWrapper.EFactoryError.BusyOrLocked
                            If (mySettings.PreferredDeviceAccessMode <> Elvimex_FactoryWrapper.EDeviceAccessFlags.Monitor) Then
                                error1 = NewSelectedCamera.Open()
                            End If

                            If (error1 = Elvimex_FactoryWrapper.EFactoryError.BusyOrLocked) Then
                                ' If open failed, maybe it is due to it has been opened in another application
                                ' We now try to open it in monitor mode
                                ' Here is just a pure monitor connecting, all control is denied
                                error1 = NewSelectedCamera.Open(Elvimex_FactoryWrapper.EDeviceAccessFlags.Monitor, 0UI)
                            End If

                            If (error1 <> Elvimex_FactoryWrapper.EFactoryError.NoError) Then

                                Dim str As String = ""
                                If (error1 = Elvimex_FactoryWrapper.EFactoryError.BusyOrLocked AndAlso NewSelectedCamera.CameraID.Contains("Elvimex_VirtualIF")) Then
                                    str = Elvimex_FactoryWrapper.GetFactoryErrorString(error1)
                                Else
                                    str = DisplayFactoryError(error1)
                                End If
                                If (Not myErrorStatusForm Is Nothing) Then
                                    myErrorStatusForm.AddItem(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Error, 0, NewSelectedCamera.DisplayName, DateTime.UtcNow, str)
                                End If
                                StatusLabel.Text = str
                                Return
                            End If

                            AddHandler NewSelectedCamera.NewConnectionStatusDelegate, AddressOf myLocalNewConnectionStatusFunction
                            AddHandler NewSelectedCamera.GEVEventDelegate, AddressOf myLocalNewGEVEventFunction
                            AddHandler NewSelectedCamera.NodeEventDelegate, AddressOf myLocalNodeEventFunction
                            AddHandler NewSelectedCamera.ViewWindowEventDelegate, AddressOf myLocalViewWindowCallbackFunction

                            StatusLabel.Text = "Done"
                            If (Not myErrorStatusForm Is Nothing) Then
                                myErrorStatusForm.AddItem(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Info, 0, NewSelectedCamera.DisplayName, DateTime.UtcNow, StatusLabel.Text)
                            End If

                        End If

                    End If

                End If


                ' Runs after both the new-camera and the same-camera branches. The parent's
                ' ItemHandle is brought into line with the camera's LocalDevice so both hold the
                ' same handle after a reopen.
                If (NewSelectedCamera.LocalDevice <> NewSelectedCamera.m_ParentLocalDevice.ItemHandle) Then
                    NewSelectedCamera.m_ParentLocalDevice.ItemHandle = NewSelectedCamera.LocalDevice
                End If

            Else
                ' Force update is set.
                FeaturePropertyGrid.SelectedObject = Nothing
                FeaturePropertyGrid.Refresh()
                UpdateSearchList()
                ' ForceUpdate opens nothing and assumes the camera is already usable. Clearing Tag
                ' makes the check below build a fresh PropertyBag instead of reusing the cached
                ' one.
                If Not (NewSelectedCamera Is Nothing) Then
                    SelectedCamera = NewSelectedCamera
                    SelectedCamera.Tag = Nothing
                End If
            End If

            If (SelectedCamera Is Nothing) Then
                Return
            End If

            createScriptToolStripSplitButton.Enabled = True
            printToolStripSplitButton.Enabled = True
            printFeatureTreeToolStripSplitButton.Enabled = True

            ' Set the Manifest Entry Selector
            Dim selector As CNode = SelectedCamera.GetNode("DeviceManifestEntrySelector")
            ' Written only when the node exists and is a selector; the camera's
            ' ManifestEntrySelector is passed as its string form.
            If ((Not selector Is Nothing) AndAlso selector.IsSelector) Then
                selector.Value = SelectedCamera.ManifestEntrySelector.ToString
            End If

            'Update the Factory Settings
            Dim factorySettingNode As CNode = SelectedCamera.GetNode("IsFactorySettings")
            ' Mirrors bFactorySettings into the node as 1 or 0 when the camera has that node.
            If (Not factorySettingNode Is Nothing) Then
                If bFactorySettings Then
                    factorySettingNode.Value = 1
                Else
                    factorySettingNode.Value = 0
                End If
            End If

            If (bFactorySettings = True) Then
                ' In factory-settings mode the FUnlock node is tried first. A
                ' FactoryErrorException while writing "Unlocked" becomes a warning and does not
                ' stop the selection. Without the node, only a raw register write is tried.
                Dim UnlockNode As CNode = SelectedCamera.GetNode("FUnlock")
                If (Not UnlockNode Is Nothing) Then
                    Try
                        UnlockNode.Value = "Unlocked"
                    Catch ex As Elvimex_FactoryWrapper.FactoryErrorException
                        If (Not myErrorStatusForm Is Nothing AndAlso Not SelectedCamera Is Nothing) Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Warn, 0, SelectedCamera.DisplayName, DateTime.UtcNow, "Error occurred when unlocking the camera via the GenICam feature 'FUnlock'! (" & ex.Message & ")")
                        End If
                    End Try
                Else
                    ' The raw register write is tried only when the manufacturer contains "ELVIMEX",
                    ' compared in upper case, so case differences do not matter.
                    Dim manufacturer As String = SelectedCamera.Manufacturer.ToUpper()
                    If (manufacturer.Contains("ELVIMEX")) Then
                        ' The factory setting register is at 0xF004
                        ' If there is no FUnlock node, then we assume it is older firmware, so let's do a plain write
                        Dim error1 As Elvimex_FactoryWrapper.EFactoryError = SelectedCamera.WriteRegister(&HF004, &H4400165UI)
                        ' A failed register write is logged as a warning only; the selection goes
                        ' on with the camera still locked.
                        If (error1 <> Elvimex_FactoryWrapper.EFactoryError.NoError AndAlso Not myErrorStatusForm Is Nothing AndAlso Not SelectedCamera Is Nothing) Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Warn, 0, SelectedCamera.DisplayName, DateTime.UtcNow, "Error occurred when Unlocking the camera! (" & Elvimex_FactoryWrapper.GetFactoryErrorString(error1) & ")")
                        End If
                    End If
                End If
            End If

            Dim CameraBag As PropertyBag
            ' Tag caches one bag per camera, so selecting the camera again reuses the bag instead
            ' of walking the node tree again. Tag is cleared by ForceUpdate and by the close step
            ' above, and either one forces a rebuild here.
            If ((Not SelectedCamera.Tag Is Nothing) AndAlso (TypeOf SelectedCamera.Tag Is PropertyBag)) Then
                CameraBag = DirectCast(SelectedCamera.Tag, PropertyBag)
            Else
                CameraBag = New PropertyBag()
                SelectedCamera.Tag = CameraBag
                ' GetValue and SetValue are routed to the form so the grid reads and writes node
                ' values through bag_GetValue and bag_SetValue.
                AddHandler CameraBag.GetValue, AddressOf Me.bag_GetValue
                AddHandler CameraBag.SetValue, AddressOf Me.bag_SetValue
                Dim rootNodeList As List(Of CNode) = SelectedCamera.GetSubFeatures("Root")
                ' level and category are passed ByRef. level returns to 0 after the walk, and
                ' category advances once per top-level category, giving labels such as "a) ...",
                ' "b) ...".
                Dim level As Integer = 0
                Dim category As Char = "a"c
                AddNodeListToPropertyBag(rootNodeList, "root", CameraBag, level, category)


                ' The camera is set on the top bag after the walk; nested bags get it as they are
                ' created.
                CameraBag.camera = SelectedCamera

                ' Collects "Category;Name" for every property held inside a selector's nested bag.
                ' It then removes the top-level property with the same category and name, so a
                ' feature listed under a selector is shown only there. For example, a selector bag
                ' holding Gain in "b) Analog" yields "b) Analog;Gain", which becomes Remove("b)
                ' Analog", "Gain"). Sub-category bags are not pruned, because their spec's Node is
                ' Nothing.
                Dim selectorList As New List(Of String)
                For Each ps As PropertySpec In CameraBag.Properties
                    If TypeOf ps.BaseObject Is PropertyBag AndAlso (Not ps.Node Is Nothing) AndAlso ps.Node.IsSelector Then
                        Dim pb As PropertyBag = TryCast(ps.BaseObject, PropertyBag)
                        For Each psi As PropertySpec In pb.Properties
                            selectorList.Add(psi.Category & ";" & psi.Name)
                        Next
                    End If
                Next
                ' The names are collected first and removed afterwards, because removing inside
                ' the For Each over Properties would change the collection being enumerated.
                If selectorList.Count > 0 Then
                    For Each str As String In selectorList
                        Dim result() As String = str.Split(New Char() {";"c})
                        CameraBag.Properties.Remove(result(0), result(1))
                    Next
                End If
            End If


            Dim objectList As New ArrayList()
            objectList.Add(CameraBag)
            If Not FeaturePropertyGrid Is Nothing Then
                ' SelectedObjects receives a one-element array holding the camera bag.
                FeaturePropertyGrid.SelectedObjects = objectList.ToArray()
            End If

            ' The tree view and search list are rebuilt only after the grid holds the new bag.
            PopulateTreeView()
            UpdateSearchList()


            ' Restores the cursor saved at the start, which replaces the wait cursor set while
            ' opening.
            Windows.Forms.Cursor.Current = myCursor


            Dim LabelText As String = SelectedCamera.DisplayName
            If (SelectedCamera.IsReadOnly) Then
                LabelText &= " (ReadOnly)"
            End If
            StatusLabel.Text = LabelText

            UpdateCameraTreeViewCameraNames()

            If (Not SelectedCamera Is Nothing) Then
                RefreshToolStripButton.Visible = True
            Else
                RefreshToolStripButton.Visible = False
            End If

            ' Set all the settings for the camera.
            SelectedCamera.AcquisitionCount = UInt32.MaxValue
            ' These settings are reapplied on every selection, including selecting the same camera
            ' again, so changes in mySettings reach the camera the next time it is chosen.
            SelectedCamera.StretchLiveVideo = mySettings.StretchLiveVideo
            SelectedCamera.RestoreLiveVideoWindow = mySettings.RestoreLiveVideoWindow
            SelectedCamera.SkipImageDisplayWhenBusy = mySettings.SkipImageDisplayWhenBusy
            SelectedCamera.EnableColorInterpolation = mySettings.EnableColorInterpolation
            SelectedCamera.ColorInterpolationAlgorithm = mySettings.ColorInterpolationAlgorithm
            SelectedCamera.EnableMouseZoom = mySettings.EnableMouseZoom
            SelectedCamera.EnableMouseCursorDisplay = mySettings.EnableMouseCursorDisplay
            SelectedCamera.EnableDisplayDuringAcquisition = mySettings.EnableDisplayDuringAcquisition
            SelectedCamera.ParallelProcessingMode = mySettings.ParallelProcessingMode
            SelectedCamera.EnableMultiSpectralDisplay = mySettings.EnableMultiSpectralDisplay
        End Sub

        ''' <summary>
        ''' Walks a node list recursively and fills bag. level counts depth: it is raised on entry
        ''' and lowered on exit, so the root list runs at level 1. Categories at level 1 become grid
        ''' categories named with categoryPrefix and the display name. Deeper categories and
        ''' selectors each become a nested PropertyBag added as a single property. For example, a
        ''' root category "Image Format" with prefix 'a' is walked with "a) Image Format", and the
        ''' prefix becomes 'b'.
        ''' </summary>
        Private Sub AddNodeListToPropertyBag(ByVal rootNodeList As List(Of CNode), ByVal CategoryName As String, ByVal bag As PropertyBag, ByRef level As Integer, ByRef categoryPrefix As Char)
            level += 1

            For Each rootNode As CNode In rootNodeList
                ' If the node is higher then Invisible and the node is implemented
                If ((rootNode.Visibility <= mySettings.Visibility) AndAlso rootNode.IsImplemented) Then


                    ' A node whose Visibility is above mySettings.Visibility, or that is not
                    ' implemented, is skipped together with all its children.
                    If (rootNode.NodeType = Elvimex_FactoryWrapper.EConfNodeType.Category) Then
                        Dim catSubFeatures As List(Of CNode) = Nothing
                        ' Sub-features come from SelectedCamera when the tree selection is a
                        ' camera. Otherwise they come through CNodeHandler from the ItemHandle of
                        ' the selected tagged object. When neither gives a list, the rest of this
                        ' node list is not walked.
                        If (Not SelectedCamera Is Nothing AndAlso TypeOf SelectedTreeNodeObject Is CCamera) Then
                            catSubFeatures = SelectedCamera.GetSubFeatures(rootNode.Name)
                        ElseIf (Not SelectedTreeNodeObject Is Nothing) Then
                            Dim selectedDevice As ITaggedObject = TryCast(SelectedTreeNodeObject, ITaggedObject)
                            If (Not selectedDevice Is Nothing) Then
                                catSubFeatures = CNodeHandler.GetSubFeatures(selectedDevice.ItemHandle, rootNode.Name)
                            End If
                        End If

                        If (catSubFeatures Is Nothing) Then
                            Return
                        End If


                        ' Only add the Category name if this is the root node
                        If (level <= 1) Then
                            ' For example, prefix 'c' and "Acquisition Control" give "c)
                            ' Acquisition Control". ChrW(AscW + 1) then moves 'c' to 'd'. Nested
                            ' calls share the ByRef prefix, but only level-1 categories advance
                            ' it.
                            AddNodeListToPropertyBag(catSubFeatures, categoryPrefix & ") " & rootNode.DisplayName, bag, level, categoryPrefix)
                            categoryPrefix = ChrW(AscW(categoryPrefix) + 1)
                        Else
                            ' No name since this is a sub category, it gets its own bag
                            Dim newPropertyBag As New PropertyBag()
                            ' A deeper category gets its own bag with the same handlers and
                            ' camera, shown in the grid as one expandable property.
                            AddHandler newPropertyBag.GetValue, AddressOf Me.bag_GetValue
                            AddHandler newPropertyBag.SetValue, AddressOf Me.bag_SetValue
                            newPropertyBag.camera = SelectedCamera

                            ' make sure the selector is null,
                            ' it is not allowed to have a selector inside a selector!!!
                            newPropertyBag.SelectorNode = Nothing

                            ' The nested walk keeps the parent's CategoryName. The bag is added
                            ' only when it holds at least one property, so categories with nothing
                            ' visible disappear.
                            AddNodeListToPropertyBag(catSubFeatures, CategoryName, newPropertyBag, level, categoryPrefix)
                            ' add a property descriptor to the PropertyBag for this IP node
                            If (newPropertyBag.Properties.Count > 0) Then
                                Dim psV2 As PropertySpec = CreatePropertySpec(rootNode, CategoryName, GetType(PropertyBag), newPropertyBag)
                                ' don't add the property spec if it could not be created.
                                If (psV2 IsNot Nothing) Then
                                    bag.Properties.Add(psV2)
                                End If
                            End If
                        End If

                    Else
                        ' It's not a category node

                        If (Not rootNode.IsSelector) Then

                            ' Nodes whose name contains "Board" are hidden only when the category
                            ' name contains the string tested here; elsewhere they are added
                            ' normally.
                            If ( _
                                    CategoryName.Contains("ActiveSilicon") AndAlso _
                                    rootNode.Name.Contains("Board") _
                               ) Then

                                ' Do nothing, hide the 'board' entry in the 'Transport Layer' section
                            Else

                                Dim psV2 As PropertySpec = CreatePropertySpec(rootNode, CategoryName)

                                ' Change on Node default display notation and precision
                                If ((rootNode.NodeType = Elvimex_FactoryWrapper.EConfNodeType.Float) OrElse (rootNode.NodeType = Elvimex_FactoryWrapper.EConfNodeType.SwissKnife)) Then
                                    ' Float and SwissKnife nodes still at Automatic notation with
                                    ' zero precision take notation and precision from mySettings.
                                    ' This is written onto the node after its spec has been
                                    ' created.
                                    If ((rootNode.DisplayNotation = Elvimex_FactoryWrapper.EDisplayNotation.Automatic) AndAlso (rootNode.DisplayPrecision = 0)) Then
                                        rootNode.DisplayNotation = mySettings.DisplayNotation
                                        rootNode.DisplayPrecision = mySettings.DisplayPrecision
                                    End If
                                End If

                                ' don't add the property spec if it could not be created.
                                If (psV2 IsNot Nothing) Then
                                    bag.Properties.Add(psV2)
                                End If
                            End If

                        Else
                            ' Add a property bag inside this property bag (for the Selector Items)

                            ' just add the selected elements
                            ' So we create a new bag
                            Dim newPropertyBag As New PropertyBag()
                            ' A selector becomes a nested bag holding only the nodes in its
                            ' SelectedNodes list, and SelectorNode records which selector the bag
                            ' belongs to. Its spec keeps Node pointing at the selector, which lets
                            ' OpenNewSelectedCamera find and prune the duplicates.
                            AddHandler newPropertyBag.GetValue, AddressOf Me.bag_GetValue
                            AddHandler newPropertyBag.SetValue, AddressOf Me.bag_SetValue
                            newPropertyBag.camera = SelectedCamera
                            newPropertyBag.SelectorNode = rootNode

                            ' and just populate as before
                            AddNodeListToPropertyBag(rootNode.SelectedNodes, CategoryName, newPropertyBag, level, categoryPrefix)

                            ' add a property descriptor to the PropertyBag for this IP node
                            If (newPropertyBag.Properties.Count > 0) Then
                                Dim ps As PropertySpec = CreatePropertySpec(rootNode, CategoryName, GetType(PropertyBag), newPropertyBag)
                                ' don't add the property spec if it could not be created.
                                If (ps IsNot Nothing) Then
                                    bag.Properties.Add(ps)
                                End If
                            End If
                        End If

                    End If

                End If

            Next

            level -= 1

        End Sub


        ''' <summary>
        ''' Builds the spec that stands for a nested bag; type is GetType(PropertyBag) at every call
        ''' here. A non-category node gets the normal spec, then TypeName, DefaultValue and
        ''' BaseObject are set to the bag, and Node stays the node. A category gets a plain String
        ''' spec with an empty default and no Node.
        ''' </summary>
        Private Function CreatePropertySpec(ByVal cn As CNode, ByVal CategoryName As String, ByVal type As Type, ByVal selectedPropertyBag As PropertyBag) As PropertySpec
            Dim ps As PropertySpec = Nothing

            If (cn.NodeType <> Elvimex_FactoryWrapper.EConfNodeType.Category) Then
                ps = CreatePropertySpec(cn, CategoryName)
                If Not ps Is Nothing Then
                    ' The spec's TypeName is replaced by the nested bag's assembly-qualified type
                    ' name, while the node type picked by the base overload is overwritten.
                    ps.TypeName = type.AssemblyQualifiedName
                    ps.DefaultValue = selectedPropertyBag
                    ps.BaseObject = selectedPropertyBag
                End If
            Else
                ' Create the sub category property spec
                ps = New PropertySpec(cn.Name, cn.DisplayName, GetType(System.String), CategoryName, cn.Description, "")
                If Not ps Is Nothing Then
                    ps.TypeName = type.AssemblyQualifiedName
                    ps.DefaultValue = ""
                    ps.BaseObject = selectedPropertyBag
                End If
            End If
            Return ps
        End Function


        ''' <summary>
        ''' Builds a spec from one node: its value, then editor and converter names chosen first by
        ''' node type and then by node name. Name-based rules come later and so override type-based
        ''' ones.
        ''' </summary>
        Private Function CreatePropertySpec(ByVal cn As CNode, ByVal Category As String) As PropertySpec
            Dim nodeValue As Object = Nothing

            ' Reading Value can throw. The spec is still created with a Nothing value, and a
            ' warning is logged under the camera name, or under the tree-selected device name when
            ' there is no camera.
            Try
                nodeValue = cn.Value
            Catch ex As Exception
                Dim message As String = "Warning: Exception thrown during read of Value from Node '" & cn.Name & "': " & ex.Message
                If (Not myErrorStatusForm Is Nothing) Then
                    If (Not SelectedCamera Is Nothing) Then
                        myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Warn, 0, SelectedCamera.DisplayName, DateTime.UtcNow, message)
                    Else
                        Dim selectedDevice As ITaggedObject = TryCast(SelectedTreeNodeObject, ITaggedObject)
                        If (Not selectedDevice Is Nothing) Then
                            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Warn, 0, selectedDevice.Name, DateTime.UtcNow, message)
                        End If
                    End If
                End If
            End Try

            ' The value read above becomes the spec's default value, with NodeValueType as its
            ' type.
            Dim ps As New PropertySpec(cn.Name, cn.DisplayName, cn.NodeValueType, Category, cn.Description, nodeValue)

            ' Select the editor and converter depending on the node type
            Select Case cn.NodeType
                Case Elvimex_FactoryWrapper.EConfNodeType.Enumeration
                    ps.EditorTypeName = "UIEditors.IEnumTypeEditor"

                Case Elvimex_FactoryWrapper.EConfNodeType.Command
                    ps.EditorTypeName = "UIEditors.ICommandTypeEditor"

                Case Elvimex_FactoryWrapper.EConfNodeType.Integer
                    ' The three representations listed all get the integer slider; other
                    ' representations leave EditorTypeName unset unless the name check below
                    ' applies.
                    If (cn.Representation = Elvimex_FactoryWrapper.EConfRepresentation.Linear) Then
                        ps.EditorTypeName = "UIEditors.ISliderIntTypeEditor"
                    ElseIf (cn.Representation = Elvimex_FactoryWrapper.EConfRepresentation.Logarithmic) Then
                        ps.EditorTypeName = "UIEditors.ISliderIntTypeEditor"
                    ElseIf (cn.Representation = Elvimex_FactoryWrapper.EConfRepresentation.Undefined) Then
                        ps.EditorTypeName = "UIEditors.ISliderIntTypeEditor"
                    End If

                    If (cn.Name.Contains("SoftwareTrigger")) Then
                        ps.EditorTypeName = "UIEditors.IntPushButtonEditor"
                    End If

                    ' The hex converter needs HexNumber representation or the HexDisplay setting,
                    ' plus a Min of at least 0 and a node that is not a selector. For example, Min
                    ' = -5 keeps decimal display even with HexDisplay on.
                    If (cn.Representation = Elvimex_FactoryWrapper.EConfRepresentation.HexNumber OrElse mySettings.HexDisplay) Then
                        If (Convert.ToInt64(cn.Min) >= 0 AndAlso Not cn.IsSelector) Then
                            ps.ConverterTypeName = "UIEditors.HexConverter"
                        End If
                    End If

                Case Elvimex_FactoryWrapper.EConfNodeType.Float, Elvimex_FactoryWrapper.EConfNodeType.SwissKnife
                    ' Every Float and SwissKnife node gets DoubleConverter; sliders are added only
                    ' for the three listed representations.
                    ps.ConverterTypeName = "UIEditors.DoubleConverter"

                    If (cn.Representation = Elvimex_FactoryWrapper.EConfRepresentation.Linear) Then
                        ps.EditorTypeName = "UIEditors.ISliderFloatTypeEditor"
                    ElseIf (cn.Representation = Elvimex_FactoryWrapper.EConfRepresentation.Logarithmic) Then
                        ps.EditorTypeName = "UIEditors.ISliderFloatTypeEditor"
                    ElseIf (cn.Representation = Elvimex_FactoryWrapper.EConfRepresentation.Undefined) Then
                        ps.EditorTypeName = "UIEditors.ISliderFloatTypeEditor"
                    End If

                Case Elvimex_FactoryWrapper.EConfNodeType.FloatReg

            End Select

            ' Applied after the type-based choices, so an integer GevSCPD that got a slider above
            ' ends with the inter-packet-delay editor instead.
            If (cn.Name.Equals("GevSCPD") OrElse cn.Name.Equals("PacketDelay")) Then
                ps.EditorTypeName = "UIEditors.IInterPacketDelayEditor"
                ps.HasWizard = True
            End If

            If (cn.Name.Equals("LUTIndex") OrElse cn.Name.Equals("LUTValue")) Then
                ps.HasWizard = True
            End If

            If (cn.Name.Equals("TriggerSelector") OrElse cn.Name.Equals("TriggerMode") OrElse cn.Name.Equals("TriggerSoftware") OrElse cn.Name.Equals("TriggerSource") OrElse cn.Name.Equals("TriggerActivation")) Then
                ps.HasWizard = True
            End If

            ' The wizard is offered only when the first enum entry is not "Timed". An empty list
            ' gives no wizard, and AndAlso keeps EnumValues(0) from being read in that case.
            If (cn.Name.Equals("ExposureMode") AndAlso cn.EnumValues.Length > 0 AndAlso Not cn.EnumValues(0).Name.Equals("Timed")) Then
                ps.HasWizard = True
            End If

            If (cn.Name.Equals("LUTValueAll")) Then
                ps.EditorTypeName = "UIEditors.LUTValueAllEditor"
            End If

            ' A full MAC address, its high part and its low part each get a separate converter.
            If (cn.Name.Equals("GevMACAddress") OrElse cn.Name.Equals("GevInterfaceMACAddress") OrElse cn.Name.Equals("GevDeviceMACAddress")) Then
                ps.ConverterTypeName = "UIEditors.MAC_HexConverter"
            ElseIf (cn.Name.Equals("GevMACAddressHigh")) Then
                ps.ConverterTypeName = "UIEditors.MAC_MSB_HexConverter"
            ElseIf (cn.Name.Equals("GevMACAddressLow")) Then
                ps.ConverterTypeName = "UIEditors.MAC_LSB_HexConverter"
            ElseIf (cn.Name.Equals("GevCurrentIPAddress") OrElse _
                    cn.Name.Equals("GevCurrentSubnetMask") OrElse _
                    cn.Name.Equals("GevCurrentDefaultGateway") OrElse _
                    cn.Name.Equals("GevMCDA") OrElse _
                    cn.Name.Equals("GevSCDA") OrElse _
                    cn.Name.Equals("GevPersistentIPAddress") OrElse _
                    cn.Name.Equals("GevPersistentSubnetMask") OrElse _
                    cn.Name.Equals("GevPersistentDefaultGateway") OrElse _
                    cn.Name.Equals("GevPrimaryApplicationIPAddress") OrElse _
                    cn.Name.Equals("GevInterfaceDefaultIPAddress") OrElse _
                    cn.Name.Equals("GevInterfaceDefaultSubnetMask") OrElse _
                    cn.Name.Equals("GevInterfaceDefaultGateway") OrElse _
                    cn.Name.Equals("GevInterfaceGateway") OrElse _
                    cn.Name.Equals("GevInterfaceSubnetIPAddress") OrElse _
                    cn.Name.Equals("GevInterfaceSubnetMask") OrElse _
                    cn.Name.Equals("GevDeviceIPAddress") OrElse _
                    cn.Name.Equals("GevDeviceSubnetMask") OrElse _
                    cn.Name.Equals("MulticastIPAddress") OrElse _
                    cn.Name.Equals("GevDeviceGateway")) Then
                ps.ConverterTypeName = "UIEditors.IPAddressTypeConverter"
                ' EditorTypeName is cleared so an editor chosen by node type, such as the integer
                ' slider, does not stay on an address field.
                ps.EditorTypeName = Nothing
            End If

            ' Both fields point at the node. The nested-bag overload later replaces BaseObject
            ' with the bag but keeps Node.
            ps.BaseObject = cn
            ps.Node = cn

            ' Mark the properties that have a wizard
            If (ps.HasWizard) Then
                ' The wizard mark is appended to the shown name, so "Trigger Mode" becomes
                ' "Trigger Mode*".
                ps.DisplayName &= "*"
            End If

            Return ps
        End Function


    End Class
End Namespace
