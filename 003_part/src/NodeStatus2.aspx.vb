' Shows status readings for a chosen set of nodes within a time window, either as a pageable grid
' or as a downloaded spreadsheet. The first load fills the node drop-down and sets the window to
' the last two hours. The add button and the all-nodes check box build a comma-separated ID list
' in SelectedNodeID_TextBox. Update turns that list into one SQL parameter per ID and binds the
' result to GridView1. ErrorDisplay_Label carries errors between steps: Page_Load clears it,
' Update fills it on failure, and export checks it.
Imports System
Imports System.Configuration
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Drawing.Image
Imports System.Drawing.Imaging
Imports System.Diagnostics
Imports System.Data.SqlClient


Partial Public Class NodeStatus2
    Inherits System.Web.UI.Page

    Protected Sub Update_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Update_Button.Click
        If Not IsNodeIdListValid() Then
            Exit Sub
        End If


        Update()
    End Sub

    ''' <summary>
    ''' An empty box falls through to End Function and returns the default False. A trailing comma,
    ''' as in "3,7,", leaves an empty last piece and also returns False.
    ''' </summary>
    Private Function IsNodeIdListValid() As Boolean
        If SelectedNodeID_TextBox.Text <> "" Then
            Dim strNodeIdsArray() As String = SelectedNodeID_TextBox.Text.Split(",")
            If strNodeIdsArray(strNodeIdsArray.Length - 1) = "" Then
                Return False
            End If

            Return True
        End If
    End Function

    Private Sub Update()
        Dim connectionString As String = System.Configuration.ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim sql As String = ""

        Dim strNodeIdsArray() As String = SelectedNodeID_TextBox.Text.Split(",")
        ' One placeholder per ID keeps the values out of the SQL text: "3, 7" gives @NodeID0 and
        ' @NodeID1, which are bound below to the trimmed "3" and "7".
        Dim strNodeParams(strNodeIdsArray.Length - 1) As String
        For n As Integer = 0 To strNodeIdsArray.Length - 1
            strNodeParams(n) = "@NodeID" & n
        Next

        sql = "SELECT Nodestatus.[NodeID], Nodesettings.[Description], [BatteryStatus], [Health1] as Temperature, [TimeStamp] FROM [NodeStatus] " & _
            " INNER JOIN dbo.NodeSettings ON dbo.NodeStatus.NodeID = dbo.NodeSettings.NodeID " & _
            " where Nodestatus.NodeID in (" & String.Join(",", strNodeParams) & ")" & _
            " and  Timestamp between @StartDT and @EndDT" & _
        " ORDER by Nodestatus.NodeID ASC"

        Try
            Using connect As New SqlConnection(connectionString)
                connect.Open()


                Dim comd As New SqlClient.SqlCommand(sql, connect)
                For n As Integer = 0 To strNodeIdsArray.Length - 1
                    comd.Parameters.AddWithValue(strNodeParams(n), strNodeIdsArray(n).Trim())
                Next
                ' The window bounds are read in the web server's culture, as they were written, and
                ' sent as dates.
                comd.Parameters.AddWithValue("@StartDT", CDate(StartDT_TextBox.Text))
                comd.Parameters.AddWithValue("@EndDT", CDate(EndDT_TextBox.Text))
                Dim sdr As SqlClient.SqlDataReader = comd.ExecuteReader

                Dim dt As New DataTable

                ' The grid keeps no data between requests, so paging and export call this method
                ' again to rebuild the table.
                dt.Load(sdr)
                sdr.Close()

                GridView1.DataSource = dt
                GridView1.DataBind()

                connect.Close()


            End Using
        Catch ex As Exception
            ' Any failure, including window text that CDate cannot parse, is passed with the Error
            ' entry type and shown in the label instead of being thrown.
            Dim oGlobal As New CGlobal
            oGlobal.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            ErrorDisplay_Label.Text = ex.Message
        End Try
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not IsPostBack Then
            ' Defaults are set and the drop-down is loaded only on the first request, so postbacks
            ' keep the window the user typed.
            StartDT_TextBox.Text = CStr(DateTime.Now.AddHours(-2))
            EndDT_TextBox.Text = CStr(DateTime.Now)
            FillNodeList()

        End If
        ' Cleared on every request, so the label only shows a failure from this request's Update.
        ErrorDisplay_Label.Text = ""

    End Sub

    Protected Sub Export_Button_Click(sender As Object, e As System.EventArgs) Handles Export_Button.Click
        ' Paging is turned off so that the rendered grid holds every row, not just the current
        ' page.
        GridView1.AllowPaging = False
        Update()
        ' A failed query shows its error on the page instead of sending a file.
        If ErrorDisplay_Label.Text <> "" Then GridView1.AllowPaging = True : Exit Sub
        Response.Clear()

        Response.AddHeader("content-disposition", "attachment;filename=FileName.xls")
        Response.Charset = ""
        Response.ContentType = "application/vnd.xls"
        Dim stringWrite As New System.IO.StringWriter()
        Dim htmlWrite As New HtmlTextWriter(stringWrite)
        ' The grid is rendered to an HTML string and sent under an attachment header with an Excel
        ' content type.
        GridView1.RenderControl(htmlWrite)
        Response.Write(stringWrite.ToString())
        Response.End()
        GridView1.AllowPaging = True
    End Sub

    Private Sub FillNodeList()
        Dim connectionString As String = System.Configuration.ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim sql As String = ""
        Dim strTmp As String
        strTmp = ""
        sql = "SELECT [NodeID],[description] FROM [WGRData].[dbo].[Nodesettings]"
        Using connect As New SqlConnection(connectionString)
            connect.Open()

            Dim comd As New SqlClient.SqlCommand(sql, connect)
            Dim sdr As SqlClient.SqlDataReader = comd.ExecuteReader
            ' With no rows, the drop-down stays empty and Using still disposes the connection.
            If Not sdr.HasRows Then
                Exit Sub
            Else
                Do While sdr.Read = True
                    ' Items read "ID-description", such as "12-Boiler". The other handlers take
                    ' the part before the first "-" to get the ID back.
                    strTmp = sdr(0) & "-" & sdr(1)
                    StartNodeID_DropDownList.Items.Add(strTmp)
                Loop
            End If

            connect.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Skips the ASP.NET check that a control sits inside a server form, which rendering GridView1
    ''' on its own during export would otherwise fail.
    ''' </summary>
    Public Overrides Sub VerifyRenderingInServerForm(ByVal control As Control)
        Return
    End Sub

    Protected Sub AddNode_Button_Click(sender As Object, e As System.EventArgs) Handles AddNode_Button.Click
        If SelectedNodeID_TextBox.Text <> "" Then
            ' A comma is added only after existing text, so the list never starts with one: "3"
            ' plus "7-Pump" gives "3,7".
            SelectedNodeID_TextBox.Text = SelectedNodeID_TextBox.Text & "," & StartNodeID_DropDownList.Text.Split("-")(0)
        Else
            SelectedNodeID_TextBox.Text = StartNodeID_DropDownList.Text.Split("-")(0)
        End If
    End Sub

    Protected Sub GridView1_PageIndexChanging(sender As Object, e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles GridView1.PageIndexChanging
        GridView1.PageIndex = e.NewPageIndex
        ' Re-queried because the grid's data source is not kept between postbacks.
        Update()
    End Sub

    Protected Sub AllNodes_CheckBox_CheckedChanged(sender As Object, e As System.EventArgs) Handles AllNodes_CheckBox.CheckedChanged
        ' When items are present, checking builds a list of every ID in drop-down order.
        ' Unchecking, or an empty drop-down, clears the list.
        If AllNodes_CheckBox.Checked = True AndAlso StartNodeID_DropDownList.Items.Count > 0 Then
            SelectedNodeID_TextBox.Text = ""
            Dim strtmp As String = ""
            strTmp = StartNodeID_DropDownList.Items(0).Text.Split("-")(0)
            Dim i As Integer
            For i = 1 To StartNodeID_DropDownList.Items.Count - 1
                strTmp = strTmp & "," & StartNodeID_DropDownList.Items(i).Text.Split("-")(0)
            Next
            SelectedNodeID_TextBox.Text = strTmp
        Else
            SelectedNodeID_TextBox.Text = ""
        End If
    End Sub
End Class
