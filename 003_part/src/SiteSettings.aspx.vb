' Serves a settings page, limited to two user names, for managing a table of SMS recipients.
' Page_Load checks the signed-in user and clears the error label on every request. AddButton_Click
' reads the text boxes, scans the stored phone numbers for a match, inserts a new row only when
' none matches, and then rebinds GridView2. The GridView2 handlers only write trace entries from
' the values the grid passes them. All logging goes through the one helper object held by the page
' instance.
Imports System.Web

Public Class SMSConfig
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents Label3 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents GridView1 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents SqlDataSource1 As Global.System.Web.UI.WebControls.SqlDataSource
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AddButton As Global.System.Web.UI.WebControls.Button
    Protected WithEvents AddTextBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents GridView2 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents SqlDataSource2 As Global.System.Web.UI.WebControls.SqlDataSource
    Protected WithEvents Image1 As Global.System.Web.UI.WebControls.Image
    Protected WithEvents Name_TextBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ErrorDisplay_Label As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Email_TextBox As Global.System.Web.UI.WebControls.TextBox

    Private globalObject As CGlobal = New CGlobal()

    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Returns at once when the phone box is empty, with no message and no exit log. A blank name
    ''' falls back to a fixed placeholder: phone "5551234" with name "" is stored with Description
    ''' "Receipient Name".
    ''' </summary>
    Protected Sub AddButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddButton.Click
        globalObject.Log("Enter AddButton_Click()", "WGRWebApp", "SiteSettings.aspx.vb")
        Dim connectionstring As String = System.Configuration.ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim recipient As String = ""
        If AddTextBox.Text = "" Then
            Exit Sub
        Else
            If Name_TextBox.Text = "" Then
                recipient = "Receipient Name"
            Else
                recipient = Name_TextBox.Text
            End If
        End If
        ' This variable is later reassigned to the INSERT text, so the same string is used for
        ' both statements.
        Dim strSelect As String = "SELECT [Phonenum] FROM [WGRData].[dbo].[SMSRecipients]"
        Dim myCommand As SqlClient.SqlCommand
        Dim sqlResultStr As String
        Dim bFound As Boolean

        Try
            'check for duplicate phone numbers
            Using sqlConnection As New SqlClient.SqlConnection(connectionstring)
                sqlConnection.Open()
                myCommand = New SqlClient.SqlCommand(strSelect, sqlConnection)
                Dim reader As SqlClient.SqlDataReader = myCommand.ExecuteReader()
                bFound = False
                ' Reads every stored number until the first match. The match is an exact string
                ' comparison, so "555-1234" and "5551234" count as different numbers.
                While (reader.Read())
                    ' A DBNull cannot convert to String, so a NULL phone value throws here and
                    ' ends in the Catch block.
                    sqlResultStr = reader(0)
                    If sqlResultStr = AddTextBox.Text Then
                        bFound = True
                        Exit While
                    End If
                End While
                sqlConnection.Close()
            End Using
            ' A duplicate ends the handler silently: nothing is inserted, no message is shown and
            ' the exit log line is skipped.
            If bFound = True Then
                Exit Sub
            End If

            ' The input values are sent as parameters rather than joined into the SQL text.
            strSelect = "INSERT INTO [WGRData].[dbo].[SMSRecipients]" + _
               "([Phonenum],[Description], [Email])" + _
               "VALUES(@Phonenum,@Description,@Email)"
            Using sqlConnection1 As New SqlClient.SqlConnection(connectionstring)
                sqlConnection1.Open()
                Dim myCommand1 As New SqlClient.SqlCommand(strSelect, sqlConnection1)
                myCommand1.Parameters.AddWithValue("@Phonenum", AddTextBox.Text)
                myCommand1.Parameters.AddWithValue("@Description", recipient)
                myCommand1.Parameters.AddWithValue("@Email", Email_TextBox.Text)
                ' Runs the INSERT. Its return value is discarded.
                myCommand1.ExecuteScalar()
                sqlConnection1.Close()
            End Using
            ' Rebinds the grid so the new row appears in this same response.
            GridView2.DataBind()
            globalObject.Log("Phone# " + AddTextBox.Text + " added successfully.", "SiteSettings_Trace", "")
        Catch ex As Exception
            ' Any database or conversion failure is written to the event log, and the user sees
            ' only a generic message. Execution continues, so the exit log line is still written.
            globalObject.WriteToEventLog(ex.Message, Diagnostics.EventLogEntryType.Error)
            ErrorDisplay_Label.Text = "Please Verify the input and try again."
        End Try
        globalObject.Log("Exit AddButton_Click()", "WGRWebApp", "SiteSettings.aspx.vb")
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Marks the response as not cacheable, so the page is fetched again on each visit rather
        ' than served from a cache.
        Response.Cache.SetCacheability(HttpCacheability.NoCache)
        If User.Identity.IsAuthenticated = False Then
            ' The one-argument Redirect ends the response, so nothing after it runs for a
            ' signed-out user.
            Response.Redirect("login.aspx?ReturnUrl=%2fSitesettings.aspx")
        Else
            ' The Then branch is empty on purpose: only these two exact names continue, and every
            ' other signed-in user is sent to the login page.
            If User.Identity.Name = "admin" Or User.Identity.Name = "master" Then
            Else
                Response.Redirect("login.aspx?ReturnUrl=%2fSitesettings.aspx")
            End If
        End If
        ' Load runs before the click handler, so this clears any earlier error text and a message
        ' shows only on the postback that sets it.
        ErrorDisplay_Label.Text = ""
    End Sub

    Protected Sub GridView2_RowDeleted(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewDeletedEventArgs) Handles GridView2.RowDeleted
        Dim sPhone, sDesc As String
        ' Values are read by position. Position 0 is logged as the phone number and position 1 as
        ' the description.
        If Not e.Values(0) Is Nothing Then
            sPhone = e.Values(0).ToString
            sDesc = e.Values(1).ToString
            Dim msg As String = sPhone + "," + sDesc
            globalObject.Log("SMS Phone# deleted: " + msg, "SiteSettings_Trace", "")
        End If
    End Sub

    Protected Sub GridView2_RowUpdated(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewUpdatedEventArgs) Handles GridView2.RowUpdated
        Dim newPhone, newDesc As String
        If Not e.NewValues(0) Is Nothing Then
            newPhone = e.NewValues(0).ToString
            newDesc = e.NewValues(1).ToString
            Dim msg As String = newPhone + "," + newDesc
            globalObject.Log("SMS Phone# after update: " + msg, "SiteSettings_Trace", "")
        End If
    End Sub

    ''' <summary>
    ''' Fires before the data source applies the update, while RowUpdated fires after it. Together
    ''' they log a before-and-after pair for each edit.
    ''' </summary>
    Protected Sub GridView2_RowUpdating(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewUpdateEventArgs) Handles GridView2.RowUpdating
        Dim originalPhone, originalDesc As String

        If Not e.OldValues(0) Is Nothing Then
            originalPhone = e.OldValues(0).ToString
            originalDesc = e.OldValues(1).ToString
            Dim msg As String = originalPhone + "," + originalDesc
            globalObject.Log("SMS Phone# before update: " + msg, "SiteSettings_Trace", "")
        End If

    End Sub

End Class
