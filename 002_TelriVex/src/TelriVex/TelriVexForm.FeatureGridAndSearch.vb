' Shows the feature nodes of a selected tagged object (transport layer, interface, local device or
' camera) in FeaturePropertyGrid through a PropertyBag. The bag is built once, kept in the
' object's Tag and reused on later selections. It also runs two matching text searches, one over
' FeaturePropertyGrid and one over NodePropertyGridEx. A text change rebuilds a list of matching
' grid items, and the search button or Enter steps through that list and wraps around. The
' remaining handlers reopen hardware after settings changes, show the plugin window and forward
' log messages to the error status form.
Imports Elvimex_FactoryDotNET
Imports Elvimex_FactoryDotNET.Elvimex_FactoryWrapper
Imports Elvimex_FactoryDotNET.CNodeMapFactory
Imports Elvimex_FactoryDotNET.CNodeHandler
Imports WizardControl
Imports Ralvavan.Windows.Forms

Namespace TelriVex
Partial Public Class TelriVexForm
    Inherits System.Windows.Forms.Form
    Implements Elvimex_FactoryDotNET.ILoggingForm

    ''' <summary>
    ''' Created on the first click of ShowPluginsToolStripButton_Click, reused on later clicks, and
    ''' created again once the form has been disposed.
    ''' </summary>
    Public myPluginContainerForm As PluginContainerForm

    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Its text drives UpdateSearchList on every change, and its back colour shows the result:
    ''' white when empty, light green on matches, red on none.
    ''' </summary>
    Private FeatureSearchTextBox As System.Windows.Forms.ToolStripTextBox
    ''' <summary>
    ''' Enabled only while SearchList holds at least one match; each click selects the next match.
    ''' </summary>
    Private toolStripSearchButton As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' Same role as FeatureSearchTextBox, but searches NodePropertyGridEx and fills NodeSearchList.
    ''' </summary>
    Private NodeFeatureSearchTextBox As System.Windows.Forms.ToolStripTextBox
    Private toolStripNodeSearchButton As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' Holds one adapter per local device and is shared by the local device branch and the camera
    ''' branch, so a camera and its parent device use the same adapter. Whether a key is present
    ''' decides if LoadSettings runs. The map must already exist before a local device or camera is
    ''' first shown.
    ''' </summary>
    Private localDeviceSetingsAdapterMap As Dictionary(Of Elvimex_FactoryDotNET.CLocalDevice, LocalDeviceSettingsAdapter)

    ''' <summary>
    ''' Matching grid items in the order found, with at most one item per label; rebuilt from
    ''' scratch on every text change.
    ''' </summary>
    Private SearchList As List(Of System.Windows.Forms.GridItem)
    ''' <summary>
    ''' Set to -1 on every rebuild, so the first click after a rebuild moves it to 0 and selects the
    ''' first match.
    ''' </summary>
    Private currentSearchListIndex As Integer

    ''' <summary>
    ''' Node-grid counterpart of SearchList, rebuilt by UpdateNodeSearchList.
    ''' </summary>
    Private NodeSearchList As List(Of System.Windows.Forms.GridItem)
    ''' <summary>
    ''' Set to -1 on every rebuild of NodeSearchList, the same way as currentSearchListIndex.
    ''' </summary>
    Private currentNodeSearchListIndex As Integer

#Region "Member definitions"
    ''' <summary>
    ''' A null object returns at once and leaves the grid as it was. Otherwise the grid is cleared,
    ''' the object's bag is taken from its Tag or built and seeded, then shown, and the tree, search
    ''' list and status label are refreshed.
    ''' </summary>
    Public Sub UpdateGenicamFeatures(ByVal aTaggedObject As Elvimex_FactoryDotNET.ITaggedObject)
        ' The cursor is restored once the grid, tree and search list have been rebuilt for the new
        ' object.
        Dim LastCursor As Cursor = Cursor.Current
        If aTaggedObject Is Nothing Then
            Return
        End If

        Dim numOfNodes As System.UInt32 = 0

        Dim res As EGenTLError = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_GenTL_GetNumOfNodes(aTaggedObject.ItemHandle, numOfNodes)
        numOfNodes = 0

        ' Clearing the grid and refreshing the search list before the bag is built drops matches
        ' that point at the previous object's grid items. With nothing selected, UpdateSearchList
        ' disables the search button.
        FeaturePropertyGrid.SelectedObject = Nothing
        FeaturePropertyGrid.Refresh()
        Me.UpdateSearchList()

        ' The script and print buttons are enabled once any non-null object is shown, whether its
        ' bag is new or cached.
        createScriptToolStripSplitButton.Enabled = True
        printToolStripSplitButton.Enabled = True
        printFeatureTreeToolStripSplitButton.Enabled = True

        Dim bag As PropertyBag
        ' A PropertyBag in the Tag means this object was built before. Only the Else branch
        ' subscribes handlers and seeds nodes, so reselecting an object never adds the handlers
        ' twice or overwrites node values from settings again.
        If (aTaggedObject.Tag IsNot Nothing) AndAlso (TypeOf aTaggedObject.Tag Is PropertyBag) Then
            ' Already loaded
            bag = TryCast(aTaggedObject.Tag, PropertyBag)
        Else
            ' The bag goes into the Tag before it is filled, so later calls see it as already
            ' loaded.
            bag = New PropertyBag()
            aTaggedObject.Tag = bag
            ' Subscribe to GetValue and SetValue events
            AddHandler bag.GetValue, AddressOf bag_GetValue
            ' The form's handlers answer every grid read and write on this bag. For local devices
            ' and cameras the adapter's handlers are added as well, and both sets run on each
            ' event.
            AddHandler bag.SetValue, AddressOf bag_SetValue
            ' Node seeding depends on the object type. Objects of any other type get no seeding
            ' but still have their Root features added below.
            If TypeOf aTaggedObject Is CTransportLayer Then
                ' The transport layer name is compared case-insensitively, while the interface
                ' name at "Elvimex_VirtualIF" must match exactly.
                If aTaggedObject.Name.ToUpper() = "GEVTL" Then
                    ' GetNode can return Nothing when the object has no node of that name, which
                    ' is why each write below is guarded.
                    Dim EnableAutoForce As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(aTaggedObject.ItemHandle, "EnableAutomaticForceIP")
                    Dim EnableSubnetConflictWarning As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(aTaggedObject.ItemHandle, "EnableSubnetConflictWarning")

                    Dim PreferredDeviceAccessMode As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(aTaggedObject.ItemHandle, "PreferredDeviceAccessMode")
                    Dim PreferredDriverType As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(aTaggedObject.ItemHandle, "PreferredDriverType")

                    If (EnableAutoForce IsNot Nothing) Then
                        ' The two boolean settings are written straight into the transport layer
                        ' nodes.
                        EnableAutoForce.Value = mySettings.EnableAutomaticForceIP
                    End If

                    If (EnableSubnetConflictWarning IsNot Nothing) Then
                        EnableSubnetConflictWarning.Value = mySettings.EnableSubnetConflictWarning
                    End If


                    If (PreferredDeviceAccessMode IsNot Nothing) Then
                        ' The preferred access mode and driver type settings are converted with
                        ' CInt before they are written to the nodes.
                        PreferredDeviceAccessMode.Value = CInt(mySettings.PreferredDeviceAccessMode)
                    End If

                    If (PreferredDriverType IsNot Nothing) Then
                        PreferredDriverType.Value = CInt(mySettings.PreferredDriverType)
                    End If

                End If
            ElseIf TypeOf aTaggedObject Is CInterfaceLayer Then

                ' Only this interface gets its install type node seeded; no other interface layer
                ' is touched.
                If aTaggedObject.Name = "Elvimex_VirtualIF" Then
                    Dim ElvimexUsbInstallType As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(aTaggedObject.ItemHandle, "ElvimexUsbInstallType")
                    If (ElvimexUsbInstallType IsNot Nothing) Then
                        ' The USB installation type setting is written as an Integer, in the same
                        ' way as the transport layer enums.
                        ElvimexUsbInstallType.Value = CInt(mySettings.UsbInstallationType)
                    End If
                End If
            ElseIf TypeOf aTaggedObject Is CLocalDevice Then

                Dim localDevice As CLocalDevice = TryCast(aTaggedObject, CLocalDevice)


                If (localDevice IsNot Nothing) Then
                    Dim adapter As LocalDeviceSettingsAdapter = Nothing
                    Dim newInput As Boolean = False
                    ' The first time a device is shown, an adapter is created, stored and flagged,
                    ' so LoadSettings runs once per device while the map holds it. The same
                    ' happens if a camera of this device was shown first.
                    If localDeviceSetingsAdapterMap.ContainsKey(localDevice) = False Then
                        adapter = New LocalDeviceSettingsAdapter()
                        adapter.m_LocalDevice = localDevice
                        localDeviceSetingsAdapterMap.Add(localDevice, adapter)
                        newInput = True
                    Else
                        adapter = localDeviceSetingsAdapterMap(localDevice)
                    End If

                    If adapter IsNot Nothing Then
                        ' Subscribe to GetValue and SetValue events
                        AddHandler bag.GetValue, AddressOf adapter.bag_GetValue
                        AddHandler bag.SetValue, AddressOf adapter.bag_SetValue
                    End If


                    If (newInput) Then
                        ' LoadSettings runs before the localDevice properties below are read, so a
                        ' newly seen device's nodes get its loaded values rather than earlier
                        ' ones.
                        localDevice.LoadSettings()
                    End If

                    ' All nodes are looked up on the local device's handle. The manifest node name
                    ' contains spaces, unlike the other names.
                    Dim EnableMulticasting As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "EnableMulticasting")
                    Dim MulticastIPAddress As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "MulticastIPAddress")

                    Dim AcquisitionBufferCount As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "AcquisitionBufferCount")
                    Dim EnablePacketResend As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "EnablePacketResend")
                    Dim PassCorruptFrames As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "PassCorruptFrames")


                    Dim ReadWriteAckTimeout As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "ReadWriteAckTimeout")
                    Dim ReadWriteRetryTimeout As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "ReadWriteRetryTimeout")

                    Dim GevControlTimeout As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "GevControlTimeout")
                    Dim GevControlRetryCount As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "GevControlRetryCount")

                    Dim ManifestEntrySelector As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "Manifest Entry Selector")
                    Dim NumberOfResendsRequested As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "NumberOfResendsRequested")

                    Dim EnableWireSharkMode As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "EnableWireSharkMode")


                    ' Each block copies one localDevice property into its node, and only when that
                    ' node exists.
                    If (EnableMulticasting IsNot Nothing) Then
                        EnableMulticasting.Value = localDevice.EnableMulticasting
                    End If

                    If (MulticastIPAddress IsNot Nothing) Then
                        MulticastIPAddress.Value = localDevice.MulticastIPAddress
                    End If

                    If (AcquisitionBufferCount IsNot Nothing) Then
                        AcquisitionBufferCount.Value = localDevice.AcquisitionBufferCount
                    End If

                    If (EnablePacketResend IsNot Nothing) Then
                        EnablePacketResend.Value = localDevice.EnablePacketResend
                    End If

                    If (PassCorruptFrames IsNot Nothing) Then
                        PassCorruptFrames.Value = localDevice.PassCorruptFrames
                    End If



                    ' The read/write timeout and GEV control timeout and retry values are seeded
                    ' only here. The camera branch copies neither.
                    If (ReadWriteAckTimeout IsNot Nothing) Then
                        ReadWriteAckTimeout.Value = localDevice.ReadWriteAckTimeout
                    End If

                    If (ReadWriteRetryTimeout IsNot Nothing) Then
                        ReadWriteRetryTimeout.Value = localDevice.ReadWriteRetryTimeout
                    End If


                    If (GevControlTimeout IsNot Nothing) Then
                        GevControlTimeout.Value = localDevice.GevControlTimeout
                    End If

                    If (GevControlRetryCount IsNot Nothing) Then
                        GevControlRetryCount.Value = localDevice.GevControlRetryCount
                    End If

                    If (ManifestEntrySelector IsNot Nothing) Then
                        ManifestEntrySelector.Value = localDevice.ManifestEntrySelector
                    End If

                    If (NumberOfResendsRequested IsNot Nothing) Then
                        NumberOfResendsRequested.Value = localDevice.NumberOfResendsRequested
                    End If

                    If (EnableWireSharkMode IsNot Nothing) Then
                        EnableWireSharkMode.Value = localDevice.EnableWireSharkMode
                    End If

                End If

            ElseIf TypeOf aTaggedObject Is CCamera Then
                Dim camera As CCamera = TryCast(aTaggedObject, CCamera)
                If (camera Is Nothing) Then
                    Return
                End If
                ' A camera is seeded from its parent local device. With no parent device, nothing
                ' is seeded but the Root features are still added.
                Dim localDevice As CLocalDevice = camera.m_ParentLocalDevice
                If (localDevice IsNot Nothing) Then
                    Dim adapter As LocalDeviceSettingsAdapter = Nothing
                    Dim newInput As Boolean = False
                    ' Same lookup as the local device branch. Showing a camera first loads its
                    ' parent's settings, and showing the parent afterwards does not load them
                    ' again.
                    If localDeviceSetingsAdapterMap.ContainsKey(localDevice) = False Then
                        adapter = New LocalDeviceSettingsAdapter()
                        adapter.m_LocalDevice = localDevice
                        localDeviceSetingsAdapterMap.Add(localDevice, adapter)
                        newInput = True
                    Else
                        adapter = localDeviceSetingsAdapterMap(localDevice)
                    End If

                    If adapter IsNot Nothing Then
                        ' Subscribe to GetValue and SetValue events
                        AddHandler bag.GetValue, AddressOf adapter.bag_GetValue
                        AddHandler bag.SetValue, AddressOf adapter.bag_SetValue
                    End If


                    If (newInput) Then
                        localDevice.LoadSettings()
                    End If

                    Dim EnableMulticasting As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "EnableMulticasting")
                    Dim MulticastIPAddress As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "MulticastIPAddress")

                    Dim AcquisitionBufferCount As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "AcquisitionBufferCount")
                    Dim EnablePacketResend As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "EnablePacketResend")
                    Dim PassCorruptFrames As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "PassCorruptFrames")

                    Dim ManifestEntrySelector As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "Manifest Entry Selector")
                    Dim NumberOfResendsRequested As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "NumberOfResendsRequested")

                    Dim EnableWireSharkMode As CNode = Elvimex_FactoryDotNET.CNodeHandler.GetNode(localDevice.ItemHandle, "EnableWireSharkMode")

                    ' The camera's own properties are set even when the matching node is missing,
                    ' so the camera object always holds its parent's values for these seven
                    ' settings.
                    camera.EnableMulticasting = localDevice.EnableMulticasting
                    If (EnableMulticasting IsNot Nothing) Then
                        EnableMulticasting.Value = localDevice.EnableMulticasting
                    End If

                    camera.MulticastIPAddress = localDevice.MulticastIPAddress
                    If (MulticastIPAddress IsNot Nothing) Then
                        MulticastIPAddress.Value = localDevice.MulticastIPAddress
                    End If

                    camera.AcquisitionBufferCount = localDevice.AcquisitionBufferCount
                    If (AcquisitionBufferCount IsNot Nothing) Then
                        AcquisitionBufferCount.Value = localDevice.AcquisitionBufferCount
                    End If

                    camera.EnablePacketResend = localDevice.EnablePacketResend
                    If (EnablePacketResend IsNot Nothing) Then
                        EnablePacketResend.Value = localDevice.EnablePacketResend
                    End If

                    camera.PassCorruptFrames = localDevice.PassCorruptFrames
                    If (PassCorruptFrames IsNot Nothing) Then
                        PassCorruptFrames.Value = localDevice.PassCorruptFrames
                    End If


                    camera.ManifestEntrySelector = localDevice.ManifestEntrySelector
                    If (ManifestEntrySelector IsNot Nothing) Then
                        ManifestEntrySelector.Value = localDevice.ManifestEntrySelector
                    End If


                    camera.EnableWireSharkMode = localDevice.EnableWireSharkMode
                    If (EnableWireSharkMode IsNot Nothing) Then
                        EnableWireSharkMode.Value = localDevice.EnableWireSharkMode
                    End If

                End If

            End If

            ' After seeding, the features under the node named Root are added to the bag under the
            ' "root" category.
            Dim nodeList As List(Of CNode) = CNodeHandler.GetSubFeatures(aTaggedObject.ItemHandle, "Root")
            Dim fromIndex As Integer = 0
            Dim toIndex As Char = "a"c
            AddNodeListToPropertyBag(nodeList, "root", bag, fromIndex, toIndex)


            ' Entries are collected first and removed after the loop, because removing during the
            ' For Each over bag.Properties would change the collection being enumerated.
            Dim toBeRemoved As List(Of String) = New List(Of String)()
            bag.camera = Nothing
            For Each p As PropertySpec In bag.Properties

                ' Only properties whose value is a nested PropertyBag and whose node is a selector
                ' count. Each of the nested bag's properties is removed from the outer bag by
                ' category and name.
                If TypeOf p.BaseObject Is PropertyBag AndAlso p.Node IsNot Nothing AndAlso p.Node.IsSelector Then

                    Dim b As PropertyBag = TryCast(p.BaseObject, PropertyBag)
                    For Each pInner As PropertySpec In b.Properties
                        ' The key is category and name joined by a semicolon, for example
                        ' "Image;Width", and the Split below turns it back into Remove("Image",
                        ' "Width").
                        toBeRemoved.Add(pInner.Category & ";" & pInner.Name)
                    Next

                End If


            Next

            If toBeRemoved.Count > 0 Then
                For Each s As String In toBeRemoved
                    Dim parts As String() = s.Split(New Char() {";"c}, StringSplitOptions.None)
                    bag.Properties.Remove(parts(0), parts(1))
                Next
            End If

        End If

        ' The grid receives a one-element array through SelectedObjects, for cached and new bags
        ' alike.
        Dim boObjects As New ArrayList()
        boObjects.Add(bag)
        If FeaturePropertyGrid IsNot Nothing Then

            FeaturePropertyGrid.SelectedObjects = boObjects.ToArray()

        End If
        ' The tree and search list are rebuilt only after the grid shows the new bag, so the
        ' search walks the new grid items.
        PopulateTreeView(aTaggedObject)
        UpdateSearchList()
        Cursor.Current = LastCursor
        StatusLabel.Text = aTaggedObject.Name
        UpdateCameraTreeViewCameraNames()

    End Sub

    ''' <summary>
    ''' The display order setting is flipped before the question is asked, so it stays flipped even
    ''' when the user answers No. Only Yes reloads the hardware through the camera search handler.
    ''' </summary>
    Private Sub reorderGentlTreeviewToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        mySettings.Display_GenTL_Layers_from_Device_to_Transport = Not mySettings.Display_GenTL_Layers_from_Device_to_Transport

        ' Button2 makes No the default answer, so pressing Enter keeps the current hardware open.
        Dim res As DialogResult = MessageBox.Show("All hardware must be closed and re-opened " & vbLf & "in order for change to take effect." & vbLf & vbLf & "Close and reload all hardware?", "Setting change warning!", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)

        If (res = Windows.Forms.DialogResult.No) Then
            Return
        End If


        searchForCamerasToolStripMenuItem_Click(sender, e)

    End Sub

    ''' <summary>
    ''' Messages are dropped while no error status form exists. Otherwise each message is added with
    ''' 0 as its second argument.
    ''' </summary>
    Public Sub LogMessage(ByVal logtype As ElvimexLog4netAppender.LogType, ByVal strText As String) Implements Elvimex_FactoryDotNET.ILoggingForm.LogMessage

        If myErrorStatusForm IsNot Nothing Then
            ' The camera name comes from the log4net ThreadContext of the thread that logs; a thread
            ' that set none gives an empty name. The time is recorded in UTC.
            Dim strCameraName As String = Convert.ToString(log4net.ThreadContext.Properties("CameraName"))
            myErrorStatusForm.AddItem(logtype, 0, strCameraName, DateTime.UtcNow, strText)
        End If


    End Sub
#End Region


#Region "Event handling"

    ''' <summary>
    ''' Settings pass to and from the dialog through shared properties of
    ''' ConfigureCameraLinkDevices. The warning flag is stored whatever the result. The port flags
    ''' are stored, and the devices reopened, only on OK. Any exception skips the rest of the Try
    ''' but still reaches the reopen.
    ''' </summary>
    Private Sub configureCameraLinkDevicesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ConfigureCameraLinkDevices.ShowCameraLinkWarningDialog = mySettings.ShowCameraLinkWarningDialog
            ' The warning flag is set before the dialog is constructed, the two port flags after
            ' it; all three are set before ShowDialog.
            Dim myCLDeviceConfigForm As New ConfigureCameraLinkDevices(Me)
            ConfigureCameraLinkDevices.UseComPorts = mySettings.UseComPorts
            ConfigureCameraLinkDevices.UseFramegrabberPorts = mySettings.UseFramegrabberPorts

            Dim result As DialogResult = myCLDeviceConfigForm.ShowDialog()
            mySettings.ShowCameraLinkWarningDialog = ConfigureCameraLinkDevices.ShowCameraLinkWarningDialog
            ' A non-OK result leaves the Sub from inside the Try, so CloseAllDevices and
            ' SearchForCameras do not run.
            If DialogResult.OK <> result Then
                Return
            End If
            mySettings.UseComPorts = ConfigureCameraLinkDevices.UseComPorts
            mySettings.UseFramegrabberPorts = ConfigureCameraLinkDevices.UseFramegrabberPorts
        Catch
        End Try
        ' Reopen all devices
        CloseAllDevices()
        ' All devices are closed, then the camera search runs again so the new port settings
        ' apply.
        SearchForCameras(False)
    End Sub
    Public Sub ShowPluginsToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' On the first click the form is created with the plugin search path, given the selected
        ' camera and shown with this form as owner.
        If myPluginContainerForm Is Nothing Then
            myPluginContainerForm = New PluginContainerForm(Me, mySettings.PluginSearchPath)
            myPluginContainerForm.SetCamera(SelectedCamera)
            myPluginContainerForm.Show(Me)
        Else
            ' A disposed form is created again and given the current camera, then made visible by
            ' setting Visible rather than by Show(Me).
            If myPluginContainerForm.IsDisposed Then
                myPluginContainerForm = New PluginContainerForm(Me, mySettings.PluginSearchPath)
                myPluginContainerForm.SetCamera(SelectedCamera)
            End If
            If Not myPluginContainerForm.Visible Then
                myPluginContainerForm.Visible = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Every keystroke rebuilds the whole match list and resets the step position.
    ''' </summary>
    Private Sub FeatureSearchTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        UpdateSearchList()
    End Sub
    ''' <summary>
    ''' Duplicates are found by label with a linear scan. If two categories both hold a feature
    ''' labelled "Gain", only the first one found is kept.
    ''' </summary>
    Private Sub InsertItemIfNotAlreadyPresent(ByVal item As GridItem)
        For Each i As GridItem In SearchList
            If item.Label.Equals(i.Label) Then
                Return
            End If
        Next
        SearchList.Add(item)
    End Sub
    ''' <summary>
    ''' Climbs from the selected grid item to the root, then searches up to five levels down for
    ''' labels that contain the search text, ignoring case. A level's children are searched only
    ''' when it has 1 to 255 of them. An item with 300 children can still match itself, but none of
    ''' its children are searched.
    ''' </summary>
    Private Sub UpdateSearchList()
        SearchList.Clear()
        currentSearchListIndex = -1
        ' Empty text clears the matches, disables the button and resets the colour to white.
        If FeatureSearchTextBox.Text.Equals("") Then
            toolStripSearchButton.Enabled = False
            FeatureSearchTextBox.BackColor = Color.White
            Return
        End If

        Dim g As System.Windows.Forms.GridItem = FeaturePropertyGrid.SelectedGridItem
        ' With no selected grid item there is nowhere to start, so the button is disabled and the
        ' colour is left unchanged.
        If g Is Nothing Then
            toolStripSearchButton.Enabled = False
            Return
        End If

        ' Starting the search from the root lets it cover the whole grid, not only the branch that
        ' is currently selected.
        While g.Parent IsNot Nothing
            g = g.Parent
        End While

        ' We are now at the root.
        For Each g0 As GridItem In g.GridItems
            ' Both sides are lowered with the invariant culture, so "gain" matches a label
            ' "AcquisitionGain".
            If g0.Label.ToLowerInvariant().Contains(FeatureSearchTextBox.Text.ToLowerInvariant()) Then
                InsertItemIfNotAlreadyPresent(g0)
            End If
            If g0.GridItems.Count > 0 AndAlso g0.GridItems.Count < 256 Then

                For Each g1 As GridItem In g0.GridItems
                    If g1.Label.ToLowerInvariant().Contains(FeatureSearchTextBox.Text.ToLowerInvariant()) Then
                        InsertItemIfNotAlreadyPresent(g1)
                    End If
                    If g1.GridItems.Count > 0 AndAlso g1.GridItems.Count < 256 Then
                        For Each g2 As GridItem In g1.GridItems
                            If g2.Label.ToLowerInvariant().Contains(FeatureSearchTextBox.Text.ToLowerInvariant()) Then
                                InsertItemIfNotAlreadyPresent(g2)
                            End If
                            If g2.GridItems.Count > 0 AndAlso g2.GridItems.Count < 256 Then
                                For Each g3 As GridItem In g2.GridItems
                                    If g3.Label.ToLowerInvariant().Contains(FeatureSearchTextBox.Text.ToLowerInvariant()) Then
                                        InsertItemIfNotAlreadyPresent(g3)
                                    End If
                                    If g3.GridItems.Count > 0 AndAlso g3.GridItems.Count < 256 Then
                                        ' The fifth level is searched for matches but never
                                        ' descended into.
                                        For Each g4 As GridItem In g3.GridItems
                                            If g4.Label.ToLowerInvariant().Contains(FeatureSearchTextBox.Text.ToLowerInvariant()) Then
                                                InsertItemIfNotAlreadyPresent(g4)
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If
        Next 'foreach grid item

        ' Green with the button enabled means at least one match; red means the text matched
        ' nothing.
        If SearchList.Count > 0 Then
            toolStripSearchButton.Enabled = True
            FeatureSearchTextBox.BackColor = Color.LightGreen
        Else
            toolStripSearchButton.Enabled = False
            FeatureSearchTextBox.BackColor = Color.Red
        End If

    End Sub

    ''' <summary>
    ''' Each click advances the index and selects that item, expanding a collapsed parent first so
    ''' the item can be shown. With three matches the index goes -1, 0, 1, 2, then 3 wraps back to
    ''' 0.
    ''' </summary>
    Private Sub toolStripSearchButton_Click(ByVal sender As [Object], ByVal e As EventArgs)
        Try

            If SearchList.Count > 0 Then
                FeaturePropertyGrid.FocusGridView()
                currentSearchListIndex += 1
                ' The index goes out of range only when it moves past the end, and then the Else
                ' branch wraps it to the first match.
                If currentSearchListIndex < SearchList.Count AndAlso currentSearchListIndex >= 0 Then
                    Dim gi As GridItem = SearchList(currentSearchListIndex)

                    If gi.Parent IsNot Nothing AndAlso gi.Parent.Expandable AndAlso Not gi.Parent.Expanded Then
                        gi.Parent.Expanded = True

                    End If
                    gi.Select()

                Else
                    currentSearchListIndex = 0
                    Dim gi As GridItem = SearchList(currentSearchListIndex)

                    If gi.Parent IsNot Nothing AndAlso gi.Parent.Expandable AndAlso Not gi.Parent.Expanded Then
                        gi.Parent.Expanded = True

                    End If
                    gi.Select()
                End If

            End If
        Catch o As ObjectDisposedException
            UpdateSearchList()
        Catch
        End Try
    End Sub
    Private Sub FeatureSearchTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Enter in the search box acts like a button click, called with Nothing for sender and
        ' arguments.
        If e.KeyChar = ControlChars.Cr Then
            'Enter is pressed 
            toolStripSearchButton_Click(Nothing, Nothing)

        End If
    End Sub

    ''' <summary>
    ''' Every keystroke in the node search box rebuilds NodeSearchList.
    ''' </summary>
    Private Sub NodeFeatureSearchTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        UpdateNodeSearchList()
    End Sub
    ''' <summary>
    ''' Keeps only the first node-grid item found for each label, checked by the same linear scan.
    ''' </summary>
    Private Sub InsertNodeItemIfNotAlreadyPresent(ByVal item As GridItem)
        For Each i As GridItem In NodeSearchList
            If item.Label.Equals(i.Label) Then
                Return
            End If
        Next
        NodeSearchList.Add(item)
    End Sub

    ''' <summary>
    ''' Same five-level, case-insensitive search as UpdateSearchList, but over NodePropertyGridEx,
    ''' filling NodeSearchList and colouring NodeFeatureSearchTextBox.
    ''' </summary>
    Private Sub UpdateNodeSearchList()
        NodeSearchList.Clear()
        currentNodeSearchListIndex = -1
        ' Empty text resets the node search to white with its button disabled.
        If NodeFeatureSearchTextBox.Text.Equals("") Then
            toolStripNodeSearchButton.Enabled = False
            NodeFeatureSearchTextBox.BackColor = Color.White
            Return
        End If

        Dim g As System.Windows.Forms.GridItem = NodePropertyGridEx.SelectedGridItem
        ' With no selected item in NodePropertyGridEx the button is disabled and the colour is
        ' left unchanged.
        If g Is Nothing Then
            toolStripNodeSearchButton.Enabled = False
            Return
        End If

        While g.Parent IsNot Nothing
            g = g.Parent
        End While

        ' We are now at the root.

        For Each g0 As GridItem In g.GridItems

            If g0.Label.ToLowerInvariant().Contains(NodeFeatureSearchTextBox.Text.ToLowerInvariant()) Then
                InsertNodeItemIfNotAlreadyPresent(g0)
            End If

            ' The same 1 to 255 child limit as the feature search decides whether each node-grid
            ' level is descended into.
            If g0.GridItems.Count > 0 AndAlso g0.GridItems.Count < 256 Then
                For Each g1 As GridItem In g0.GridItems

                    If g1.Label.ToLowerInvariant().Contains(NodeFeatureSearchTextBox.Text.ToLowerInvariant()) Then
                        InsertNodeItemIfNotAlreadyPresent(g1)
                    End If
                    If g1.GridItems.Count > 0 AndAlso g1.GridItems.Count < 256 Then

                        For Each g2 As GridItem In g1.GridItems

                            If g2.Label.ToLowerInvariant().Contains(NodeFeatureSearchTextBox.Text.ToLowerInvariant()) Then
                                InsertNodeItemIfNotAlreadyPresent(g2)
                            End If
                            If g2.GridItems.Count > 0 AndAlso g2.GridItems.Count < 256 Then

                                For Each g3 As GridItem In g2.GridItems

                                    If g3.Label.ToLowerInvariant().Contains(NodeFeatureSearchTextBox.Text.ToLowerInvariant()) Then
                                        InsertNodeItemIfNotAlreadyPresent(g3)
                                    End If
                                    If g3.GridItems.Count > 0 AndAlso g3.GridItems.Count < 256 Then
                                        For Each g4 As GridItem In g3.GridItems

                                            If g4.Label.ToLowerInvariant().Contains(NodeFeatureSearchTextBox.Text.ToLowerInvariant()) Then
                                                InsertNodeItemIfNotAlreadyPresent(g4)
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If
        Next 'foreach grid item

        ' Green with the button enabled means at least one node matched; red means none did.
        If NodeSearchList.Count > 0 Then
            toolStripNodeSearchButton.Enabled = True
            NodeFeatureSearchTextBox.BackColor = Color.LightGreen
        Else
            toolStripNodeSearchButton.Enabled = False
            NodeFeatureSearchTextBox.BackColor = Color.Red
        End If

    End Sub
    ''' <summary>
    ''' Steps through NodeSearchList and wraps to the first item after the last, expanding each
    ''' item's collapsed parent before selecting it.
    ''' </summary>
    Private Sub toolStripNodeSearchButton_Click(ByVal sender As [Object], ByVal e As EventArgs)
        Try
            If NodeSearchList.Count > 0 Then
                NodePropertyGridEx.FocusGridView()
                currentNodeSearchListIndex += 1
                If currentNodeSearchListIndex < NodeSearchList.Count AndAlso currentNodeSearchListIndex >= 0 Then
                    Dim gi As GridItem = NodeSearchList(currentNodeSearchListIndex)

                    If gi.Parent IsNot Nothing AndAlso gi.Parent.Expandable AndAlso Not gi.Parent.Expanded Then
                        gi.Parent.Expanded = True
                    End If
                    gi.[Select]()

                Else
                    currentNodeSearchListIndex = 0
                    Dim gi As GridItem = NodeSearchList(currentNodeSearchListIndex)
                    If gi.Parent IsNot Nothing AndAlso gi.Parent.Expandable AndAlso Not gi.Parent.Expanded Then
                        gi.Parent.Expanded = True
                    End If
                    gi.[Select]()
                End If
            End If
        Catch o As ObjectDisposedException
            UpdateNodeSearchList()
        Catch
        End Try
    End Sub

    Private Sub NodeFeatureSearchTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Enter in the node search box steps to the next node match, as a button click would.
        If e.KeyChar = ControlChars.Cr Then
            'Enter is pressed 
            toolStripNodeSearchButton_Click(Nothing, Nothing)

        End If
    End Sub

#End Region

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The designer container is disposed only on an explicit Dispose call, not during
        ' finalization; the base form is always disposed afterwards.
        If disposing AndAlso (Not components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
