''' <summary>The site's frame: signing in, and the master page's site name and alarm button.</summary>
<Collection("Site")>
Public Class FrameTests
    ''' <summary>
    ''' The fixture is shared by every class in the "Site" collection, so rows a test inserts stay
    ''' in the one database for the other tests unless that test deletes them.
    ''' </summary>
    Private ReadOnly Site As SiteFixture

    Public Sub New(ByVal site As SiteFixture)
        Me.Site = site
    End Sub

    <Fact>
    Public Sub SigningInAsAdminReachesTheReturnPageAndAWrongPasswordStaysOnLogin()
        Dim b As New Browser(Site)
        ' A wrong password must leave the browser on the login page. The same Browser, with its
        ' cookies, then signs in with the right one.
        b.SignIn("admin", "wrong", "NodeConfig.aspx")
        Assert.Contains("login.aspx", b.Url)
        b.SignIn("admin", "admin", "NodeConfig.aspx")
        Assert.EndsWith("/NodeConfig.aspx", b.Url)
        Assert.Contains("NodeIDTextBox", b.Html)
    End Sub

    <Fact>
    Public Sub MasterPageShowsTheSiteNameAndTheAlarmColour()
        Site.Sql("DELETE FROM SiteSettings")
        ' The DELETE leaves this as the only SiteSettings row, so the master page shows this
        ' test's site name.
        Site.Sql("INSERT INTO SiteSettings (Sitename, COMPort) VALUES ('Harbour Pen', 'COM3')")
        Site.Sql("INSERT INTO NodeSettings (NodeID, Description, Units, MinValue, MaxValue, LCL, UCL, LCL_Tripped, UCL_Tripped) VALUES (900, 'Alarm node', 'C', 0, 10, 1, 9, 0, 1)")
        Dim b As New Browser(Site)
        b.Open("Diagnostic.aspx")
        Assert.Contains("Harbour Pen Bluefin Monitoring Console", b.Html)
        ' Node 900 is stored with UCL_Tripped = 1, so the alarm button is red. Clearing that flag
        ' turns it lime on the next load.
        Assert.Matches("<input[^>]*Button1[^>]*background-color:Red", b.Html)
        Site.Sql("UPDATE NodeSettings SET UCL_Tripped = 0 WHERE NodeID = 900")
        b.Open("Diagnostic.aspx")
        Assert.Matches("<input[^>]*Button1[^>]*background-color:Lime", b.Html)
        ' Removing node 900 keeps its limit flags out of the other tests' pages.
        Site.Sql("DELETE FROM NodeSettings WHERE NodeID = 900")
    End Sub
End Class
