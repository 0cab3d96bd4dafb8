' Shows status and health rows for a chosen set of nodes over a date range, and can download the
' grid as an Excel-typed HTML file. The first load fills the dropdown with "id-description"
' entries from NodeSettings and sets the range to the last two hours. The add button and the
' all-nodes checkbox build a comma-separated ID list in the text box from the text before each
' entry's first hyphen. The update, paging and export paths all run Update, which queries with
' that list and the dates and binds the result to the grid.
Imports System.Data.SqlClient
Imports System.Configuration
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class NodeStatus1
    Inherits System.Web.UI.Page

    Protected WithEvents Button1 As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents AllNodes_CheckBox As Global.System.Web.UI.WebControls.CheckBox
    Protected WithEvents StartNodeID_DropDownList As Global.System.Web.UI.WebControls.DropDownList
    Protected WithEvents Label6 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents SelectedNodeID_TextBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents AddNode_Button As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Update_Button As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Label4 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents EndDT_TextBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents ErrorDisplay_Label As Global.System.Web.UI.WebControls.Label
    Protected WithEvents StartDT_TextBox As Global.System.Web.UI.WebControls.TextBox
    Protected WithEvents Label5 As Global.System.Web.UI.WebControls.Label
    Protected WithEvents Export_Button As Global.System.Web.UI.WebControls.Button
    Protected WithEvents Panel1 As Global.System.Web.UI.WebControls.Panel
    Protected WithEvents GridView1 As Global.System.Web.UI.WebControls.GridView
    Protected WithEvents SqlDataSource1 As Global.System.Web.UI.WebControls.SqlDataSource

    Dim globalObject As New CGlobal


    Protected Sub Update_Button_Click(sender As Object, e As EventArgs) Handles Update_Button.Click

        If IsNodeIdListValid() = False Then
            Return
        End If

        Update()

    End Sub

    ''' <summary>
    ''' Returns True only when the text is non-empty and its last comma-separated piece is
    ''' non-empty. For example, "3,5," splits into "3", "5" and "", so it fails, while "3,,5"
    ''' passes. It does not check that the pieces are numbers.
    ''' </summary>
    Private Function IsNodeIdListValid() As Boolean
        Dim IsValid As Boolean

        If SelectedNodeID_TextBox.Text <> "" Then

            Dim components As String() = SelectedNodeID_TextBox.Text.Split(","c)

            Dim Elem As String = ""
            Elem = components(components.Length - 1)

            If Elem = "" Then
                IsValid = False
            Else
                IsValid = True
            End If

        Else
            IsValid = False
        End If

        Return IsValid

    End Function

    Private Sub Update()
        Dim connectionString As String = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim sql As String
        sql = ""

        Dim NodeList As List(Of Integer)

        NodeList = globalObject.GetNodeList(SelectedNodeID_TextBox.Text)

        Dim i As Integer
        i = 0

        Dim NodeListStr As String
        NodeListStr = ""
        ' Joins the integers back with commas, so a list of 3 and 5 becomes "3,5" for the IN
        ' clause.
        For i = 0 To NodeList.Count - 1 Step 1
            If NodeListStr = "" Then
                NodeListStr = NodeList(i)
            Else
                NodeListStr = NodeListStr & "," & NodeList(i)
            End If
        Next

        ' An empty list becomes "0" so that IN () stays valid SQL. The query then matches only a
        ' node whose ID is 0.
        If NodeListStr = "" Then
            NodeListStr = "0"
        End If

        ' The Errors column keeps only the fourth byte of the binary Errors value, because
        ' SUBSTRING is 1-based here, and shows it as hex text. Rows are sorted by node, newest
        ' first within each node.
        sql = "SELECT [NodeID], [Description], [BatteryStatus], [Temperature], [TimeStamp], [Expr1], [Expr2], sys.fn_varbintohexstr(substring(wgrdata.dbo.WTRNode_Status_and_Health.Errors,4,1)) AS Errors " & _
            " FROM [WTRNode_Status_and_Health] where NodeID in (" & NodeListStr & ") and " & _
            " Timestamp between @StartDT and @EndDT" & _
            " ORDER by NodeID,[timestamp] DESC"

        Try

            Using connection As New SqlConnection(connectionString)
                Dim command As SqlCommand

                connection.Open()
                command = New SqlCommand(sql, connection)
                ' Both dates are read in the web server's culture and sent as dates. BETWEEN
                ' includes both ends of the range.
                command.Parameters.AddWithValue("@StartDT", CDate(StartDT_TextBox.Text))
                command.Parameters.AddWithValue("@EndDT", CDate(EndDT_TextBox.Text))

                Dim reader As SqlDataReader = command.ExecuteReader()

                ' The table is filled and the reader closed before binding, so the grid does not
                ' depend on the open reader.
                Dim Table As New DataTable()
                Table.Load(reader)

                reader.Close()

                GridView1.DataSource = Table
                GridView1.DataBind()

                connection.Close()

            End Using

        Catch ex As Exception

            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            ' The raw exception message is shown. It stays visible because this runs after
            ' Page_Load has cleared the label.
            ErrorDisplay_Label.Text = ex.Message

        End Try

    End Sub

    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load

        If IsPostBack = False Then

            ' The defaults are written as text in the server's culture, which is the same culture
            ' CDate uses to read them back in Update.
            StartDT_TextBox.Text = Date.Now.AddHours(-2)
            EndDT_TextBox.Text = Date.Now()

            FillNodeList()

        End If

        ' Clearing the label on every request means an error shows only on the request that raised
        ' it.
        ErrorDisplay_Label.Text = ""

    End Sub

    Protected Sub Export_Button_Click(sender As Object, e As EventArgs) Handles Export_Button.Click

        ' Paging is turned off so that the rendered grid holds every row and not just the current
        ' page.
        GridView1.AllowPaging = False

        Update()

        ' Clear drops the page output already buffered, so the download holds only the grid's HTML
        ' under a fixed file name.
        Response.Clear()
        Response.AddHeader("content-disposition", "attachment;filename=FileName.xls")
        Response.Charset = ""
        Response.ContentType = "application/vnd.xls"
        Dim stringWrite As New StringWriter()
        Dim htmlWrite As New HtmlTextWriter(stringWrite)
        GridView1.RenderControl(htmlWrite)
        Response.Write(stringWrite.ToString())
        Response.End()

        GridView1.AllowPaging = True

    End Sub

    ''' <summary>
    ''' Each entry is "NodeID-description". The ID is later recovered by splitting at the first
    ''' hyphen, so node 12 with description "Pump" gives "12-Pump", which yields "12". There is no
    ''' try here, so a database error leaves this method unhandled. No rows leaves the dropdown
    ''' empty.
    ''' </summary>
    Private Sub FillNodeList()
        Dim connectionString As String = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim sql As String = ""
        Dim NodeList As String = ""

        sql = "SELECT [NodeID],[description] FROM [WGRData].[dbo].[Nodesettings]"

        Using connection As New SqlConnection(connectionString)
            connection.Open()
            Dim command As SqlCommand = New SqlCommand(sql, connection)
            Dim reader As SqlDataReader = command.ExecuteReader()

            If reader.HasRows = False Then
                Return
            End If

            While reader.Read()
                NodeList = reader(0) & "-" & reader(1)
                StartNodeID_DropDownList.Items.Add(NodeList)
            End While

            connection.Close()
        End Using
    End Sub

    Public Overrides Sub VerifyRenderingInServerForm(control As Control)
        ' Required method override to enable calling GridView1.RenderControl by the export button
    End Sub

    ''' <summary>
    ''' Appends the selected node's ID after a comma without checking for duplicates, so adding the
    ''' same node twice lists it twice.
    ''' </summary>
    Protected Sub AddNode_Button_Click(sender As Object, e As EventArgs) Handles AddNode_Button.Click
        If SelectedNodeID_TextBox.Text <> "" Then
            SelectedNodeID_TextBox.Text = SelectedNodeID_TextBox.Text & "," & StartNodeID_DropDownList.Text.Split("-"c)(0)
        Else
            SelectedNodeID_TextBox.Text = StartNodeID_DropDownList.Text.Split("-"c)(0)
        End If

    End Sub

    ''' <summary>
    ''' The grid is bound to a DataTable that is not kept between requests. The query is therefore
    ''' rerun for the new page with the text boxes' current values, and the list check is skipped.
    ''' </summary>
    Protected Sub GridView1_PageIndexChanging(sender As Object, e As GridViewPageEventArgs) Handles GridView1.PageIndexChanging

        GridView1.PageIndex = e.NewPageIndex

        Update()

    End Sub

    Protected Sub AllNodes_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles AllNodes_CheckBox.CheckedChanged
        ' When checked with a non-empty dropdown, this lists every dropdown ID in dropdown order.
        ' Unchecking it, or an empty dropdown, clears the list.
        If AllNodes_CheckBox.Checked = True AndAlso StartNodeID_DropDownList.Items.Count > 0 Then

            SelectedNodeID_TextBox.Text = ""

            Dim j As Integer
            Dim NodeList As String
            NodeList = ""

            NodeList = StartNodeID_DropDownList.Items(0).Text.Split("-"c)(0)

            For j = 1 To StartNodeID_DropDownList.Items.Count - 1 Step 1
                NodeList = NodeList & "," & StartNodeID_DropDownList.Items(j).Text.Split("-"c)(0)
            Next

            SelectedNodeID_TextBox.Text = NodeList

        Else
            SelectedNodeID_TextBox.Text = ""

        End If

    End Sub
End Class
