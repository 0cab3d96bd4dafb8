''' <summary>The history and table pages: chosen nodes and dates in, the right rows out; sort, page and export.</summary>
<Collection("Site")>
Public Class HistoryPageTests
    Private ReadOnly Site As SiteFixture
    ''' <summary>
    ''' The dates are in M/d/yyyy h:mm:ss tt form, as typed into the date boxes. The window runs
    ''' from 22:00 on 2025-12-31 to 02:00 on 2026-01-01.
    ''' </summary>
    Private Const Start As String = "12/31/2025 10:00:00 PM"
    Private Const Finish As String = "1/1/2026 2:00:00 AM"

    Public Sub New(ByVal site As SiteFixture)
        Me.Site = site
        ' xUnit builds a new instance for each test, so this check on node 50 seeds the shared
        ' database only once per fixture.
        If CLng(site.Sql("SELECT COUNT(*) FROM NodeSettings WHERE NodeID = 50")) > 0 Then Return
        For Each id As Integer In {50, 51, 52, 53}
            ' Nodes 50 to 53 all get LCL 10 and UCL 20. A reading of 25 is therefore above the
            ' upper limit and 5 is below the lower one, which the alarm test counts on.
            site.Sql("INSERT INTO NodeSettings (NodeID, Description, SampleRateSec, Units, MinValue, MaxValue, LCL, UCL, SMSAlarm, DeviceID, Precision) VALUES (" & id & ", 'Hist " & id & "', 600, 'C', 0, 100, 10, 20, 0, " & id & ", 1)")
        Next
        ' In the window: 2025-12-31 23:00 and 2026-01-01 01:00; outside it: 2025-12-31 21:00 and 2026-02-01 01:00.
        For Each row As String In {"50, '2025-12-31 23:00:00', 15, 15, 15", "50, '2026-01-01 01:00:00', 25, 15, 5", "51, '2026-01-01 00:30:00', 5, 12, 12",
                                   "52, '2026-01-01 00:30:00', 30, 30, 30", "50, '2025-12-31 21:00:00', 99, 99, 99", "50, '2026-02-01 01:00:00', 1, 1, 1"}
            ' Each row string holds NodeID, timestamp, Reading3, Reading4 and Reading5. The same
            ' values then feed the NodeStatus, Diagnostic and Readings inserts.
            site.Sql("INSERT INTO WTRReadings (NodeID, TimeStamp, Reading3, Reading4, Reading5) VALUES (" & row & ")")
            ' p(0) is the NodeID and p(1) the quoted timestamp. p(2), which is Reading3, also
            ' becomes BatteryStatus, the "diag" message suffix and Readings.Data. p(3) becomes
            ' Health1. Errors is 7, which NodeStatusextended later shows as 0x07.
            Dim p As String() = row.Split(","c)
            site.Sql("INSERT INTO NodeStatus (NodeID, TimeStamp, BatteryStatus, Health1, Errors) VALUES (" & p(0) & "," & p(1) & "," & p(2) & "," & p(3) & ", 0x00000007)")
            site.Sql("INSERT INTO Diagnostic (NodeID, Timestamp, Message) VALUES (" & p(0) & "," & p(1) & ", 'diag" & p(2).Trim() & "')")
            site.Sql("INSERT INTO Readings (NodeID, Timestamp, Data) VALUES (" & p(0) & "," & p(1) & "," & p(2) & ")")
        Next
    End Sub

    ''' <summary>
    ''' Query opens the page fresh and posts the node text with the fixed window, clicking the named
    ''' button. The node text goes in unchanged, so "50-51" is a range, "50,52" a list and ""
    ''' nothing.
    ''' </summary>
    Private Function Query(ByVal page As String, ByVal nodes As String, Optional ByVal button As String = "Update_Button") As Browser
        Dim b As New Browser(Site)
        b.Open(page)
        b.Post(New Dictionary(Of String, String) From {{Browser.Content & "SelectedNodeID_TextBox", nodes}, {Browser.Content & "StartDT_TextBox", Start}, {Browser.Content & "EndDT_TextBox", Finish}}, Browser.Content & button)
        Return b
    End Function

    Private Shared Function Column(ByVal b As Browser, ByVal index As Integer) As String()
        ' Row 0 is the header, so Skip(1) keeps only data rows before taking one cell from each.
        Return b.Rows().Skip(1).Select(Function(r) r.Item2(index)).ToArray()
    End Function

    <Fact>
    Public Sub AlarmHistoryListsLimitCrossingsSortsAndExports()
        Dim b As Browser = Query("AlarmHistory_ST.aspx", "50-51")
        ' Only limit crossings inside the window are listed. Node 50 at 01:00 reads 25, over UCL
        ' 20, and node 51 reads 5, under LCL 10. Node 50's 15 at 23:00 is within its limits, and
        ' its 99 at 21:00 falls before the window.
        Assert.Equal({"50", "51"}, Column(b, 0))
        Assert.Equal({"Upper Ctrl Limit", "Lower Ctrl Limit"}, Column(b, 6))
        ' The first data row is checked from its seventh cell onward, which fixes the number and
        ' order of its last three cells.
        Assert.Equal({"Upper Ctrl Limit", "", "Lower Ctrl Limit"}, b.Rows()(1).Item2.Skip(6).ToArray())
        ' A grid sort is a postback with the grid as __EVENTTARGET and "Sort$" plus the column as
        ' argument. The asserted 51, 50 shows this first sort puts the higher NodeID first.
        b.Post(Nothing, Nothing, Browser.Content & "GridView1", "Sort$NodeID")
        Assert.Equal({"51", "50"}, Column(b, 0))
        b = Query("AlarmHistory_ST.aspx", "50-51", "Export_Button")
        Assert.Contains("attachment", b.Response.Content.Headers.GetValues("content-disposition").First())
        Assert.Contains("Lower Ctrl Limit", b.Html)
        ' With an empty node list no grid is rendered, so Rows() returns no rows at all, not even
        ' a header.
        Assert.Empty(Query("AlarmHistory_ST.aspx", "").Rows())
    End Sub

    <Fact>
    Public Sub DiagnosticHistoryListsRowsOfTheNodesAndDates()
        Dim b As Browser = Query("Diagnostic_History.aspx", "50,52")
        ' The messages are "diag" plus Reading3. Nodes 50 and 52 have three rows inside the
        ' window: 25 and 15 for node 50 and 30 for node 52.
        Assert.Equal({"diag25", "diag30", "diag15"}, Column(b, 2))
        b.Post(Nothing, Nothing, Browser.Content & "GridView1", "Sort$Message")
        Assert.Equal({"diag30", "diag25", "diag15"}, Column(b, 2))
        ' Unlike the alarm page, an empty node list here lists every node. The four seeded
        ' in-window rows plus the header give a count of 5, minus 1 is 4.
        Assert.Equal(4, Query("Diagnostic_History.aspx", "").Rows().Count - 1)
        b = Query("Diagnostic_History.aspx", "51", "Export_Button")
        Assert.Contains("diag5", b.Html)
        Assert.DoesNotContain("diag25", b.Html)
    End Sub

    <Fact>
    Public Sub NodeStatus2ListsBatteryAndTemperatureHistory()
        Dim b As Browser = Query("NodeStatus2.aspx", "50,51")
        Assert.Equal({"50", "50", "51"}, Column(b, 0))
        ' The values are sorted as strings before comparing, so "15" < "25" < "5". The grid's own
        ' row order is left unchecked.
        Assert.Equal({"15", "25", "5"}, Column(b, 2).OrderBy(Function(x) x).ToArray())
        Assert.Contains("Hist 51", Query("NodeStatus2.aspx", "51", "Export_Button").Html)
        Dim batch As New Text.StringBuilder
        ' Node 53 gets 25 status rows at minutes 00 to 24, all inside the window.
        For i As Integer = 0 To 24
            batch.AppendLine("INSERT INTO NodeStatus (NodeID, TimeStamp, BatteryStatus, Health1) VALUES (53, '2026-01-01 00:" & i.ToString("00") & ":00', 3.3, 20)")
        Next
        Site.Sql(batch.ToString())
        b = Query("NodeStatus2.aspx", "53")
        ' The first page shows 20 of the 25 rows, so "Page$2" must show the remaining 5.
        Assert.Equal(20, b.Rows().Where(Function(r) r.Item2(0) = "53").Count())
        b.Post(Nothing, Nothing, Browser.Content & "GridView1", "Page$2")
        Assert.Equal(5, b.Rows().Where(Function(r) r.Item2(0) = "53").Count())
        ' A trailing comma in the node list gives no grid at all.
        Assert.Empty(Query("NodeStatus2.aspx", "50,").Rows())
    End Sub

    <Fact>
    Public Sub NodeStatusExtendedShowsTheErrorByteInHex()
        Dim b As Browser = Query("NodeStatusextended.aspx", "52")
        Assert.Single(b.Rows().Skip(1))
        ' Errors is stored as 0x00000007, and the last cell shows it as the two-digit "0x07".
        Assert.Equal("0x07", b.Rows()(1).Item2.Last())
        Assert.Contains("0x07", Query("NodeStatusextended.aspx", "52", "Export_Button").Html)
    End Sub

    <Fact>
    Public Sub TableListsDeviceReadingsSortsPagesAndExports()
        Dim b As Browser = Query("Table.aspx", "50-52")
        ' Rows come grouped by node. Within node 50 the 01:00 reading (25) comes before the 23:00
        ' one (15), as column 2 shows.
        Assert.Equal({"50", "50", "51", "52"}, Column(b, 0))
        Assert.Equal({"25", "15", "5", "30"}, Column(b, 2))
        b.Post(Nothing, Nothing, Browser.Content & "GridView1", "Sort$Reading3")
        ' Sorting on Reading3 puts the largest value first: 30, 25, 15, 5.
        Assert.Equal({"30", "25", "15", "5"}, Column(b, 2))
        Assert.Contains("Hist 52", Query("Table.aspx", "52", "Export_Button").Html)
    End Sub

    <Fact>
    Public Sub ASortedGridStaysSortedOnItsNextPageAndInItsExport()
        Dim batch As New Text.StringBuilder
        For i As Integer = 0 To 24
            Dim stamp As String = "'2026-01-01 00:" & i.ToString("00") & ":00'"
            ' Node 53's readings and messages run from 200 down to 176. Every reading is above its
            ' UCL of 20, so all 25 also appear on the alarm page.
            batch.AppendLine("INSERT INTO WTRReadings (NodeID, TimeStamp, Reading3, Reading4, Reading5) VALUES (53, " & stamp & ", " & (200 - i) & ", 15, 15)")
            batch.AppendLine("INSERT INTO Diagnostic (NodeID, Timestamp, Message) VALUES (53, " & stamp & ", 'm" & (200 - i) & "')")
        Next
        Site.Sql(batch.ToString())
        ' Each entry gives the page, the sort expression, and the prefix that page puts before the
        ' value in column 2.
        For Each page As String() In {New String() {"Table.aspx", "Reading3", ""}, New String() {"AlarmHistory_ST.aspx", "Reading3", ""}, New String() {"Diagnostic_History.aspx", "Message", "m"}}
            Dim b As Browser = Query(page(0), "53")
            b.Post(Nothing, Nothing, Browser.Content & "GridView1", "Sort$" & page(1))
            b.Post(Nothing, Nothing, Browser.Content & "GridView1", "Page$2")
            ' Sorted largest first with 20 rows a page, page 2 starts at the 21st value, 180. This
            ' proves the sort survives paging.
            Assert.Equal({"180", "179", "178", "177", "176"}.Select(Function(v) page(2) & v).ToArray(), b.Rows().Skip(1).Take(5).Select(Function(r) r.Item2(2)).ToArray())
            b.Post(Nothing, Browser.Content & "Export_Button")
            ' The export starts at 200, not 180. So it holds every row in the sorted order, not
            ' just the current page.
            Assert.Equal(page(2) & "200", Column(b, 2).First())
        Next
        ' Deleting node 53's readings and messages keeps them out of other tests' windows and
        ' counts.
        Site.Sql("DELETE FROM WTRReadings WHERE NodeID = 53")
        Site.Sql("DELETE FROM Diagnostic WHERE NodeID = 53")
    End Sub

    <Fact>
    Public Sub NodeDataListsReadingsBetweenTwoNodeIDs()
        Dim b As New Browser(Site)
        b.Open("NodeData.aspx")
        ' NodeData takes a first and last NodeID in place of the node-list text box, and its
        ' search button is Button1.
        b.Post(New Dictionary(Of String, String) From {{Browser.Content & "StartNodeID_TextBox", "50"}, {Browser.Content & "EndNodeID_TextBox", "51"},
            {Browser.Content & "StartDT_TextBox", Start}, {Browser.Content & "EndDT_TextBox", Finish}}, Browser.Content & "Button1")
        ' Nodes 50 and 51 in the window: node 50's 25 at 01:00 and 15 at 23:00, then node 51's 5.
        Assert.Equal({"50", "50", "51"}, Column(b, 0))
        Assert.Equal({"25", "15", "5"}, Column(b, 2))
        b.Post(Nothing, Browser.Content & "Export_Button")
        Assert.Contains("attachment", b.Response.Content.Headers.GetValues("content-disposition").First())
    End Sub
End Class
