' Shows sensor readings for a chosen set of nodes and time window in a paged, sortable grid, and
' can send the grid as a spreadsheet download. On the first request, Page_Load fills the time
' window with the last two hours, fills the node drop-down from the node settings table and sets
' the Session sort keys. AddNode and AllNodes build a comma-separated node ID list in
' SelectedNodeID_TextBox. The Update button, paging, sorting and export all run Update, which
' queries the readings and binds GridView1. Paging, sorting and export then bind GridView1 again
' through SortDataTable, whose sort column and direction are kept in ViewState.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class Table_ST
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below can attach to these controls' events.
    ''' </summary>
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

    ''' <summary>
    ''' A new page object is built for each request, so these fields start empty every time; sort
    ''' state that must outlive a postback is kept in Session and ViewState.
    ''' </summary>
    Private SortField As String
    Private SortType As String
    ''' <summary>
    ''' Used for logging, event-log writes, the error text shown to the user, and parsing the node
    ''' ID text into integers.
    ''' </summary>
    Dim globalObject As New CGlobal

    ''' <summary>
    ''' The query runs only when the node list passes IsNodeIdListValid; an invalid list leaves the
    ''' grid unchanged and shows no message.
    ''' </summary>
    Protected Sub Update_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Update_Button.Click

        globalObject.Log("Enter Update_Button_Click()", "WGRWebApp", "Table.aspx.vb")

        If IsNodeIdListValid() Then

            Update(Session("SortField"), Session("SortType"))

            globalObject.Log("Exit Update_Button_Click()", "WGRWebApp", "Table.aspx.vb")
        End If

    End Sub

    ''' <summary>
    ''' Only the last comma-separated item is checked: "3,7" gives True, while "3,7," splits into
    ''' "3", "7" and "", so it gives False; empty text also gives False.
    ''' </summary>
    Private Function IsNodeIdListValid() As Boolean

        If SelectedNodeID_TextBox.Text <> "" Then

            Dim spNodeIdList() As String = SelectedNodeID_TextBox.Text.Split(",")
            Dim lastItem As String = spNodeIdList(spNodeIdList.Length - 1)
            If lastItem = "" Then

                Return False

            Else
                Return True
            End If
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' The grid rows come back in the fixed ORDER BY of the query, and any column sorting the user
    ''' picked is applied afterwards by callers through SortDataTable.
    ''' </summary>
    Private Sub Update(ByVal Sortfield1 As String, ByVal Sorttype1 As String)

        Dim connectionString As String = System.Configuration.ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim i As Integer
        Dim query As String = ""

        If Sortfield1 = "" Then
            Sortfield1 = "NodeID"
        End If

        ' This checks and sets the SortType field, not the Sorttype1 parameter.
        If SortType = "" Then
            SortType = "ASC"
        End If

        ' With no nodes selected it returns before connecting, so GridView1 keeps whatever it was
        ' last bound to.
        If SelectedNodeID_TextBox.Text = "" Then

            Exit Sub
        End If


        Dim NodeList As List(Of Integer)
        NodeList = globalObject.GetNodeList(SelectedNodeID_TextBox.Text)

        Dim NodeListStr As String = ""
        Try


            ' Joins the IDs into the text of the IN list, so [3, 7] becomes "3,7".
            For i = 0 To NodeList.Count - 1

                If NodeListStr <> "" Then
                    NodeListStr &= "," & NodeList(i)
                Else
                    NodeListStr = NodeList(i)
                End If


            Next

            ' The node IDs are placed in the query text, while the two dates go in as parameters.
            query = "Select NodeID, TimeStamp,Reading3, Reading4,Reading5, [Index], Description from dbo.WTR2Readings_engValue   where NodeID in (" & NodeListStr & ") and  [Timestamp] between @StartDT and @EndDT ORDER by NodeID ASC,[timestamp] DESC"

            Using connection As New SqlConnection(connectionString)

                connection.Open()

                Dim command As New SqlCommand(query, connection)
                ' The dates are read in the web server's culture and sent as dates. BETWEEN
                ' includes both ends.
                command.Parameters.AddWithValue("@StartDT", CDate(StartDT_TextBox.Text))
                command.Parameters.AddWithValue("@EndDT", CDate(EndDT_TextBox.Text))

                ' The reader is loaded into a DataTable and closed before binding, so the grid
                ' works from rows held in memory.
                Dim reader As SqlDataReader = command.ExecuteReader()

                Dim myDT As New DataTable
                myDT.Load(reader)
                reader.Close()

                ' Binding a DataTable lets the callers pass GridView1.DataSource back to
                ' SortDataTable, which takes a DataTable.
                GridView1.DataSource = myDT
                GridView1.DataBind()

                connection.Close()

            End Using
        Catch ex As Exception
            ' On any failure the user sees only the generic globalObject.Error_Message, while the
            ' exception text goes to the event log and the app log.
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            ErrorDisplay_Label.Text = globalObject.Error_Message
            globalObject.Log(ex.Message, "WGRWebApp", "Table_Freezer.aspx.vb")
        End Try

    End Sub

    ''' <summary>
    ''' Clears the Session sort keys when the page object raises Disposed; Update then falls back to
    ''' sorting on "NodeID".
    ''' </summary>
    Protected Sub Page_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        Session("SortField") = ""
        Session("SortType") = ""

    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        ' Defaults are set only on the first request, so values the user edits survive postbacks.
        If Not IsPostBack Then

            ' The Date is turned into text in the server's culture, which matches the CDate calls
            ' that read these boxes back in Update.
            StartDT_TextBox.Text = Date.Now.AddHours(-2)

            EndDT_TextBox.Text = Date.Now

            FillNodeList()

            Session("SortField") = "NodeID"
            Session("SortType") = "ASC"
        End If

        ' Cleared on every request, so an error message shows only in the response of the request
        ' that set it.
        ErrorDisplay_Label.Text = ""

    End Sub

    Protected Sub Export_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Export_Button.Click

        globalObject.Log("Enter Export_Button_Click()", "WGRWebApp", "Table.aspx.vb")
        Try

            ' Paging is turned off so that the rendered grid holds every row, not just the current
            ' page.
            GridView1.AllowPaging = False
            Update(Session("SortField"), Session("SortType"))
            ' True keeps the stored sort direction rather than flipping it.
            GridView1.DataSource = SortDataTable(GridView1.DataSource, True)
            GridView1.DataBind()

            Response.Clear()
            ' The grid's HTML is sent with a spreadsheet content type under a fixed file name.
            Response.AddHeader("content-disposition", "attachment;filename=FileName.xls")
            Response.Charset = ""
            Response.ContentType = "application/vnd.xls"

            Dim stringWrite As New StringWriter()
            Dim htmlWrite As New HtmlTextWriter(stringWrite)
            ' Rendering the grid outside the page's form depends on the empty
            ' VerifyRenderingInServerForm override below.
            GridView1.RenderControl(htmlWrite)
            Response.Write(stringWrite.ToString())
            ' Response.End ends the request by raising ThreadAbortException; the When filter keeps
            ' the Catch block from treating that as an error.
            Response.End()

            GridView1.AllowPaging = True
            globalObject.Log("exit Export_Button_Click()", "WGRWebApp", "Table.aspx.vb")

        Catch ex As Exception When Not TypeOf ex Is System.Threading.ThreadAbortException
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            ErrorDisplay_Label.Text = globalObject.Error_Message
            globalObject.Log(ex.Message, "WGRWebApp", "Table.aspx.vb")

        End Try

        globalObject.Log("Exit Export_Button_Click()", "WGRWebApp", "Table.aspx.vb")

    End Sub

    ''' <summary>
    ''' Only rows whose DeviceID equals their NodeID are listed, as text like "5-Pump"; AddNode and
    ''' AllNodes later take the part before the first "-".
    ''' </summary>
    Private Sub FillNodeList()
        StartNodeID_DropDownList.Items.Clear()

        Dim connectionString As String = System.Configuration.ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim query As String = ""
        Dim nodedetails As String = ""

        query = "SELECT [DeviceID],[description],[NodeID] FROM [WGRData].[dbo].[Nodesettings]"

        Try

            Using connection As New SqlConnection(connectionString)

                connection.Open()

                Dim command As New SqlCommand(query, connection)


                Dim reader As SqlDataReader = command.ExecuteReader()

                ' When the table has no rows, the drop-down stays empty; the Using block still
                ' disposes the connection on this early exit.
                If reader.HasRows = False Then
                    Exit Sub
                End If

                While reader.Read

                    If reader(0) = reader(2) Then

                        nodedetails = reader(0) & "-" & reader(1)
                        StartNodeID_DropDownList.Items.Add(nodedetails)


                    End If

                End While

                connection.Close()
            End Using


        Catch ex As Exception
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            ErrorDisplay_Label.Text = globalObject.Error_Message
            globalObject.Log(ex.Message, "WGRWebApp", "Table.aspx.vb")
        End Try

    End Sub

    ''' <summary>
    ''' Left empty so that RenderControl in Export_Button_Click does not fail for a grid rendered
    ''' outside a server form.
    ''' </summary>
    Public Overrides Sub VerifyRenderingInServerForm(ByVal control As Control)
    End Sub

    ''' <summary>
    ''' With "3" in the box and "7-B" selected, the text becomes "3,7"; duplicates are not checked.
    ''' With an empty drop-down the appended part is "", so "3" becomes "3,", which
    ''' IsNodeIdListValid then rejects.
    ''' </summary>
    Protected Sub AddNode_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddNode_Button.Click

        If SelectedNodeID_TextBox.Text <> "" Then
            SelectedNodeID_TextBox.Text = SelectedNodeID_TextBox.Text & "," & StartNodeID_DropDownList.Text.Split("-")(0)
        Else
            SelectedNodeID_TextBox.Text = StartNodeID_DropDownList.Text.Split("-")(0)
        End If

    End Sub

    ''' <summary>
    ''' The new page index is set before the data is reloaded and sorted again with the stored
    ''' direction, so the new page shows rows in the current sort order.
    ''' </summary>
    Protected Sub GridView1_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs) Handles GridView1.PageIndexChanging
        ' raise when the Page Number is cilcked
        GridView1.PageIndex = e.NewPageIndex
        Update(Session("SortField"), Session("SortType"))
        GridView1.DataSource = SortDataTable(GridView1.DataSource, True)
        GridView1.DataBind()
    End Sub

    ''' <summary>
    ''' Checking replaces the list with every ID in the drop-down; unchecking, or checking while the
    ''' drop-down is empty, clears the list.
    ''' </summary>
    Protected Sub AllNodes_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AllNodes_CheckBox.CheckedChanged

        If AllNodes_CheckBox.Checked AndAlso StartNodeID_DropDownList.Items.Count > 0 Then
            SelectedNodeID_TextBox.Text = ""
            Dim i As Integer
            Dim Nodeid_str As String = ""
            ' With items "3-A" and "7-B" the result is "3,7".
            Nodeid_str = StartNodeID_DropDownList.Items(0).Text.Split("-")(0)
            For i = 1 To StartNodeID_DropDownList.Items.Count - 1
                Nodeid_str = Nodeid_str & "," & StartNodeID_DropDownList.Items(i).Text.Split("-")(0)
            Next

            SelectedNodeID_TextBox.Text = Nodeid_str
        Else
            SelectedNodeID_TextBox.Text = ""
        End If

    End Sub
    ''' <summary>
    ''' No sort is applied until a sort expression has been stored. True reuses the stored
    ''' direction, and False flips it: with "TimeStamp" stored as ASC, False gives "TimeStamp DESC".
    ''' A Nothing table gives an empty view.
    ''' </summary>
    Protected Function SortDataTable(ByVal dataTable As DataTable, ByVal isPageIndexChanging As Boolean) As DataView
        If dataTable IsNot Nothing Then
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
    Protected Sub GridView1_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles GridView1.RowDataBound

    End Sub

    ''' <summary>
    ''' Session("SortType") gets the direction as it was before this click, because the flip happens
    ''' later in SortDataTable. The page index is saved before binding and put back afterwards.
    ''' </summary>
    Protected Sub GridView1_Sorting(ByVal sender As Object, ByVal e As GridViewSortEventArgs) Handles GridView1.Sorting
        GridViewSortExpression = e.SortExpression
        Session("SortField") = e.SortExpression
        Session("SortType") = GridViewSortDirection
        Dim pageIndex As Integer = GridView1.PageIndex
        Update(Session("SortField"), Session("SortType"))
        GridView1.DataSource = SortDataTable(GridView1.DataSource, False)
        GridView1.DataBind()
        GridView1.PageIndex = pageIndex

    End Sub
    ''' <summary>
    ''' Kept in ViewState so the direction survives postbacks; it reads as "ASC" until it is set.
    ''' </summary>
    Private Property GridViewSortDirection() As String
        Get
            Return CStr(IIf(ViewState("SortDirection") = Nothing, "ASC", ViewState("SortDirection")))
        End Get
        Set(ByVal value As String)
            ViewState("SortDirection") = value
        End Set
    End Property
    ''' <summary>
    ''' Reads as an empty string until a column header is clicked, and SortDataTable skips sorting
    ''' while it is empty.
    ''' </summary>
    Private Property GridViewSortExpression() As String
        Get
            Return CStr(IIf(ViewState("SortExpression") = Nothing, String.Empty, ViewState("SortExpression")))
        End Get
        Set(ByVal value As String)

            ViewState("SortExpression") = value
        End Set
    End Property
    ''' <summary>
    ''' Each call flips the stored value, ASC to DESC or DESC to ASC, and returns the new one; any
    ''' other value is returned unchanged.
    ''' </summary>
    Private Function GetSortDirection() As String
        Select Case GridViewSortDirection
            Case "ASC"
                GridViewSortDirection = "DESC"
            Case "DESC"
                GridViewSortDirection = "ASC"
        End Select
        Return GridViewSortDirection
    End Function


    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Unload

    End Sub


End Class
