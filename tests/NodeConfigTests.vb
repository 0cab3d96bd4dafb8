Imports System.Text.RegularExpressions

''' <summary>Node configuration: the NodeDetails popup saves nodes, NodeConfig lists, edits and deletes them.</summary>
<Collection("Site")>
Public Class NodeConfigTests
    Private ReadOnly Site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        Me.Site = site
    End Sub

    ''' <summary>
    ''' Signing in as admin first puts the auth cookie in the browser. The query, such as
    ''' "?NodeID=40", makes NodeDetails load an existing node.
    ''' </summary>
    Private Function Details(Optional ByVal query As String = "") As Browser
        Dim b As New Browser(Site)
        b.SignIn("admin", "admin", "NodeConfig.aspx")
        b.Open("NodeDetails.aspx" & query)
        Return b
    End Function

    ''' <summary>
    ''' Row reloads NodeConfig and returns the cells of the first row whose second cell is the node
    ''' ID. It returns Nothing when no row matches, which the delete checks rely on.
    ''' </summary>
    Private Function Row(ByVal b As Browser, ByVal nodeID As Integer) As String()
        b.Open("NodeConfig.aspx")
        Return b.Rows().Select(Function(r) r.Item2).FirstOrDefault(Function(c) c.Length > 1 AndAlso c(1) = nodeID.ToString())
    End Function

    <Fact>
    Public Sub NewNodesAreListedEditedInTheGridAndDeletedWithTheirData()
        Dim b As Browser = Details()
        ' NodeDetails' fields carry bare names with no Content prefix. "20-22" saves nodes 20, 21
        ' and 22 in one post.
        b.Post(New Dictionary(Of String, String) From {{"NodeIDTextBox", "20-22"}, {"Units", "Unit_RadioButton"}, {"NameTextBox", "Tank"}, {"Unit_TextBox", "C"},
            {"Min_TextBox", "0"}, {"Max_TextBox", "50"}, {"LCL_TextBox", "5"}, {"UCL_TextBox", "40"}, {"Precision_TextBox", "1"}}, "Update_Button")
        ' After a save the page answers with script that reloads the NodeConfig window that opened
        ' it.
        Assert.Contains("window.opener.location.reload()", b.Html)
        ' Cells 1 to 8 are ID, name, sample rate, units, min, max, LCL and UCL. The rate of 600
        ' was never typed.
        Assert.Equal({"20", "Tank", "600", "C", "0", "50", "5", "40"}, Row(b, 20).Skip(1).Take(8).ToArray())
        ' Within the range, node 21 is listed as "NodeID 21", while node 20 took the typed name.
        Assert.Equal("NodeID 21", Row(b, 22 - 1)(2))
        Assert.NotNull(Row(b, 22))

        ' FindIndex counts the header as row 0, and a GridView's "Edit$" argument is the
        ' zero-based data row index, hence the minus 1.
        Dim index As Integer = b.Rows().FindIndex(Function(r) r.Item2.Length > 1 AndAlso r.Item2(1) = "20") - 1
        b.Post(Nothing, Nothing, Browser.Content & "GridView1", "Edit$" & index)
        ' The edit row's text boxes have generated names, so the description box is found by its
        ' current value, "Tank".
        Dim descriptionBox As String = Browser.Attr(Regex.Match(b.Html, "<input[^>]*value=""Tank""[^>]*>").Value, "name")
        ' The Update link's target sits inside an HTML-encoded __doPostBack('…','') call. Group 1
        ' captures that target.
        Dim update As String = Regex.Match(b.Html, "__doPostBack\(&#39;([^&]*)&#39;,&#39;&#39;\)"">Update<").Groups(1).Value
        ' This post clicks no button. The Update link's target alone drives the row update, with
        ' the new description in place of "Tank".
        b.Post(New Dictionary(Of String, String) From {{descriptionBox, "Tank east"}}, Nothing, update)
        Assert.Equal(200, CInt(b.Response.StatusCode))
        Assert.Equal("Tank east", Row(b, 20)(2))
        ' NodeConfig writes the row's values before and after an update to NodeConfig_Trace.txt in
        ' the log folder.
        Dim trace As String = IO.File.ReadAllText(IO.Path.Combine(Site.LogFolder, "NodeConfig_Trace.txt"))
        Assert.Matches("NodeID value before update: [^\n]*Tank;", trace)
        Assert.Matches("NodeID value after update: [^\n]*Tank east;", trace)

        ' Rows for nodes 21 and 22 in other tables check that deleting a range also removes those
        ' nodes' data.
        Site.Sql("INSERT INTO Readings (NodeID, Timestamp, Data) VALUES (21, '2026-12-01 10:00', 5)")
        Site.Sql("INSERT INTO NodeStatus (NodeID, TimeStamp, BatteryStatus) VALUES (22, '2026-12-01 10:00', 3.3)")
        b.Open("NodeConfig.aspx")
        ' NodeConfig sits on the master page, so its delete box and button need the Content
        ' prefix.
        b.Post(New Dictionary(Of String, String) From {{Browser.Content & "NodeIDTextBox", "20-22"}}, Browser.Content & "Delete_Button")
        Assert.Null(Row(b, 20))
        Assert.Null(Row(b, 22))
        ' Both COUNT results come back as boxed integers, and their sum must be 0.
        Assert.Equal(0L, CLng(Site.Sql("SELECT COUNT(*) FROM Readings WHERE NodeID = 21") + Site.Sql("SELECT COUNT(*) FROM NodeStatus WHERE NodeID = 22")))
    End Sub

    <Fact>
    Public Sub SavingAListUpdatesEachExistingNodeWithTheTypedNameAndInsertsTheRest()
        ' Nodes 7270 and 7271 already exist and 7272 does not, so one save covers both update and
        ' insert.
        Site.Sql("INSERT INTO NodeSettings (NodeID, Description, Units, MinValue, MaxValue, LCL, UCL) VALUES (7270, 'Old', 'C', 0, 10, 1, 9)")
        Site.Sql("INSERT INTO NodeSettings (NodeID, Description, Units, MinValue, MaxValue, LCL, UCL) VALUES (7271, 'Old', 'C', 0, 10, 1, 9)")
        Dim b As Browser = Details()
        b.Post(New Dictionary(Of String, String) From {{"NodeIDTextBox", "7270-7272"}, {"Units", "Unit_RadioButton"}, {"NameTextBox", "Pen"}, {"Unit_TextBox", "C"},
            {"Min_TextBox", "0"}, {"Max_TextBox", "50"}, {"LCL_TextBox", "5"}, {"UCL_TextBox", "40"}, {"Precision_TextBox", "1"}}, "Update_Button")
        Assert.Equal("Pen", Site.Sql("SELECT Description FROM NodeSettings WHERE NodeID = 7270"))
        Assert.Equal("Pen", Site.Sql("SELECT Description FROM NodeSettings WHERE NodeID = 7271"))
        ' Both an updated node (7271) and an inserted one (7272) must carry the posted MaxValue of
        ' 50.
        Assert.Equal(2L, CLng(Site.Sql("SELECT COUNT(*) FROM NodeSettings WHERE NodeID IN (7271, 7272) AND MaxValue = 50")))
        Site.Sql("DELETE FROM NodeSettings WHERE NodeID BETWEEN 7270 AND 7272")
    End Sub

    <Fact>
    Public Sub WtrType5StoresSlopeAndInterceptAndLoadsThemBack()
        Dim b As Browser = Details()
        ' Selecting the WTR radio button posts back with it as event target, so the WTR fields are
        ' on the page before they are filled.
        b.Post(New Dictionary(Of String, String) From {{"Kind", "WTR_RadioButton"}}, Nothing, "WTR_RadioButton")
        b.Post(New Dictionary(Of String, String) From {{"NodeIDTextBox", "30"}, {"Units", "Unit_RadioButton"}, {"NameTextBox", "Pressure"}, {"Unit_TextBox", "bar"}, {"WTRType_DropDownList", "5"},
            {"P1_TextBox", "0"}, {"P2_TextBox", "100"}, {"V1_TextBox", "0"}, {"V2_TextBox", "5.16"}}, "Update_Button")
        ' The detail is stored as KEY=value pairs, each ending in a comma. PO and VO stay empty
        ' because they were not posted.
        Assert.Equal("GC=1,P1=0,P2=100,V1=0,V2=5.16,PO=,VO=,WTRTYPE=5,", Site.Sql("SELECT NodeConfigDetail FROM NodeSettings WHERE NodeID = 30"))
        ' MinValue and MaxValue are expected as 0 and 100, the P1 and P2 values posted.
        Assert.Equal(100.0, CDbl(Site.Sql("SELECT MaxValue FROM NodeSettings WHERE NodeID = 30")), 3)
        Assert.Equal(0.0, CDbl(Site.Sql("SELECT MinValue FROM NodeSettings WHERE NodeID = 30")), 6)
        Assert.Equal("WTR_5V", Site.Sql("SELECT DeviceType FROM NodeSettings WHERE NodeID = 30"))
        Assert.Equal({"0", "5"}, Row(b, 30).Skip(5).Take(2).ToArray())

        ' Reopening the node must put the stored name, P and V values and the WTR choice back into
        ' the form.
        b.Open("NodeDetails.aspx?NodeID=30")
        Assert.Equal("Pressure", b.Value("NameTextBox"))
        Assert.Equal("100", b.Value("P2_TextBox"))
        Assert.Equal("5.16", b.Value("V2_TextBox"))
        Assert.Matches("<input[^>]*WTR_RadioButton[^>]*checked", b.Html)
        Site.Sql("DELETE FROM NodeSettings WHERE NodeID = 30")
    End Sub

    <Fact>
    Public Sub LogBinaryAndDeltaNodesStoreTheirDetail()
        Dim b As Browser = Details()
        b.Post(New Dictionary(Of String, String) From {{"Kind", "WTR_RadioButton"}}, Nothing, "WTR_RadioButton")
        b.Post(New Dictionary(Of String, String) From {{"NodeIDTextBox", "31"}, {"Units", "Unit_RadioButton"}, {"Unit_TextBox", "ppm"}, {"WTRType_DropDownList", "10"}, {"Log_CheckBox", "on"},
            {"P1_TextBox", "1"}, {"P2_TextBox", "1000"}, {"V1_TextBox", "0"}, {"V2_TextBox", "6"}}, "Update_Button")
        Assert.Equal("WTR-LOG", Site.Sql("SELECT NodeDetail FROM NodeSettings WHERE NodeID = 31"))
        Assert.Equal(0.5 * 10.35, CDbl(Site.Sql("SELECT MaxValue FROM NodeSettings WHERE NodeID = 31")), 3)
        ' Writing NodeConfigDetail directly checks that loading reads WTRTYPE=10 back into the
        ' dropdown's selected option.
        Site.Sql("UPDATE NodeSettings SET NodeConfigDetail = 'GC=1,P1=1,P2=1000,V1=0,V2=6,PO=1,VO=5,WTRTYPE=10,' WHERE NodeID = 31")
        b.Open("NodeDetails.aspx?NodeID=31")
        Assert.Matches("<option selected=""selected"" value=""10"">", b.Html)

        b = Details()
        ' The Unit1 radio button shows the binary-unit fields by postback before the save.
        b.Post(New Dictionary(Of String, String) From {{"Units", "Unit1_RadioButton"}}, Nothing, "Unit1_RadioButton")
        b.Post(New Dictionary(Of String, String) From {{"NodeIDTextBox", "32"}, {"BinaryUnit_DropDownList", "3"}, {"Max_TextBox", "70"}}, "Update_Button")
        Assert.Equal("BINARY-O/C", Site.Sql("SELECT NodeDetail FROM NodeSettings WHERE NodeID = 32"))
        ' A binary node's MaxValue is 1 even though 70 was typed into Max_TextBox.
        Assert.Equal(1.0, CDbl(Site.Sql("SELECT MaxValue FROM NodeSettings WHERE NodeID = 32")))

        ' Node 33 spans 20 to 120 and is used as the first operand of the delta node.
        Site.Sql("INSERT INTO NodeSettings (NodeID, Description, SampleRateSec, Units, MinValue, MaxValue, LCL, UCL, SMSAlarm) VALUES (33, 'In', 600, 'C', 20, 120, 0, 1, 0)")
        b = Details()
        b.Post(New Dictionary(Of String, String) From {{"NodeDelta_CheckBox", "on"}}, Nothing, "NodeDelta_CheckBox")
        ' Node 34 is stored as node 33 minus node 35, and node 35 has no NodeSettings row.
        b.Post(New Dictionary(Of String, String) From {{"NodeIDTextBox", "34"}, {"Units", "Unit_RadioButton"}, {"Unit_TextBox", "C"}, {"Node1_TextBox", "33"}, {"Logical_DropDownList", "-"}, {"Node2_TextBox", "35"}}, "Update_Button")
        Assert.Equal("DELTA=33,-,35", Site.Sql("SELECT NodeDetail FROM NodeSettings WHERE NodeID = 34"))
        ' The expected 100 equals node 33's MaxValue minus its MinValue (120 − 20).
        Assert.Equal(100.0, CDbl(Site.Sql("SELECT MaxValue FROM NodeSettings WHERE NodeID = 34")))
        b.Open("NodeDetails.aspx?NodeID=34")
        Assert.Equal("35", b.Value("Node2_TextBox"))
        Site.Sql("DELETE FROM NodeSettings WHERE NodeID IN (31, 32, 33, 34)")
    End Sub

    <Fact>
    Public Sub KTypeOffsetReadsTheDevicesLatestValuesAndABadNodeListIsRefused()
        Site.Sql("INSERT INTO NodeSettings (NodeID, Description, SampleRateSec, Units, MinValue, MaxValue, LCL, UCL, SMSAlarm, DeviceID, DeviceType) VALUES (40, 'K dev', 600, 'C', 0, 0, 0, 1, 0, 40, 'WTR_K')")
        Site.Sql("INSERT INTO WTRReadings (NodeID, TimeStamp, Reading3, Reading4, Reading5) VALUES (40, '2026-12-01 09:00', 1.5, 0, 0)")
        Site.Sql("INSERT INTO WTRReadings (NodeID, TimeStamp, Reading3, Reading4, Reading5) VALUES (40, '2026-12-01 10:00', 2.25, 0, 0)")
        Site.Sql("INSERT INTO NodeStatus (NodeID, TimeStamp, BatteryStatus, Health1) VALUES (40, '2026-12-01 10:00', 3.3, 18.5)")
        Dim b As Browser = Details("?NodeID=40")
        b.Post(New Dictionary(Of String, String) From {{"Kind", "WTR_RadioButton"}}, Nothing, "WTR_RadioButton")
        ' Each postback follows the page's own steps: WTR kind, then type K, then the offset box.
        b.Post(New Dictionary(Of String, String) From {{"WTRType_DropDownList", "K"}}, Nothing, "WTRType_DropDownList")
        b.Post(New Dictionary(Of String, String) From {{"Offset_CheckBox", "on"}}, Nothing, "Offset_CheckBox")
        ' The offset boxes show the newest values: Reading3 2.25 from 10:00 rather than 1.5 from
        ' 09:00, and Health1 18.5 from NodeStatus.
        Assert.Equal("2.25", b.Value("VOffset_TextBox"))
        Assert.Equal("18.5", b.Value("ColdJunction_TextBox"))
        b.Post(Nothing, "Close_Button")
        Assert.Contains("window.close()", b.Html)

        b = Details()
        ' "4x1" is not a node number or range, so the page shows its input message and saves no
        ' node between 41 and 49.
        b.Post(New Dictionary(Of String, String) From {{"NodeIDTextBox", "4x1"}}, "Update_Button")
        Assert.Contains("Please verify the input and try again.", b.Html)
        Assert.Equal(0L, CLng(Site.Sql("SELECT COUNT(*) FROM NodeSettings WHERE NodeID > 40 AND NodeID < 50")))
        Site.Sql("DELETE FROM NodeSettings WHERE NodeID = 40")
    End Sub
End Class
