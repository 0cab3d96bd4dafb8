' Shows alarm history for chosen nodes. The page lists nodes from the Nodesettings table and lets
' the user build a comma-separated ID list. It then queries readings whose control-limit flags
' were raised inside a date window. Update runs the query and binds the result to GridView1;
' paging, sorting and export each call Update again and then reorder the fresh DataTable through
' SortDataTable. Sort column and direction live in ViewState, so they persist across postbacks,
' while the Session sort values are reset on every load. Export renders the grid to HTML and sends
' it as a spreadsheet download.
Imports System
Imports System.Collections.Generic
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Configuration
Imports System.Web.UI
Imports System.Data
Imports System.IO
Imports System.Data.Sql
Imports System.Data.SqlClient
Partial Class AlarmHistory_ST
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' A new instance is made with each page object and is used for logging, event-log writes,
    ''' parsing the typed node list and the error text shown to the user.
    ''' </summary>
    Private globalObject As New CGlobal
    Private SortField As String
    Private SortType As String
    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        globalObject.Log("Enter Page_Load()", "TALVITRAWebApp", "AlarmHistory.aspx.vb")
        If Not IsPostBack Then
            FillNodeList()
            ' Assigning a Date to Text converts it with the current culture, and Update reads it
            ' back with CDate under the same culture, so the default window is the last two hours.
            StartDT_TextBox.Text = Date.Now.AddHours(-2.0)
            EndDT_TextBox.Text = Date.Now

        End If
        ' This runs on every request, and Page_Load runs before control event handlers, so the
        ' button handlers always pass NodeID and ASC to Update.
        Session("SortField") = "NodeID"
        Session("SortType") = "ASC"
        ErrorDisplay_Label.Text = ""
    End Sub
    Private Sub FillNodeList()
        Dim cmd As SqlCommand
        Dim reader As SqlDataReader
        Dim csName As String = ConfigurationManager.ConnectionStrings("TALVITRADataConnectionString").ConnectionString
        Dim SqlText As String = ""

        Dim ValueStr As String = ""
        ' Each row becomes one dropdown item of the form "NodeID-description", which AddNode and
        ' AllNodes split back apart.
        SqlText = "SELECT [NodeID],[description] FROM [TALVITRAData].[dbo].[Nodesettings]"
        Using conn = New SqlConnection(csName)
            conn.Open()
            cmd = New SqlCommand(SqlText, conn)
            reader = cmd.ExecuteReader()
            ' With no rows the dropdown stays empty, and leaving through Exit Sub still disposes
            ' the connection because it is inside Using.
            If Not reader.HasRows Then

                Exit Sub
            End If
            While reader.Read
                ValueStr = reader(0) & "-" & reader(1)
                StartNodeID_DropDownList.Items.Add(ValueStr)
            End While
            conn.Close()
        End Using
    End Sub
    Protected Sub Update_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Update_Button.Click
        globalObject.Log("Enter Update_Button_Click()", "TALVITRAWebApp", "Table.aspx.vb")

        ' Stops before querying when the list is empty or ends with a comma, so a half-typed entry
        ' never reaches the SQL IN clause.
        If Not IsNodeIdListValid() Then
            Exit Sub
        End If
        Update(Session("SortField"), Session("SortType"))
        globalObject.Log("Exit Update_Button_Click()", "TALVITRAWebApp", "Table.aspx.vb")
    End Sub
    ''' <summary>
    ''' Only the last element is checked: "3,5" is valid, while "3,5," splits into a trailing empty
    ''' element and is rejected.
    ''' </summary>
    Private Function IsNodeIdListValid() As Boolean
        Dim IsValidFlg As Boolean = False
        Dim NodesArr As String()
        If SelectedNodeID_TextBox.Text <> "" Then
            NodesArr = SelectedNodeID_TextBox.Text.Split(",")
            If NodesArr(NodesArr.Length - 1) = "" Then
                IsValidFlg = False
            Else
                IsValidFlg = True
            End If
        Else
            IsValidFlg = False
        End If
        Return IsValidFlg
    End Function
    Protected Sub Page_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Session("SortField") = ""
        Session("SortType") = ""
    End Sub
    Private Sub Update(ByVal Sortfield1 As String, ByVal Sorttype1 As String)

        Dim csName As String = ConfigurationManager.ConnectionStrings("TALVITRADataConnectionString").ConnectionString
        Dim i As Integer
        Dim SqlText As String = ""
        Dim NodeList As String = ""
        Dim ReadingSortField As String = ""
        If Sortfield1 = "" Then Sortfield1 = "NodeID"
        If SortType = "" Then SortType = "ASC"
        If SelectedNodeID_TextBox.Text = "" Then
            Exit Sub
        End If

        ' The ID list comes back as integers from the helper, and these are joined into the
        ' comma-separated text used in the IN clause below.
        Dim NodeIDList As List(Of Integer) = globalObject.GetNodeList(Me.SelectedNodeID_TextBox.Text)

        NodeList = ""
        Try

            For i = 0 To NodeIDList.Count - 1

                If NodeList <> "" Then
                    NodeList = NodeList & "," & NodeIDList(i)
                Else
                    NodeList = NodeIDList(i)
                End If

            Next
            ' Each status column checks the upper flag first, so a row with both flags TRUE
            ' reports "Upper Ctrl Limit". The WHERE clause keeps only rows where at least one flag
            ' is TRUE. The query's own order is NodeID then newest first; any column sort is
            ' applied later by SortDataTable.
            SqlText = "select NodeID,[TimeStamp],Reading3,Reading4,Reading5,[description], CASE When Above_UCL3='TRUE' THEN 'Upper Ctrl Limit' WHEN Below_LCL3='TRUE' THEN 'Lower Ctrl Limit' else ''end as InletStatus, CASE When Above_UCL4='TRUE' THEN 'Upper Ctrl Limit' WHEN Below_LCL4='TRUE' THEN 'Lower Ctrl Limit' else ''end as OutletStatus, CASE When Above_UCL5='TRUE' THEN 'Upper Ctrl Limit' WHEN Below_LCL5='TRUE' THEN 'Lower Ctrl Limit' else ''end as DeltaStatus from WTR2Readings_engValue where (Above_UCL3='TRUE' or Below_LCL3='TRUE' or Above_UCL4='TRUE' or Below_LCL4='TRUE' or Above_UCL5='TRUE' or Below_LCL5='TRUE')  and  NodeID in (" & NodeList & ") and  [Timestamp] between @StartDT and @EndDT  order by NodeID ASC,[timestamp] DESC "
            Using conn = New SqlConnection(csName)
                conn.Open()
                Dim cmd As SqlCommand = New SqlCommand(SqlText, conn)
                ' CDate throws on an unparsable date; the Catch below then logs the message and
                ' shows the generic error instead of binding new data.
                cmd.Parameters.AddWithValue("@StartDT", CDate(StartDT_TextBox.Text))
                cmd.Parameters.AddWithValue("@EndDT", CDate(EndDT_TextBox.Text))
                Dim reader As SqlDataReader = cmd.ExecuteReader()
                Dim dt As New DataTable()
                dt.Load(reader)
                reader.Close()

                GridView1.DataSource = dt
                GridView1.DataBind()
                conn.Close()
            End Using


        Catch ex As Exception
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            globalObject.Log(ex.Message, "TALVITRAWebApp", "AlarmHistory.aspx.vb")
            ' On failure GridView1.DataSource is left as it was, so callers that pass it to
            ' SortDataTable may receive Nothing and get an empty view.
            ErrorDisplay_Label.Text = globalObject.Error_Message
            Return
        End Try
    End Sub
    Protected Sub Export_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Export_Button.Click
        globalObject.Log("Enter Export_Button_Click()", "TALVITRAWebApp", "AlarmHistory.aspx.vb")
        ' Paging is switched off first, so the rendered grid holds every matching row rather than
        ' one page.
        GridView1.AllowPaging = False
        Update(Session("SortField"), Session("SortType"))
        ' Passing True keeps the stored direction, so the export uses the order currently on
        ' screen.
        GridView1.DataSource = SortDataTable(DirectCast(GridView1.DataSource, DataTable), True)
        GridView1.DataBind()

        Response.Clear()
        Response.AddHeader("content-disposition", "attachment;filename=FileName.xls")
        Response.Charset = ""
        Response.ContentType = "application/vnd.xls"
        Dim stringWrite As New System.IO.StringWriter()
        Dim htmlWrite As New HtmlTextWriter(stringWrite)
        GridView1.RenderControl(htmlWrite)

        Response.Write(stringWrite.ToString())
        Response.End()


        GridView1.AllowPaging = True
        globalObject.Log("exit Export_Button_Click()", "TALVITRAWebApp", "Table.aspx.vb")
    End Sub
    ''' <summary>
    ''' The base page throws when a control renders outside a server form; this empty override lets
    ''' the export call RenderControl on the grid directly.
    ''' </summary>
    Public Overrides Sub VerifyRenderingInServerForm(ByVal control As Control)
    End Sub
    Protected Sub AddNode_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNode_Button.Click

        If SelectedNodeID_TextBox.Text <> "" Then

            ' Only the ID before the first "-" is appended, so a selection such as "12-Pump A"
            ' adds "12".
            SelectedNodeID_TextBox.Text = SelectedNodeID_TextBox.Text & "," & StartNodeID_DropDownList.Text.Split("-")(0)
        Else
            SelectedNodeID_TextBox.Text = StartNodeID_DropDownList.Text.Split("-")(0)
        End If
    End Sub
    Protected Sub GridView1_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles GridView1.PageIndexChanging
        GridView1.PageIndex = e.NewPageIndex
        Update(Session("SortField"), Session("SortType"))
        ' The column sort chosen earlier is applied again to the new page.
        GridView1.DataSource = SortDataTable(DirectCast(GridView1.DataSource, DataTable), True)
        GridView1.DataBind()
    End Sub

    ''' <summary>
    ''' Checking the box replaces any typed list with every dropdown ID in order; unchecking clears
    ''' the list entirely.
    ''' </summary>
    Protected Sub AllNodes_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllNodes_CheckBox.CheckedChanged
        Dim i As Integer
        Dim NodeList As String = ""
        If AllNodes_CheckBox.Checked = True AndAlso StartNodeID_DropDownList.Items.Count > 0 Then
            SelectedNodeID_TextBox.Text = ""
            ' Item text has the form "NodeID-description", and the ID is the part before the first
            ' "-".
            NodeList = StartNodeID_DropDownList.Items(0).Text.Split("-")(0)
            For i = 1 To StartNodeID_DropDownList.Items.Count - 1
                NodeList = NodeList & "," & StartNodeID_DropDownList.Items(i).Text.Split("-")(0)
            Next
            SelectedNodeID_TextBox.Text = NodeList
        Else
            SelectedNodeID_TextBox.Text = ""
        End If



    End Sub
    ''' <summary>
    ''' True reapplies the stored column and direction unchanged, as paging and export need. False
    ''' flips the direction first through GetSortDirection, so repeated header clicks alternate.
    ''' With no sort column stored, the view keeps the query's order, and a Nothing table yields an
    ''' empty view.
    ''' </summary>
    Protected Function SortDataTable(ByVal dataTable As DataTable, ByVal isPageIndexChanging As Boolean) As DataView

        If dataTable IsNot Nothing Then
            Dim dataView = New DataView(dataTable)

            'GridViewSortExpression will be the field whereby we need to do the sorting
            'to get the sort direction, GridViewSortDirection property have been created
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
        ' Session records the direction before the flip done in SortDataTable, while the ViewState
        ' value afterwards holds the direction actually applied.
        Session("SortField") = e.SortExpression
        Session("SortType") = GridViewSortDirection
        Dim PageNumber As Integer = GridView1.PageIndex
        Update(Session("SortField"), Session("SortType"))
        GridView1.DataSource = SortDataTable(DirectCast(GridView1.DataSource, DataTable), False)
        GridView1.DataBind()
        ' The page index is read before rebinding and set back afterwards, so a resort stays on
        ' the same page.
        GridView1.PageIndex = PageNumber
    End Sub

    Private Property GridViewSortDirection() As String
        Get
            ' An unset ViewState entry falls back to "ASC", which is why the first header click
            ' sorts descending.
            Return IIf(ViewState("SortDirection") = Nothing, "ASC", ViewState("SortDirection"))
        End Get
        Set(ByVal value As String)
            ViewState("SortDirection") = value
        End Set
    End Property

    Private Property GridViewSortExpression() As String
        Get
            Return IIf(ViewState("SortExpression") = Nothing, String.Empty, ViewState("SortExpression"))
        End Get
        Set(ByVal value As String)
            ViewState("SortExpression") = value
        End Set
    End Property
    ''' <summary>
    ''' Toggles the stored direction and returns the new one. For example, stored ASC becomes DESC
    ''' and DESC becomes ASC, while any other value is left unchanged and returned as is.
    ''' </summary>
    Private Function GetSortDirection() As String

        Dim result = GridViewSortDirection

        Select Case result
            Case "ASC"
                GridViewSortDirection = "DESC"
            Case "DESC"
                GridViewSortDirection = "ASC"
        End Select
        Return GridViewSortDirection

    End Function
End Class
