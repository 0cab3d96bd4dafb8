Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Configuration
Imports System.IO
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls


Partial Class Graph_History_ST
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Private globalObject As New CGlobal
    ''' <summary>
    ''' Maps each NodeID to the DeviceID it belongs to, from the Nodesettings table. A page object
    ''' is created anew for each request, so this starts empty every time. It is filled by
    ''' FillNodeList on the first load and by UpdateDeviceList before each plot. AddNode indexes it
    ''' directly, so a NodeID missing from Nodesettings throws KeyNotFoundException, which AddNode's
    ''' Catch reports.
    ''' </summary>
    Private Device_NodeID As New Dictionary(Of Integer, Integer)
    ''' <summary>
    ''' Maps NodeID to its Nodesettings description; only the first description read for a NodeID is
    ''' kept. AddNode looks it up with a DeviceID, which finds the device's own row, where NodeID
    ''' equals DeviceID.
    ''' </summary>
    Private NodeID_Description As New Dictionary(Of Integer, String)

    ''' <summary>
    ''' Loads the page and the charting control
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        globalObject.Log("Enter Page_Load()", "WGRWebApp", "Graph.aspx.vb")

        ' Only on the first request are the range defaulted to the last two hours and the dropdown
        ' filled; on postbacks the text boxes keep the values the user posted.
        If (Me.Page.IsPostBack <> True) Then
            'initialize to default value
            StartDT_TextBox.Text = Now.AddHours(-2)
            EndDT_TextBox.Text = Now
            FillNodeList()

        End If


        ' The chart is rebuilt on every request, so the zoom cursors are set each time: X zoom is
        ' always on, and Y zoom follows the checkbox.
        Chart1.AJAXZoomEnabled = True
        Chart1.ChartAreas("Default").CursorX.UserEnabled = True

        If (YAXISZOOM_CheckBox.Checked) Then
            Chart1.ChartAreas("Default").CursorY.UserEnabled = True
        Else
            Chart1.ChartAreas("Default").CursorY.UserEnabled = False
        End If

        ' Asks the chart to carry its series points and axis view through its AJAX callbacks, so
        ' zooming keeps the plotted data.
        Chart1.CallbackStateContent = Dundas.Charting.WebControl.CallbackStateContent.SeriesPoints Or Dundas.Charting.WebControl.CallbackStateContent.AxisScaleView


        ' Auto scale applies when the box is checked or when either bound is not numeric. For
        ' example, Min "10" with Max "abc" gives NaN for both limits and the chart picks its own
        ' range. Turning StartFromZero off stops readings around 20 to 25 from being stretched
        ' down to 0.
        If (AutoScale_CheckBox.Checked OrElse Not IsNumeric(Min_TextBox.Text) OrElse Not IsNumeric(Max_TextBox.Text)) Then
            Chart1.ChartAreas("Default").AxisY.Minimum = Double.NaN


            'set the maximum of this chart

            Chart1.ChartAreas("Default").AxisY.Maximum = Double.NaN


            Chart1.ChartAreas("Default").AxisY.StartFromZero = False
        Else
            ' Both texts passed IsNumeric above, so their implicit conversion to Double succeeds.
            Chart1.ChartAreas("Default").AxisY.Minimum = Min_TextBox.Text

            'set the maximum of this chart

            Chart1.ChartAreas("Default").AxisY.Maximum = Max_TextBox.Text

        End If
        ' AddNode sets the same day interval again for each series it adds.
        Chart1.ChartAreas("Default").AxisX.IntervalType = Dundas.Charting.WebControl.DateTimeIntervalType.Days
        ErrorDisplay_Label.Text = ""
        Dim SiteID As String
        Dim NodeID As String
        Dim FilePath As String
        Dim CreateImageFlag As String
        Dim StartDate As String
        Dim EndDate As String

        ' These query-string values drive an image-export mode. A missing key gives Nothing, and
        ' in VB Nothing = "" is True, so every absent value falls back to the defaults below.
        SiteID = Context.Request.QueryString("SID")
        NodeID = Context.Request.QueryString("NID")
        FilePath = Context.Request.QueryString("FP")
        StartDate = Context.Request.QueryString("SD")
        EndDate = Context.Request.QueryString("ED")

        If (NodeID = "") Then
            ' The default is handed to globalObject.GetNodeList unchanged, through
            ' SelectedNodeID_TextBox, when CreateImage calls AddNode.
            NodeID = "1-255"
        End If
        If (SiteID = "") Then
            SiteID = "0"
        End If
        If (StartDate = "") Then
            ' Midnight yesterday to midnight today, stored as culture-formatted strings.
            StartDate = (Now.AddDays(-1).Date)
        End If
        If (EndDate = "") Then
            EndDate = (Now.Date)
        End If

        CreateImageFlag = Context.Request.QueryString("CR")

        ' Only CR=1 exports an image. Exit Sub ends only Page_Load, and the page lifecycle still
        ' runs afterwards.
        If (CreateImageFlag = "1") Then
            CreateImage(SiteID, NodeID, FilePath, StartDate, EndDate)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Plots the requested nodes and saves the chart as a PNG. The file name is
    ''' "NodeReading_&lt;SID&gt;_&lt;NID&gt;.png"; for example, the defaults give
    ''' "NodeReading_0_1-255.png". The request is dropped if either value puts an invalid file-name
    ''' character into that name.
    ''' </summary>
    Private Sub CreateImage(ByVal SiteID As String, ByVal NodeID As String, ByVal FilePath As String, ByVal StartDate As String, ByVal EndDate As String)
        Dim ImageName As String
        Dim FileName As String = "NodeReading_" & SiteID & "_" & NodeID & ".png"
        If (FileName.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0) Then
            Exit Sub
        End If
        ' AddNode reads its inputs from the page controls, not from parameters, so the dates and
        ' node list are written into the text boxes first.
        ClearAllGraph()
        StartDT_TextBox.Text = StartDate
        EndDT_TextBox.Text = EndDate
        SelectedNodeID_TextBox.Text = NodeID
        AddNode()
        ' The image is kept inside the site's folder: FP names a folder under it.
        ImageName = globalObject.GetPathInsideFolder(Request.PhysicalApplicationPath, FilePath & "\" & FileName)
        ' When GetPathInsideFolder returns Nothing, no image is written.
        If ImageName Is Nothing Then
            Exit Sub
        End If

        Chart1.Save(ImageName)
    End Sub


    ''' <summary>
    ''' Add clears every series and resets the zoom, then plots the whole list in
    ''' SelectedNodeID_TextBox. Update_Button_Click does the same without the zoom reset.
    ''' </summary>
    Protected Sub Add_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Add_Button.Click
        globalObject.Log("Enter Add_Button_Click()", "WGRWebApp", "Graph.aspx.vb")
        ClearAllGraph()
        ResetGraph()
        AddNode()
        globalObject.Log("Exit Add_Button_Click()", "WGRWebApp", "Graph.aspx.vb")
    End Sub

    ''' <summary>
    ''' Plots one line series per NodeID in the comma text box. Each NodeID is resolved to its
    ''' device. The NodeID's offset from that device chooses the reading column. The device's
    ''' readings in the date range are queried, and the points go in raw or compressed, depending on
    ''' the total row count.
    ''' </summary>
    Private Sub AddNode()
        If (SelectedNodeID_TextBox.Text = "") Then
            Exit Sub
        End If

        Dim strConnstring As String = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim strSQL As String = ""
        Dim NodeIDList As List(Of Integer) = globalObject.GetNodeList(SelectedNodeID_TextBox.Text)
        ' Below 3000 rows in total, every row is plotted with markers; at 3000 or more, each
        ' node's data goes through GetCompressedData. The count covers all selected nodes
        ' together. For example, 3 nodes with 1200 rows each give 3600, so all three are
        ' compressed.
        Const PermitRowCount As Integer = 3000
        ' GetTotalRowCount counts rows in the Readings table, not in the WTR2Readings_EngValue
        ' table queried below. It returns 0 when it finds no rows.
        Dim TotalRowCount As Integer = GetTotalRowCount(NodeIDList, StartDT_TextBox.Text, EndDT_TextBox.Text)
        Dim i As Integer = 0
        Dim nNodeID As Integer = 0
        Dim sqlCon As SqlClient.SqlConnection = Nothing
        Dim dtData As New Dictionary(Of Date, Double)
        Dim stLegendText As String = ""


        Try
            Dim stYFieldName As String
            Dim stDescription As String = ""
            Dim stUnits As String = ""

            ' Must run before the dictionary lookups: on postbacks FillNodeList does not run, so
            ' the dictionaries would otherwise be empty.
            UpdateDeviceList()
            sqlCon = New SqlClient.SqlConnection(strConnstring)
            sqlCon.Open()
            For i = 0 To NodeIDList.Count - 1
                nNodeID = NodeIDList(i)
                stYFieldName = ""

                ' An unknown NodeID throws here, and the Catch then skips all remaining nodes in
                ' the list.
                Dim nDeviceIDint = Device_NodeID(nNodeID)

                Dim stNodeDescription As String = (NodeID_Description(nDeviceIDint))
                ' The NodeID's offset from its DeviceID selects the column. For device 10, node 10
                ' reads Reading3 (inlet), node 11 reads Reading4 (outlet) and node 12 reads
                ' Reading5 (delta).
                If (Math.Abs(nDeviceIDint - nNodeID) = 0) Then
                    stYFieldName = "Reading3"
                    stDescription = stNodeDescription & "-" & "Inlet Temp"
                ElseIf (Math.Abs(nDeviceIDint - nNodeID) = 1) Then
                    stYFieldName = "Reading4"
                    stDescription = stNodeDescription & "-" & "Outlet Temp"
                ElseIf (Math.Abs(nDeviceIDint - nNodeID) = 2) Then
                    stYFieldName = "Reading5"
                    stDescription = stNodeDescription & "-" & "Delta Temp"
                End If

                Dim NodeName As String = "NodeID " & nNodeID
                ' Every caller in this page clears the chart before AddNode, so this mostly
                ' matters when the list repeats a NodeID. The repeat re-enables the existing
                ' series instead of querying again.
                If (ContainsSeries("NodeID " & nNodeID) > -1) Then
                    Chart1.Series("NodeID " & nNodeID).Enabled = True
                    Continue For
                End If


                ' The legend is built from the channel NodeID before nNodeID is replaced by the
                ' device ID on the next line.
                stLegendText = nNodeID & "-" & stDescription

                ' Readings are stored per device, so the query filters by DeviceID and the chosen
                ' column picks the channel.
                nNodeID = nDeviceIDint

                ' Rows come newest first because of timestamp DESC, so points are added in that
                ' order.
                strSQL = "Select NodeID, [TimeStamp]," & stYFieldName & " as Temp, Description,Units from dbo.WTR2Readings_EngValue  where NodeID=" & nNodeID & " and  [Timestamp] between @StartDT and @EndDT ORDER by NodeID ASC,[timestamp] DESC"
                Dim ReadingCMD As New SqlClient.SqlCommand(strSQL, sqlCon)
                ' CDate throws on text that is not a date, and the Catch below shows
                ' globalObject.Error_Message.
                ReadingCMD.Parameters.AddWithValue("@StartDT", CDate(StartDT_TextBox.Text))
                ReadingCMD.Parameters.AddWithValue("@EndDT", CDate(EndDT_TextBox.Text))
                Dim reader As SqlClient.SqlDataReader = ReadingCMD.ExecuteReader()
                ' A node with no readings in the range gets no series and is left out without any
                ' message.
                If (reader.HasRows <> True) Then
                    reader.Close()
                    ReadingCMD = Nothing
                    Continue For
                End If

                ' The series name "NodeID n" is what ContainsSeries and Remove_Button_Click search
                ' for.
                Chart1.Series.Add(NodeName)

                Dim nodeData As Double = 0.0
                Dim xRecordTime As Date
                If (TotalRowCount < PermitRowCount) Then


                    While (reader.Read())
                        ' Units are overwritten on each row, so the axis title uses the last row
                        ' read.
                        stUnits = reader(4)
                        xRecordTime = reader(1)
                        nodeData = reader(2)
                        Chart1.Series(NodeName).Points.AddXY(xRecordTime, nodeData)


                    End While


                Else
                    ' The dictionary is shared across loop iterations, so it is cleared for each
                    ' node. When a timestamp repeats, the first row read wins, which is the newest
                    ' row under the DESC order. The description read here does not change the
                    ' legend, which is already built.
                    dtData.Clear()
                    While (reader.Read())
                        stDescription = reader(3)
                        stUnits = reader(4)
                        If (dtData.ContainsKey(reader(1)) = False) Then
                            dtData.Add(reader(1), reader(2))
                        End If


                    End While
                    ' Called with the DeviceID, because nNodeID was reassigned above.
                    Dim nDelta As Integer = globalObject.GetNodeIDDelta(nNodeID)
                    Dim dtCompressed As Dictionary(Of Date, Double)

                    dtCompressed = globalObject.GetCompressedData(dtData, nDelta)

                    For Each item As KeyValuePair(Of Date, Double) In dtCompressed

                        xRecordTime = item.Key
                        nodeData = item.Value
                        Chart1.Series(NodeName).Points.AddXY(xRecordTime, nodeData)
                    Next
                End If
                Dim Tooltip As Boolean = Tooltip_CheckBox.Checked
                ' All series share one Y axis, so its title shows the units of the last node
                ' plotted.
                Chart1.ChartAreas("Default").AxisY.Title = "NodeData(" & stUnits & ")"

                ' Raw series get circle markers of size 4, width 1 and two-decimal tooltips.
                ' Compressed series get no markers, width 2 and one-decimal tooltips. #SER, #VALX
                ' and #VALY are chart keywords for the series name and the point's X and Y values.
                If (TotalRowCount < PermitRowCount) Then

                    Chart1.Series(NodeName).Type = Dundas.Charting.WebControl.SeriesChartType.Line

                    Chart1.Series(NodeName).ShadowOffset = 0
                    Chart1.ChartAreas("Default").AxisX.IntervalType = Dundas.Charting.WebControl.DateTimeIntervalType.Days


                    Chart1.Series(NodeName).MarkerStyle = Dundas.Charting.WebControl.MarkerStyle.Circle
                    Chart1.Series(NodeName).MarkerSize = 4
                    Chart1.Series(NodeName).MarkerColor = Chart1.Series(NodeName).Color

                    Chart1.Series(NodeName).LegendText = stLegendText
                    Chart1.Series(NodeName).BorderWidth = 1
                    If (Tooltip = True) Then
                        Chart1.Series(NodeName).ToolTip = "#SER;\n#VALX{g},\n#VALY{F2}"

                    End If
                Else
                    Chart1.Series(NodeName).Type = Dundas.Charting.WebControl.SeriesChartType.Line
                    Chart1.Series(NodeName).ShadowOffset = 0
                    Chart1.ChartAreas("Default").AxisX.IntervalType = Dundas.Charting.WebControl.DateTimeIntervalType.Days
                    Chart1.Series(NodeName).LegendText = stLegendText
                    Chart1.Series(NodeName).BorderWidth = 2
                    If (Tooltip = True) Then
                        Chart1.Series(NodeName).ToolTip = "#SER;\n#VALX{g},\n#VALY{F1}"

                    End If
                End If

                ' Makes the chart treat X values as dates. Chart1_Click converts a clicked point's
                ' X value back with FromOADate.
                Chart1.Series(NodeName).XValueType = Dundas.Charting.WebControl.ChartValueTypes.DateTime
                ' By default a SqlConnection allows one open reader at a time. Each reader must
                ' therefore close before the next node's query runs on the same connection.
                reader.Close()
                ReadingCMD = Nothing
            Next

            sqlCon.Close()
        Catch ex As Exception
            ' One failed node aborts the rest of the loop; series already added stay on the chart.
            If (Not sqlCon Is Nothing) Then
                sqlCon.Close()
            End If
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)

            globalObject.Log(ex.Message, "WGRWebApp", "Graph.aspx.vb")
            ErrorDisplay_Label.Text = globalObject.Error_Message
        End Try

    End Sub

    ''' <summary>
    ''' Returns the given NodeIDs ordered by their latest reading, highest first. The query rebuilds
    ''' tmptable49 with each node's latest timestamp in the range. It then joins that table to
    ''' Readings_Engvalue to get the reading at that time. An empty result returns the input list
    ''' unchanged; an exception returns the NodeIDs collected so far.
    ''' </summary>
    Private Function NodeOrderlist(ByVal NodeIDListCol As List(Of Integer), ByVal stDatetime As String, ByVal edDatetime As String) As List(Of Integer)
        Dim i As Integer = 0
        Dim strNodeList As New StringBuilder
        ' Builds the IN list, for example 10, 11 and 12 become "10,11,12".
        For i = 0 To NodeIDListCol.Count - 1
            strNodeList.Append(NodeIDListCol(i))
            If (i < NodeIDListCol.Count - 1) Then
                strNodeList.Append(",")
            End If

        Next
        Dim strConnstring As String = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim strSQL As String = ""
        Dim ListNodeID As New List(Of Integer)

        strSQL = "IF EXISTS(SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'tmptable49') " & _
         "DROP TABLE tmptable49 " & _
         "SELECT NodeID, MAX([timestamp]) AS [timestamp] into [tmptable49] " & _
         "FROM wgrdata.dbo.WTR2Readings_Engvalue where timestamp between @StDatetime and @EdDatetime " & _
         "Group BY NodeID " & _
         "select wgrdata.dbo.Readings_Engvalue.nodeid, tmptable49.timestamp, " & _
         "wgrdata.dbo.Readings_Engvalue.Reading from tmptable49 " & _
         "INNER join wgrdata.dbo.Readings_Engvalue ON wgrdata.dbo.Readings_Engvalue.nodeID = tmptable49.nodeid And wgrdata.dbo.Readings_Engvalue.timestamp=tmptable49.timestamp " & _
         "where Readings_Engvalue.NodeID in (" & strNodeList.ToString & ") " & _
         " order by Readings_Engvalue.Reading DESC "


        Try
            Using sqlCon As New SqlClient.SqlConnection(strConnstring)
                sqlCon.Open()
                Dim ReadingCMD As New SqlClient.SqlCommand(strSQL, sqlCon)
                ' The dates are passed here as strings rather than CDate values, so SQL Server
                ' does the conversion.
                ReadingCMD.Parameters.AddWithValue("@StDatetime", stDatetime)
                ReadingCMD.Parameters.AddWithValue("@EdDatetime", edDatetime)
                Dim reader As SqlClient.SqlDataReader = ReadingCMD.ExecuteReader()
                If (reader.HasRows <> True) Then
                    Return NodeIDListCol
                End If


                While (reader.Read())
                    ListNodeID.Add(reader(0))

                End While
                sqlCon.Close()

            End Using
        Catch ex As Exception
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            ErrorDisplay_Label.Text = globalObject.Error_Message
            globalObject.Log(ex.Message, "WGRWebApp", "Graph.aspx.vb")
        End Try

        Return ListNodeID
    End Function
    ''' <summary>
    ''' Counts matching rows in Readings by reading every row on the client. If it fails before the
    ''' count starts, it returns the loop variable left over from building the list. That value
    ''' equals the number of nodes, so 3 nodes and a failed connection give 3.
    ''' </summary>
    Private Function GetTotalRowCount(ByVal NodeIDListCol As List(Of Integer), ByVal STDatetime As String, ByVal EndDatetime As String) As Integer
        Dim i As Integer = 0
        Dim strNodeList As New StringBuilder
        For i = 0 To NodeIDListCol.Count - 1
            strNodeList.Append(NodeIDListCol(i))
            If (i < NodeIDListCol.Count - 1) Then
                strNodeList.Append(",")
            End If

        Next
        Dim strConnstring As String = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim strSQL As String = ""
        Dim ListNodeID As New List(Of Integer)

        strSQL = "SELECT [Data]  FROM [WGRData].[dbo].[Readings]  where NodeID in(" & strNodeList.ToString & ") and timestamp between @STDatetime and @EndDatetime"

        Try
            Using sqlCon As New SqlClient.SqlConnection(strConnstring)
                sqlCon.Open()
                Dim ReadingCMD As New SqlClient.SqlCommand(strSQL, sqlCon)
                ReadingCMD.Parameters.AddWithValue("@STDatetime", CDate(STDatetime))
                ReadingCMD.Parameters.AddWithValue("@EndDatetime", CDate(EndDatetime))
                Dim reader As SqlClient.SqlDataReader = ReadingCMD.ExecuteReader()
                If (reader.HasRows <> True) Then
                    Return 0
                End If

                ' Resets i after the list-building loop, which left it equal to the node count.
                i = 0
                While (reader.Read())
                    i = i + 1

                End While
                sqlCon.Close()

            End Using
        Catch ex As Exception
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            ErrorDisplay_Label.Text = globalObject.Error_Message
            globalObject.Log(ex.Message, "WGRWebApp", "Graph.aspx.vb")
        End Try

        Return i
    End Function

    ''' <summary>
    ''' Fill with all the rtu information
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FillNodeList()
        StartNodeID_DropDownList.Items.Clear()
        Dim strConnstring As String = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim strSQL As String = ""
        Dim nDeviceID As Integer
        Dim stDataItem As String = ""
        Dim stDescription As String = ""
        Dim nNodeID As Integer
        ' Ordered so that each device's own row (NodeID = DeviceID) comes before its channel rows.
        strSQL = "SELECT distinct [DeviceID],[description],[NodeID] FROM [WGRData].[dbo].[Nodesettings] ORDER BY [DeviceID],[NodeID]"
        Try
            Using sqlCon As New SqlClient.SqlConnection(strConnstring)
                sqlCon.Open()
                Dim ReadingCMD As New SqlClient.SqlCommand(strSQL, sqlCon)
                Dim reader As SqlClient.SqlDataReader = ReadingCMD.ExecuteReader()
                If (reader.HasRows <> True) Then
                    Exit Sub

                End If

                ' Each device's description is taken from its own row (NodeID = DeviceID) and
                ' carried onto its channel rows. Device 10 "Pump A" yields "10-Pump A-Inlet Temp",
                ' "11-Pump A-Outlet Temp" and "12-Pump A-Delta Temp".
                While (reader.Read())
                    nDeviceID = reader(0)
                    nNodeID = reader(2)
                    If (nNodeID = nDeviceID) Then
                        stDescription = reader(1)
                    End If
                    ' An offset other than 0 to 2 leaves stDataItem as it was, so the previous
                    ' row's text is added again.
                    If (Math.Abs(nDeviceID - nNodeID) = 0) Then
                        stDataItem = nNodeID & "-" & stDescription & "-" & "Inlet Temp"
                    ElseIf (Math.Abs(nDeviceID - nNodeID) = 1) Then
                        stDataItem = nNodeID & "-" & stDescription & "-" & "Outlet Temp"
                    ElseIf (Math.Abs(nDeviceID - nNodeID) = 2) Then
                        stDataItem = nNodeID & "-" & stDescription & "-" & "Delta Temp"

                    End If

                    ' Each item text starts with the NodeID and "-". The handlers split on "-" and
                    ' take part 0, which still gives the NodeID when the description itself
                    ' contains dashes.
                    StartNodeID_DropDownList.Items.Add(stDataItem)
                    If (Device_NodeID.ContainsKey(nNodeID) = False) Then
                        Device_NodeID.Add(nNodeID, nDeviceID)
                    End If

                End While
                sqlCon.Close()
            End Using
        Catch ex As Exception
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)

            ErrorDisplay_Label.Text = globalObject.Error_Message
            globalObject.Log(ex.Message, "WGRWebApp", "Graph.aspx.vb")
        End Try
    End Sub
    ''' <summary>
    ''' Refills both dictionaries from Nodesettings on every plot. The query has no ORDER BY, so
    ''' when rows repeat a NodeID, which one is kept depends on row order.
    ''' </summary>
    Private Sub UpdateDeviceList()
        Dim strConnstring As String = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim strSQL As String = ""
        Dim nDeviceID As Integer
        Dim stDescription As String = ""
        Dim nNodeID As Integer
        strSQL = "SELECT distinct [DeviceID],[description],[NodeID] FROM [WGRData].[dbo].[Nodesettings]"
        Try
            Using sqlCon As New SqlClient.SqlConnection(strConnstring)
                sqlCon.Open()
                Dim ReadingCMD As New SqlClient.SqlCommand(strSQL, sqlCon)
                Dim reader As SqlClient.SqlDataReader = ReadingCMD.ExecuteReader()
                If (reader.HasRows <> True) Then
                    Exit Sub

                End If

                While (reader.Read())
                    nDeviceID = reader(0)
                    nNodeID = reader(2)

                    If (Device_NodeID.ContainsKey(nNodeID) = False) Then
                        Device_NodeID.Add(nNodeID, nDeviceID)
                    End If
                    If (NodeID_Description.ContainsKey(nNodeID) = False) Then
                        NodeID_Description.Add(nNodeID, reader(1))
                    End If

                End While
                sqlCon.Close()
            End Using
        Catch ex As Exception
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)

            ErrorDisplay_Label.Text = globalObject.Error_Message
            globalObject.Log(ex.Message, "WGRWebApp", "Graph.aspx.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Linear search by series name; returns the index, or -1 when no series has that name.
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
    ''' <summary>
    ''' Removes the series for each NodeID in the text box. The index is looked up again on each
    ''' pass, so earlier removals do not shift later lookups.
    ''' </summary>
    Protected Sub Remove_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Remove_Button.Click
        globalObject.Log("Enter Remove_Button_Click()", "WGRWebApp", "Graph.aspx.vb")
        Dim i As Integer = 0
        Dim nNodeID As Integer
        Dim NodeIDList As List(Of Integer) = globalObject.GetNodeList(SelectedNodeID_TextBox.Text)
        Dim stNodeName As String = ""

        Dim nSeriesIndex As Integer = -1

        For i = 0 To NodeIDList.Count - 1
            nNodeID = NodeIDList(i)
            stNodeName = "NodeID " & nNodeID

            nSeriesIndex = ContainsSeries(stNodeName)
            If (nSeriesIndex > -1) Then
                Chart1.Series.RemoveAt(nSeriesIndex)
            End If


            stNodeName = ""
            nSeriesIndex = -1

        Next


        Chart1.Titles("Title2").Text = "Selected Data Point=None"
        globalObject.Log("Exit Remove_Button_Click()", "WGRWebApp", "Graph.aspx.vb")
    End Sub

    ''' <summary>
    ''' The loop bound is evaluated once at the start, and index 0 is removed that many times. For
    ''' example, 3 series lead to three RemoveAt(0) calls, which leave the chart empty.
    ''' </summary>
    Private Sub ClearAllGraph()
        Dim i As Integer = 0
        For i = 0 To Chart1.Series.Count - 1
            Chart1.Series.RemoveAt(0)

        Next
    End Sub

    ''' <summary>
    ''' Only enables or disables the bound boxes; Page_Load reads the checkbox on every request to
    ''' choose the scaling.
    ''' </summary>
    Protected Sub AutoScale_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoScale_CheckBox.CheckedChanged
        globalObject.Log("Enter AutoScale_CheckBox_CheckedChanged()", "WGRWebApp", "Graph.aspx.vb")
        If (AutoScale_CheckBox.Checked = True) Then
            Max_TextBox.Enabled = False
            Min_TextBox.Enabled = False
        Else
            Max_TextBox.Enabled = True
            Min_TextBox.Enabled = True
        End If
        globalObject.Log("Exit AutoScale_CheckBox_CheckedChanged()", "WGRWebApp", "Graph.aspx.vb")
    End Sub

    ''' <summary>
    ''' Rebuilds the selection from every dropdown item. For example, items "10-Pump A-Inlet Temp"
    ''' and "11-Pump A-Outlet Temp" give "10,11". Unchecking the box clears the selection.
    ''' </summary>
    Protected Sub AllNodes_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllNodes_CheckBox.CheckedChanged
        globalObject.Log("Enter AllNodes_CheckBox_CheckedChanged()", "WGRWebApp", "Graph.aspx.vb")
        If (AllNodes_CheckBox.Checked = True AndAlso StartNodeID_DropDownList.Items.Count > 0) Then
            SelectedNodeID_TextBox.Text = ""
            Dim i As Integer = 0
            Dim strNodeList As String = ""
            strNodeList = StartNodeID_DropDownList.Items(0).Text.Split("-")(0)
            For i = 1 To StartNodeID_DropDownList.Items.Count - 1
                strNodeList = strNodeList & "," & StartNodeID_DropDownList.Items(i).Text.Split("-")(0)
            Next
            SelectedNodeID_TextBox.Text = strNodeList
        Else
            SelectedNodeID_TextBox.Text = ""
        End If
        globalObject.Log("Exit AllNodes_CheckBox_CheckedChanged()", "WGRWebApp", "Graph.aspx.vb")
    End Sub

    Protected Sub ResetZoom_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResetZoom_Button.Click
        ResetGraph()

    End Sub

    ''' <summary>
    ''' A NaN position and size clear the zoomed view, so both axes show their full range again.
    ''' </summary>
    Private Sub ResetGraph()
        Chart1.ChartAreas("Default").AxisX.View.Position = Double.NaN
        Chart1.ChartAreas("Default").AxisX.View.Size = Double.NaN
        Chart1.ChartAreas("Default").AxisY.View.Position = Double.NaN
        Chart1.ChartAreas("Default").AxisY.View.Size = Double.NaN
    End Sub

    ''' <summary>
    ''' Appends the NodeID of the chosen dropdown item; a NodeID already in the list is appended
    ''' again.
    ''' </summary>
    Protected Sub AddNode_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddNode_Button.Click
        If (SelectedNodeID_TextBox.Text <> "") Then
            SelectedNodeID_TextBox.Text = SelectedNodeID_TextBox.Text & "," & StartNodeID_DropDownList.Text.Split("-")(0)
        Else

            SelectedNodeID_TextBox.Text = StartNodeID_DropDownList.Text.Split("-")(0)
        End If


    End Sub

    ''' <summary>
    ''' Shows the clicked point's series, time and value in Title2. A PointIndex of -1 means the
    ''' click did not land on a data point.
    ''' </summary>
    Protected Sub Chart1_Click(ByVal sender As Object, ByVal e As ImageClickEventArgs) Handles Chart1.Click
        Dim result As Dundas.Charting.WebControl.HitTestResult = Chart1.HitTest(e.X, e.Y)
        If (result Is Nothing Or result.PointIndex = (-1)) Then
            Chart1.Titles("Title2").Text = "Selected Data Point= None"
            Exit Sub
        End If
        Dim xRecordTime As Date = New Date()

        If (result.Series Is Nothing) Then
            Exit Sub
        End If
        Dim point As Dundas.Charting.WebControl.DataPoint = result.Series.Points(result.PointIndex)
        If (point Is Nothing) Then
            Exit Sub
        End If
        ' XValue holds the date as an OLE Automation double, because the series X type is
        ' DateTime.
        xRecordTime = DateTime.FromOADate(point.XValue)
        Dim nYValue As Double = point.YValues(0)
        Chart1.Titles("Title2").Text = "Selected Data Point=" & result.Series.Name & ";" & xRecordTime.ToString() & "; " & (String.Format("{0:n2}", nYValue))


    End Sub

    ''' <summary>
    ''' Replots with the current controls but keeps the zoom, unlike Add_Button_Click.
    ''' </summary>
    Protected Sub Update_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Update_Button.Click
        globalObject.Log("Enter Update_Button_Click()", "WGRWebApp", "Graph.aspx.vb")
        ClearAllGraph()
        AddNode()
        globalObject.Log("Exit Update_Button_Click()", "WGRWebApp", "Graph.aspx.vb")
    End Sub

    ''' <summary>
    ''' The tooltip format is applied only while AddNode builds a series, so the chart is rebuilt to
    ''' apply the new setting.
    ''' </summary>
    Protected Sub Tooltip_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tooltip_CheckBox.CheckedChanged
        globalObject.Log("Enter Tooltip_CheckBox_CheckedChanged()", "WGRWebApp", "Graph.aspx.vb")
        ClearAllGraph()
        AddNode()
        globalObject.Log("Exit Tooltip_CheckBox_CheckedChanged()", "WGRWebApp", "Graph.aspx.vb")
    End Sub

    ''' <summary>
    ''' Page_Load has already set the Y cursor from the checkbox; the replot rebuilds the series
    ''' under that setting.
    ''' </summary>
    Protected Sub YAXISZOOM_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles YAXISZOOM_CheckBox.CheckedChanged
        globalObject.Log("Enter YAXISZOOM_CheckBox_CheckedChanged()", "WGRWebApp", "Graph.aspx.vb")

        ClearAllGraph()

        AddNode()
        globalObject.Log("Exit YAXISZOOM_CheckBox_CheckedChanged()", "WGRWebApp", "Graph.aspx.vb")
    End Sub

    Protected Sub Page_LoadComplete(sender As Object, e As EventArgs) Handles Me.LoadComplete
        globalObject.Log("Enter Page_LoadComplete()", "WGRWebApp", "Graph.aspx.vb")

    End Sub

    Protected Sub StartNodeID_DropDownList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles StartNodeID_DropDownList.SelectedIndexChanged
        If (StartNodeID_DropDownList.Text = "") Then
            Exit Sub
        End If
        ' Passes the first "-" segment of the item, which is its NodeID, as the DeviceID.
        Dim DeviceID As String = StartNodeID_DropDownList.Text.Split("-")(0)
        UpdateChannelList(DeviceID)

    End Sub

    Private Sub UpdateChannelList(ByVal DeviceID As String)
        Dim strConnstring As String = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString
        Dim strSQL As String = ""
        Dim stDataItem As String = ""


        strSQL = "SELECT distinct [NodeID],[description] FROM [WGRData].[dbo].[Nodesettings] where DeviceID=@DeviceID"
        Try
            Using sqlCon As New SqlClient.SqlConnection(strConnstring)
                sqlCon.Open()
                Dim ReadingCMD As New SqlClient.SqlCommand(strSQL, sqlCon)
                ReadingCMD.Parameters.AddWithValue("@DeviceID", DeviceID)
                Dim reader As SqlClient.SqlDataReader = ReadingCMD.ExecuteReader()
                If (reader.HasRows <> True) Then
                    Exit Sub
                End If

                ' Each row overwrites stDataItem, so after the loop it holds only the last row's
                ' text.
                While (reader.Read())

                    stDataItem = reader(0) & "-" & reader(1)
                End While
                sqlCon.Close()

            End Using
        Catch ex As Exception
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)

            ErrorDisplay_Label.Text = globalObject.Error_Message
            globalObject.Log(ex.Message, "WGRWebApp", "Graph.aspx.vb")
        End Try

    End Sub


End Class
