Imports System.Text.RegularExpressions

''' <summary>The chart pages: the chosen nodes' points are drawn, clicked, removed and saved as PNG.</summary>
<Collection("Site")>
Public Class ChartTests
    Private ReadOnly Site As SiteFixture
    Private Const Start As String = "11/30/2026 11:00:00 PM"
    Private Const Finish As String = "12/1/2026 6:00:00 AM"
    Private Const ChartName As String = Browser.Content & "Chart1"

    ''' <summary>
    ''' xUnit builds this class once per test, so the NodeID 80 check seeds the shared database only
    ''' once; nodes 83 and 84 get DeviceID 82, so they chart node 82's WTRReadings.
    ''' </summary>
    Public Sub New(ByVal site As SiteFixture)
        Me.Site = site
        If CLng(site.Sql("SELECT COUNT(*) FROM NodeSettings WHERE NodeID = 80")) > 0 Then Return
        For Each id As Integer In {80, 81, 82, 83, 84}
            site.Sql("INSERT INTO NodeSettings (NodeID, Description, SampleRateSec, Units, MinValue, MaxValue, LCL, UCL, SMSAlarm, DeviceID, Precision, DeviceType) VALUES (" &
                     id & ", 'Chart " & id & "', 600, 'C', 0, 40, 0, 40, 0, " & If(id = 83 OrElse id = 84, 82, id) & ", 1, 'WTR_K')")
        Next
        ' Node 81's 09:00 row falls after Finish (6:00 AM), so it is never drawn.
        For Each row As String In {"80, '2026-12-01 01:00:00', 3.4, 10", "80, '2026-12-01 03:00:00', 3.1, 12", "81, '2026-12-01 02:00:00', 3.6, 20", "81, '2026-12-01 09:00:00', 2.0, 30"}
            site.Sql("INSERT INTO NodeStatus (NodeID, TimeStamp, BatteryStatus, Health1) VALUES (" & row & ")")
        Next
        site.Sql("INSERT INTO WTRReadings (NodeID, TimeStamp, Reading3, Reading4, Reading5) VALUES (82, '2026-12-01 01:00:00', 11, 21, 31)")
        site.Sql("INSERT INTO WTRReadings (NodeID, TimeStamp, Reading3, Reading4, Reading5) VALUES (82, '2026-12-01 02:00:00', 12, 22, 32)")
    End Sub

    ''' <summary>
    ''' When nodes is Nothing the SelectedNodeID field is not posted at all, so the page falls back
    ''' to its own node choice.
    ''' </summary>
    Private Function Draw(ByVal page As String, ByVal nodes As String) As Browser
        Dim b As New Browser(Site)
        b.Open(page)
        Dim fields As New Dictionary(Of String, String) From {{Browser.Content & "StartDT_TextBox", Start}, {Browser.Content & "EndDT_TextBox", Finish}, {Browser.Content & "Tooltip_CheckBox", "on"}}
        If nodes IsNot Nothing Then fields(Browser.Content & "SelectedNodeID_TextBox") = nodes
        b.Post(fields, Browser.Content & "Add_Button")
        Return b
    End Function

    ''' <summary>Each drawn point's tool tip and its x,y on the image.</summary>
    Private Shared Function Points(ByVal b As Browser) As List(Of Tuple(Of String, String))
        ' Each area of the chart's image map is one point: its title is the tool tip, and the
        ' first two coords give a pixel inside it that a click can post.
        Return Regex.Matches(b.Html, "<area[^>]*>").Cast(Of Match)().Select(Function(m) Tuple.Create(Browser.Attr(m.Value, "title"), String.Join(",", Browser.Attr(m.Value, "coords").Split(","c).Take(2)))).ToList()
    End Function

    Private Shared Function Title(ByVal b As Browser) As String
        ' The chart image's alt text carries the "Selected Data Point" caption that a click
        ' updates.
        Return Browser.Attr(Regex.Match(b.Html, "<img[^>]*id=""ctl00_ContentPlaceHolder1_Chart1""[^>]*>").Value, "alt")
    End Function

    Private Sub SavesImage(ByVal page As String, ByVal file As String, ByVal nodes As String)
        Dim folder As String = IO.Path.Combine(Site.Folder, "site", "images")
        IO.Directory.CreateDirectory(folder)
        Dim b As New Browser(Site)
        ' CR=1 with FP, SID, NID, SD and ED renders the chart to a file in site/images; the file
        ' name checked combines SID 7 with the node.
        b.Open(page & "?CR=1&FP=images&SID=7&NID=" & nodes & "&SD=" & Uri.EscapeDataString(Start) & "&ED=" & Uri.EscapeDataString(Finish))
        Dim png As Byte() = IO.File.ReadAllBytes(IO.Path.Combine(folder, file))
        ' 0x89 is the first byte of the PNG signature.
        Assert.Equal(&H89, CInt(png(0)))
    End Sub

    <Fact>
    Public Sub BatteryChartOrdersByLatestVoltageClicksRemovesAndSaves()
        Dim b As Browser = Draw("Graph_Bat.aspx", "80,81")
        Dim drawn As List(Of Tuple(Of String, String)) = Points(b)
        ' Node 81 (latest voltage in range 3.6) is listed before node 80 (latest 3.1), and node
        ' 80's points stay in time order.
        Assert.Equal({"NodeID 81;" & vbLf & "12/1/2026 2:00 AM," & vbLf & "3.6", "NodeID 80;" & vbLf & "12/1/2026 1:00 AM," & vbLf & "3.4", "NodeID 80;" & vbLf & "12/1/2026 3:00 AM," & vbLf & "3.1"}, drawn.Select(Function(p) p.Item1).ToArray())
        b.Post(Nothing, Nothing, ChartName, drawn(2).Item2)
        Assert.Equal("Selected Data Point=NodeID 80;12/1/2026 3:00:00 AM; 3.1", Title(b))
        ' The pixel 1,1 lies on no point, so the selection is cleared.
        b.Post(Nothing, Nothing, ChartName, "1,1")
        Assert.Equal("Selected Data Point= None", Title(b))
        ' The image is inlined as a data URI; it is kept here to check that removing node 81
        ' redraws it.
        Dim both As String = Regex.Match(b.Html, "data:image/png;base64,[^""]*").Value
        b.Post(New Dictionary(Of String, String) From {{Browser.Content & "SelectedNodeID_TextBox", "81"}}, Browser.Content & "Remove_Button")
        Assert.All(Points(b), Sub(p) Assert.StartsWith("NodeID 80", p.Item1))
        Assert.NotEqual(both, Regex.Match(b.Html, "data:image/png;base64,[^""]*").Value)
        SavesImage("Graph_Bat.aspx", "NodeBatt_7_80.png", "80")
    End Sub

    <Fact>
    Public Sub UncheckingAutoScaleOpensMinAndMaxAndUpdateDrawsBetweenThem()
        For Each page As String In {"AllNodes_Graph.aspx", "Graph_Diagnostic.aspx", "Graph_History_ST.aspx", "Graph_Bat.aspx"}
            Dim b As Browser = Draw(page, "80,81")
            ' A Nothing value unchecks the box, and naming it as the event target fires its
            ' postback; Min must then be enabled, and an empty Min must not break Add.
            b.Post(New Dictionary(Of String, String) From {{Browser.Content & "AutoScale_CheckBox", Nothing}}, Nothing, Browser.Content & "AutoScale_CheckBox")
            Assert.Equal(200, CInt(b.Response.StatusCode))
            Assert.DoesNotMatch("<input[^>]*Min_TextBox[^>]*disabled", b.Html)
            b.Post(New Dictionary(Of String, String) From {{Browser.Content & "Min_TextBox", ""}}, Browser.Content & "Add_Button")
            Assert.Equal(200, CInt(b.Response.StatusCode))
            If page <> "Graph_Bat.aspx" Then Continue For
            ' With Min 3.2 and Max 4, node 80's 3.1 point drops out, leaving 3.6 and 3.4.
            b.Post(New Dictionary(Of String, String) From {{Browser.Content & "Min_TextBox", "3.2"}, {Browser.Content & "Max_TextBox", "4"}}, Browser.Content & "Update_Button")
            Assert.Equal({"3.6", "3.4"}, Points(b).Select(Function(p) p.Item1.Split(ControlChars.Lf).Last()).ToArray())
        Next
    End Sub

    <Fact>
    Public Sub TemperatureChartDrawsEachNodesTemperature()
        Dim b As Browser = Draw("graph_temp.aspx", "81")
        ' Node 81's Health1 of 20 at 02:00 is drawn as 20.0; the 30 at 09:00 falls outside the
        ' window.
        Assert.Equal({"20.0"}, Points(b).Select(Function(p) p.Item1.Split(ControlChars.Lf).Last().Trim()).ToArray())
        b.Post(Nothing, Nothing, ChartName, Points(b)(0).Item2)
        Assert.Equal("Selected Data Point=NodeID 81;12/1/2026 2:00:00 AM; 20", Title(b))
        SavesImage("graph_temp.aspx", "NodeTemp_7_81.png", "81")
    End Sub

    <Fact>
    Public Sub HistoryChartDrawsTheChannelOfTheChosenNode()
        Dim b As Browser = Draw("Graph_History_ST.aspx", "83")
        ' Node 83 draws device 82's Reading4 values 21 and 22; they are sorted first because their
        ' order is not asserted.
        Assert.Equal({"21.00", "22.00"}, Points(b).Select(Function(p) p.Item1.Split(ControlChars.Lf).Last().Trim()).OrderBy(Function(x) x).ToArray())
        SavesImage("Graph_History_ST.aspx", "NodeReading_7_84.png", "84")
    End Sub

    <Fact>
    Public Sub AllNodesAndArrivalChartsShowWhenEachNodeReported()
        Dim b As Browser = Draw("AllNodes_Graph.aspx", Nothing)
        Assert.Equal(2, Points(b).Count)
        b.Post(Nothing, Nothing, ChartName, Points(b)(0).Item2)
        Assert.StartsWith("Selected Data Point=All Nodes;12/1/2026", Title(b))
        ' The clicked point's caption ends with node 82.
        Assert.EndsWith("; 82", Title(b))
        Site.Sql("INSERT INTO NodeSettings (NodeID, Description, Units, MinValue, MaxValue, LCL, UCL) VALUES (79, NULL, 'C', 0, 40, 0, 40)")
        Site.Sql("INSERT INTO WTRReadings (NodeID, TimeStamp, Reading3, Reading4, Reading5) VALUES (79, '2026-12-01 03:00:00', 1, 1, 1)")
        b = Draw("Graph_Diagnostic.aspx", Nothing)
        ' Node 79 is deleted before the asserts so a failing assert cannot leave it behind; it has
        ' a NULL Description and only a WTRReadings row.
        Site.Sql("DELETE FROM WTRReadings WHERE NodeID = 79")
        Site.Sql("DELETE FROM NodeSettings WHERE NodeID = 79")
        Assert.Equal({"NodeID 79", "NodeID 82", "NodeID 82"}, Points(b).Select(Function(p) p.Item1.Split(ControlChars.Lf)(0).TrimEnd(";"c)).OrderBy(Function(x) x).ToArray())
        b = New Browser(Site)
        b.Open("Graph_Diagnostic.aspx")
        ' Remove on a page with nothing drawn must still return 200.
        b.Post(Nothing, Browser.Content & "Remove_Button")
        Assert.Equal(200, CInt(b.Response.StatusCode))
    End Sub

    <Fact>
    Public Sub ManyRowsAreThinnedBeforeTheyAreDrawn()
        Dim batch As New Text.StringBuilder
        For i As Integer = 0 To 1599
            ' The 1600 rows run 10 seconds apart from 00:00 to 04:26:30, inside the window;
            ' voltage steps from 3.5 to 3.0 at row 800.
            batch.AppendLine("INSERT INTO NodeStatus (NodeID, TimeStamp, BatteryStatus, Health1) VALUES (84, '" & New DateTime(2026, 12, 1, 0, 0, 0).AddSeconds(i * 10).ToString("yyyy-MM-dd HH:mm:ss") & "', " & If(i < 800, "3.5", "3.0") & ", 20)")
        Next
        Site.Sql(batch.ToString())
        Dim b As Browser = Draw("Graph_Bat.aspx", "84")
        ' Thinning must leave at least 3 points and at most 1600 \ 3 = 533.
        Assert.InRange(Points(b).Count, 3, 1600 \ 3)
    End Sub

    <Fact>
    Public Sub CompressedDataKeepsStepsAndEndsAndThinsFlatRuns()
        Dim g As New CGlobal
        Dim data As New Dictionary(Of DateTime, Double)
        Dim t As New DateTime(2026, 1, 1)
        For i As Integer = 0 To 99
            ' Values alternate 10.0/10.1 up to minute 49, then 20.0/20.1 from minute 50, so the
            ' only real step is at minute 50.
            data.Add(t.AddMinutes(i), If(i < 50, 10.0, 20.0) + If(i Mod 2 = 0, 0.0, 0.1))
        Next
        ' The result must keep both ends and the step at minute 50 (value 20.0) while dropping
        ' enough of the flat runs to stay under 60 points.
        Dim result As Dictionary(Of DateTime, Double) = g.GetCompressedData(data, 99)
        Assert.True(result.Count < 60)
        Assert.Equal(t, result.Keys.First())
        Assert.Equal(t.AddMinutes(99), result.Keys.Last())
        Assert.Contains(t.AddMinutes(50), result.Keys)
        Assert.Equal(20.0, result(t.AddMinutes(50)))
    End Sub
End Class
