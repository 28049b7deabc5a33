Namespace TelriVex
Partial Public Class TelriVexForm

#Region " Members "
    ''' <summary>
    ''' Set when the main form closes, so the child windows know the application is ending.
    ''' </summary>
    Friend Shared ClosingDown As Boolean

    Private _redGain, _greenGain, _blueGain As UInteger

    Private _ElvimexKeyCodeType As ElvimexKeyCodeType
    Private bWaitingForCode As Boolean
    Private iCodeIndex As Integer
    Private bCollapseNodePropertyGrid As Boolean
    Private Toggle As Boolean
    Private myLastLogType As ElvimexLog4netAppender.LogType
    Private bTickTimer4Stopped As Boolean
    Private currentScript As Elvimex_FactoryDotNET.CCamera.Script
    Private myRegisterAccessForm As RegisterAccessForm
    Private myNodeInfoForm As NodeInfoForm
    Private myUseVideoTabPages As Boolean
#End Region

    Public Sub New()
        InitializeComponent()

        ' Settings and transport-layer registries are read from ELVIMEX_SDK_DATA, where they are
        ' saved on exit. A missing Settings.xml leaves the defaults (and LoadSettings writes them).
        Dim dataPath As String = System.Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA")
        mySettings = New Settings()
        Settings.LoadSettings(mySettings, dataPath & "\Settings.xml")
        myTransportRegistry32 = New TransportRegistry()
        TransportRegistry.LoadSettings(myTransportRegistry32, dataPath & "\Registry_32.xml")
        mySettings.TransportLayerList32 = myTransportRegistry32.TransportLayerList
        myTransportRegistry64 = New TransportRegistry()
        TransportRegistry.LoadSettings(myTransportRegistry64, dataPath & "\Registry_64.xml")
        mySettings.TransportLayerList64 = myTransportRegistry64.TransportLayerList

        ' Log lines of the SDK reach the error window through this appender.
        myErrorStatusForm = New ErrorStatusForm(Me)
        ElvimexLog4netAppender.m_Form = Me
        Dim hierarchy As log4net.Repository.Hierarchy.Hierarchy = CType(log4net.LogManager.GetRepository(), log4net.Repository.Hierarchy.Hierarchy)
        If hierarchy.Root.GetAppender("ElvimexLog4netAppender") Is Nothing Then
            Dim appender As New ElvimexLog4netAppender()
            appender.Name = "ElvimexLog4netAppender"
            appender.Layout = New log4net.Layout.PatternLayout("%message")
            appender.ActivateOptions()
            hierarchy.Root.AddAppender(appender)
            hierarchy.Configured = True
        End If

        myNavigationForm = New NavigationForm(Me)
        myInfoForm = New InfoForm(Me)
        myNodeInfoForm = New NodeInfoForm(Me)

        SearchList = New List(Of GridItem)()
        NodeSearchList = New List(Of GridItem)()
        localDeviceSetingsAdapterMap = New Dictionary(Of Elvimex_FactoryDotNET.CLocalDevice, LocalDeviceSettingsAdapter)()
        FactoryKeyCode = New Keys(2) {}
        myLUTPointsR = New Point(1) {}
        myLUTPointsG = New Point(1) {}
        myLUTPointsB = New Point(1) {}
        myLUTSettings = New LUTSettings()

        ' Rotation item 0 is "no rotation", item n is rotation type n - 1.
        ImageRotationComboBox.Items.Add("None")
        ImageRotationComboBox.Items.AddRange([Enum].GetNames(GetType(Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ERotateType)))
        VisibilityToolStripComboBox.Items.AddRange([Enum].GetNames(GetType(Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfVisibility)))
        VisibilityToolStripComboBox.Text = mySettings.Visibility.ToString()
        ShowPluginsToolStripButton.Visible = mySettings.EnablePlugins
        ShowPluginsToolStripButton.Enabled = mySettings.EnablePlugins
    End Sub

    ''' <summary>
    ''' Reads the node's value for the grid. A nested bag (category or selector) shows the bag itself,
    ''' so the grid can expand it. A value that cannot be read keeps the value the row was built with.
    ''' </summary>
    Private Sub bag_GetValue(ByVal sender As Object, ByVal e As Ralvavan.Windows.Forms.PropertySpecEventArgs)
        If TypeOf e.Property.BaseObject Is Ralvavan.Windows.Forms.PropertyBag Then
            e.Value = e.Property.BaseObject
        ElseIf e.Property.Node IsNot Nothing Then
            Try
                e.Value = e.Property.Node.Value
            Catch ex As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.FactoryErrorException
                e.Value = e.Property.DefaultValue
            End Try
        End If
    End Sub

    ''' <summary>Used by the wizards after they changed features of the camera.</summary>
    Friend Sub RefreshFeaturePropertyGrid()
        FeaturePropertyGrid.Refresh()
    End Sub

    ''' <summary>
    ''' Applies the visibility level chosen in the tool strip and rebuilds the grid and the feature
    ''' tree of the selected object with it.
    ''' </summary>
    Private Sub VisibilityToolStripComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        If VisibilityToolStripComboBox.Text.Equals("") Then
            Return
        End If
        mySettings.Visibility = CType([Enum].Parse(GetType(Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfVisibility), VisibilityToolStripComboBox.Text), Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EConfVisibility)

        Dim lWidget As Elvimex_FactoryDotNET.ITaggedObject = TryCast(SelectedTreeNodeObject, Elvimex_FactoryDotNET.ITaggedObject)
        If TypeOf SelectedTreeNodeObject Is Elvimex_FactoryDotNET.CCamera AndAlso SelectedCamera IsNot Nothing Then
            OpenNewSelectedCamera(SelectedCamera, True)
        ElseIf lWidget IsNot Nothing Then
            lWidget.Tag = Nothing
            UpdateGenicamFeatures(lWidget)
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides the node information window. The window tells SetNodeInfoFormState when the
    ''' user closes it.
    ''' </summary>
    Private Sub NodeInfoToolStripButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        If NodeInfoToolStripButton.Checked Then
            myNodeInfoForm.Show()
            Dim pd As Ralvavan.Windows.Forms.PropertyBag.PropertySpecDescriptor = Nothing
            If FeaturePropertyGrid.SelectedGridItem IsNot Nothing Then
                pd = TryCast(FeaturePropertyGrid.SelectedGridItem.PropertyDescriptor, Ralvavan.Windows.Forms.PropertyBag.PropertySpecDescriptor)
            End If
            If pd IsNot Nothing AndAlso pd.item.Node IsNot Nothing Then
                myNodeInfoForm.UpdateDisplay(pd.item.Node)
            End If
        Else
            myNodeInfoForm.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Fills CameraTreeView from the factory: transport layer, interface, camera with its device
    ''' layer below. With Display_GenTL_Layers_from_Device_to_Transport the cameras are the top
    ''' nodes and the layers follow below them in reverse order.
    ''' </summary>
    Private Sub UpdateTreeView()
        CameraTreeView.BeginUpdate()
        CameraTreeView.Nodes.Clear()
        If factory IsNot Nothing Then
            For Each tl As Elvimex_FactoryDotNET.CTransportLayer In factory.TransportLayers
                Dim tlNode As TreeNode = NewTreeNode("Transport Layer: " & tl.DisplayName, tl, 0)
                For Each itf As Elvimex_FactoryDotNET.CInterfaceLayer In tl.Interfaces
                    Dim itfNode As TreeNode = NewTreeNode("Interface Layer: " & itf.DisplayName, itf, 1)
                    For Each dev As Elvimex_FactoryDotNET.CLocalDevice In itf.Devices
                        If dev.RemoteCamera IsNot Nothing Then
                            Dim camNode As TreeNode = NewTreeNode(CameraNodeText(dev.RemoteCamera), dev.RemoteCamera, 3)
                            If mySettings.Display_GenTL_Layers_from_Device_to_Transport Then
                                CameraTreeView.Nodes.Add(camNode)
                                Fill_Nodes_In_Reverse(dev.RemoteCamera, False)
                            Else
                                camNode.Nodes.Add(NewTreeNode("Device Layer: " & dev.Name, dev, 2))
                                itfNode.Nodes.Add(camNode)
                            End If
                        End If
                    Next
                    tlNode.Nodes.Add(itfNode)
                Next
                If Not mySettings.Display_GenTL_Layers_from_Device_to_Transport Then
                    CameraTreeView.Nodes.Add(tlNode)
                End If
            Next
        End If
        CameraTreeView.ExpandAll()
        CameraTreeView.EndUpdate()
        ' The selection the tree gets when it is filled opens no camera.
        FirstTime = True
    End Sub

    Private Function NewTreeNode(ByVal text As String, ByVal tag As Object, ByVal imageIndex As Integer) As TreeNode
        Dim node As New TreeNode(text, imageIndex, imageIndex)
        node.Tag = tag
        Return node
    End Function

    Private Function CameraNodeText(ByVal camera As Elvimex_FactoryDotNET.CCamera) As String
        If camera.UserName.Equals("") Then
            Return camera.DisplayName
        End If
        Return camera.DisplayName & " (" & camera.UserName & ")"
    End Function

    ''' <summary>
    ''' Builds the layers below a camera's tree node in reverse order: device layer, interface layer,
    ''' transport layer. With bUpdateLocalDevice the camera is also pointed at its device layer.
    ''' </summary>
    Private Sub Fill_Nodes_In_Reverse(ByVal camera As Elvimex_FactoryDotNET.CCamera, ByVal bUpdateLocalDevice As Boolean)
        Dim dev As Elvimex_FactoryDotNET.CLocalDevice = FindLocalDevice(camera)
        If dev Is Nothing Then
            Return
        End If
        If bUpdateLocalDevice AndAlso camera.m_ParentLocalDevice Is Nothing Then
            camera.m_ParentLocalDevice = dev
        End If
        For Each camNode As TreeNode In FindCameraNodes(CameraTreeView.Nodes, camera)
            camNode.Nodes.Clear()
            Dim devNode As TreeNode = NewTreeNode("Device Layer: " & dev.Name, dev, 2)
            Dim itfNode As TreeNode = NewTreeNode("Interface Layer: " & dev.ParentInterface.DisplayName, dev.ParentInterface, 1)
            itfNode.Nodes.Add(NewTreeNode("Transport Layer: " & dev.ParentInterface.ParentTransportLayer.DisplayName, dev.ParentInterface.ParentTransportLayer, 0))
            devNode.Nodes.Add(itfNode)
            camNode.Nodes.Add(devNode)
        Next
    End Sub

    Private Function FindLocalDevice(ByVal camera As Elvimex_FactoryDotNET.CCamera) As Elvimex_FactoryDotNET.CLocalDevice
        If factory Is Nothing Then
            Return Nothing
        End If
        For Each tl As Elvimex_FactoryDotNET.CTransportLayer In factory.TransportLayers
            For Each itf As Elvimex_FactoryDotNET.CInterfaceLayer In tl.Interfaces
                For Each dev As Elvimex_FactoryDotNET.CLocalDevice In itf.Devices
                    If dev.RemoteCamera Is camera Then
                        Return dev
                    End If
                Next
            Next
        Next
        Return Nothing
    End Function

    Private Function FindCameraNodes(ByVal nodes As TreeNodeCollection, ByVal camera As Elvimex_FactoryDotNET.CCamera) As List(Of TreeNode)
        Dim found As New List(Of TreeNode)()
        For Each node As TreeNode In nodes
            If node.Tag Is camera Then
                found.Add(node)
            Else
                found.AddRange(FindCameraNodes(node.Nodes, camera))
            End If
        Next
        Return found
    End Function

    ''' <summary>Shows the current names of all cameras in the tree, for example after one was opened.</summary>
    Private Sub UpdateCameraTreeViewCameraNames()
        If factory Is Nothing Then
            Return
        End If
        For Each camera As Elvimex_FactoryDotNET.CCamera In factory.CameraList
            For Each node As TreeNode In FindCameraNodes(CameraTreeView.Nodes, camera)
                If Not node.Text.Equals(CameraNodeText(camera)) Then
                    node.Text = CameraNodeText(camera)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Sets the camera icons from the camera state: closed, open, or acquiring (blinking with Toggle).
    ''' </summary>
    Private Sub RefreshTreeViewIcons(ByVal nodes As TreeNodeCollection)
        For Each node As TreeNode In nodes
            Dim camera As Elvimex_FactoryDotNET.CCamera = TryCast(node.Tag, Elvimex_FactoryDotNET.CCamera)
            If camera IsNot Nothing Then
                Dim imageIndex As Integer = 3
                If camera.IsAcquisitionRunning Then
                    If Toggle Then
                        imageIndex = 5
                    Else
                        imageIndex = 6
                    End If
                ElseIf camera.IsOpen Then
                    imageIndex = 4
                End If
                If node.ImageIndex <> imageIndex Then
                    node.ImageIndex = imageIndex
                    node.SelectedImageIndex = imageIndex
                End If
            End If
            RefreshTreeViewIcons(node.Nodes)
        Next
    End Sub

    ''' <summary>A camera's connection changed, for example it was lost: noted in the error window.</summary>
    Private Sub myLocalNewConnectionStatusFunction(ByVal camera As Elvimex_FactoryDotNET.CCamera, ByVal status As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EDeviceConnectionType)
        If myErrorStatusForm IsNot Nothing Then
            If status = Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.EDeviceConnectionType.Ok Then
                myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Info, 0, camera.DisplayName, DateTime.UtcNow, "Connection status: " & status.ToString())
            Else
                myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Warning, 0, camera.DisplayName, DateTime.UtcNow, "Connection status: " & status.ToString())
            End If
        End If
    End Sub

    ''' <summary>A GigE Vision event of a camera: noted in the error window.</summary>
    Private Sub myLocalNewGEVEventFunction(ByVal camera As Elvimex_FactoryDotNET.CCamera, ByVal eventID As Long, ByVal eventName As String)
        If myErrorStatusForm IsNot Nothing Then
            myErrorStatusForm.AddItem(ElvimexLog4netAppender.LogType.Info, 0, camera.DisplayName, DateTime.UtcNow, "GigE Vision event '" & eventName & "' (ID 0x" & eventID.ToString("X4") & ")")
        End If
    End Sub

    ''' <summary>
    ''' A feature of a camera changed: the grid of the selected camera shows it once the message
    ''' that changed it is done.
    ''' </summary>
    Private Sub myLocalNodeEventFunction(ByVal camera As Elvimex_FactoryDotNET.CCamera, ByVal node As Elvimex_FactoryDotNET.CNode)
        If camera Is SelectedCamera AndAlso FeaturePropertyGrid.IsHandleCreated Then
            FeaturePropertyGrid.BeginInvoke(New MethodInvoker(AddressOf FeaturePropertyGrid.Refresh))
        End If
    End Sub

    ''' <summary>The cursor moved over a camera's video window: the info window shows what is under it.</summary>
    Private Sub myLocalViewWindowCallbackFunction(ByVal camera As Elvimex_FactoryDotNET.CCamera, ByVal eventCode As Integer, ByVal windowHandle As IntPtr)
        myInfoForm.SetInfoText(camera.DisplayName & ": " & camera.ViewWindowInfo)
    End Sub

    Private Function CloneImage(ByVal originalImage As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ImageInfo) As Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.ImageInfo
        Return ReplayForm.CloneImage(originalImage)
    End Function

End Class
End Namespace
