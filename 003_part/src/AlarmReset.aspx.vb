' Clicking the button clears both tripped flags on every NodeSettings row in one UPDATE, then
' rebinds the grid so it shows the reset rows. Loading the page only writes a log entry. A
' database error stops the click before the rebind.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Imports System.Configuration

Public Class AlarmReset_ST
    Inherits System.Web.UI.Page

    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SqlDataSource1 As Global.System.Web.UI.WebControls.SqlDataSource
    Protected WithEvents GridView1 As Global.System.Web.UI.WebControls.GridView

    Dim globalObject As New CGlobal


    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load

        globalObject.Log("Enter Page_Load()", "WGRWebApp", "AlarmReset.aspx.vb")

    End Sub

    Protected Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim connectionString As String = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim sql As String = ""

        ' The statement has no WHERE clause, so the LCL and UCL tripped flags of all nodes are set
        ' to 0 at once.
        sql = "UPDATE [WGRData].[dbo].[NodeSettings] SET [LCL_Tripped] = 0,[UCL_Tripped] = 0"

        Try
            Using connection As New SqlConnection(connectionString)

                connection.Open()
                Dim command As SqlCommand = New SqlCommand(sql, connection)
                ' ExecuteScalar runs the UPDATE, and its return value is ignored.
                command.ExecuteScalar()

                command = Nothing

                connection.Close()
            End Using

        Catch ex As Exception
            'Do error logic
            ' A failure is logged and shown to the user, and the grid is left as it was.
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            ' The user sees the generic text from Error_Message. The exception detail goes only to
            ' the event log.
            Response.Write("<script>alert('" & globalObject.Error_Message & "');</script>")
            Return

        End Try

        ' This rebind runs only after a successful update, because the catch returns before it.
        GridView1.DataBind()

    End Sub
End Class
