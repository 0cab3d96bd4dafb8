' Plots database readings as a point chart, one series per node, over a date window typed into two
' text boxes. Page_Load runs first on every request and sets axis scaling, zoom cursors and, on
' first load, a two-hour window. The button and checkbox handlers then rebuild the chart:
' ClearAllGraph removes every series, and AddNode queries each node again over one shared
' connection. AddNode reports failures through the CGlobal helper in globalObject. Clicking a
' plotted point writes its series, date and value into a chart title.
Imports System.Data.SqlClient
Imports System.Configuration

Partial Class Graph_Diagnostic_ST
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Each page request gets its own CGlobal, which supplies the node ID list, both logs and the
    ''' error text shown on failure.
    ''' </summary>
    Dim globalObject As New CGlobal


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            ' The dates become text in the current culture, and AddNode parses them back with
            ' CDate, so both must use the same culture. For example, at 14:00 the window is 12:00
            ' to 14:00.
            StartDT_TextBox.Text = Now.AddHours(-2)

            EndDT_TextBox.Text = Now
        End If
        Chart1.AJAXZoomEnabled = True
        Chart1.ChartAreas("Default").CursorX.UserEnabled = True
        ' This runs on postbacks too, before the control event handlers, so the posted checkbox
        ' state is already applied when a handler rebuilds the series.
        If YAXISZOOM_CheckBox.Checked = True Then
            Chart1.ChartAreas("Default").CursorY.UserEnabled = True
        Else
            Chart1.ChartAreas("Default").CursorY.UserEnabled = False
        End If

        Chart1.CallbackStateContent = Dundas.Charting.WebControl.CallbackStateContent.PlotAreaContent Or Dundas.Charting.WebControl.CallbackStateContent.AxisContent
        If AutoScale_CheckBox.Checked = True OrElse Not IsNumeric(Min_TextBox.Text) OrElse Not IsNumeric(Max_TextBox.Text) Then
            ' NaN lets the chart derive the Y range from the data, also when a box holds no number.
            Chart1.ChartAreas("Default").AxisY.Minimum = System.Double.NaN
            Chart1.ChartAreas("Default").AxisY.Maximum = System.Double.NaN
        Else
            ' This is reached only when both boxes hold numbers. Converting to Integer rounds
            ' fractional input, so "7.6" gives a minimum of 8.
            Chart1.ChartAreas("Default").AxisY.Minimum = CType(Min_TextBox.Text, Integer)
            Chart1.ChartAreas("Default").AxisY.Maximum = CType(Max_TextBox.Text, Integer)

        End If
        Chart1.ChartAreas("Default").AxisY.IntervalType = Dundas.Charting.WebControl.DateTimeIntervalType.Number
        Chart1.ChartAreas("Default").AxisY.Interval = 5

        Chart1.ChartAreas("Default").AxisX.IntervalType = Dundas.Charting.WebControl.DateTimeIntervalType.Days

        ' The message is cleared on every request, so an error from AddNode shows only on the
        ' request that raised it.
        ErrorDisplay_Label.Text = "" 'Clear the error message
    End Sub


    Protected Sub Add_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Add_Button.Click
        ' Clearing first makes every node be queried again with the current window instead of
        ' keeping old series.
        ClearAllGraph()
        AddNode()
    End Sub

    Private Sub AddNode()
        Dim WGRDataConnectionString As String = ConfigurationManager.ConnectionStrings("WGRDataConnectionString").ConnectionString()
        Dim sSQL As String = ""
        Const source_name As String = "WGRWebApp"
        'Now, add the x node data
        Dim NodeIDList As List(Of Integer) = globalObject.GetNodeIDListFromDB()
        Dim i As Integer = 0
        Dim NodeID As Integer = 0
        Dim objConn1 As SqlConnection = Nothing
        Try
            Dim NodeDescription As String = ""

            ' One connection serves every node's query and is closed after the loop or in the
            ' Catch.
            objConn1 = New SqlConnection(WGRDataConnectionString)
            objConn1.Open()

            For i = 0 To NodeIDList.Count - 1
                NodeID = NodeIDList(i)

                ' BETWEEN includes both ends of the window. The bounds are read as dates here and
                ' sent as dates.
                sSQL = "SELECT WTRReadings.timestamp,WTRReadings.Reading5,WTRReadings.NodeID,Nodesettings.description " & _
                    "FROM [WGRData].[dbo].[WTRReadings] LEFT JOIN Nodesettings on Nodesettings.NodeID=WTRReadings.NodeID where WTRReadings.NodeID=" & _
                    NodeID & " and WTRReadings.timestamp between @StartDT and @EndDT"

                Dim seriesName As String = "NodeID " & NodeID
                ' After ClearAllGraph the chart is empty, so this branch is taken only when the ID
                ' list holds a node twice. The repeat just re-enables the existing series without
                ' querying.
                If ContainsSeries("NodeID " & NodeID) > -1 Then
                    Chart1.Series("NodeID " & NodeID).Enabled = True
                Else

                    Dim objCommand1 As New SqlCommand(sSQL, objConn1)
                    ' CDate throws on text that is not a date. The Catch then ends the whole loop,
                    ' and series already added for earlier nodes stay on the chart.
                    objCommand1.Parameters.AddWithValue("@StartDT", CDate(StartDT_TextBox.Text))
                    objCommand1.Parameters.AddWithValue("@EndDT", CDate(EndDT_TextBox.Text))
                    Dim objDataReader1 As SqlDataReader = objCommand1.ExecuteReader()

                    ' A node with no readings in the window gets no series and no legend entry.
                    If Not objDataReader1.HasRows Then
                        objDataReader1.Close()
                        objCommand1 = Nothing
                        Continue For
                    Else

                        Chart1.Series.Add(seriesName)
                        Dim tempdate As Date
                        Dim tempreading As Integer = 0

                        While objDataReader1.Read()
                            ' The description comes from the last row read. A missing description
                            ' (DBNull) gives an empty one.
                            NodeDescription = objDataReader1(3).ToString()
                            tempdate = CType(objDataReader1(0), Date)
                            tempreading = CType(objDataReader1(2), Integer)
                            Chart1.Series(seriesName).Points.AddXY(tempdate, tempreading)
                        End While

                        ' Both branches draw 4-pixel circles. Unchecked gives the markers the
                        ' series colour; checked adds a tooltip with the series name and the
                        ' point's X value.
                        Dim EnableTooltip As Boolean = Tooltip_CheckBox.Checked
                        If EnableTooltip = False Then
                            Chart1.Series(seriesName).Type = Dundas.Charting.WebControl.SeriesChartType.Point
                            Chart1.Series(seriesName).MarkerStyle = Dundas.Charting.WebControl.MarkerStyle.Circle
                            Chart1.Series(seriesName).MarkerSize = 4
                            Chart1.ChartAreas("Default").AxisX.IntervalType = Dundas.Charting.WebControl.DateTimeIntervalType.Days
                            Chart1.Series(seriesName).MarkerColor = Chart1.Series(seriesName).Color

                            Chart1.Series(seriesName).LegendText = NodeID & "-" & NodeDescription
                        ElseIf EnableTooltip = True Then
                            Chart1.Series(seriesName).Type = Dundas.Charting.WebControl.SeriesChartType.Point
                            Chart1.Series(seriesName).MarkerStyle = Dundas.Charting.WebControl.MarkerStyle.Circle
                            Chart1.Series(seriesName).MarkerSize = 4
                            Chart1.ChartAreas("Default").AxisX.IntervalType = Dundas.Charting.WebControl.DateTimeIntervalType.Days
                            Chart1.Series(seriesName).LegendText = NodeID & "-" & NodeDescription
                            Chart1.Series(seriesName).ToolTip = "#SER;\n#VALX{g}\n"
                        End If

                        Chart1.Series(seriesName).XValueType = Dundas.Charting.WebControl.ChartValueTypes.DateTime

                        objDataReader1.Close()
                        objCommand1 = Nothing
                    End If
                End If

            Next
            objConn1.Close()
        Catch ex As Exception
            If objConn1 IsNot Nothing Then
                objConn1.Close()
            End If
            ' Only the exception message is logged; the user sees the fixed text from
            ' globalObject.Error_Message.
            globalObject.WriteToEventLog(ex.Message, EventLogEntryType.Error)
            globalObject.Log(ex.Message, source_name, "Graph_Diagnostic.aspx.vb")

            ErrorDisplay_Label.Text = globalObject.Error_Message
        End Try
    End Sub

    ''' <summary>
    ''' Linear search by name that returns the series index, or -1 when nothing matches.
    ''' </summary>
    Private Function ContainsSeries(ByVal SeriesName As String) As Integer
        Dim i As Integer = 0
        For i = 0 To Chart1.Series.Count - 1
            If Chart1.Series(i).Name = SeriesName Then
                Return i
            End If
        Next
        Return -1
    End Function
    Protected Sub Remove_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Remove_Button.Click
        ' Removes the oldest series; with none there is nothing to remove.
        If Chart1.Series.Count > 0 Then Chart1.Series.RemoveAt(0)
    End Sub
    Private Sub ClearAllGraph()
        Dim i As Integer = 0
        ' The upper bound is fixed when the loop starts, so removing index 0 that many times
        ' empties the collection. Removing at i would skip series as they shift down.
        For i = 0 To Chart1.Series.Count - 1

            Chart1.Series.RemoveAt(0)

        Next
    End Sub

    ''' <summary>
    ''' This only enables or disables the boxes; Page_Load sets the axis range from the checkbox
    ''' state.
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

    Protected Sub ResetZoom_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResetZoom_Button.Click
        ' NaN clears the zoomed view on both axes, so the full data range shows again.
        Chart1.ChartAreas("Default").AxisX.View.Position = System.Double.NaN
        Chart1.ChartAreas("Default").AxisX.View.Size = System.Double.NaN
        Chart1.ChartAreas("Default").AxisY.View.Position = System.Double.NaN
        Chart1.ChartAreas("Default").AxisY.View.Size = System.Double.NaN
    End Sub

    Protected Sub Chart1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Chart1.Click
        ' The hit test finds which series and point, if any, lie under the clicked pixel.
        Dim result As Dundas.Charting.WebControl.HitTestResult = Chart1.HitTest(e.X, e.Y)

        If result Is Nothing = False And result.PointIndex <> -1 Then
            Dim d As New DateTime

            If result.Series Is Nothing Then
                Return
            End If

            Dim dp As Dundas.Charting.WebControl.DataPoint = result.Series.Points(result.PointIndex)
            If dp Is Nothing Then
                Return
            End If

            ' X values are held as OLE Automation dates, so FromOADate turns the double back into
            ' the reading's timestamp.
            d = DateTime.FromOADate(dp.XValue)
            'date has been selected update chart
            Chart1.Titles("Title2").Text = "Selected Data Point=" + result.Series.Name + ";" + d.ToString + "; " + dp.YValues(0).ToString

        Else
            Chart1.Titles("Title2").Text = "Selected Data Point= None"

        End If

    End Sub

    Protected Sub Update_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Update_Button.Click
        ClearAllGraph()
        AddNode()
    End Sub

    ''' <summary>
    ''' The series are rebuilt because the tooltip choice is applied only when AddNode creates them.
    ''' </summary>
    Protected Sub Tooltip_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tooltip_CheckBox.CheckedChanged
        ClearAllGraph()
        AddNode()
    End Sub

    Protected Sub YAXISZOOM_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles YAXISZOOM_CheckBox.CheckedChanged
        ' Page_Load already set the Y cursor from this checkbox, so this only rebuilds the series.
        ClearAllGraph()
        AddNode()
    End Sub
End Class
