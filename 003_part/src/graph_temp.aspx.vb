Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports Dundas.Charting.WebControl
Imports System.Drawing
Imports System.Text
Imports System.Text.Encoding
Imports System.Configuration

Partial Class Graph_temp
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Shared helper used throughout the page for logging, event-log writes, parsing the node
    ''' selection, counting rows, reducing point counts and supplying the user-facing error text.
    ''' </summary>
    Dim globalObject As CGlobal = New CGlobal()

    ''' <summary>
    ''' On the first request this seeds the date range, fills the node drop-down and sets the
    ''' chart's zoom, cursor and axis options. On every request it then reads the query string, and
    ''' when CR is "1" it renders the chart to a PNG file.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If Not (IsPostBack) Then

            ' Dates are stored as text in the server's culture because AddNode later parses these
            ' same text boxes with CDate, so the format has to round-trip.
            StartDT_TextBox.Text = Now.AddHours(-2)
            EndDT_TextBox.Text = Now
            FillNodeList()
            Chart1.AJAXZoomEnabled = True
            Chart1.ChartAreas("Default").CursorX.UserEnabled = True
            If (YAXISZOOM_CheckBox.Checked = True) Then
                Chart1.ChartAreas("Default").CursorY.UserEnabled = True
            Else
                Chart1.ChartAreas("Default").CursorY.UserEnabled = False
            End If
            ' Both flags are combined with Or so the chart's callback state carries the series
            ' points and the axis scale view.
            Chart1.CallbackStateContent = CallbackStateContent.SeriesPoints Or CallbackStateContent.AxisScaleView
            If (AutoScale_CheckBox.Checked = True) Then
                ' NaN limits let the Y axis scale itself. Otherwise the text boxes are parsed as
                ' Double, and non-numeric text raises an exception from CType here.
                Chart1.ChartAreas("Default").AxisY.Minimum = System.Double.NaN
                Chart1.ChartAreas("Default").AxisY.Maximum = System.Double.NaN
            Else
                Chart1.ChartAreas("Default").AxisY.Minimum = CType(Min_TextBox.Text, Double)
                Chart1.ChartAreas("Default").AxisY.Maximum = CType(Max_TextBox.Text, Double)
            End If

            Chart1.ChartAreas("Default").AxisY.IntervalType = DateTimeIntervalType.Number
            Chart1.ChartAreas("Default").AxisX.IntervalType = DateTimeIntervalType.Days
        End If
        ' Cleared on every request so the label only shows an error raised during this request.
        ErrorDisplay_Label.Text = ""

        Dim SiteID As String
        Dim NodeID As String
        Dim FilePath As String
        Dim StartDate As String
        Dim EndDate As String
        Dim CreateImageFlag As String
        ' QueryString returns Nothing for a missing key, and in VB Nothing = "" is True, so the
        ' checks below give each missing value its default.
        SiteID = Context.Request.QueryString("SID")
        NodeID = Context.Request.QueryString("NID")
        FilePath = Context.Request.QueryString("FP")
        StartDate = Context.Request.QueryString("SD")
        EndDate = Context.Request.QueryString("ED")

        If (NodeID = "") Then
            NodeID = "1-255"
        End If

        If (SiteID = "") Then
            SiteID = "0"
        End If

        If (StartDate = "") Then
            ' With no dates given, the range runs from midnight yesterday to midnight today. For
            ' example, a request at 14:30 covers the whole previous day.
            StartDate = Now.AddDays(-1).Date
        End If

        If (EndDate = "") Then
            EndDate = Now.Date
        End If
        CreateImageFlag = Context.Request.QueryString("CR")
        ' Only the exact value "1" triggers the image, and this check runs on postbacks as well as
        ' first loads.
        If (CreateImageFlag = "1") Then
            CreateImage(SiteID, NodeID, FilePath, StartDate, EndDate)

        End If

    End Sub
    ''' <summary>
    ''' AddNode reads its inputs from the date and node text boxes, so those must be filled before
    ''' it is called. The chart is emptied first so the image holds only the requested nodes.
    ''' </summary>
    Private Sub CreateImage(ByVal SiteID As String, ByVal NodeID As String, ByVal FilePath As String, ByVal StartDate As String, ByVal EndDate As String)

        'Set the start date end date nodeid
        ClearAllGraph()
        StartDT_TextBox.Text = StartDate
        EndDT_TextBox.Text = EndDate
        SelectedNodeID_TextBox.Text = NodeID

        AddNode()
        ' The image is kept inside the site's folder: FP names a folder under it.
        Dim fullFilePath As String = globalObject.GetPathInsideFolder(Request.PhysicalApplicationPath, FilePath + "\" + "NodeTemp_" + SiteID + "_" + NodeID + ".png")
        ' When GetPathInsideFolder yields Nothing, no file is written and the request continues as
        ' a normal page.
        If fullFilePath Is Nothing Then
            Exit Sub
        End If

        Chart1.Save(fullFilePath)

    End Sub

    ''' <summary>
    ''' Clearing the series and the zoom before reloading means the chart shows only the nodes now
    ''' in the text box, at full view.
    ''' </summary>
    Protected Sub Add_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Add_Button.Click
        globalObject.Log("Enter Add_Button_Click()", "WGRWebApp", "Graph_Temp.aspx.vb")
        ClearAllGraph()
        ResetGraph()
        AddNode()
        globalObject.Log("Exit Add_Button_Click()", "WGRWebApp", "Graph_Temp.aspx.vb")
    End Sub
    ''' <summary>
    ''' Setting each view's position and size to NaN drops any zoom so both axes show their full
    ''' range. ResetZoom_Button_Click does the same.
    ''' </summary>
    Private Sub ResetGraph()
        Chart1.ChartAreas("Default").AxisX.View.Position = Double.NaN
        Chart1.ChartAreas("Default").AxisX.View.Size = Double.NaN

        Chart1.ChartAreas("Default").AxisY.View.Position = Double.NaN
        Chart1.ChartAreas("Default").AxisY.View.Size = Double.NaN

    End Sub
    ''' <summary>
    ''' Loads one series per node named "NodeID n", running one query per node in the order from
    ''' NodeOrderlist. If the whole selection exceeds 1500 rows, each series is reduced through
    ''' GetCompressedData instead of being plotted raw.
    ''' </summary>
    Private Sub AddNode()

        ' With no selection there is nothing to query, and the chart is left as the caller left
        ' it.
        If (SelectedNodeID_TextBox.Text = "") Then
            Return
        End If

        Dim connectionString = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim sql As String = ""
        Dim NodeName As String = ""
        Dim DataTime As DateTime

        'Read the readings one node at a time
        'Get the data from Node_status_and_Health table
        Dim Temp_list As List(Of Int32) = globalObject.GetNodeList(SelectedNodeID_TextBox.Text)
        ' Series are added in this order, which NodeOrderlist sets by each node's latest
        ' temperature, highest first.
        Dim OrderedTemp_list As List(Of Int32) = NodeOrderlist(Temp_list, StartDT_TextBox.Text, EndDT_TextBox.Text)
        ' One total covers all selected nodes, so a single threshold decides for every series
        ' whether its points are plotted raw or compressed.
        Dim TotalRowCount As Integer = globalObject.GetTotalRowCountForNodeStatus(Temp_list, StartDT_TextBox.Text, EndDT_TextBox.Text)

        Dim counter1 As Integer
        counter1 = 0
        Dim CurrentNodeId As Integer = 0
        Dim connWGRDATA As SqlConnection = Nothing
        Dim AllData_RawGraph As Dictionary(Of DateTime, Double) = New Dictionary(Of DateTime, Double)()
        Dim SeriesName As String
        Dim seriesFound As Integer

        Try
            connWGRDATA = New SqlConnection(connectionString)
            connWGRDATA.Open()

            For counter1 = 0 To OrderedTemp_list.Count - 1

                CurrentNodeId = OrderedTemp_list(counter1)
                ' The node ID comes from an Int32 list, so only digits are joined into the text.
                ' The dates are passed as parameters.
                sql = "SELECT [timestamp],[Temperature],[NodeID],[description] FROM [WGRData].[dbo].[Node_status_and_health] where NodeID=" & CurrentNodeId & " and timestamp between @StartDT and @EndDT"
                SeriesName = "NodeID " & CurrentNodeId
                ' An existing series with this name is re-enabled and not queried again. This also
                ' skips a node that appears twice in the ordered list.
                seriesFound = ContainsSeries("NodeID " & CurrentNodeId)
                If (seriesFound > -1) Then
                    Chart1.Series("NodeID " & CurrentNodeId).Enabled = True
                    Continue For
                End If

                NodeName = ""
                Dim command As SqlCommand = New SqlCommand(sql, connWGRDATA)
                command.Parameters.AddWithValue("@StartDT", CDate(StartDT_TextBox.Text))
                command.Parameters.AddWithValue("@EndDT", CDate(EndDT_TextBox.Text))
                Dim reader As SqlDataReader = command.ExecuteReader

                ' A node with no readings in the range gets no series, so it is absent from the
                ' legend.
                If (reader.HasRows = False) Then
                    reader.Close()
                    Continue For
                End If

                Chart1.Series.Add(SeriesName)

                Dim yvalue As Double = 0.0
                ' Under 1500 rows in total, every row is plotted exactly as read.
                If TotalRowCount < 1500 Then
                    While reader.Read()
                        NodeName = CStr(reader(3))
                        DataTime = CType(reader(0), DateTime)
                        yvalue = CType(reader(1), Double)
                        Chart1.Series(SeriesName).Points.AddXY(DataTime, yvalue)
                    End While
                Else
                    ' The dictionary is reused for each node, so it is cleared first. Keying by
                    ' timestamp keeps only the first reading at each time: rows at 10:00 with 21.5
                    ' and then 21.7 keep 21.5.
                    AllData_RawGraph.Clear()
                    While reader.Read()
                        NodeName = CStr(reader(3))
                        If Not AllData_RawGraph.ContainsKey(CType(reader(0), DateTime)) Then
                            AllData_RawGraph.Add(CType(reader(0), DateTime), CType(reader(1), Double))
                        End If
                    End While
                    ' Asks GetCompressedData for 99 points per series, and the points it returns
                    ' are plotted as given.
                    Dim PointsNeeded As Integer = 99
                    Dim CompressedData As Dictionary(Of DateTime, Double) = globalObject.GetCompressedData(AllData_RawGraph, PointsNeeded)

                    For Each datapair As KeyValuePair(Of DateTime, Double) In CompressedData
                        DataTime = datapair.Key
                        yvalue = datapair.Value
                        Chart1.Series(SeriesName).Points.AddXY(DataTime, yvalue)

                    Next
                End If

                ' The tooltip choice is read when each series is built, so changing it only takes
                ' effect after the series are rebuilt.
                Dim bToolTip As Boolean = Tooltip_CheckBox.Checked
                ' Raw series get 4-pixel circle markers in the series colour and 1-pixel lines.
                ' Compressed series get no markers, no shadow and 2-pixel lines.
                If TotalRowCount < 1500 Then
                    Chart1.Series(SeriesName).Type = SeriesChartType.Line

                    Chart1.ChartAreas("Default").AxisX.IntervalType = DateTimeIntervalType.Days
                    Chart1.Series(SeriesName).MarkerStyle = MarkerStyle.Circle
                    Chart1.Series(SeriesName).MarkerSize = 4
                    Chart1.Series(SeriesName).MarkerColor = Chart1.Series(SeriesName).Color
                    ' The legend shows the ID and the description from the last row read. For
                    ' example, node 7 described as Tank shows "7-Tank".
                    Chart1.Series(SeriesName).LegendText = CStr(CurrentNodeId) + "-" + NodeName
                    Chart1.Series(SeriesName).BorderWidth = 1
                    If (bToolTip = True) Then
                        Chart1.Series(SeriesName).ToolTip = "#SER;\n#VALX{g},\n#VALY{F1}"
                    End If


                Else
                    Chart1.Series(SeriesName).Type = SeriesChartType.Line
                    Chart1.Series(SeriesName).ShadowOffset = 0
                    Chart1.ChartAreas("Default").AxisX.IntervalType = DateTimeIntervalType.Days
                    Chart1.Series(SeriesName).LegendText = CStr(CurrentNodeId) + "-" + NodeName
                    Chart1.Series(SeriesName).BorderWidth = 2
                    If (bToolTip = True) Then
                        Chart1.Series(SeriesName).ToolTip = "#SER;\n#VALX{g},\n#VALY{F1}"
                    End If

                End If

                ' Marking X values as DateTime matters to Chart1_Click, which turns a point's X
                ' value back into a time with FromOADate.
                Chart1.Series(SeriesName).XValueType = ChartValueTypes.DateTime
                'Clean Up
                reader.Close()
                command = Nothing


            Next

            ' On any exception the connection is closed in the handler and the error is logged and
            ' shown. Series added before the failure stay on the chart.
            connWGRDATA.Close()
        Catch ex As Exception
            If Not (connWGRDATA Is Nothing) Then
                connWGRDATA.Close()
            End If
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            globalObject.Log(ex.Message, "WGRWebApp", "Graph_Temp.aspx.vb")
            ErrorDisplay_Label.Text = globalObject.Error_Message
        End Try

    End Sub

    ''' <summary>
    ''' Joins the IDs into an IN list, e.g. [3,7,12] becomes "3,7,12". A temp table holds each
    ''' node's latest timestamp in the range, and joining back gives the temperature at that time.
    ''' Node IDs are returned sorted by that temperature, highest first.
    ''' </summary>
    Private Function NodeOrderlist(ByVal NodeIDListCol As List(Of Int32), ByVal stDatetime As String, ByVal edDatetime As String) As List(Of Int32)
        Dim i As Integer = 0
        Dim delimitedList As New System.Text.StringBuilder
        For i = 0 To NodeIDListCol.Count - 1
            delimitedList.Append(NodeIDListCol.Item(i))
            If i < NodeIDListCol.Count - 1 Then
                delimitedList.Append(",")
            End If
        Next

        Dim connectionString = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString

        Dim sql As String = ""
        Dim NodeList As New List(Of Int32)

        ' The batch runs as one command with no result set from SELECT INTO, so the reader sees
        ' the rows of the final SELECT. A node with two rows at its latest timestamp is listed
        ' twice.
        sql = "IF EXISTS(SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = '#tmptable33') DROP TABLE #tmptable33 " & _
            "SELECT     NodeID, MAX([timestamp]) AS [timestamp] into #tmptable33 FROM wgrdata.dbo.Node_Status_and_Health where timestamp between @StartDT and @EndDT " & _
            " GROUP BY NodeID " & _
            "select Node_Status_and_Health.nodeid, #tmptable33.timestamp,  wgrdata.dbo.Node_Status_and_Health.Temperature " & _
            "from #tmptable33 INNER join wgrdata.dbo.Node_Status_and_Health ON wgrdata.dbo.Node_Status_and_Health.nodeID = #tmptable33.nodeid And " & _
            "wgrdata.dbo.Node_Status_and_Health.timestamp=#tmptable33.timestamp " & _
            "where Node_Status_and_Health.NodeID in (" + delimitedList.ToString() + ") " & _
            " order by Node_Status_and_Health.Temperature DESC"
        Try
            Using connWGRDATA As SqlConnection = New SqlConnection(connectionString)
                connWGRDATA.Open()
                Dim command As SqlCommand = New SqlCommand(sql, connWGRDATA)
                command.Parameters.AddWithValue("@StartDT", CDate(stDatetime))
                command.Parameters.AddWithValue("@EndDT", CDate(edDatetime))
                Dim reader As SqlDataReader = command.ExecuteReader

                ' With no rows the input list is returned unchanged. Otherwise only nodes with a
                ' reading in the range are returned, and Return inside Using still disposes the
                ' connection.
                If (reader.HasRows = False) Then
                    Return NodeIDListCol
                End If

                While reader.Read()
                    NodeList.Add(reader(0))
                End While

                connWGRDATA.Close()

            End Using

        Catch ex As Exception

            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            globalObject.Log(ex.Message, "WGRWebApp", "Graph_Temp.aspx.vb")
            ErrorDisplay_Label.Text = globalObject.Error_Message
        End Try

        ' After an exception this returns whatever was read so far, possibly nothing, and AddNode
        ' then plots no series.
        Return NodeList

    End Function
    ''' <summary>
    ''' Fills the drop-down once, on the first request, with "ID-description" entries.
    ''' AllNodes_CheckBox and AddNode_Button recover the ID by splitting on "-" and taking the first
    ''' piece.
    ''' </summary>
    Private Sub FillNodeList()

        Dim connectionString = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim sql As String = ""
        Dim NodeListString As String = ""
        sql = "SELECT [NodeID],[description] FROM [WGRData].[dbo].[Nodesettings]"

        Try
            Using connWGRData As SqlConnection = New SqlConnection(connectionString)

                connWGRData.Open()

                Dim command As SqlCommand = New SqlCommand(sql, connWGRData)
                Dim reader As SqlDataReader = command.ExecuteReader

                If (reader.HasRows = False) Then Return


                While reader.Read()
                    NodeListString = reader(0) & "-" & reader(1)
                    StartNodeID_DropDownList.Items.Add(NodeListString)
                End While

                connWGRData.Close()

            End Using

        Catch ex As Exception
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            globalObject.Log(ex.Message, "WGRWebApp", "Graph_Temp.aspx.vb")
            ErrorDisplay_Label.Text = globalObject.Error_Message
        End Try

    End Sub
    ''' <summary>
    ''' Linear search by name, returning the index of the first match or -1. AddNode and
    ''' Remove_Button_Click rely on this -1.
    ''' </summary>
    Private Function ContainsSeries(ByVal SeriesName As String) As Integer

        Dim i As Integer = 0
        For i = 0 To Chart1.Series.Count - 1

            If (Chart1.Series(i).Name = SeriesName) Then
                Return i
            End If
        Next
        Return -1
    End Function

    Protected Sub Remove_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Remove_Button.Click
        Dim NodesToRemove As String = SelectedNodeID_TextBox.Text
        ' Removal stops at the first empty entry, so "3,,5" removes only node 3. Non-numeric text
        ' raises an exception from CType, and the text box itself is left unchanged.
        Dim singleNode As String() = NodesToRemove.Split(","c)
        Dim counter As Integer = 0
        Dim NodeToRemove As Integer
        Dim SeriesName As String = ""
        Dim SeriesNum As Integer = -1


        For counter = 0 To singleNode.Length - 1
            If (singleNode(counter) = "") Then Return
            NodeToRemove = CType(singleNode(counter), Integer)
            SeriesName = "NodeID " & NodeToRemove
            SeriesNum = ContainsSeries(SeriesName)
            If (SeriesNum > -1) Then Chart1.Series.RemoveAt(SeriesNum)
            SeriesName = ""
            SeriesNum = -1
        Next
        ' Reset because the selected point may have belonged to a removed series.
        Chart1.Titles("Title2").Text = "Selected Data Point=None"


    End Sub

    ''' <summary>
    ''' Count is read once when the loop starts, and each pass removes index 0. With 3 series the
    ''' loop runs for 0 to 2 and empties the collection.
    ''' </summary>
    Private Sub ClearAllGraph()

        Dim counter As Integer = 0
        For counter = 0 To Chart1.Series.Count - 1
            Chart1.Series.RemoveAt(0)
        Next

    End Sub


    ''' <summary>
    ''' Only enables or disables the limit boxes. The axis minimum and maximum are assigned in
    ''' Page_Load's first-request branch.
    ''' </summary>
    Protected Sub AutoScale_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoScale_CheckBox.CheckedChanged
        If (AutoScale_CheckBox.Checked = True) Then

            Max_TextBox.Enabled = False
            Min_TextBox.Enabled = False

        Else

            Max_TextBox.Enabled = True
            Min_TextBox.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Builds the ID list from every drop-down entry: "3-A" and "7-B" give "3,7". Only the text
    ''' before the first "-" is used, so a dash in a description does no harm.
    ''' </summary>
    Protected Sub AllNodes_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllNodes_CheckBox.CheckedChanged
        If (AllNodes_CheckBox.Checked = True AndAlso StartNodeID_DropDownList.Items.Count > 0) Then
            SelectedNodeID_TextBox.Text = ""
            Dim allNodes As String = ""
            Dim NodeNameSplit As String() = StartNodeID_DropDownList.Items(0).Text.Split("-"c)
            allNodes = NodeNameSplit(0)
            Dim i As Integer = 0
            For i = 1 To StartNodeID_DropDownList.Items.Count - 1
                NodeNameSplit = StartNodeID_DropDownList.Items(i).Text.Split("-"c)
                allNodes = allNodes + "," + NodeNameSplit(0)
            Next

            SelectedNodeID_TextBox.Text = allNodes
        Else
            SelectedNodeID_TextBox.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Drops any zoom on both axes without reloading data.
    ''' </summary>
    Protected Sub ResetZoom_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ResetZoom_Button.Click
        Chart1.ChartAreas("Default").AxisX.View.Position = Double.NaN
        Chart1.ChartAreas("Default").AxisX.View.Size = Double.NaN

        Chart1.ChartAreas("Default").AxisY.View.Position = Double.NaN
        Chart1.ChartAreas("Default").AxisY.View.Size = Double.NaN
    End Sub

    ''' <summary>
    ''' Appends the chosen node's ID without checking for duplicates, so adding 7 twice gives
    ''' "3,7,7". AddNode then skips the repeat because its series already exists.
    ''' </summary>
    Protected Sub AddNode_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddNode_Button.Click
        If (SelectedNodeID_TextBox.Text <> "") Then
            SelectedNodeID_TextBox.Text = SelectedNodeID_TextBox.Text + "," + StartNodeID_DropDownList.Text.Split("-"c)(0)
        Else
            SelectedNodeID_TextBox.Text = StartNodeID_DropDownList.Text.Split("-"c)(0)
        End If
    End Sub



    ''' <summary>
    ''' HitTest maps the clicked pixel to a series and point index. The point's X value is converted
    ''' back to a time and shown in the title with its first Y value.
    ''' </summary>
    Protected Sub Chart1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Chart1.Click

        Dim result As HitTestResult = Chart1.HitTest(e.X, e.Y)

        If Not (result Is Nothing) And (result.PointIndex <> -1) Then

            Dim clickTime As DateTime
            Dim clickedSeries As Series = result.Series

            If Not (clickedSeries Is Nothing) Then

                Dim clickedPoint As DataPoint = clickedSeries.Points.Item(result.PointIndex)
                If Not (clickedPoint Is Nothing) Then
                    clickTime = DateTime.FromOADate(clickedPoint.XValue)

                    Chart1.Titles("Title2").Text = "Selected Data Point=" & result.Series.Name & ";" & clickTime.ToString() & "; " & clickedPoint.YValues(0).ToString()
                End If

            End If

        Else
            Chart1.Titles("Title2").Text = "Selected Data Point= None"
        End If
    End Sub

    ''' <summary>
    ''' Reloads with the current dates and nodes but, unlike Add_Button_Click, keeps the current
    ''' zoom.
    ''' </summary>
    Protected Sub Update_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Update_Button.Click
        ClearAllGraph()
        AddNode()
    End Sub

    ''' <summary>
    ''' Rebuilding is needed because the tooltip is only assigned while series are created in
    ''' AddNode.
    ''' </summary>
    Protected Sub Tooltip_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Tooltip_CheckBox.CheckedChanged
        globalObject.Log("Enter Tooltip_CheckBox_CheckedChanged()", "WGRWebApp", "Graph_temp.aspx.vb")
        ClearAllGraph()
        AddNode()
        globalObject.Log("Enter Tooltip_CheckBox_CheckedChanged()", "WGRWebApp", "Graph_temp.aspx.vb")
    End Sub

    ''' <summary>
    ''' Rebuilds the series from the current text boxes, as Update_Button_Click does.
    ''' </summary>
    Protected Sub YAXISZOOM_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles YAXISZOOM_CheckBox.CheckedChanged
        globalObject.Log("Enter YAXISZOOM_CheckBox_CheckedChanged()", "WGRWebApp", "Graph_temp.aspx.vb")
        ClearAllGraph()
        AddNode()
        globalObject.Log("Enter YAXISZOOM_CheckBox_CheckedChanged()", "WGRWebApp", "Graph_temp.aspx.vb")
    End Sub
End Class
