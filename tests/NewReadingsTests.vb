''' <summary>New_readings' table adapters and the report page.</summary>
<Collection("Site")>
Public Class NewReadingsTests
    Private ReadOnly Site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        Me.Site = site
    End Sub

    <Fact>
    Public Sub NewReadingsShowsTheNewestReadingsFirstInBothGrids()
        ' Node 90's readings are dated 2031, later than any other test's, so they sit at the top
        ' of both newest-first grids.
        Site.Sql("INSERT INTO NodeSettings (NodeID, Description, Units, MinValue, MaxValue, LCL, UCL) VALUES (90, 'Fresh', 'psi', 0, 250, 0, 1)")
        Site.Sql("INSERT INTO Readings (NodeID, Timestamp, Data) VALUES (90, '2031-01-01 10:00:00', 111)")
        Site.Sql("INSERT INTO Readings (NodeID, Timestamp, Data) VALUES (90, '2031-01-02 10:00:00', 222)")
        Dim b As New Browser(Site)
        b.Open("New_readings.aspx")
        ' Row 1 follows the header and holds the newest reading, 222 from 2 January. Timestamps
        ' are rendered as M/d/yyyy h:mm:ss tt.
        Assert.Equal({"1/2/2031 10:00:00 AM", "90", "222"}, b.Rows("GridView1")(1).Item2)
        Assert.Equal({"1/1/2031 10:00:00 AM", "90", "111"}, b.Rows("GridView1")(2).Item2)
        ' GridView2 extends the same reading with the node's Units, MinValue and MaxValue from
        ' NodeSettings.
        Assert.Equal({"1/2/2031 10:00:00 AM", "90", "222", "psi", "0", "250"}, b.Rows("GridView2")(1).Item2)
        Site.Sql("DELETE FROM Readings WHERE NodeID = 90")
        Site.Sql("DELETE FROM NodeSettings WHERE NodeID = 90")
    End Sub

    <Fact>
    Public Sub BatteryStatusReportOpensWithItsViewer()
        Dim b As New Browser(Site)
        b.Open("BatteryStatusReport.aspx")
        Assert.Equal(200, CInt(b.Response.StatusCode))
        ' The page must answer 200 and contain the report path text its viewer is set to.
        Assert.Contains("Report /WGR/BatteryStatus", b.Html)
    End Sub
End Class
