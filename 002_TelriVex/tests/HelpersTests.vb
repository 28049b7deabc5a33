' Tests of TelriVex's own helper classes: the transport registry file, window placement, the
' subnet check and the error window.

Public Class HelpersTests

    Private Shared Function TempFile(ext As String) As String
        ' A fresh random name in the temp folder; the file itself is not created here.
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ext)
    End Function

    <Fact>
    Public Sub FormPersistenceRestoresBoundsOnNextLoad()
        ' A unique subkey under HKEY_CURRENT_USER\Software, so test runs and leftovers never share
        ' stored placement.
        Dim key = "TelriVexTests\" & Guid.NewGuid().ToString("N")
        Dim saved As New Drawing.Rectangle(40, 50, 320, 240)
        Using first As New Form()
            Dim keep As New UIPersistLib.FormPersistence(first, key, 0)
            first.Show()
            ' Set after Show, so the bounds stored on close are these, whatever placement the
            ' first show chose.
            first.Bounds = saved
            first.Close()
        End Using
        ' A form closed minimized keeps its bounds but writes no window state.
        Using stored = Registry.CurrentUser.OpenSubKey("Software\" & key, True)
            stored.DeleteValue("WindowState")
        End Using
        Dim failures As New List(Of Exception)
        ' Exceptions routed to Application.ThreadException while the second form shows are
        ' collected and asserted empty at the end, so a failing restore is not lost.
        Dim failed As Threading.ThreadExceptionEventHandler = Sub(s, e) failures.Add(e.Exception)
        Using second As New Form()
            Dim keep As New UIPersistLib.FormPersistence(second, key, UIPersistLib.FormPersistence.RestoreFlags.ClientSizeAndLocation)
            AddHandler Application.ThreadException, failed
            second.Show()
            RemoveHandler Application.ThreadException, failed
            ' Read before Close, since closing stores the placement again.
            Dim restored = second.Bounds
            second.Close()
            ' The key is deleted before the asserts, so a failure leaves nothing behind in the
            ' registry.
            Registry.CurrentUser.DeleteSubKeyTree("Software\" & key)
            Assert.Equal(saved, restored)
            Assert.Empty(failures)
        End Using
    End Sub

    <Fact>
    Public Sub SubnetConflictOnlyForTwoInterfacesInOneSubnet()
        Dim mask = IPAddress.Parse("255.255.255.0")
        Dim eth0 As New CheckSubnets.NICInfoClass("eth0", IPAddress.Parse("192.168.1.10"), mask)
        Dim eth1 As New CheckSubnets.NICInfoClass("eth1", IPAddress.Parse("192.168.1.20"), mask)
        Dim eth2 As New CheckSubnets.NICInfoClass("eth2", IPAddress.Parse("192.168.2.20"), mask)
        Assert.True(MiscFuncs.CheckForSubnetConflict(New List(Of CheckSubnets.NICInfoClass) From {eth0, eth1}))
        Assert.False(MiscFuncs.CheckForSubnetConflict(New List(Of CheckSubnets.NICInfoClass) From {eth0, eth2}))
    End Sub

    <Fact>
    Public Sub TransportRegistryRoundTrip()
        Dim file = TempFile(".xml")
        Dim reg As New TransportRegistry()
        reg.TransportLayerList.Add(New TransportLayer With {.name = "GigE", .TLPath = "/opt/tl/gige.cti"})
        TransportRegistry.SaveSettings(reg, file)
        Dim loaded As New TransportRegistry()
        TransportRegistry.LoadSettings(loaded, file)
        ' The file is deleted before the asserts, so a failure leaves no temp file behind.
        IO.File.Delete(file)
        Assert.Equal(1, loaded.TransportLayerList.Count)
        Assert.Equal("GigE", loaded.TransportLayerList(0).name)
        Assert.Equal("/opt/tl/gige.cti", loaded.TransportLayerList(0).TLPath)
    End Sub

    Private Shared Sub WithSdkData(action As Action(Of String))
        Dim dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        ' The old value, even Nothing, is put back in Finally; setting Nothing removes the
        ' variable.
        Dim old = Environment.GetEnvironmentVariable("ELVIMEX_SDK_DATA")
        Environment.SetEnvironmentVariable("ELVIMEX_SDK_DATA", dir)
        Try
            ' The form's log files land in this folder, where the rotation test looks for them.
            action(dir)
        Finally
            Environment.SetEnvironmentVariable("ELVIMEX_SDK_DATA", old)
        End Try
    End Sub

    <Fact>
    Public Sub ErrorStatusFormKeepsHighestUnacknowledgedLevel()
        WithSdkData(
            Sub(dir)
                Using f As New ErrorStatusForm(Nothing)
                    f.Show()
                    Dim list = DirectCast(f.Controls(0), ListView)
                    Dim menu = list.ContextMenuStrip.Items
                    ' A new form starts at ElvimexDebug, the same level that acknowledge-all
                    ' returns it to.
                    Assert.Equal(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.ElvimexDebug, f.m_HighestLogType)
                    f.AddItem(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Warning, 0, "cam1", Date.Now, "warning")
                    ' A lower level after a higher one does not lower the highest level.
                    f.AddItem(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Info, 0, "cam1", Date.Now, "info")
                    Assert.Equal(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Warning, f.m_HighestLogType)
                    f.AddItem(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Error, 0, "cam1", Date.Now, "error")
                    Assert.Equal(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Error, f.m_HighestLogType)
                    ' Item 0 is the Error entry, as the drop to Warning after acknowledging it
                    ' shows; the highest level then comes from the entries left.
                    list.Items(0).Selected = True
                    menu("acknowledgeToolStripMenuItem").PerformClick()
                    Assert.Equal(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Warning, f.m_HighestLogType)
                    menu("acknowledgeAllToolStripMenuItem").PerformClick()
                    Assert.Equal(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.ElvimexDebug, f.m_HighestLogType)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub ErrorStatusFormRotatesLogFilePastOneMiB()
        WithSdkData(
            Sub(dir)
                Using f As New ErrorStatusForm(Nothing)
                    ' 600000 characters: one message stays under 1 MiB (1048576 bytes), while two
                    ' together pass it.
                    Dim big As New String("x"c, 600000)
                    f.AddItem(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Info, 0, "", Date.Now, big)
                    Assert.False(IO.File.Exists(Path.Combine(dir, "LogFile02.log")))
                    f.AddItem(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Info, 0, "", Date.Now, big)
                    ' The second message passes the limit, and the full LogFile01.log has become
                    ' LogFile02.log.
                    Assert.True(IO.File.Exists(Path.Combine(dir, "LogFile02.log")))
                    Assert.False(IO.File.Exists(Path.Combine(dir, "LogFile01.log")))
                    f.AddItem(Elvimex_FactoryDotNET.ElvimexLog4netAppender.LogType.Info, 0, "", Date.Now, "after rotation")
                    ' The next message starts a new LogFile01.log.
                    Assert.True(IO.File.Exists(Path.Combine(dir, "LogFile01.log")))
                End Using
            End Sub)
    End Sub

End Class
