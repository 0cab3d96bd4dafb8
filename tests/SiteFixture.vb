Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

''' <summary>
''' Starts the stack as the README's start command does (run.sh start: the SQL Server stand-in on
''' a new database file, fastcgi-mono-server4 and nginx) on free loopback ports in a folder of its own.
''' </summary>
Public Class SiteFixture
    Implements IDisposable

    Public ReadOnly BaseUrl As String
    Public ReadOnly SqlPort As Integer
    ''' <summary>
    ''' A new GUID gives each fixture its own folder, so data, run files and logs from separate runs
    ''' never share a path.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "wgrsite-" & Guid.NewGuid().ToString("N"))
    ''' <summary>The pages' c:\WGRlog, which run.sh start makes under the folder it starts in.</summary>
    Public ReadOnly LogFolder As String = Path.Combine(Folder, "c:", "WGRlog")
    Private ReadOnly Root As String
    Private ReadOnly Server As Process
    ''' <summary>
    ''' These variables go to every run.sh call, so "stop" acts on the same ports and folders that
    ''' "start" used.
    ''' </summary>
    Private ReadOnly Env As New Dictionary(Of String, String)

    Public Sub New()
        Root = AppDomain.CurrentDomain.BaseDirectory
        ' Climbs from the test binaries' folder toward the root until it finds run.sh. TrimEnd
        ' drops a trailing slash so GetDirectoryName returns the parent.
        While Not File.Exists(Path.Combine(Root, "run.sh"))
            Root = Path.GetDirectoryName(Root.TrimEnd("/"c))
        End While
        Directory.CreateDirectory(Folder)
        SqlPort = FreePort()
        Dim httpPort As Integer = FreePort()
        ' Each port comes from its own FreePort call, released before the script binds it.
        Env("WGR_HTTP_PORT") = httpPort.ToString() : Env("WGR_SQL_PORT") = SqlPort.ToString() : Env("WGR_FCGI_PORT") = FreePort().ToString()
        Env("WGR_DATA") = Path.Combine(Folder, "data") : Env("WGR_RUN") = Path.Combine(Folder, "run") : Env("WGR_SITE") = Path.Combine(Folder, "site")
        Env("WGR_NO_BUILD") = "1"
        BaseUrl = "http://127.0.0.1:" & httpPort & "/"
        Server = RunScript("start")
        Dim deadline As DateTime = DateTime.Now.AddMinutes(2)
        ' The start script's output is read line by line until its ready message. A closed stream
        ' (Nothing) or a passed deadline raises an exception carrying its standard error.
        Do
            Dim line As String = Server.StandardOutput.ReadLine()
            If line Is Nothing OrElse DateTime.Now > deadline Then Throw New Exception("the site did not start: " & Server.StandardError.ReadToEnd())
            If line.StartsWith("The site is at") Then Exit Do
        Loop
        ' CGlobal's own database calls read the site's connection strings.
        Dim settings As ConnectionStringSettingsCollection = ConfigurationManager.ConnectionStrings
        ' Loaded connection strings are read-only. Clearing the private readOnly flag lets the
        ' collection be edited in this test process.
        GetType(ConfigurationElement).GetField("readOnly", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(settings, False)
        ' Both connection names are pointed at the fixture's database, replacing any entry loaded
        ' from configuration.
        For Each name As String In {"TALVITRADataConnectionString", "WGRDataConnectionString"}
            If settings(name) IsNot Nothing Then settings.Remove(name)
            settings.Add(New ConnectionStringSettings(name, ConnectionString))
        Next
        ' The process's working directory becomes the fixture folder, so relative paths used in
        ' this process resolve inside it.
        Directory.SetCurrentDirectory(Folder)
    End Sub

    Public ReadOnly Property ConnectionString As String
        Get
            ' With pooling off, each connection truly closes when disposed rather than staying
            ' open in a pool.
            Return "Data Source=127.0.0.1," & SqlPort & ";User ID=test;Password=test;Pooling=false"
        End Get
    End Property

    Private Function RunScript(ByVal command As String) As Process
        ' Runs "bash run.sh <command>" inside the fixture folder with output captured. The
        ' constructor reads the start command's output.
        Dim info As New ProcessStartInfo("bash", Path.Combine(Root, "run.sh") & " " & command) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True, .WorkingDirectory = Folder}
        For Each pair As KeyValuePair(Of String, String) In Env
            info.EnvironmentVariables(pair.Key) = pair.Value
        Next
        Return Process.Start(info)
    End Function

    Private Shared Function FreePort() As Integer
        ' Binding to port 0 makes the system choose an unused loopback port, which is read back
        ' and then released.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return port
    End Function

    ''' <summary>Runs SQL of the test's own through the stand-in.</summary>
    Public Function Sql(ByVal text As String) As Object
        Using c As New SqlConnection(ConnectionString)
            c.Open()
            ' ExecuteScalar returns the first column of the first row, or Nothing when there is
            ' none. A batch of several statements runs as one command.
            Return New SqlCommand(text, c).ExecuteScalar()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Waits up to 30 s for the stop script, then up to 10 s for the start process.
        RunScript("stop").WaitForExit(30000)
        Server.WaitForExit(10000)
        ' The working directory leaves the fixture folder before that folder is deleted
        ' recursively.
        Directory.SetCurrentDirectory(Path.GetTempPath())
        Directory.Delete(Folder, True)
    End Sub
End Class

''' <summary>
''' xUnit creates one SiteFixture for all classes marked Collection("Site") and runs those classes
''' one at a time, not in parallel.
''' </summary>
<CollectionDefinition("Site")>
Public Class SiteCollection
    Implements ICollectionFixture(Of SiteFixture)
End Class

''' <summary>A small browser: cookies, GET, and postbacks that send the form's fields as a browser would.</summary>
Public Class Browser
    ''' <summary>
    ''' Controls inside the master page's content placeholder post under this name prefix.
    ''' </summary>
    Public Const Content As String = "ctl00$ContentPlaceHolder1$"
    Private ReadOnly Client As HttpClient
    Private ReadOnly BaseUrl As String
    Public Html As String = ""
    Public Url As String = ""
    Public Response As HttpResponseMessage

    Public Sub New(ByVal site As SiteFixture)
        BaseUrl = site.BaseUrl
        ' The cookie container keeps the login cookie across requests, and the timeout allows two
        ' minutes per request.
        Client = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()}) With {.Timeout = TimeSpan.FromMinutes(2)}
    End Sub

    Public Function Open(ByVal page As String) As String
        Return Read(Client.GetAsync(BaseUrl & page).Result)
    End Function

    Private Function Read(ByVal r As HttpResponseMessage) As String
        Response = r
        ' Url is taken from the response's request, which is the last request after any redirect.
        ' The login test checks it for that reason.
        Url = r.RequestMessage.RequestUri.ToString()
        Html = r.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    ''' <summary>Posts the current page's form with these fields changed; a button's name is sent as clicked.</summary>
    Public Function Post(ByVal changes As Dictionary(Of String, String), Optional ByVal button As String = Nothing, Optional ByVal target As String = "", Optional ByVal argument As String = "") As String
        Dim fields As Dictionary(Of String, String) = FormFields()
        ' Both event fields are always overwritten, so a button post clears a grid event left on
        ' the page.
        fields("__EVENTTARGET") = target : fields("__EVENTARGUMENT") = argument
        If changes IsNot Nothing Then
            For Each pair As KeyValuePair(Of String, String) In changes
                ' A Nothing value removes that field from the post instead of sending it empty.
                If pair.Value Is Nothing Then fields.Remove(pair.Key) Else fields(pair.Key) = pair.Value
            Next
        End If
        ' A clicked submit button is sent by name, with "x" as its value.
        If button IsNot Nothing Then fields(button) = "x"
        ' The form's action is HTML-decoded and resolved against the current Url, so a relative
        ' action posts to the right page.
        Dim action As String = WebUtility.HtmlDecode(Regex.Match(Html, "<form[^>]*action=""([^""]*)""").Groups(1).Value)
        Return Read(Client.PostAsync(New Uri(New Uri(Url), action), New FormUrlEncodedContent(fields)).Result)
    End Function

    Private Function FormFields() As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input[^>]*>")
            Dim tag As String = m.Value
            Dim name As String = Attr(tag, "name"), type As String = Attr(tag, "type").ToLowerInvariant()
            ' As in a browser, this skips nameless and disabled inputs and every submit, button
            ' and image input.
            If name = "" OrElse tag.Contains("disabled=") OrElse type = "submit" OrElse type = "button" OrElse type = "image" Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Not tag.Contains("checked=") Then Continue For
            ' Only checked boxes and radio buttons are sent, and a checkbox without a value sends
            ' "on". A later checked radio button in a group overwrites an earlier one.
            fields(name) = If(type = "checkbox" AndAlso Attr(tag, "value") = "", "on", Attr(tag, "value"))
        Next
        For Each m As Match In Regex.Matches(Html, "<select[^>]*name=""([^""]*)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            If m.Value.Substring(0, m.Value.IndexOf(">"c)).Contains("disabled=") Then Continue For
            Dim options As MatchCollection = Regex.Matches(m.Groups(2).Value, "<option([^>]*)>")
            For Each o As Match In options
                ' The first option is taken by default, and a later option marked selected
                ' overwrites it. Disabled selects are not sent.
                If o.Value.Contains("selected=") OrElse o Is options(0) Then fields(m.Groups(1).Value) = Attr(o.Value, "value")
            Next
        Next
        For Each m As Match In Regex.Matches(Html, "<textarea[^>]*name=""([^""]*)""[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
            ' Leading line breaks are trimmed from a textarea's text, as browsers drop the first
            ' newline.
            fields(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value).TrimStart(ControlChars.Lf, ControlChars.Cr)
        Next
        Return fields
    End Function

    Public Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        ' Matches only a double-quoted attribute preceded by whitespace, and returns "" when it is
        ' missing.
        Return WebUtility.HtmlDecode(Regex.Match(tag, "\s" & name & "=""([^""]*)""").Groups(1).Value)
    End Function

    ''' <summary>The value of a text box (by its control ID within the content placeholder).</summary>
    Public Function Value(ByVal id As String) As String
        ' The name may carry any naming-container prefix ending in "$". The result is "" when no
        ' such input exists.
        Return Attr(Regex.Match(Html, "<input[^>]*name=""([^""]*\$)?" & id & """[^>]*>").Value, "value")
    End Function

    ''' <summary>A grid's rows: the row's tag (for its style) and its cell texts.</summary>
    Public Function Rows(Optional ByVal grid As String = "GridView1") As List(Of Tuple(Of String, String()))
        Dim result As New List(Of Tuple(Of String, String()))
        ' Takes the first table whose id ends with the grid name. The lazy match stops at its
        ' first closing table tag.
        Dim table As String = Regex.Match(Html, "<table[^>]*id=""[^""]*" & grid & """.*?</table>", RegexOptions.Singleline).Value
        For Each r As Match In Regex.Matches(table, "(<tr[^>]*>)(.*?)</tr>", RegexOptions.Singleline)
            Dim cells As New List(Of String)
            For Each c As Match In Regex.Matches(r.Groups(2).Value, "<t[dh][^>]*>(.*?)</t[dh]>", RegexOptions.Singleline)
                ' Each cell's text has its tags stripped and entities decoded, and non-breaking
                ' spaces become spaces before trimming, so an empty cell reads "".
                cells.Add(WebUtility.HtmlDecode(Regex.Replace(c.Groups(1).Value, "<[^>]*>", "")).Replace(ChrW(160), " ").Trim())
            Next
            result.Add(Tuple.Create(r.Groups(1).Value, cells.ToArray()))
        Next
        Return result
    End Function

    Public Sub SignIn(ByVal user As String, ByVal password As String, Optional ByVal page As String = "Default.aspx")
        ' The login page's ReturnUrl sends a successful sign-in on to the page. A failed one stays
        ' on login.aspx.
        Open("login.aspx?ReturnUrl=%2f" & page)
        Post(New Dictionary(Of String, String) From {{"Login1$UserName", user}, {"Login1$Password", password}}, "Login1$LoginButton")
    End Sub
End Class
