' The Settings dialog and the settings as the main window keeps them: the logging rows, the SDK log
' file, the load at start, the transport lists, the Camera Link device list, and the reset menus that
' a right-click on a grid row opens.
Public Class SettingsTests
    Implements IDisposable

    ''' <summary>
    ''' The SDK data folder. Settings.xml, Registry_32.xml and Elvimex.log are written or read
    ''' there, and Dispose deletes Settings.xml from it.
    ''' </summary>
    Private ReadOnly dataPath As String = Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA")
    ''' <summary>
    ''' Every window a test opens, so that Dispose can close all of them.
    ''' </summary>
    Private ReadOnly forms As New List(Of Form)

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In forms
            ' Main windows are closed through CloseMainWindow. Any other window still open is
            ' closed with each question answered "No", then disposed.
            If TypeOf f Is TelriVex.TelriVexForm Then
                CloseMainWindow(CType(f, TelriVex.TelriVexForm))
            Else
                If Not f.IsDisposed Then AnswerDialogs(Sub() f.Close(), "No")
                f.Dispose()
            End If
        Next
        ' Turns SDK logging off again, because a test may have enabled it.
        Elvimex_FactoryDotNET.Elvimex_FactoryWrapper.J_DisableLogging()
        ' Removes any saved settings, so the next main window starts from defaults.
        File.Delete(dataPath & "\Settings.xml")
    End Sub

    ' The main window, created and shown as Program does, once its startup scan has filled the tree.
    Private Function StartMainWindow() As TelriVex.TelriVexForm
        Dim form = ShowMainWindow()
        forms.Add(form)
        Return form
    End Function

    ' Opens the main window's Settings dialog, lets edit change its rows, clicks "Save and Close" and
    ' answers the questions that follow with answer; returns what was asked.
    Private Function SaveFromSettingsDialog(form As TelriVex.TelriVexForm, edit As Action(Of PropertyGrid), Optional answer As String = "No") As List(Of String)
        ' The edit runs only on the SettingsForm. Every later dialog gets the first of "Save and
        ' Close" and answer that it has, and each shown dialog is returned as "title: message".
        Return AnswerDialogs(Sub() Invoke(form, "SettingsToolStripButton_Click", Nothing, EventArgs.Empty), {"Save and Close", answer},
                             Sub(f) If TypeOf f Is TelriVex.SettingsForm Then edit(CType(Member(f, "SettingsPropertyGrid"), PropertyGrid)))
    End Function

    Private Shared Function Row(grid As PropertyGrid, name As String) As GridItem
        ' Climbs Parent links from the selected item to the root, where the search starts.
        Dim item = grid.SelectedGridItem
        While item.Parent IsNot Nothing
            item = item.Parent
        End While
        Return FindRow(item, name)
    End Function

    ''' <summary>
    ''' A depth-first search in which the first row whose descriptor name matches wins. Category
    ''' rows have no descriptor but are still searched. Returns Nothing when no row matches.
    ''' </summary>
    Private Shared Function FindRow(parent As GridItem, name As String) As GridItem
        For Each item As GridItem In parent.GridItems
            If item.PropertyDescriptor IsNot Nothing AndAlso item.PropertyDescriptor.Name = name Then Return item
            Dim found = FindRow(item, name)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ' Sets a row's value as the grid does when the user edits it.
    Private Shared Sub SetRow(grid As PropertyGrid, name As String, value As Object)
        Dim item = Row(grid, name)
        item.PropertyDescriptor.SetValue(item.Parent.Value, value)
        ' Refresh makes the grid read its rows again, so Locked sees read-only states that the new
        ' value changed.
        grid.Refresh()
    End Sub

    Private Shared Function Locked(grid As PropertyGrid, name As String) As Boolean
        Return Row(grid, name).PropertyDescriptor.IsReadOnly
    End Function

    ''' <summary>
    ''' Matches the short type name at any depth, so the grid's inner controls can be found by name,
    ''' such as PGTextBox or PropertyGridView.
    ''' </summary>
    Private Shared Function Child(parent As Control, typeName As String) As Control
        For Each c As Control In parent.Controls
            If c.GetType().Name = typeName Then Return c
            Dim found = Child(c, typeName)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ' A right-click as the window system hands it to the control: button down, then up.
    Private Shared Sub RightClick(target As Control, x As Integer, y As Integer)
        ' 0x204 is WM_RBUTTONDOWN and 0x205 is WM_RBUTTONUP. wParam 2 is MK_RBUTTON. lParam packs
        ' y into the high word and x into the low word, so (5, 5) gives 0x00050005.
        For Each msg In {&H204, &H205}
            Invoke(target, "WndProc", Message.Create(target.Handle, msg, New IntPtr(2), New IntPtr(y << 16 Or x)))
        Next
    End Sub

    Private Function SettingsDialog(settings As TelriVex.Settings) As PropertyGrid
        ' The dialog edits the passed Settings object, so tests can check that object directly. It
        ' is shown modeless and closed in Dispose.
        Dim dialog As New TelriVex.SettingsForm(settings)
        forms.Add(dialog)
        dialog.Show()
        Return CType(Member(dialog, "SettingsPropertyGrid"), PropertyGrid)
    End Function

    <Fact>
    Public Sub EnablingLoggingUnlocksTheLoggingRows()
        Dim grid = SettingsDialog(New TelriVex.Settings())
        SetRow(grid, "EnableLogging", False)
        ' With logging off, the log path cannot be edited.
        Assert.True(Locked(grid, "OutputLogFilePath"))
        SetRow(grid, "EnableLogging", True)
        Assert.False(Locked(grid, "OutputLogFilePath"))
        Assert.False(Locked(grid, "LogLevel"))
    End Sub

    <Fact>
    Public Sub EnablingLoggingKeepsTheRowsTheCustomPropertiesFileGoverns()
        Dim grid = SettingsDialog(New TelriVex.Settings())
        SetRow(grid, "UseCustomPropertiesFile", True)
        SetRow(grid, "EnableLogging", True)
        ' With a custom properties file in use, enabling logging still leaves path and level
        ' locked, while the file path becomes editable.
        Assert.True(Locked(grid, "OutputLogFilePath"))
        Assert.True(Locked(grid, "LogLevel"))
        Assert.False(Locked(grid, "CustomPropertiesFilePath"))
    End Sub

    <Fact>
    Public Sub LoggingEnabledWithTheDefaultPathWritesElvimexLogIntoTheDataFolder()
        Dim form = StartMainWindow()
        Dim log = dataPath & "\Elvimex.log"
        ' The old log is deleted, so its content must come from this run.
        File.Delete(log)
        Dim asked = SaveFromSettingsDialog(form, Sub(grid) SetRow(grid, "EnableLogging", True))
        Assert.Contains(asked, Function(a) a.Contains("The logging settings have been changed!"))
        Assert.Contains("Logging enabled", File.ReadAllText(log))
    End Sub

    <Fact>
    Public Sub ARestartKeepsTheSavedSettingsAndClosingUnchangedAsksNothing()
        Dim saved As New TelriVex.Settings()
        saved.LoggingProperties.EnableLogging = True
        saved.ShowToolTips = False
        saved.LoggingProperties.FormatString = "=>LOG %d %x: %c : %m%n"
        ' Settings saved before start are loaded by the window at startup.
        TelriVex.Settings.SaveSettings(saved, dataPath & "\Settings.xml")
        Dim form = StartMainWindow()
        Assert.True(form.mySettings.LoggingProperties.EnableLogging)
        Assert.False(form.mySettings.ShowToolTips)
        Assert.Equal("=>LOG %d %x: %c : %m%n", form.mySettings.LoggingProperties.FormatString)
        ' Closing without changes shows no dialog at all.
        Assert.Empty(AnswerDialogs(Sub() form.Close(), "No"))
    End Sub

    <Fact>
    Public Sub SaveAndCloseRewritesTheTransportListAndAsksOnlyWhenItChanged()
        Dim file = dataPath & "\Registry_32.xml"
        Dim registry As New TelriVex.TransportRegistry()
        registry.TransportLayerList.Add(New TelriVex.TransportLayer() With {.name = "GigE", .TLPath = "GigE.cti"})
        TelriVex.TransportRegistry.SaveSettings(registry, file)
        Dim written = New DateTime(2020, 1, 1, 0, 0, 0, DateTimeKind.Utc)
        ' A fixed past write time shows whether a save rewrites the file.
        IO.File.SetLastWriteTimeUtc(file, written)
        Try
            Dim form = StartMainWindow()
            ' A save without changes neither asks about the transport list nor touches the file.
            Assert.DoesNotContain(SaveFromSettingsDialog(form, Sub(grid) grid.Refresh()), Function(a) a.Contains("Transport layer list"))
            Assert.Equal(written, IO.File.GetLastWriteTimeUtc(file))
            ' Disabling the entry changes the list, so the save asks about it and rewrites the
            ' file.
            Dim asked = SaveFromSettingsDialog(form, Sub(grid) SetRow(grid, "Enabled", False))
            Assert.Contains(asked, Function(a) a.Contains("The Transport layer list has been changed!"))
            Assert.NotEqual(written, IO.File.GetLastWriteTimeUtc(file))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub ATransportListAssignedBackKeepsItsEntriesAndAnAddIsAChange()
        Dim layers As New TelriVex.TransportLayerCollection()
        layers.Add(New TelriVex.TransportLayer())
        ' Adding an entry marks the collection as changed.
        Assert.True(layers.Changes)
        Dim settings As New TelriVex.Settings() With {.TransportLayerList32 = layers, .TransportLayerList64 = layers}
        For Each name In {"TransportLayerList32", "TransportLayerList64"}
            Dim row = TypeDescriptor.GetProperties(settings)(name)
            ' The collection is assigned back to itself through its property descriptor, as the
            ' grid does. Its single entry must survive for both property names, which share one
            ' collection.
            row.SetValue(settings, row.GetValue(settings))
            Assert.Equal(1, CType(row.GetValue(settings), TelriVex.TransportLayerCollection).Count)
        Next
    End Sub

    <Fact>
    Public Sub CameraLinkDevicesKeepTheirEntriesAndCopiedBaudRate()
        Dim rates As New TelriVex.CameraLinkBaudRates(New List(Of String) From {"9600", "115200"})
        Dim settings As New TelriVex.CameraLinkSettings()
        settings.CamerLinkDevicePropertiesList.Add(New TelriVex.CamerLinkDeviceProperties("COM1", "", False, "9600", "", rates))
        Assert.True(settings.CamerLinkDevicePropertiesList.Changes)
        ' The device list is assigned back to itself through its descriptor, after which the
        ' device at index 0 is used.
        TypeDescriptor.GetProperties(settings)("CamerLinkDevicePropertiesList").SetValue(settings, settings.CamerLinkDevicePropertiesList)
        Dim device = settings.CamerLinkDevicePropertiesList(0)
        ' Copy takes over the other device's baud rate, 115200, in place of 9600.
        device.Copy(New TelriVex.CamerLinkDeviceProperties("COM1", "", False, "115200", "", rates))
        Assert.Equal("115200", device.CurrentBaudRate)
    End Sub

    <Fact>
    Public Sub RightClickOnASettingsRowOpensTheResetMenuAndResetsTheValue()
        Dim settings As New TelriVex.Settings()
        ' A value away from its default, which the reset menu reports as True.
        settings.ShowToolTips = False
        Dim grid = SettingsDialog(settings)
        grid.SelectedGridItem = Row(grid, "ShowToolTips")
        RightClick(Child(grid, "PGTextBox"), 5, 5)
        Dim menu = CType(grid.ContextMenuStrip, ContextMenuStrip)
        Assert.True(menu.Visible)
        Assert.Equal("Reset to default value (True)", menu.Items(0).Text)
        menu.Items(0).PerformClick()
        Assert.True(settings.ShowToolTips)
    End Sub

    <Fact>
    Public Sub RightClickOnAFeatureRowOpensTheResetMenuAndResetsTheFeature()
        Dim form = StartMainWindow()
        Dim tree = CType(Member(form, "CameraTreeView"), TreeView)
        Dim node = tree.Nodes.Cast(Of TreeNode)().First(Function(n) TypeOf n.Tag Is Elvimex_FactoryDotNET.CCamera)
        ' The click lands at the node's vertical middle, 4 pixels in from its left edge.
        Dim click As New MouseEventArgs(MouseButtons.Left, 1, node.Bounds.X + 4, node.Bounds.Y + node.Bounds.Height \ 2, 0)
        Invoke(form, "CameraTreeView_MouseMove", tree, click)
        Invoke(form, "CameraTreeView_MouseClick", tree, click)
        Dim grid = CType(Member(form, "FeaturePropertyGrid"), PropertyGrid)
        Dim exposure = CType(node.Tag, Elvimex_FactoryDotNET.CCamera).GetNode("ExposureTime")
        Dim original = Convert.ToDouble(exposure.Value)
        ' Halving the value makes it differ from the original, so the reset has something to undo.
        SetRow(grid, "ExposureTime", original / 2)
        grid.SelectedGridItem = Row(grid, "ExposureTime")
        ' The right-click lands in the grid view at the height of its edit box, on the selected
        ' ExposureTime row.
        RightClick(Child(grid, "PropertyGridView"), 5, Child(grid, "PropertyGridTextBox").Top + 2)
        Dim menu = CType(grid.ContextMenuStrip, ContextMenuStrip)
        Assert.True(menu.Visible)
        ' The menu shows the original value as Double-to-string concatenation formats it.
        Assert.Equal("Reset -> (" & original & ")", menu.Items(0).Text)
        menu.Items(0).PerformClick()
        Assert.Equal(original, Convert.ToDouble(exposure.Value))
    End Sub

End Class
