' The feature grid of the main window: its rows, the UIEditors the rows name by string, and its
' Find boxes.

Public Class GridTests

    ' Runs the job on the main window, created and shown as Program does.
    Private Sub OnMainWindow(job As Action(Of TelriVex.TelriVexForm))
        ' The window is closed in Finally, so a failing job does not leave it open for the next
        ' test.
        Dim form = ShowMainWindow()
        Try
            job(form)
        Finally
            CloseMainWindow(form)
        End Try
    End Sub

    ' Selects the index-th camera as a click on its tree node does, with every feature shown, and
    ' then the feature's grid row; returns the grid.
    Private Function SelectFeature(form As TelriVex.TelriVexForm, index As Integer, feature As String) As PropertyGrid
        ' Set before the click, so the camera's selection runs with Guru visibility.
        form.mySettings.Visibility = Elvimex_FactoryWrapper.EConfVisibility.conf_vis_Guru
        Dim tree = CType(Member(form, "CameraTreeView"), TreeView)
        ' Only top-level nodes tagged with a CCamera count; the click point is 4 pixels inside the
        ' node's left edge at its vertical middle, so the handler's hit test finds that node.
        Dim b = tree.Nodes.Cast(Of TreeNode)().Where(Function(n) TypeOf n.Tag Is CCamera).ElementAt(index).Bounds
        Invoke(form, "CameraTreeView_MouseClick", tree, New MouseEventArgs(MouseButtons.Left, 1, b.X + 4, b.Y + b.Height \ 2, 0))
        Dim grid = CType(Member(form, "FeaturePropertyGrid"), PropertyGrid)
        SelectRow(grid, feature)
        Return grid
    End Function

    ' The click on the "..." button of the selected row.
    Private Sub PressRowButton(grid As PropertyGrid)
        ' Calls the grid's internal view handler by reflection, as a click on the row's button
        ' would, so the row's UITypeEditor runs.
        Invoke(Member(grid, "property_grid_view"), "DialogButtonClicked", Nothing, EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub ACommandRowExecutesItsCommandThroughItsButton()
        OnMainWindow(Sub(form)
                         Dim grid = SelectFeature(form, 0, "UserSetLoad")
                         Dim camera = CType(Member(form, "SelectedCamera"), CCamera)
                         ' Moves BlackLevel off its start value so that only the user set load can
                         ' bring it back.
                         camera.GetNode("BlackLevel").Value = 100L
                         PressRowButton(grid)
                         ' Loading the selected (factory) user set brings BlackLevel back to its start value.
                         Assert.Equal(16L, camera.GetNode("BlackLevel").Value)
                     End Sub)
    End Sub

    <Fact>
    Public Sub BothFindBoxesAre200PixelsWide()
        OnMainWindow(Sub(form)
                         CType(Member(form, "tabControl1"), TabControl).SelectedTab = CType(Member(form, "featureTreeTabPage"), TabPage)
                         For Each name In {"FeatureSearchTextBox", "NodeFeatureSearchTextBox"}
                             Dim box = CType(Member(form, name), ToolStripTextBox)
                             ' Tool-strip layout can lag behind the tab switch, so messages are
                             ' pumped until the width is 200 or the wait limit passes; the assert
                             ' then reports the actual width.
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
                         ' ToArray copies the node's bytes, so changing the copy leaves the node
                         ' as it was.
                         Dim loaded = CType(node.Value, Byte()).ToArray()
                         ' Flipping the low bit of byte 4 makes the file differ from the node in
                         ' exactly one byte.
                         loaded(4) = CByte(loaded(4) Xor 1)
                         Dim file = Path.GetTempFileName()
                         IO.File.WriteAllBytes(file, loaded)
                         ' The first action runs on the LUT form once the second, the row button,
                         ' has opened it; the form's load reads the temp file through its open
                         ' dialog, with any message boxes answered.
                         WhileShown(Of TelriVex.LUTValueAllEditorForm)(
                             Sub(f) WithFile(CType(Member(f, "openFileDialog1"), FileDialog), file, Sub() AnswerDialogs(Sub() Invoke(f, "LoadLUTButton_Click", Nothing, EventArgs.Empty))),
                             Sub() PressRowButton(grid))
                         IO.File.Delete(file)
                         ' The node holds the file's bytes after the form has closed.
                         Assert.Equal(loaded, CType(node.Value, Byte()))
                     End Sub)
    End Sub

    <Fact>
    Public Sub LUTEditorListTakesOnlyNumbersWithinTheValueRange()
        OnMainWindow(Sub(form)
                         SelectFeature(form, 0, "LUTValue")
                         Dim camera = CType(Member(form, "SelectedCamera"), CCamera)
                         WhileShown(Of TelriVex.LUTEditorForm)(
                             Sub(f)
                                 Invoke(f, "listView1_AfterLabelEdit", Nothing, New LabelEditEventArgs(0, "abc"))
                                 Invoke(f, "listView1_AfterLabelEdit", Nothing, New LabelEditEventArgs(1, "99999"))
                                 Invoke(f, "saveAndCloseButton_Click", Nothing, EventArgs.Empty)
                             End Sub,
                             Sub() Invoke(form, "WizardToolStripButton_Click", Nothing, EventArgs.Empty))
                         camera.GetNode("LUTIndex").Value = 1L
                         ' LUTValue reads the entry chosen by LUTIndex; index 1 still holds 4095,
                         ' so the out-of-range "99999" typed at index 1 was not written.
                         Assert.Equal(4095L, Convert.ToInt64(camera.GetNode("LUTValue").Value))
                     End Sub)
    End Sub

    <Fact>
    Public Sub SoftwareTriggerRowFiresThroughItsPushButton()
        OnMainWindow(Sub(form)
                         Dim grid = SelectFeature(form, 2, "SoftwareTrigger0")
                         ' The row names its editor by string; this checks that the name resolves
                         ' to IntPushButtonEditor.
                         Assert.IsType(Of UIEditors.IntPushButtonEditor)(grid.SelectedGridItem.PropertyDescriptor.GetEditor(GetType(UITypeEditor)))
                         Dim node = CType(Member(form, "SelectedCamera"), CCamera).GetNode("SoftwareTrigger0")
                         ' Reset to 0 so that a 1 afterwards can only come from the button.
                         node.Value = 0L
                         PressRowButton(grid)
                         Assert.Equal(1L, Convert.ToInt64(node.Value))
                     End Sub)
    End Sub

End Class
