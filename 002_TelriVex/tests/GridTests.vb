' The feature-grid machinery: PropertyBag rows in a PropertyGridEx, and the UIEditors the rows
' name by string.

Public Class GridTests

    ' A bag with one Int64 row whose value lives in the handlers' store, as the main form's do.
    Private Function NewBag(store As Dictionary(Of String, Object), converter As String) As PropertyBag
        Dim bag As New PropertyBag()
        AddHandler bag.GetValue, Sub(s, e) e.Value = store(e.Property.Name)
        AddHandler bag.SetValue, Sub(s, e) store(e.Property.Name) = e.Value
        bag.Properties.Add(New PropertySpec("Value", "Value", GetType(Long), "Features", "", 0L) With {.ConverterTypeName = converter})
        Return bag
    End Function

    ' The text the grid shows for the value, and the value it stores for typed text.
    Private Function ShowAndType(value As Long, converter As String, typed As String) As Tuple(Of String, Object)
        Dim store As New Dictionary(Of String, Object) From {{"Value", value}}
        Dim pd As PropertyDescriptor = TypeDescriptor.GetProperties(NewBag(store, converter))("Value")
        Dim shown As String = pd.Converter.ConvertToString(pd.GetValue(Nothing))
        pd.SetValue(Nothing, pd.Converter.ConvertFromString(typed))
        Return Tuple.Create(shown, store("Value"))
    End Function

    <Fact>
    Public Sub GridRowReadsAndWritesThroughTheBagHandlers()
        Dim store As New Dictionary(Of String, Object) From {{"Value", 7L}}
        Using form As New Form(), grid As New PropertyGridEx.PropertyGridEx()
            form.Controls.Add(grid)
            form.Show()
            grid.SelectedObject = NewBag(store, Nothing)
            Dim row As GridItem = grid.SelectedGridItem
            Assert.Equal("Value", row.Label)
            Assert.Equal(7L, row.Value)
            row.PropertyDescriptor.SetValue(grid.SelectedObject, 12L)
            Assert.Equal(12L, store("Value"))
            Assert.Equal("Value", DirectCast(row.PropertyDescriptor, PropertyBag.PropertySpecDescriptor).item.Name)
        End Using
    End Sub

    <Fact>
    Public Sub HexConverterShowsAndReadsHex()
        Dim result = ShowAndType(255L, "UIEditors.HexConverter", "0x1F")
        Assert.Equal("0xFF", result.Item1)
        Assert.Equal(31L, result.Item2)
    End Sub

    <Fact>
    Public Sub MacConvertersShowAndReadHexBytes()
        Dim result = ShowAndType(&HCDF010203L, "UIEditors.MAC_HexConverter", "00:0C:DF:0A:0B:0C")
        Assert.Equal("00-0C-DF-01-02-03", result.Item1)
        Assert.Equal(&HCDF0A0B0CL, result.Item2)
        Assert.Equal("DF-01-02-03", ShowAndType(&HDF010203L, "UIEditors.MAC_LSB_HexConverter", "00-00-00-01").Item1)
    End Sub

    <Fact>
    Public Sub IPConverterShowsAndReadsDottedAddresses()
        Dim result = ShowAndType(&HC0A8010AL, "UIEditors.IPAddressTypeConverter", "10.0.0.1")
        Assert.Equal("192.168.1.10", result.Item1)
        Assert.Equal(&HA000001L, result.Item2)
    End Sub

    <Fact>
    Public Sub EditorsResolveFromTheirStringNames()
        For Each name In {"IEnumTypeEditor", "ICommandTypeEditor", "IntPushButtonEditor", "ISliderIntTypeEditor", "ISliderFloatTypeEditor", "IInterPacketDelayEditor", "LUTValueAllEditor"}
            Dim bag As New PropertyBag()
            bag.Properties.Add(New PropertySpec(name, name, GetType(Long), "Features", "", 0L) With {.EditorTypeName = "UIEditors." & name})
            Dim editor As Object = TypeDescriptor.GetProperties(bag)(name).GetEditor(GetType(UITypeEditor))
            Assert.Equal("UIEditors." & name, editor.GetType().FullName)
        Next
    End Sub

    <Fact>
    Public Sub CommandEditorExecutesTheCommandNodeAndHandsTheRowToTheBag()
        Dim factory As New CFactory()
        factory.Open("")
        factory.UpdateCameraList(CFactory.EDriverType.FilterDriver)
        Dim camera = factory.CameraList(0)
        camera.Open()
        Try
            camera.GetNode("BlackLevel").Value = 100L
            Dim setRows As New List(Of String)
            Dim bag As New PropertyBag() With {.camera = camera}
            AddHandler bag.GetValue, Sub(s, e) e.Value = e.Property.Node.Value
            AddHandler bag.SetValue, Sub(s, e) setRows.Add(e.Property.Name)
            Dim load As CNode = camera.GetNode("UserSetLoad")
            bag.Properties.Add(New PropertySpec(load.Name, load.DisplayName, load.NodeValueType, "User Set Control", "", Nothing) With {.Node = load, .EditorTypeName = "UIEditors.ICommandTypeEditor"})
            Using form As New Form(), grid As New PropertyGridEx.PropertyGridEx()
                form.Controls.Add(grid)
                form.Show()
                grid.SelectedObject = bag
                Dim row As GridItem = grid.SelectedGridItem
                Dim editor = DirectCast(row.PropertyDescriptor.GetEditor(GetType(UITypeEditor)), UITypeEditor)
                editor.EditValue(DirectCast(row, ITypeDescriptorContext), DirectCast(row, IServiceProvider), row.Value)
            End Using
            ' Loading the selected (factory) user set brings BlackLevel back to its start value.
            Assert.Equal(16L, camera.GetNode("BlackLevel").Value)
            Assert.Equal({"UserSetLoad"}, setRows)
        Finally
            camera.Close()
            factory.Close()
        End Try
    End Sub

    ' Runs the job on the main window, created and shown as Program does.
    Private Sub OnMainWindow(job As Action(Of TelriVex.TelriVexForm))
        For Each name In {"SelectedCamera", "SelectedTreeNodeObject"}
            GetType(TelriVex.TelriVexForm).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, Nothing)
        Next
        Dim form As New TelriVex.TelriVexForm()
        Try
            AnswerDialogs(Sub()
                              form.Show()
                              PumpUntil(Function() CType(Member(form, "CameraTreeView"), TreeView).Nodes.Count > 0 AndAlso CType(Member(form, "timer4"), Timer).Enabled)
                          End Sub, "Yes")
            job(form)
        Finally
            If Not form.IsDisposed Then AnswerDialogs(Sub() form.Close(), "No")
            form.Dispose()
        End Try
    End Sub

    ' Selects the index-th camera as a click on its tree node does, with every feature shown, and
    ' then the feature's grid row; returns the grid.
    Private Function SelectFeature(form As TelriVex.TelriVexForm, index As Integer, feature As String) As PropertyGrid
        form.mySettings.Visibility = Elvimex_FactoryWrapper.EConfVisibility.conf_vis_Guru
        Dim tree = CType(Member(form, "CameraTreeView"), TreeView)
        Dim b = tree.Nodes.Cast(Of TreeNode)().Where(Function(n) TypeOf n.Tag Is CCamera).ElementAt(index).Bounds
        Invoke(form, "CameraTreeView_MouseClick", tree, New MouseEventArgs(MouseButtons.Left, 1, b.X + 4, b.Y + b.Height \ 2, 0))
        Dim grid = CType(Member(form, "FeaturePropertyGrid"), PropertyGrid)
        SelectRow(grid, feature)
        Return grid
    End Function

    ' The click on the "..." button of the selected row.
    Private Sub PressRowButton(grid As PropertyGrid)
        Invoke(Member(grid, "property_grid_view"), "DialogButtonClicked", Nothing, EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub BothFindBoxesAre200PixelsWide()
        OnMainWindow(Sub(form)
                         CType(Member(form, "tabControl1"), TabControl).SelectedTab = CType(Member(form, "featureTreeTabPage"), TabPage)
                         For Each name In {"FeatureSearchTextBox", "NodeFeatureSearchTextBox"}
                             Dim box = CType(Member(form, name), ToolStripTextBox)
                             PumpUntil(Function() box.Bounds.Width = 200, 2)
                             Assert.Equal(200, box.Bounds.Width)
                         Next
                     End Sub)
    End Sub

    <Fact>
    Public Sub LUTValueAllLoadedInTheRowEditorStaysInTheCamera()
        OnMainWindow(Sub(form)
                         Dim grid = SelectFeature(form, 0, "LUTValueAll")
                         Dim node = CType(Member(form, "SelectedCamera"), CCamera).GetNode("LUTValueAll")
                         Dim loaded = CType(node.Value, Byte()).ToArray()
                         loaded(4) = CByte(loaded(4) Xor 1)
                         Dim file = Path.GetTempFileName()
                         IO.File.WriteAllBytes(file, loaded)
                         WhileShown(Of TelriVex.LUTValueAllEditorForm)(
                             Sub(f) WithFile(CType(Member(f, "openFileDialog1"), FileDialog), file, Sub() AnswerDialogs(Sub() Invoke(f, "LoadLUTButton_Click", Nothing, EventArgs.Empty))),
                             Sub() PressRowButton(grid))
                         IO.File.Delete(file)
                         Assert.Equal(loaded, CType(node.Value, Byte()))
                     End Sub)
    End Sub

    <Fact>
    Public Sub SoftwareTriggerRowFiresThroughItsPushButton()
        OnMainWindow(Sub(form)
                         Dim grid = SelectFeature(form, 2, "SoftwareTrigger0")
                         Assert.IsType(Of UIEditors.IntPushButtonEditor)(grid.SelectedGridItem.PropertyDescriptor.GetEditor(GetType(UITypeEditor)))
                         Dim node = CType(Member(form, "SelectedCamera"), CCamera).GetNode("SoftwareTrigger0")
                         node.Value = 0L
                         PressRowButton(grid)
                         Assert.Equal(1L, Convert.ToInt64(node.Value))
                     End Sub)
    End Sub

End Class
