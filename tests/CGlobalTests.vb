''' <summary>CGlobal's rules, called directly.</summary>
<Collection("Site")>
Public Class CGlobalTests
    Private ReadOnly Site As SiteFixture
    ''' <summary>
    ''' Each test gets its own CGlobal and calls its methods directly, with no page in between.
    ''' </summary>
    Private ReadOnly G As New CGlobal

    Public Sub New(ByVal site As SiteFixture)
        Me.Site = site
    End Sub

    <Fact>
    Public Sub GetNodeListExpandsRangesAndKeepsFirstSeenOrder()
        ' Ranges are inclusive and expanded in place; in "3,1-3,2" the repeats 3 and 2 are dropped
        ' and first-seen order is kept, giving 3,1,2.
        Assert.Equal({1, 2, 3, 4, 5, 8, 10, 11, 12}, G.GetNodeList("1-5,8,10-12").ToArray())
        Assert.Equal({3, 1, 2}, G.GetNodeList("3,1-3,2").ToArray())
        ' A reversed range, an empty item ("1,,3") and an empty string add nothing, and none of
        ' them is an error.
        Assert.Empty(G.GetNodeList("5-3"))
        Assert.Equal({1, 3}, G.GetNodeList("1,,3").ToArray())
        Assert.Equal({7, 8}, G.GetNodeList("7-8").ToArray())
        Assert.Empty(G.GetNodeList(""))
        ' Any item that is not a number makes the whole result Nothing rather than an empty list.
        Assert.Null(G.GetNodeList("a,b"))
        Assert.Null(G.GetNodeList("x"))
    End Sub

    <Fact>
    Public Sub DatabaseCallsReturnWhatTheRowsSay()
        ' Precision and NodeDetail are NULL here; the asserts below expect them to read back as -1
        ' and a single space.
        Site.Sql("INSERT INTO NodeSettings (NodeID, Description, Units, MinValue, MaxValue, LCL, UCL, Precision, NodeDetail, NodeConfigDetail) VALUES (801, 'No precision', 'bar', 2, 16.5, 3, 12, NULL, NULL, 'EnableVerify=True')")
        Site.Sql("INSERT INTO NodeStatus (NodeID, TimeStamp, BatteryStatus, Health1) VALUES (801, '2026-01-31 23:00:00', 3.5, 10)")
        Site.Sql("INSERT INTO NodeStatus (NodeID, TimeStamp, BatteryStatus, Health1) VALUES (801, '2026-02-01 01:00:00', 3.4, 11)")
        Site.Sql("INSERT INTO NodeStatus (NodeID, TimeStamp, BatteryStatus, Health1) VALUES (801, '2026-03-01 01:00:00', 3.3, 12)")
        Dim info As CGlobal.NodeInfo = G.GetNodeInfoListFromDB().First(Function(n) n.NodeID = 801)
        Assert.Equal(-1, info.Precision)
        Assert.Equal(" ", info.NodeDetail)
        Assert.Equal(16.5D, info.MaxValue)
        Assert.Equal("bar", G.GetNodeIDUnits(801))
        Assert.Equal(14, G.GetNodeIDDelta(801))
        Assert.True(G.IsNodeIDExists(801))
        Assert.False(G.IsNodeIDExists(802))
        ' The window from 1/31 10 PM to 2/1 2 AM holds the 23:00 and 01:00 rows but not the March
        ' row, so the count is 2; an empty node list gives 0.
        Assert.Equal(2, G.GetTotalRowCountForNodeStatus(New List(Of Integer) From {801}, "1/31/2026 10:00:00 PM", "2/1/2026 2:00:00 AM"))
        Assert.Equal(0, G.GetTotalRowCountForNodeStatus(New List(Of Integer), "1/1/2026", "1/1/2027"))
        Site.Sql("DELETE FROM NodeStatus WHERE NodeID = 801")
        Site.Sql("DELETE FROM NodeSettings WHERE NodeID = 801")
    End Sub

    <Fact>
    Public Sub SetCOMPortTakesThePortOfTheATCommandPortDevice()
        Site.Sql("INSERT INTO SiteSettings (Sitename, COMPort) VALUES ('Port test', 'COM1')")
        ' WGR_DEVICES supplies the device names, separated by ";"; with only a Bluetooth serial
        ' port listed, COMPort stays COM1, and once a "Modem AT Command Port (COM5)" entry appears
        ' it becomes COM5.
        Environment.SetEnvironmentVariable("WGR_DEVICES", "Standard Serial over Bluetooth link (COM3)")
        G.SetCOMPort()
        Assert.Equal("COM1", CStr(Site.Sql("SELECT COMPort FROM SiteSettings WHERE Sitename = 'Port test'")))
        Environment.SetEnvironmentVariable("WGR_DEVICES", "Standard Serial over Bluetooth link (COM3);Modem AT Command Port (COM5)")
        G.SetCOMPort()
        ' The variable is cleared before the asserts so a failing assert cannot leave it set for
        ' other tests.
        Environment.SetEnvironmentVariable("WGR_DEVICES", Nothing)
        Assert.Equal("COM5", CStr(Site.Sql("SELECT COMPort FROM SiteSettings WHERE Sitename = 'Port test'")))
        Site.Sql("DELETE FROM SiteSettings WHERE Sitename = 'Port test'")
    End Sub

    <Fact>
    Public Sub LogWritesItsFileOnANewMachineAndRotatesItInTheLogFolderPastFourMillionBytes()
        ' A new machine: no log folder yet, and then a log that cannot be opened (a folder in its place).
        Dim machine As String = IO.Path.Combine(Site.Folder, "newmachine")
        IO.Directory.CreateDirectory(machine)
        ' Log's c:\WGRlog path resolves under the current directory, so this fresh folder has no
        ' log folder yet and the first Log call must create it.
        IO.Directory.SetCurrentDirectory(machine)
        Try
            G.Log("first line", "TestLog", "CGlobalTests")
            ' A folder named TALVITRAWebApp.txt keeps the default log from being opened; the next
            ' Log call must not throw.
            IO.Directory.CreateDirectory(IO.Path.Combine("c:", "WGRlog", "TALVITRAWebApp.txt"))
            G.Log("lost line")
        Finally
            ' The current directory is process-wide, so it is set back even if a Log call throws.
            IO.Directory.SetCurrentDirectory(Site.Folder)
        End Try
        Dim text As String = IO.File.ReadAllText(IO.Path.Combine(machine, "c:", "WGRlog", "TestLog.txt"))
        Assert.Contains("CGlobalTests;first line", text)

        ' The file is one byte past four million; the next Log moves it whole to RotateLog_*.txt
        ' (its length is kept) and starts a new RotateLog.txt holding only the new line.
        IO.File.WriteAllText(IO.Path.Combine(Site.LogFolder, "RotateLog.txt"), New String("x"c, 4000001))
        G.Log("new line", "RotateLog", "CGlobalTests")
        Assert.Equal(4000001L, New IO.FileInfo(IO.Directory.GetFiles(Site.LogFolder, "RotateLog_*.txt").Single()).Length)
        text = IO.File.ReadAllText(IO.Path.Combine(Site.LogFolder, "RotateLog.txt"))
        Assert.Contains("CGlobalTests;new line", text)
        Assert.DoesNotContain("xx", text)
    End Sub
End Class
