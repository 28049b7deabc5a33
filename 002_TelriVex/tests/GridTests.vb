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

End Class
