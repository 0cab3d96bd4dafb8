' Serves an admin page that lists local Windows services and log files. It lets the signed-in user
' start or stop two named services, open or delete web log files, read text logs from a second
' folder, and delete database rows in a date range. Page_Load checks the user first, then on first
' load fills the lists through RefreshPage and builds the text-log list itself. Each button
' handler acts on the selected list item, and most call RefreshPage afterwards to rebuild the
' lists. The two log lists store paths differently: the web log list keeps the file name as text
' and the full path as value, while the text-log list keeps the full path as its text.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports System.ServiceProcess
Imports System.Configuration
Imports System.Data.SqlClient


Partial Class admin
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Used only in DeleteNodes, to write a caught error to the event log and to supply the message
    ''' shown to the user.
    ''' </summary>
    Private globalObject As New CGlobal

    Enum serviceStatus
        Service_stop
        service_start
    End Enum

    Protected Sub ServiceListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ServiceListBox.SelectedIndexChanged
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Turns off caching so a reload or back navigation asks the server for fresh service
        ' states and file lists.
        Response.Cache.SetCacheability(HttpCacheability.NoCache)
        ' Anyone not signed in, or signed in under a name other than master, is sent to the login
        ' page with this page as the return address.
        If (User.Identity.IsAuthenticated = False) Then
            Response.Redirect("login.aspx?ReturnUrl=%2fAdmin.aspx")
        ElseIf (User.Identity.Name = "master") Then
            'do nothing
        Else
            Response.Redirect("login.aspx?ReturnUrl=%2fAdmin.aspx")
        End If
        ' On a postback both lists come back from view state with the user's selection.
        If Not IsPostBack Then RefreshPage()


        If Not IsPostBack Then
            Dim di As DirectoryInfo
            Dim fi As FileInfo
            Dim sWgrLogDir As String = "C:\WGRLog"

            ' Only .txt files directly in this folder are listed, and subfolders are not searched.
            di = New DirectoryInfo(sWgrLogDir & "\")
            Dim files() As FileInfo = di.GetFiles("*.txt")

            ListBox1.Items.Clear()

            Dim lItem As ListItem

            For Each fi In files
                lItem = New ListItem(fi.Name, sWgrLogDir & "\" & fi.Name)
                ' Items are added as plain strings, so each item's text and value are both the
                ' full path, such as C:\WGRLog\run.txt. Button7_Click relies on the text being a
                ' path it can open.
                ListBox1.Items.Add(lItem.Value)
            Next fi
        End If
    End Sub

    Private Sub RefreshPage()
        ServiceListBox.Items.Clear()
        LogFilesListBox.Items.Clear()
        ' Each entry is shown as name:status, the form that StartButton_Click and StopButton_Click
        ' later split on the colon. A status that matches none of the branches leaves the text
        ' after the colon empty.
        Dim services As ServiceController() = ServiceController.GetServices()
        Dim serviceStatus As String
        For Each service As ServiceController In services
            serviceStatus = String.Empty

            If (service.Status = ServiceControllerStatus.ContinuePending) Then
                serviceStatus = "ContinuePending"
            ElseIf (service.Status = ServiceControllerStatus.Paused) Then
                serviceStatus = "Paused"
            ElseIf (service.Status = ServiceControllerStatus.PausePending) Then
                serviceStatus = "PausePending"
            ElseIf (service.Status = ServiceControllerStatus.Running) Then
                serviceStatus = "Running"
            ElseIf (service.Status = ServiceControllerStatus.StartPending) Then
                serviceStatus = "StartPending"
            ElseIf (service.Status = ServiceControllerStatus.Stopped) Then
                serviceStatus = "Stopped"
            ElseIf (service.Status = ServiceControllerStatus.StopPending) Then
                serviceStatus = "StopPending"
            End If

            ServiceListBox.Items.Add(service.ServiceName & ":" & serviceStatus)
        Next

        Dim di As DirectoryInfo
        Dim fi As FileInfo

        Dim sWgrLogDir As String = "C:\Inetpub\wwwroot"
        ' Backslashes are turned into the platform's own separator so the path can be used as a
        ' directory name.
        di = New DirectoryInfo((sWgrLogDir & "\log").Replace("\"c, Path.DirectorySeparatorChar))

        ' If the folder is missing, the refresh ends with the log list empty, since it was cleared
        ' above, while the service list stays filled.
        If (di.Exists = False) Then
            Exit Sub
        End If

        Dim files() As FileInfo = di.GetFiles("*.*")
        Dim item As ListItem

        For Each fi In files
            ' The text is the bare file name, which OpenButton_Click uses in the browser address.
            ' The value is the full disk path, which DeleteButton_Click uses.
            item = New ListItem(fi.Name, sWgrLogDir & "\log\" & fi.Name)
            LogFilesListBox.Items.Add(item)
        Next fi
    End Sub

    Protected Sub LogFilesListBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LogFilesListBox.SelectedIndexChanged
        If LogFilesListBox.Items.Count > 0 Then
        End If
    End Sub

    Protected Sub OpenButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OpenButton.Click
        If LogFilesListBox.SelectedItem Is Nothing Then Exit Sub
        Dim fileName As String = LogFilesListBox.SelectedItem.Text
        ' Writes a script ahead of the page markup that opens log/<name>, relative to this page's
        ' address, in a new window without a toolbar or menu.
        Response.Write("<script>window.open('log/" & fileName & "', 'title', 'scrollbars=1,toolbar=no,menubar=no');</script>")
        ' Rebuilding the lists also clears the current selection.
        RefreshPage()
    End Sub

    Protected Sub StartButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StartButton.Click
        ' Service items read "name:status", so the name is the text before the first colon. For
        ' example, "DataCollectorService:Running" gives "DataCollectorService". With no item
        ' selected nothing is done.
        If ServiceListBox.SelectedItem Is Nothing Then Exit Sub
        Dim NameAndStatus() As String = Split(ServiceListBox.SelectedItem.Text, ":")
        Dim serviceName As String = NameAndStatus(0)

        ' Only these two services can be controlled. Choosing any other service does nothing, and
        ' the lists are not refreshed.
        If (serviceName = "WGRSMSService" Or serviceName = "DataCollectorService") Then
            Dim service As ServiceController = New ServiceController(serviceName)

            ' Start is requested only when the service is fully stopped, so a pending or paused
            ' service is left alone. Start does not wait for the service to come up, so the
            ' refreshed list may still show StartPending.
            If (service.Status = ServiceControllerStatus.Stopped) Then
                service.Start()
            End If
            RefreshPage()
        End If
    End Sub

    Protected Sub StopButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles StopButton.Click
        If ServiceListBox.SelectedItem Is Nothing Then Exit Sub
        Dim NameAndStatus() As String = Split(ServiceListBox.SelectedItem.Text, ":")
        Dim serviceName As String = NameAndStatus(0)

        If (serviceName = "WGRSMSService" Or serviceName = "DataCollectorService") Then
            Dim service As ServiceController = New ServiceController(serviceName)
            ' Likewise, Stop is requested only for a running service and does not wait for it to
            ' finish stopping.
            If (service.Status = ServiceControllerStatus.Running) Then
                service.Stop()
            End If
            RefreshPage()
        End If
    End Sub

    Protected Sub DeleteButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteButton.Click
        If LogFilesListBox.SelectedItem Is Nothing Then Exit Sub
        Dim fileName As String = LogFilesListBox.SelectedItem.Text

        If (fileName <> "") Then
            ' The file is located by the item's value, which is the full path, not by the
            ' displayed name.
            Dim fi As FileInfo = New FileInfo(LogFilesListBox.SelectedItem.Value.Replace("\"c, Path.DirectorySeparatorChar))
            fi.Delete()
        End If

        RefreshPage()
    End Sub

    Protected Sub Delete_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Delete_Button.Click
        Call DeleteNodes()
    End Sub

    Private Sub DeleteNodes()
        Dim connString = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim SQLstring As String = ""
        Dim conn As SqlConnection = Nothing
        Dim sqlCmd As SqlCommand

        Try
            conn = New SqlConnection(connString)
            conn.Open()
            ' BETWEEN includes both ends. The bounds are read in the web server's culture and sent as
            ' dates. Text that is no date raises an error, which is logged and shown below.
            SQLstring = "DELETE FROM [WGRData].[dbo].[Readings] where [Timestamp] between @StartDT and @EndDT"
            sqlCmd = New SqlCommand(SQLstring, conn)
            sqlCmd.Parameters.AddWithValue("@StartDT", CDate(StartDT_TextBox.Text))
            sqlCmd.Parameters.AddWithValue("@EndDT", CDate(EndDT_TextBox.Text))
            ' ExecuteScalar runs the DELETE, and its return value is not used. The two deletes run
            ' as separate statements, so if the second one fails, the Readings rows already
            ' removed stay removed.
            sqlCmd.ExecuteScalar()
            sqlCmd = Nothing

            SQLstring = "DELETE FROM [WGRData].[dbo].[Diagnostic] where [Timestamp] between @StartDT and @EndDT"
            Dim sqlCmd1 As SqlCommand = New SqlCommand(SQLstring, conn)
            sqlCmd1.Parameters.AddWithValue("@StartDT", CDate(StartDT_TextBox.Text))
            sqlCmd1.Parameters.AddWithValue("@EndDT", CDate(EndDT_TextBox.Text))
            sqlCmd1.ExecuteScalar()
            sqlCmd1 = Nothing

            conn.Close()
        Catch ex As Exception
            ' The connection is still Nothing if the failure happened while creating it.
            If (conn IsNot Nothing) Then
                conn.Close()
            End If
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            ' The user sees the shared error text from globalObject, while the exception's own
            ' message goes only to the event log.
            Response.Write("<script>alert('" & globalObject.Error_Message & "');</script>")
        End Try

    End Sub

    Protected Sub Button7_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button7.Click
        If ListBox1.SelectedItem Is Nothing Then Exit Sub
        Dim filename As String = ListBox1.SelectedItem.Text
        ' The item text is a full path, as filled in Page_Load, so it can be opened directly. The
        ' whole file is then loaded into TextBox1 at once.
        Dim sr As StreamReader = New StreamReader(filename)
        TextBox1.Text = sr.ReadToEnd()
        sr.Close()

    End Sub
End Class
