Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>admin.aspx, signed in as master: services, text logs, web logs and the purge.</summary>
<Collection("Site")>
Public Class AdminTests
    Private ReadOnly Site As SiteFixture

    ''' <summary>
    ''' xUnit gives each test the one SiteFixture shared by the "Site" collection, so these tests
    ''' run against the same site and database as other classes, and rows a test adds must be
    ''' removed by that test.
    ''' </summary>
    Public Sub New(ByVal site As SiteFixture)
        Me.Site = site
    End Sub

    ''' <summary>
    ''' The returned browser carries the master session and has admin.aspx loaded, so its first Post
    ''' acts on that page.
    ''' </summary>
    Private Function SignedIn() As Browser
        Dim b As New Browser(Site)
        b.SignIn("master", "master", "admin.aspx")
        Return b
    End Function

    <Fact>
    Public Sub MasterStartsAndStopsAServiceAndViewsATextLogWithAllItsLines()
        ' Writing under the log name "AdminTest" creates C:\WGRLog\AdminTest.txt before the page
        ' loads, so the page lists it and Button7 can open it later.
        Dim g As New CGlobal
        g.Log("first line", "AdminTest")
        g.Log("second line", "AdminTest")
        Dim b As Browser = SignedIn()
        Assert.Contains(">DataCollectorService:Stopped<", b.Html)
        Assert.Contains(">WGRSMSService:Stopped<", b.Html)
        ' Posting the list box value together with the StartButton name acts as selecting the item
        ' and clicking Start; the value has to match the item exactly as listed, status included.
        b.Post(New Dictionary(Of String, String) From {{Browser.Content & "ServiceListBox", "DataCollectorService:Stopped"}}, Browser.Content & "StartButton")
        Assert.Contains(">DataCollectorService:Running<", b.Html)
        b.Post(New Dictionary(Of String, String) From {{Browser.Content & "ServiceListBox", "DataCollectorService:Running"}}, Browser.Content & "StopButton")
        Assert.Contains(">DataCollectorService:Stopped<", b.Html)
        Assert.DoesNotContain(">DataCollectorService:Running<", b.Html)
        b.Post(New Dictionary(Of String, String) From {{Browser.Content & "ListBox1", "C:\WGRLog\AdminTest.txt"}}, Browser.Content & "Button7")
        Assert.Matches("first line\r?\n.*second line", b.Html)
        ' After four postbacks the service must still be listed once, so the list is not appended
        ' to on each load.
        Assert.Single(Regex.Matches(b.Html, ">DataCollectorService:"))
    End Sub

    <Fact>
    Public Sub MasterOpensAndDeletesAWebLogFile()
        ' The page's C:\Inetpub\wwwroot\log\web1.txt is found on disk under
        ' Site.Folder\c:\Inetpub\wwwroot\log, as the File.Exists check after DeleteButton shows.
        Dim file As String = Path.Combine(Site.Folder, "c:", "Inetpub", "wwwroot", "log", "web1.txt")
        IO.File.WriteAllText(file, "web log text")
        Dim b As Browser = SignedIn()
        Dim item As New Dictionary(Of String, String) From {{Browser.Content & "LogFilesListBox", "C:\Inetpub\wwwroot\log\web1.txt"}}
        Assert.Contains(">web1.txt<", b.Html)
        b.Post(item, Browser.Content & "OpenButton")
        Assert.Contains("window.open('log/web1.txt'", b.Html)
        Assert.Single(Regex.Matches(b.Html, ">WGRSMSService:"))
        ' A fresh browser with no session fetches the relative URL from the window.open script to
        ' check the file is served as written.
        Assert.Equal("web log text", New Browser(Site).Open("log/web1.txt"))
        b.Post(item, Browser.Content & "DeleteButton")
        Assert.False(IO.File.Exists(file))
        Assert.DoesNotContain(">web1.txt<", b.Html)
        ' Delete with nothing selected (a Nothing value) must still give a normal 200 page, not an
        ' error.
        b.Post(New Dictionary(Of String, String) From {{Browser.Content & "LogFilesListBox", Nothing}}, Browser.Content & "DeleteButton")
        Assert.Equal(200, CInt(b.Response.StatusCode))
    End Sub

    <Fact>
    Public Sub PurgeDeletesReadingsAndDiagnosticsBetweenTwoDatesAndNothingForADateThatIsNone()
        For Each stamp As String In {"2040-04-30 23:00:00", "2040-05-01 10:00:00", "2040-05-31 10:00:00", "2040-06-01 01:00:00"}
            Site.Sql("INSERT INTO Readings (NodeID, Timestamp, Data) VALUES (95, '" & stamp & "', 1)")
            Site.Sql("INSERT INTO Diagnostic (NodeID, Timestamp, Message) VALUES (95, '" & stamp & "', 'purge')")
        Next
        Dim b As Browser = SignedIn()
        ' "12/45/2040" has no 45th day, so the purge must delete nothing and write the conversion
        ' message to TALVITRAWebApp.txt instead.
        b.Post(New Dictionary(Of String, String) From {{Browser.Content & "StartDT_TextBox", "12/45/2040"}, {Browser.Content & "EndDT_TextBox", "12/31/2040"}}, Browser.Content & "Delete_Button")
        Assert.Equal(4L, CLng(Site.Sql("SELECT COUNT(*) FROM Readings WHERE NodeID = 95")))
        Assert.Contains("Conversion from string ""12/45/2040"" to type 'Date' is not valid.", IO.File.ReadAllText(Path.Combine(Site.LogFolder, "TALVITRAWebApp.txt")))
        ' From 5/1/2040 to 5/31/2040 11:59:59 PM, only the 05-01 10:00 and 05-31 10:00 stamps fall
        ' inside, so the 04-30 23:00 and 06-01 01:00 rows stay: two readings and two diagnostics.
        b.Post(New Dictionary(Of String, String) From {{Browser.Content & "StartDT_TextBox", "5/1/2040"}, {Browser.Content & "EndDT_TextBox", "5/31/2040 11:59:59 PM"}}, Browser.Content & "Delete_Button")
        Assert.Equal(2L, CLng(Site.Sql("SELECT COUNT(*) FROM Readings WHERE NodeID = 95 AND (Timestamp < '2040-05-01' OR Timestamp > '2040-06-01')")))
        Assert.Equal(2L, CLng(Site.Sql("SELECT COUNT(*) FROM Readings WHERE NodeID = 95")))
        Assert.Equal(2L, CLng(Site.Sql("SELECT COUNT(*) FROM Diagnostic WHERE NodeID = 95")))
        ' Node 95's remaining rows are removed so other tests sharing the database do not count
        ' them.
        Site.Sql("DELETE FROM Readings WHERE NodeID = 95")
        Site.Sql("DELETE FROM Diagnostic WHERE NodeID = 95")
    End Sub
End Class
