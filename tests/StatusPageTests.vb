Imports System.Text.RegularExpressions

''' <summary>Dashboard, status lists, alarm reset, diagnostics and SMS settings.</summary>
<Collection("Site")>
Public Class StatusPageTests
    ''' <summary>
    ''' Fixture shared by the "Site" collection. Each test seeds its own rows through it, and most
    ''' use their own NodeID range and delete those rows before returning.
    ''' </summary>
    Private ReadOnly Site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        Me.Site = site
    End Sub

    ''' <summary>
    ''' Builds the INSERT by concatenation. lcl, ucl and precision are formatted with the current
    ''' culture, and type is quoted. Description becomes "Status &lt;id&gt;", which later assertions
    ''' and regexes look for. SMSAlarm and both tripped flags start at 0.
    ''' </summary>
    Private Sub Node(ByVal id As Integer, ByVal lcl As Double, ByVal ucl As Double, ByVal precision As Integer, ByVal device As Integer, Optional ByVal type As String = "WTR_10V")
        Site.Sql("INSERT INTO NodeSettings (NodeID, Description, SampleRateSec, Units, MinValue, MaxValue, LCL, UCL, SMSAlarm, LCL_Tripped, UCL_Tripped, DeviceID, Precision, DeviceType) VALUES (" &
                 id & ", 'Status " & id & "', 600, 'C', 0, 100, " & lcl & ", " & ucl & ", 0, 0, 0, " & device & ", " & precision & ", '" & type & "')")
    End Sub

    ''' <summary>
    ''' Returns the first row of the named grid whose first cell equals id. First throws when no row
    ''' matches, so an absent node fails the test. Item1 is searched for colour names and Item2
    ''' holds the cell texts.
    ''' </summary>
    Private Shared Function RowOf(ByVal b As Browser, ByVal id As Integer, Optional ByVal grid As String = "GridView1") As Tuple(Of String, String())
        Return b.Rows(grid).First(Function(r) r.Item2.Length > 0 AndAlso r.Item2(0) = id.ToString())
    End Function

    <Fact>
    Public Sub DashboardFormatsEachChannelWithItsPrecisionAndStatus()
        ' Nodes 60–62 share device 60, 64–66 share device 64, and 67 is alone. Each device row
        ' shows its channels from cell 3 onward. For device 60, 12.345 at precision 2 gives
        ' "12.35", 25 at precision 1 gives "25.0" (above UCL 20), and 7.6 at precision 0 gives
        ' "8".
        Node(60, 10, 20, 2, 60) : Node(61, 10, 20, 1, 60) : Node(62, 0, 100, 0, 60)
        Node(64, 10, 20, 1, 64) : Node(65, 10, 20, 1, 64) : Node(66, 10, 20, 1, 64)
        Node(67, 10, 20, 1, 67)
        ' Five minutes old, so this row rather than the 2026-01-01 row for node 60 is the one
        ' displayed.
        Dim now As String = DateTime.Now.AddMinutes(-5).ToString("yyyy-MM-dd HH:mm:ss")
        Site.Sql("INSERT INTO WTRReadings (NodeID, TimeStamp, Reading3, Reading4, Reading5) VALUES (60, '2026-01-01 00:00:00', 1, 1, 1)")
        Site.Sql("INSERT INTO WTRReadings (NodeID, TimeStamp, Reading3, Reading4, Reading5) VALUES (60, '" & now & "', 12.345, 25, 7.6)")
        Site.Sql("INSERT INTO WTRReadings (NodeID, TimeStamp, Reading3, Reading4, Reading5) VALUES (64, '" & now & "', 5, 15, 15)")
        Dim b As New Browser(Site)
        b.Open("Default_ST.aspx")
        Dim device As Tuple(Of String, String()) = RowOf(b, 60)
        Assert.Equal({"12.35    -OK", "25.0    -Upper Ctl Limit", "8    -OK"}, device.Item2.Skip(3).ToArray())
        Assert.Contains("PeachPuff", device.Item1)
        ' Device 64's first channel reads 5 against an LCL of 10 at precision 1, giving "5.0" with
        ' the lower-limit label.
        Assert.Equal("5.0    -Lower Ctl Limit", RowOf(b, 64).Item2(3))
        ' Node 67 has no readings, so its row is expected in a LightGr colour with an empty cell
        ' 2.
        Assert.Contains("LightGr", RowOf(b, 67).Item1)
        Assert.Equal("", RowOf(b, 67).Item2(2))
        Site.Sql("DELETE FROM NodeSettings WHERE NodeID BETWEEN 60 AND 67")
    End Sub

    <Fact>
    Public Sub DashboardListsTwentyOneDevicesAndFlagsARepeatedReadingForVerify()
        ' 21 devices make Default_ST's duplicate check longer than 4,000 characters (sent as NTEXT).
        For id As Integer = 300 To 360 Step 3
            Node(id, 0, 100, 1, id)
        Next
        ' Node 302 is added as a second channel of device 300 and gets EnableVerify=True on the
        ' next line.
        Node(302, 0, 100, 1, 300)
        Site.Sql("UPDATE NodeSettings SET NodeConfigDetail = 'EnableVerify=True' WHERE NodeID = 302")
        ' Two identical readings an hour apart form the repeated reading that must show "-Verify"
        ' on a LightYellow row.
        For Each minutes As Integer In {-5, -65}
            Site.Sql("INSERT INTO WTRReadings (NodeID, TimeStamp, Reading3, Reading4, Reading5) VALUES (300, '" & DateTime.Now.AddMinutes(minutes).ToString("yyyy-MM-dd HH:mm:ss") & "', 50, 50, 7.5)")
        Next
        Dim b As New Browser(Site)
        b.Open("Default_ST.aspx")
        For id As Integer = 300 To 360 Step 3
            Assert.Equal("Status " & id, RowOf(b, id).Item2(1))
        Next
        Assert.Equal("50.0    -Verify", RowOf(b, 300).Item2(3))
        Assert.Contains("LightYellow", RowOf(b, 300).Item1)
        Site.Sql("DELETE FROM WTRReadings WHERE NodeID = 300")
        Site.Sql("DELETE FROM NodeSettings WHERE NodeID BETWEEN 300 AND 360")
    End Sub

    <Fact>
    Public Sub StatusListsColourErrorAndSilentNodes()
        Node(70, 0, 1, 0, 70, "WGR") : Node(71, 0, 1, 0, 71, "WGR") : Node(72, 0, 1, 0, 72, "WGR")
        ' Node 71 has two status rows. Its 10:00 row, with battery 3.2 and a nonzero Errors value,
        ' is the one both status pages are expected to show. Node 72 has no status row and must
        ' render LightGr.
        Site.Sql("INSERT INTO NodeStatus (NodeID, TimeStamp, BatteryStatus, Health1, Errors) VALUES (70, '2026-12-01 10:00', 3.6, 20, 0x0000000000)")
        Site.Sql("INSERT INTO NodeStatus (NodeID, TimeStamp, BatteryStatus, Health1, Errors) VALUES (71, '2026-12-01 09:00', 3.6, 20, 0x0000000000)")
        Site.Sql("INSERT INTO NodeStatus (NodeID, TimeStamp, BatteryStatus, Health1, Errors) VALUES (71, '2026-12-01 10:00', 3.2, 21, 0x0000000800)")
        Dim b As New Browser(Site)
        b.Open("NodeStatus3.aspx")
        Assert.Equal("0x00", RowOf(b, 70).Item2.Last())
        Assert.DoesNotContain("background-color", RowOf(b, 70).Item1)
        Assert.Equal("0x08", RowOf(b, 71).Item2.Last())
        Assert.Contains("LightPink", RowOf(b, 71).Item1)
        Assert.Contains("LightGr", RowOf(b, 72).Item1)
        ' Posting Button1 must keep node 71's LightPink colour after the postback.
        b.Post(Nothing, Browser.Content & "Button1")
        Assert.Contains("LightPink", RowOf(b, 71).Item1)
        ' On this page cell 2 is the battery value. Node 71 has status rows and must not be
        ' greyed, unlike node 72.
        b.Open("NodeStatus_ST.aspx")
        Assert.Equal("3.2", RowOf(b, 71).Item2(2))
        Assert.DoesNotContain("LightGr", RowOf(b, 71).Item1)
        Assert.Contains("LightGr", RowOf(b, 72).Item1)
        Site.Sql("DELETE FROM NodeStatus WHERE NodeID BETWEEN 70 AND 72")
        Site.Sql("DELETE FROM NodeSettings WHERE NodeID BETWEEN 70 AND 72")
    End Sub

    <Fact>
    Public Sub AlarmResetClearsEveryTrippedFlag()
        Node(75, 0, 1, 0, 75, "WGR")
        Site.Sql("UPDATE NodeSettings SET LCL_Tripped = 1, UCL_Tripped = 1 WHERE NodeID = 75")
        Dim b As New Browser(Site)
        b.Open("AlarmReset.aspx")
        ' With both flags tripped, Button1 is expected to render with a red background.
        Assert.Matches("<input[^>]*Button1[^>]*background-color:Red", b.Html)
        b.Post(Nothing, Browser.Content & "Button1")
        ' The count covers the whole table, so a tripped flag on any node fails this check.
        Assert.Equal(0L, CLng(Site.Sql("SELECT COUNT(*) FROM NodeSettings WHERE LCL_Tripped = 1 OR UCL_Tripped = 1")))
        ' Singleline lets .*? cross line breaks. All table rows mentioning "Status 75" are joined,
        ' and none may contain a checked input.
        Assert.DoesNotMatch("<input[^>]*checked[^>]*>", String.Join("", Regex.Matches(b.Html, "<tr>.*?Status 75.*?</tr>", RegexOptions.Singleline).Cast(Of Match).Select(Function(m) m.Value)))
        Site.Sql("DELETE FROM NodeSettings WHERE NodeID = 75")
    End Sub

    <Fact>
    Public Sub DiagnosticListsTheNewestRowsFirst()
        ' The 2030 timestamp is later than the other seeded rows, so newest-first ordering puts
        ' this row at index 1 of Rows(). The expected date text follows a month/day, 12-hour
        ' format.
        Site.Sql("INSERT INTO Diagnostic (NodeID, Timestamp, Message) VALUES (76, '2030-01-01 10:00', 'newest diag')")
        Dim b As New Browser(Site)
        b.Open("Diagnostic.aspx")
        Assert.Equal({"76", "1/1/2030 10:00:00 AM", "newest diag"}, b.Rows()(1).Item2)
        Site.Sql("DELETE FROM Diagnostic WHERE NodeID = 76")
    End Sub

    <Fact>
    Public Sub SmsRecipientsAreAddedOnceUpdatedAndDeleted()
        Dim b As New Browser(Site)
        b.SignIn("admin", "admin", "SiteSettings.aspx")
        Dim add As New Dictionary(Of String, String) From {{Browser.Content & "AddTextBox", "5550101"}, {Browser.Content & "Name_TextBox", "Night shift"}, {Browser.Content & "Email_TextBox", "night@example.org"}}
        b.Post(add, Browser.Content & "AddButton")
        ' The same number posted twice and then a blank number must leave a single row. The count
        ' of 1 assumes the table was empty beforehand.
        b.Post(add, Browser.Content & "AddButton")
        b.Post(New Dictionary(Of String, String) From {{Browser.Content & "AddTextBox", ""}}, Browser.Content & "AddButton")
        Assert.Equal({"5550101", "Night shift", "night@example.org"}, b.Rows("GridView2")(1).Item2.Skip(1).ToArray())
        Assert.Equal(1L, CLng(Site.Sql("SELECT COUNT(*) FROM SMSRecipients")))
        ' Posts the GridView2 event argument "Edit$0", which opens row 0 for editing.
        b.Post(Nothing, Nothing, Browser.Content & "GridView2", "Edit$0")
        ' Maps a current cell value to the name of the GridView2 input holding it, so new values
        ' post under the right field names.
        Dim box As Func(Of String, String) = Function(v) Browser.Attr(Regex.Match(b.Html, "<input[^>]*value=""" & v & """[^>]*GridView2[^>]*>").Value, "name")
        ' Takes the postback target of the Update link, whose quotes appear HTML-encoded as &#39;.
        Dim update As String = Regex.Match(b.Html, "__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)"">Update<").Groups(1).Value
        b.Post(New Dictionary(Of String, String) From {{box("5550101"), "5550102"}, {box("Night shift"), "Day shift"}, {box("night@example.org"), "day@example.org"}}, Nothing, update)
        Assert.Equal({"5550102", "Day shift", "day@example.org"}, b.Rows("GridView2")(1).Item2.Skip(1).ToArray())
        ' The settings page records an update's before and after values in its trace file.
        Dim trace As String = IO.File.ReadAllText(IO.Path.Combine(Site.LogFolder, "SiteSettings_Trace.txt"))
        Assert.Contains("SMS Phone# before update: 5550101,Night shift", trace)
        Assert.Contains("SMS Phone# after update: 5550102,Day shift", trace)
        ' Captures the Delete link's target and argument so the next post can replay that
        ' postback.
        Dim delete As String = Regex.Match(b.Html, "__doPostBack\(&#39;([^&]*GridView2[^&]*)&#39;,&#39;([^&]*)&#39;\)"">Delete<").Value
        Dim m As Match = Regex.Match(delete, "&#39;([^&]*)&#39;,&#39;([^&]*)&#39;")
        b.Post(Nothing, Nothing, m.Groups(1).Value, m.Groups(2).Value)
        Assert.Equal(0L, CLng(Site.Sql("SELECT COUNT(*) FROM SMSRecipients")))
        Assert.Contains("SMS Phone# deleted: 5550102,Day shift", IO.File.ReadAllText(IO.Path.Combine(Site.LogFolder, "SiteSettings_Trace.txt")))
    End Sub
End Class
