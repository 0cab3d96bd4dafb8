Imports System.Data.SqlClient
Imports Microsoft.Reporting.WebForms
Imports System.Web.UI
Imports System.Security.Permissions
Imports System.IO
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Dundas
Imports Dundas.Charting
Imports Dundas.Charting.WebControl
Imports Dundas.Utilities
Imports System.Drawing.Color
Imports System.Configuration
Imports System.Text

Partial Public Class Graph_Bat
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Helper used for logging, event-log writes, expanding the selected-node text into IDs,
    ''' counting status rows, compressing readings and resolving the image path. A new one is made
    ''' for each page instance.
    ''' </summary>
    Private globalObject As New CGlobal

    ''' <summary>
    ''' Runs on every request, postbacks included. The first load seeds a two-hour window ending now
    ''' and fills the node drop-down. After that, the zoom, cursor and axis settings are reapplied
    ''' each time. When the query string carries CR=1, the chart is built and saved to disk without
    ''' any user action.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ' The dates are stored as text in the current culture. AddNode and NodeOrderlist turn
            ' them back into dates with CDate, so whatever is typed here must parse the same way.
            StartDT_TextBox.Text = Now().AddHours(-2)
            EndDT_TextBox.Text = Now()
            FillNodeList()
        End If

        'Enable user zooming
        Chart1.AJAXZoomEnabled = True

        'Configure the cursors for both X and Y axis
        Chart1.ChartAreas("Default").CursorX.UserEnabled = True
        ' The X cursor is always user-enabled. Vertical zoom through the Y cursor is only on while
        ' this box is ticked.
        If YAXISZOOM_CheckBox.Checked = True Then
            Chart1.ChartAreas("Default").CursorY.UserEnabled = True
        Else
            Chart1.ChartAreas("Default").CursorY.UserEnabled = False
        End If


        'Enable state of the callback content for the chart
        Chart1.CallbackStateContent = CallbackStateContent.All

        'Configure chart's maximum and minimum
        If AutoScale_CheckBox.Checked = True OrElse Not IsNumeric(Min_TextBox.Text) OrElse Not IsNumeric(Max_TextBox.Text) Then
            ' NaN lets the chart derive the range from the data. A ticked auto-scale box, or a
            ' non-numeric min or max, falls back to auto for both ends; for example, Min "abc"
            ' with Max "15" still auto-scales.
            Chart1.ChartAreas("Default").AxisY.Minimum = Double.NaN
            Chart1.ChartAreas("Default").AxisY.Maximum = Double.NaN
        Else
            ' IsNumeric above guarantees both strings convert to Double here. Min and Max are not
            ' compared with each other.
            Chart1.ChartAreas("Default").AxisY.Minimum = Min_TextBox.Text
            Chart1.ChartAreas("Default").AxisY.Maximum = Max_TextBox.Text
        End If

        Chart1.ChartAreas("Default").AxisY.IntervalType = DateTimeIntervalType.Number
        Chart1.ChartAreas("Default").AxisX.IntervalType = DateTimeIntervalType.Days
        ' Cleared on every request so an old error does not linger. AddNode, NodeOrderlist and
        ' FillNodeList set it again when they fail.
        ErrorDisplay_Label.Text = ""

        Dim strQS_SID As String 'siteid
        Dim strQS_CR As String 'Create report
        Dim strQS_NID As String 'nodeid
        Dim strQS_FP As String 'image file path
        Dim strQS_SD As String 'start datetime
        Dim strQS_ED As String 'end datetime

        'get querystring values
        strQS_SID = Context.Request.QueryString("SID")
        strQS_NID = Context.Request.QueryString("NID")
        strQS_FP = Context.Request.QueryString("FP")
        strQS_SD = Context.Request.QueryString("SD")
        strQS_ED = Context.Request.QueryString("ED")

        'assign default values
        If strQS_NID = "" Then
            ' The default selection text is passed as it stands to the node-list parser through
            ' AddNode. These query-string values only matter when CR=1.
            strQS_NID = "1-255"
        End If
        If strQS_SID = "" Then
            strQS_SID = "0"
        End If
        If strQS_SD = "" Then
            ' Together these defaults cover the whole previous day, from midnight a day back to
            ' midnight today.
            strQS_SD = Now().AddDays(-1).Date
        End If
        If strQS_ED = "" Then
            strQS_ED = Now().Date
        End If

        'Create image
        strQS_CR = Context.Request.QueryString("CR")
        ' Only the exact value "1" triggers headless image creation. Any other value, or none,
        ' leaves the page interactive.
        If strQS_CR = "1" Then
            Me.CreateImage(strQS_SID, strQS_NID, strQS_FP, strQS_SD, strQS_ED)
        End If

    End Sub

    ''' <summary>
    ''' Writes the query-string values into the same text boxes the interactive controls use.
    ''' AddNode therefore reads them exactly as it would after a button click. The chart is built
    ''' from scratch before saving.
    ''' </summary>
    Private Sub CreateImage(ByVal SiteID As String, ByVal NodeID As String, ByVal FilePath As String, ByVal StartDate As String, ByVal EndDate As String)

        Call ClearAllGraph()
        StartDT_TextBox.Text = StartDate
        EndDT_TextBox.Text = EndDate
        SelectedNodeID_TextBox.Text = NodeID
        Call AddNode()

        Dim ImageFullPath As String
        ' For example, SID "3" and NID "5,7" give "NodeBatt_3_5,7.png".
        Dim ImageFileName As String = "NodeBatt_" & SiteID & "_" & NodeID & ".png"

        ' Refuses a name containing characters invalid in file names, or any directory part. This
        ' way SID and NID cannot redirect the file. The chart is already built at this point but
        ' is simply not saved.
        If ImageFileName.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 OrElse Path.GetFileName(ImageFileName) <> ImageFileName Then
            Exit Sub
        End If

        ' The image is kept inside the site's folder: FP names a folder under it.
        ImageFullPath = globalObject.GetPathInsideFolder(Request.PhysicalApplicationPath, FilePath & "\" & ImageFileName)
        ' Nothing from the helper means no path was resolved, and the save is skipped without any
        ' message.
        If ImageFullPath Is Nothing Then
            Exit Sub
        End If

        ' Renders whatever series AddNode added. If it found no rows or failed, an empty chart is
        ' written.
        Chart1.Save(ImageFullPath)

    End Sub
    ''' <summary>
    ''' Full rebuild: all series are removed, the zoom is reset, then every selected node is queried
    ''' again.
    ''' </summary>
    Protected Sub Add_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Add_Button.Click
        globalObject.Log("Enter Add_Button_Click()", "TALVITRAWebApp", "Graph_Bat.aspx.vb")
        Call ClearAllGraph()
        Call ResetGraph()
        Call AddNode()
        globalObject.Log("Exit Add_Button_Click()", "TALVITRAWebApp", "Graph_Bat.aspx.vb")
    End Sub

    ''' <summary>
    ''' Setting position and size to NaN drops any zoomed view, so each axis shows its full scale
    ''' again.
    ''' </summary>
    Private Sub ResetGraph()
        Chart1.ChartAreas("Default").AxisX.View.Position = Double.NaN
        Chart1.ChartAreas("Default").AxisX.View.Size = Double.NaN
        Chart1.ChartAreas("Default").AxisY.View.Position = Double.NaN
        Chart1.ChartAreas("Default").AxisY.View.Size = Double.NaN
    End Sub

    ''' <summary>
    ''' Central loader. It expands the selected-node text into IDs, orders them through
    ''' NodeOrderlist, then adds one line series named "NodeID n" per node from rows between the two
    ''' text-box dates. A series already on the chart is only re-enabled, not re-queried, so callers
    ''' wanting fresh data clear the chart first.
    ''' </summary>
    Private Sub AddNode()
        If SelectedNodeID_TextBox.Text = "" Then
            Exit Sub
        End If

        Dim TALVITRADataConnectionString As String = ConfigurationManager.ConnectionStrings("TALVITRADataConnectionString").ConnectionString
        Dim sqlquery As String = ""
        Dim dataseriestitle = ""

        Dim NodeIDList As List(Of Integer) = globalObject.GetNodeList(SelectedNodeID_TextBox.Text)
        ' The loop walks this ordered list, not NodeIDList. A node NodeOrderlist leaves out is
        ' never queried here.
        Dim NodeIDListOrder As List(Of Integer) = Me.NodeOrderlist(NodeIDList, StartDT_TextBox.Text, EndDT_TextBox.Text)
        ' The total covers all selected nodes together, so a single decision picks raw or
        ' compressed plotting for every series. For example, three nodes with 600 rows each total
        ' 1800, and all three are compressed.
        Dim rowcount As Integer = globalObject.GetTotalRowCountForNodeStatus(NodeIDList, StartDT_TextBox.Text, EndDT_TextBox.Text)

        Dim l As Integer = 0
        Dim NODEID As Integer = 0
        Dim dbConnection As SqlConnection = Nothing
        ' Shared by every node in the compressed branch and cleared before each fill.
        Dim MyBatteryVoltages As New Dictionary(Of DateTime, Double)

        Try
            dbConnection = New SqlConnection(TALVITRADataConnectionString)
            dbConnection.Open()

            ' One connection serves all nodes. Each reader is closed before the next command runs,
            ' because by default a connection allows one open reader at a time.
            For l = 0 To NodeIDListOrder.Count - 1

                NODEID = NodeIDListOrder(l)
                ' NODEID is an Integer, so concatenating it adds only digits; the dates travel as
                ' parameters.
                sqlquery = "SELECT [timestamp],[Expr1],[NodeID],[description] FROM [TALVITRAData].[dbo].[Node_status_and_health] where NodeID=" & NODEID & " and timestamp between @StartDT and @EndDT"

                dataseriestitle = "NodeID " & NODEID
                'If chart has already been added, skip
                If ContainsSeries("NodeID " & NODEID) > -1 Then
                    Chart1.Series("NodeID " & NODEID).Enabled = True
                Else
                    Dim Description As String = ""
                    Dim dbCommand As SqlCommand = New SqlCommand(sqlquery, dbConnection)
                    dbCommand.Parameters.AddWithValue("@StartDT", CDate(StartDT_TextBox.Text))
                    dbCommand.Parameters.AddWithValue("@EndDT", CDate(EndDT_TextBox.Text))
                    Dim reader As SqlDataReader = dbCommand.ExecuteReader()
                    ' A node with no rows in the window gets no series at all and so is absent
                    ' from the legend.
                    If reader.HasRows Then

                        Chart1.Series.Add(dataseriestitle)

                        Dim ReadingTime As DateTime
                        Dim Voltage As Double

                        Voltage = 0
                        'Max 1500 data points due to scalability issue, if it goes beyond 1500 points, group results
                        If rowcount < 1500 Then
                            Do While reader.Read()

                                Description = reader.Item(3)
                                ReadingTime = reader.Item(0)
                                Voltage = reader.Item(1)

                                'Add x,y values
                                Chart1.Series(dataseriestitle).Points.AddXY(ReadingTime, Voltage)

                            Loop
                        Else
                            ' Readings are keyed by timestamp. A later row with an already-seen
                            ' timestamp is dropped, keeping the first value the reader returned.
                            MyBatteryVoltages.Clear()
                            Do While reader.Read()

                                Description = reader.Item(3)
                                'Add x,y values
                                If MyBatteryVoltages.ContainsKey(reader.Item(0)) = False Then
                                    MyBatteryVoltages.Add(reader.Item(0), reader.Item(1))
                                End If

                            Loop

                            ' Bucket count handed to GetCompressedData. The points it returns are
                            ' plotted in the dictionary's enumeration order.
                            Dim buckets As Integer = 99

                            Dim MyCompressedBatteryVoltages As Dictionary(Of DateTime, Double)
                            MyCompressedBatteryVoltages = globalObject.GetCompressedData(MyBatteryVoltages, buckets)

                            For Each item As KeyValuePair(Of DateTime, Double) In MyCompressedBatteryVoltages
                                ReadingTime = item.Key
                                Voltage = item.Value
                                'Add x,y values
                                Chart1.Series(dataseriestitle).Points.AddXY(ReadingTime, Voltage)
                            Next


                        End If
                        ' Styling repeats the 1500 test. Raw series get small circle markers and a
                        ' thin line. Compressed series get a thicker line, no markers and no
                        ' shadow.
                        Dim tooltip As Boolean = Tooltip_CheckBox.Checked
                        If rowcount < 1500 Then

                            Chart1.Series(dataseriestitle).Type = SeriesChartType.Line
                            Chart1.ChartAreas("Default").AxisX.IntervalType = DateTimeIntervalType.Days
                            Chart1.Series(dataseriestitle).MarkerStyle = MarkerStyle.Circle
                            Chart1.Series(dataseriestitle).MarkerSize = 4
                            Chart1.Series(dataseriestitle).MarkerColor = Chart1.Series(dataseriestitle).Color
                            ' Description holds the value from the last row read for this node;
                            ' for node 5 the legend reads "5-" followed by that text.
                            Chart1.Series(dataseriestitle).LegendText = NODEID & "-" & Description
                            Chart1.Series(dataseriestitle).BorderWidth = 1
                            If tooltip = True Then
                                ' Chart keywords for the series name, the X value in general
                                ' format, and the Y value to one decimal.
                                Chart1.Series(dataseriestitle).ToolTip = "#SER;\n#VALX{g},\n#VALY{F1}"
                            End If

                        Else

                            Chart1.Series(dataseriestitle).Type = SeriesChartType.Line
                            Chart1.Series(dataseriestitle).ShadowOffset = 0
                            Chart1.ChartAreas("Default").AxisX.IntervalType = DateTimeIntervalType.Days
                            Chart1.Series(dataseriestitle).LegendText = NODEID & "-" & Description
                            Chart1.Series(dataseriestitle).BorderWidth = 2
                            If tooltip = True Then
                                Chart1.Series(dataseriestitle).ToolTip = "#SER;\n#VALX{g},\n#VALY{F1}"
                            End If
                        End If
                        ' Marks X values as date-times so the axis and tooltip format them as
                        ' dates.
                        Chart1.Series(dataseriestitle).XValueType = ChartValueTypes.DateTime
                        reader.Close()
                        dbCommand = Nothing
                    Else
                        reader.Close()
                    End If ' hasrow
                End If ' Not ContainsSeries
            Next

            dbConnection.Close()

        Catch ex As Exception
            ' Any failure stops the loop, so nodes already plotted stay and later ones are
            ' missing. The exception text goes to both logs, while the page shows the helper's
            ' Error_Message.
            If dbConnection IsNot Nothing Then dbConnection.Close()
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            globalObject.Log(ex.Message, "TALVITRAWebApp", "Graph_Bat.aspx.vb")
            ErrorDisplay_Label.Text = globalObject.Error_Message
        End Try

    End Sub


    ''' <summary>
    ''' Orders the IDs by each node's latest reading in the window, highest value first. A temp
    ''' table holds each node's maximum timestamp and is joined back to the status rows to fetch
    ''' Expr1 at that time. For example, node 4 last at 12.8 and node 9 last at 13.1 give [9, 4].
    ''' Nodes without rows in the window drop out, and a node whose latest timestamp appears on two
    ''' rows is listed twice.
    ''' </summary>
    Private Function NodeOrderlist(ByVal NodeIDListCol As List(Of Integer), ByVal stDatetime As String, ByVal edDatetime As String) As List(Of Integer)

        Dim i As Integer = 0
        Dim delimitedlist As New StringBuilder
        ' Builds "4,9,12" from [4, 9, 12] for the IN clause. An empty list leaves the IN clause
        ' empty; the server rejects that, and the catch returns an empty list.
        For i = 0 To NodeIDListCol.Count - 1
            delimitedlist.Append(NodeIDListCol(i))
            If i < NodeIDListCol.Count - 1 Then
                delimitedlist.Append(",")
            End If
        Next

        Dim TALVITRADataConnectionString As String = ConfigurationManager.ConnectionStrings("TALVITRADataConnectionString").ConnectionString
        Dim sqlquery As String = ""
        Dim NodeIDListOrder As New List(Of Integer)

        ' One batch fills the temp table, then joins and sorts; the dates are bound as parameters
        ' and the ID list is built from integers only.
        sqlquery = "IF EXISTS(SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = '#tmptable43') DROP TABLE #tmptable43 SELECT     NodeID, MAX([timestamp]) AS [timestamp] into #tmptable43 FROM wgrdata.dbo.Node_Status_and_Health where timestamp between @StartDT and @EndDT " & " GROUP BY NodeID select Node_Status_and_Health.nodeid, #tmptable43.timestamp, Node_Status_and_Health.Expr1 from #tmptable43 " & _
                   "INNER join wgrdata.dbo.Node_Status_and_Health ON wgrdata.dbo.Node_Status_and_Health.nodeID = #tmptable43.nodeid " & _
                   "And wgrdata.dbo.Node_Status_and_Health.timestamp=#tmptable43.timestamp " & _
                   "where Node_Status_and_Health.NodeID in (" & delimitedlist.ToString() & ") " & _
                   " order by Node_Status_and_Health.Expr1 DESC"

        Try
            Using dbConnection As New SqlConnection(TALVITRADataConnectionString)
                dbConnection.Open()
                Dim dbCommand As New SqlCommand(sqlquery, dbConnection)
                dbCommand.Parameters.AddWithValue("@StartDT", CDate(stDatetime))
                dbCommand.Parameters.AddWithValue("@EndDT", CDate(edDatetime))
                Dim sqlreader As SqlDataReader = dbCommand.ExecuteReader()
                ' When no node has data in the window, the caller gets the original order, so
                ' AddNode still tries every ID.
                If sqlreader.HasRows = False Then
                    Return NodeIDListCol
                End If
                Do While sqlreader.Read()
                    NodeIDListOrder.Add(sqlreader.Item(0))
                Loop
                dbConnection.Close()
            End Using
        Catch ex As Exception
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            globalObject.Log(ex.Message, "TALVITRAWebApp", "Graph_Bat.aspx.vb")
            ErrorDisplay_Label.Text = globalObject.Error_Message
        End Try

        ' After an error, whatever IDs were read before the failure are returned.
        Return NodeIDListOrder

    End Function
    ''' <summary>
    ''' Fills the drop-down with "id-description" entries. Other handlers recover the ID by
    ''' splitting on "-" and taking the first piece, so descriptions may contain dashes but IDs must
    ''' not.
    ''' </summary>
    Private Sub FillNodeList()
        Dim TALVITRADataConnectionString As String = ConfigurationManager.ConnectionStrings("TALVITRADataConnectionString").ConnectionString
        Dim sqlquery As String = ""
        Dim listItem = ""
        sqlquery = "SELECT [NodeID],[description] FROM [TALVITRAData].[dbo].[Nodesettings]"

        Try
            Using dbConnection As New SqlConnection(TALVITRADataConnectionString)
                dbConnection.Open()
                Dim dbCommand As New SqlCommand(sqlquery, dbConnection)
                Dim sqlreader As SqlDataReader = dbCommand.ExecuteReader()

                If sqlreader.HasRows = False Then
                    Exit Sub
                End If

                Do While sqlreader.Read()
                    listItem = sqlreader.Item(0) & "-" & sqlreader.Item(1)
                    StartNodeID_DropDownList.Items.Add(listItem)
                Loop
                dbConnection.Close()
            End Using
        Catch ex As Exception
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            globalObject.Log(ex.Message, "TALVITRAWebApp", "Graph_Bat.aspx.vb")
            ErrorDisplay_Label.Text = globalObject.Error_Message
        End Try

    End Sub

    ''' <summary>
    ''' Linear search by name. The returned position is what Series.RemoveAt expects.
    ''' </summary>
    Private Function ContainsSeries(ByVal SeriesName As String) As Integer
        Dim c As Integer = 0
        For c = 0 To Chart1.Series.Count - 1
            If Chart1.Series(c).Name = SeriesName Then
                Return (c)
            End If
        Next
        Return (-1)
    End Function

    ''' <summary>
    ''' Removes the series for each listed ID. Empty pieces from ",," or a trailing comma are
    ''' skipped. The selection text is left unchanged, so a later Add or Update brings the removed
    ''' nodes back.
    ''' </summary>
    Protected Sub Remove_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Remove_Button.Click
        Dim NodeIDs As String = SelectedNodeID_TextBox.Text
        Dim i As Integer = 0
        Dim NodeID As Integer
        Dim saryNodeID() As String
        saryNodeID = NodeIDs.Split(",")
        Dim seriesname As String = ""
        Dim index As Integer = -1

        For i = 0 To saryNodeID.Length - 1 Step 1
            If saryNodeID(i) = "" Then
                Continue For
            End If
            NodeID = CInt(saryNodeID(i))
            seriesname = "NodeID " & NodeID
            index = Me.ContainsSeries(seriesname)
            If index > -1 Then
                Chart1.Series.RemoveAt(index)
            End If
            seriesname = ""
            index = -1

        Next

        ' The shown selection may belong to a removed series, so the caption is reset.
        Chart1.Titles("Title2").Text = "Selected Data Point=None"

    End Sub

    ''' <summary>
    ''' Always removes index 0, because the remaining series shift down after each removal. The
    ''' count is read once at loop start, giving exactly that many removals.
    ''' </summary>
    Private Sub ClearAllGraph()
        For j As Integer = 0 To Chart1.Series.Count - 1
            Chart1.Series.RemoveAt(0)
        Next
    End Sub

    ''' <summary>
    ''' Only toggles the boxes. Page_Load applies the actual scale on every request.
    ''' </summary>
    Protected Sub AutoScale_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoScale_CheckBox.CheckedChanged
        If AutoScale_CheckBox.Checked = True Then
            Max_TextBox.Enabled = False
            Min_TextBox.Enabled = False
        Else
            Max_TextBox.Enabled = True
            Min_TextBox.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Joins the ID part of every drop-down entry in list order; for example, entries "1-Pump" and
    ''' "2-Tank" give "1,2". Unticking clears the selection. The chart only changes on a later Add
    ''' or Update.
    ''' </summary>
    Protected Sub AllNodes_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllNodes_CheckBox.CheckedChanged
        If AllNodes_CheckBox.Checked AndAlso StartNodeID_DropDownList.Items.Count > 0 Then
            SelectedNodeID_TextBox.Text = ""
            Dim i As Integer
            Dim sAllNodes As String = ""
            sAllNodes = StartNodeID_DropDownList.Items(0).Text.Split("-")(0)
            For i = 1 To StartNodeID_DropDownList.Items.Count - 1
                sAllNodes = sAllNodes & "," & StartNodeID_DropDownList.Items(i).Text.Split("-")(0)
            Next
            SelectedNodeID_TextBox.Text = sAllNodes
        Else
            SelectedNodeID_TextBox.Text = ""
        End If

    End Sub

    Protected Sub ResetZoom_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResetZoom_Button.Click
        Call ResetGraph()
    End Sub

    ''' <summary>
    ''' Appends the chosen ID without checking for duplicates. AddNode's series check still keeps
    ''' one series per ID.
    ''' </summary>
    Protected Sub AddNode_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNode_Button.Click
        If SelectedNodeID_TextBox.Text <> "" Then
            SelectedNodeID_TextBox.Text = SelectedNodeID_TextBox.Text & "," & StartNodeID_DropDownList.Text.Split("-")(0)
        Else
            SelectedNodeID_TextBox.Text = StartNodeID_DropDownList.Text.Split("-")(0)
        End If
    End Sub

    ''' <summary>
    ''' Hit-tests the clicked pixel. On a data point, it shows the series name, the time and the
    ''' value in Title2. The X value is stored as an OLE Automation date, which FromOADate turns
    ''' back into a DateTime.
    ''' </summary>
    Protected Sub Chart1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Chart1.Click

        Dim result As Dundas.Charting.WebControl.HitTestResult = Chart1.HitTest(e.X, e.Y)
        If Not (result Is Nothing) And Not (result.PointIndex = -1) Then
            Dim dt As New DateTime
            If Not result.Series Is Nothing Then
                Dim point As DataPoint = result.Series.Points(result.PointIndex)

                If Not point Is Nothing Then
                    dt = DateTime.FromOADate(point.XValue)
                    Chart1.Titles("Title2").Text = "Selected Data Point=" & result.Series.Name & ";" & dt.ToString() & "; " & point.YValues(0).ToString()

                End If
            End If
        Else
            Chart1.Titles("Title2").Text = "Selected Data Point= None"
        End If


    End Sub

    ''' <summary>
    ''' Re-queries for new dates or selection but, unlike Add, keeps the current zoom.
    ''' </summary>
    Protected Sub Update_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Update_Button.Click
        Call ClearAllGraph()
        Call AddNode()
    End Sub

    ''' <summary>
    ''' Tooltips are set only when a series is created, so the chart is rebuilt for the change to
    ''' show.
    ''' </summary>
    Protected Sub Tooltip_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tooltip_CheckBox.CheckedChanged
        globalObject.Log("Enter Tooltip_CheckBox_CheckedChanged()", "TALVITRAWebApp", "Graph_Bat.aspx.vb")
        Call ClearAllGraph()
        Call AddNode()
        globalObject.Log("Enter Tooltip_CheckBox_CheckedChanged()", "TALVITRAWebApp", "Graph_Bat.aspx.vb")
    End Sub

    ''' <summary>
    ''' Page_Load applies the Y cursor setting; this handler clears the chart and queries all
    ''' selected nodes again.
    ''' </summary>
    Protected Sub YAXISZOOM_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles YAXISZOOM_CheckBox.CheckedChanged
        globalObject.Log("Enter YAXISZOOM_CheckBox_CheckedChanged()", "TALVITRAWebApp", "Graph_Bat.aspx.vb")
        Call ClearAllGraph()
        Call AddNode()
        globalObject.Log("Enter YAXISZOOM_CheckBox_CheckedChanged()", "TALVITRAWebApp", "Graph_Bat.aspx.vb")
    End Sub
End Class
