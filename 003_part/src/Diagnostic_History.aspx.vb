' Lets a user pick node IDs and a time window, queries the Diagnostic table, shows the rows in
' GridView1 and can send the grid as an Excel-typed HTML download. Node IDs build up as
' comma-separated text, either from the Add button or from the all-nodes checkbox.
' CGlobal.GetNodeList parses that text, and each ID is bound as its own parameter. Update sets
' GridView1.DataSource to a DataTable. The paging, sorting and export handlers call Update first,
' then rebind through SortDataTable, which orders rows from the column and direction kept in
' ViewState.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class Diagnostic_History
    Inherits System.Web.UI.Page


    Private SortField As String
    Private SortType As String
    ''' <summary>
    ''' Supplies the node-list parsing and the event-log writing used by Update.
    ''' </summary>
    Dim globalObject As New CGlobal
    Protected Sub Update_Button_Click(ByVal sender As Object, _
        ByVal e As EventArgs) Handles Update_Button.Click

        ' Reruns the query with the sort values currently held in Session.
        Update(Session("SortField"), Session("SortType"))
    End Sub
    ''' <summary>
    ''' Rejects empty text and text ending in a comma: "3,5," splits into {"3","5",""}, so it
    ''' returns False, while "3,5" returns True.
    ''' </summary>
    Private Function IsNodeIdListValid() As Boolean
        Dim valid As Boolean
        If (SelectedNodeID_TextBox.Text <> "") Then
            Dim s = SelectedNodeID_TextBox.Text.Split(","c)
            If (s(s.Length - 1) = "") Then
                valid = False
            Else
                valid = True
            End If
        Else
            valid = False
        End If

        Return valid
    End Function
    Private Sub Update(ByVal Sortfield1 As String, ByVal Sorttype1 As String)

        Dim con As SqlConnection
        Dim connectionString = System.Configuration.ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim cmd As SqlCommand
        Dim sql As String = ""
        ' Only this parameter gets the NodeID default; the SQL below always orders by timestamp
        ' descending, and the grid order comes from SortDataTable.
        If (Sortfield1 = "") Then
            Sortfield1 = "NodeID"
        End If

        If (SortType = "") Then
            SortType = "ASC"
        End If
        con = Nothing
        Try
            Dim nodeIds = globalObject.GetNodeList(SelectedNodeID_TextBox.Text)
            ' Builds one placeholder per ID, so three IDs give "@NodeID0,@NodeID1,@NodeID2" for
            ' the IN list.
            Dim NodeIdParameters As String = ""
            If Not nodeIds Is Nothing Then
                For i As Integer = 0 To nodeIds.Count - 1
                    If NodeIdParameters <> "" Then
                        NodeIdParameters += ",@NodeID" & i.ToString()
                    Else
                        NodeIdParameters = "@NodeID" & i.ToString()
                    End If
                Next

            End If
            ' With no parsed IDs, the query returns every node's rows inside the time window.
            If NodeIdParameters <> "" Then
                sql = "Select * from WGRData.dbo.Diagnostic where NodeID in (" + NodeIdParameters + ") and " + _
                    " Timestamp between @StartDT and " + _
                    "@EndDT ORDER by [timestamp] DESC"

            Else
                sql = "Select * from WGRData.dbo.Diagnostic where Timestamp between @StartDT" + _
                       " and " + "@EndDT ORDER by [timestamp] DESC"
            End If

            con = New SqlConnection(connectionString)
            con.Open()
            cmd = New SqlCommand(sql, con)
            ' The dates are read in the web server's culture and sent as dates. Text that is no date
            ' ends up in the Catch block, which shows the generic message.
            cmd.Parameters.AddWithValue("@StartDT", CDate(StartDT_TextBox.Text))
            cmd.Parameters.AddWithValue("@EndDT", CDate(EndDT_TextBox.Text))
            If Not nodeIds Is Nothing Then
                ' Uses the same index loop as the placeholder builder, so each "@NodeID" & i name
                ' matches its placeholder.
                For i As Integer = 0 To nodeIds.Count - 1
                    cmd.Parameters.AddWithValue("@NodeID" & i.ToString(), nodeIds(i))
                Next
            End If
            Dim Dr As SqlDataReader = cmd.ExecuteReader()
            Dim Dt As DataTable = New DataTable()
            ' Load reads every row into memory, so the reader can be closed before binding.
            Dt.Load(Dr)
            Dr.Close()
            GridView1.DataSource = Dt
            GridView1.DataBind()
            con.Close()
        Catch ex As Exception
            ' Any failure, including a parse or connection error, is logged and replaced by a
            ' generic message; the grid keeps whatever it had bound before.
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            ErrorDisplay_Label.Text = "Please verify the input and try again."
            If Not con Is Nothing Then
                con.Close()
            End If
        End Try
    End Sub
    Protected Sub Page_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Runs when the page object is disposed at the end of a request, so later postbacks read
        ' empty sort values from Session unless Sorting sets them again in that request.
        Session("SortField") = ""
        Session("SortType") = ""

    End Sub


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ' The default window is the last two hours, converted to text in the server's culture;
            ' Update later reads it back with CDate.
            StartDT_TextBox.Text = DateTime.Now.AddHours(-2)
            EndDT_TextBox.Text = DateTime.Now

            FillNodeList()

            Session("SortField") = "NodeID"
            Session("SortType") = "ASC"
        End If
        ' Cleared on every request, so an error message shows only for the request that failed.
        ErrorDisplay_Label.Text = ""
        
    End Sub
    Protected Sub Export_Button_Click(ByVal sender As Object, _
        ByVal e As EventArgs) Handles Export_Button.Click

        GridView1.AllowPaging = False ' This is important to export all the data to excel. Not just the current page

        Update(Session("SortField"), Session("SortType"))
        ' Passes True so the export keeps the stored sort direction instead of toggling it.
        GridView1.DataSource = SortDataTable(DirectCast(GridView1.DataSource, DataTable), True)
        GridView1.DataBind()

        Response.Clear()
        ' The download name is fixed, and the content is the grid's rendered HTML, not a native
        ' spreadsheet.
        Response.AddHeader("content-disposition", _
            "attachment;filename=FileName.xls")
        Response.Charset = ""
        Response.ContentType = "application/vnd.xls"

        Dim stringWrite As StringWriter = New StringWriter()
        Dim htmlWrite As HtmlTextWriter = _
            New HtmlTextWriter(stringWrite)
        ' Rendering a server control outside a form needs the empty VerifyRenderingInServerForm
        ' override below.
        GridView1.RenderControl(htmlWrite)
        Response.Write(stringWrite.ToString())
        Response.End()

        GridView1.AllowPaging = True ' Turn Paging on again
    End Sub

    Private Sub FillNodeList()
        Dim sql As String
        Dim constr As String
        Dim cmd As SqlCommand
        Dim listItem As String
        Dim reader As SqlDataReader
        constr = Configuration.ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        sql = ""
        listItem = ""
        ' Each item becomes "NodeID-description". The Add button and the checkbox later take the
        ' part before the first hyphen, so "12-Pump A" yields "12".
        sql = "SELECT [NodeID],[description] FROM [WGRData].[dbo].[Nodesettings]"
        Using con As SqlConnection = New SqlConnection(constr)
            con.Open()
            cmd = New SqlCommand(sql, con)
            reader = cmd.ExecuteReader()
            ' With no rows the list stays empty; the Using block still disposes the connection on
            ' this early exit.
            If Not reader.HasRows Then
                Exit Sub
            Else
                While reader.Read()
                    listItem = reader(0) & "-" & reader(1)
                    StartNodeID_DropDownList.Items.Add(listItem)
                End While
            End If
            con.Close()
        End Using
    End Sub
    Public Overrides Sub VerifyRenderingInServerForm(ByVal control As Control)
    End Sub
    Protected Sub AddNode_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddNode_Button.Click
        If Me.SelectedNodeID_TextBox.Text <> "" Then
            ' Appends the chosen ID after a comma, so repeated clicks give "3,5,7"; duplicates are
            ' not filtered.
            Me.SelectedNodeID_TextBox.Text = Me.SelectedNodeID_TextBox.Text + "," + Me.StartNodeID_DropDownList.Text.Split("-"c)(0)
        Else
            Me.SelectedNodeID_TextBox.Text = Me.StartNodeID_DropDownList.Text.Split("-"c)(0)
        End If
    End Sub

    Protected Sub GridView1_PageIndexChanging(ByVal sender As Object, _
    ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles GridView1.PageIndexChanging

        ' The new page index must be set before Update rebinds, or the old page would render.
        GridView1.PageIndex = e.NewPageIndex

        Update(Session("SortField"), Session("SortType"))
        GridView1.DataSource = SortDataTable(DirectCast(GridView1.DataSource, DataTable), True)
        GridView1.DataBind()

    End Sub
    Protected Sub AllNodes_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AllNodes_CheckBox.CheckedChanged
        ' Checked with items present, it rebuilds the whole list from every dropdown entry.
        ' Unchecked, or with an empty dropdown, it clears the selection.
        If Me.AllNodes_CheckBox.Checked AndAlso Me.StartNodeID_DropDownList.Items.Count > 0 Then
            Me.SelectedNodeID_TextBox.Text = ""
            Dim listTemp As String = ""
            listTemp = Me.StartNodeID_DropDownList.Items(0).Text.Split("-"c)(0)
            For i As Integer = 1 To Me.StartNodeID_DropDownList.Items.Count - 1
                listTemp = listTemp + "," + Me.StartNodeID_DropDownList.Items(i).Text.Split("-"c)(0)
            Next
            Me.SelectedNodeID_TextBox.Text = listTemp
        Else
            Me.SelectedNodeID_TextBox.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' A null table gives an empty view. An empty stored expression leaves rows in query order.
    ''' True reuses the stored direction, and False flips it through GetSortDirection.
    ''' </summary>
    Protected Function SortDataTable(ByVal dataTable As DataTable, ByVal isPageIndexChanging As Boolean) As DataView
        If Not dataTable Is Nothing Then
            Dim dataView As New DataView(dataTable)
            If GridViewSortExpression <> String.Empty Then
                If isPageIndexChanging Then
                    dataView.Sort = String.Format("{0} {1}", GridViewSortExpression, GridViewSortDirection)
                Else
                    dataView.Sort = String.Format("{0} {1}", GridViewSortExpression, GetSortDirection())
                End If
            End If
            Return dataView
        Else
            Return New DataView()
        End If

    End Function
    Protected Sub GridView1_Sorting(ByVal sender As Object, ByVal e As GridViewSortEventArgs) Handles GridView1.Sorting
        GridViewSortExpression = e.SortExpression
        ' Session receives the direction before the flip that SortDataTable(…, False) performs.
        Session("SortField") = e.SortExpression
        Session("SortType") = GridViewSortDirection
        ' The current page is kept and restored after DataBind, so sorting does not jump back to
        ' the first page.
        Dim pageIndex As Integer = GridView1.PageIndex
        Update(Session("SortField"), Session("SortType"))
        GridView1.DataSource = SortDataTable(DirectCast(GridView1.DataSource, DataTable), False)
        GridView1.DataBind()
        GridView1.PageIndex = pageIndex
    End Sub
    Private Property GridViewSortDirection() As String
        Get
            ' Falls back to "ASC" when ViewState has no direction, so the first sort on a page
            ' starts from ascending.
            Return CStr(IIf(ViewState("SortDirection") = Nothing, "ASC", ViewState("SortDirection")))
        End Get
        Set(ByVal value As String)
            ViewState("SortDirection") = value
        End Set
    End Property

    Private Property GridViewSortExpression() As String
        Get
            Return CStr(IIf(ViewState("SortExpression") = Nothing, String.Empty, ViewState("SortExpression")))
        End Get
        Set(ByVal value As String)
            ViewState("SortExpression") = value
        End Set
    End Property

    ''' <summary>
    ''' Flips the stored direction and returns the new value. From the default "ASC", the first sort
    ''' click returns "DESC" and the second returns "ASC".
    ''' </summary>
    Private Function GetSortDirection() As String
        ' By default, set the sort direction to ascending.
        Dim newSortDirection As String = "ASC"
        Select Case GridViewSortDirection
            Case "ASC"
                GridViewSortDirection = "DESC"
            Case "DESC"
                GridViewSortDirection = "ASC"
        End Select
        ' Return the sort direction.
        Return GridViewSortDirection
    End Function
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload

    End Sub
End Class
