Imports System.Data.SqlClient
Imports System.Configuration
Imports Dundas.Charting.WebControl

Partial Class AllNodes_Graph
    Inherits System.Web.UI.Page
    Dim globalObject As New CGlobal

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' If this is the first time the user loads the page set the series type and text to the 
        '   first value of the list. Also set the date time pickers to show the past day
        If Not IsPostBack Then
            ' Only the first GET sets a default range of the last two hours; postbacks keep
            ' whatever the user typed.
            StartDT_TextBox.Text = CStr(Now.AddHours(-2))
            EndDT_TextBox.Text = CStr(Now)
        End If

        ' Enable zooming for both directions
        Chart1.AJAXZoomEnabled = True
        Chart1.ChartAreas("Default").CursorX.UserEnabled = True

        If YAXISZOOM_CheckBox.Checked Then
            ' for some reason setting cursor y to true causes the control to select the label as a value axis
            '   this causes the bar chart to switch directions. I force toe bar chart to correct itself later
            Chart1.ChartAreas("Default").CursorY.UserEnabled = True
        Else
            Chart1.ChartAreas("Default").CursorY.UserEnabled = False
        End If


        ' Series points and the axis view go into the callback state, so AJAX zoom callbacks
        ' redraw the current data and zoom.
        Chart1.CallbackStateContent = Dundas.Charting.WebControl.CallbackStateContent.SeriesPoints Or Dundas.Charting.WebControl.CallbackStateContent.AxisScaleView

        If AutoScale_CheckBox.Checked OrElse Not IsNumeric(Min_TextBox.Text) OrElse Not IsNumeric(Max_TextBox.Text) Then
            ' NaN lets the chart compute the value axis range from the plotted data, also when a
            ' box holds no number.
            Chart1.ChartAreas("Default").AxisY.Minimum = Double.NaN
            Chart1.ChartAreas("Default").AxisY.Maximum = Double.NaN
        Else
            Chart1.ChartAreas("Default").AxisY.Minimum = CDbl(Min_TextBox.Text)
            Chart1.ChartAreas("Default").AxisY.Maximum = CDbl(Max_TextBox.Text)
        End If

        Chart1.ChartAreas("Default").AxisY.IntervalType = Dundas.Charting.WebControl.DateTimeIntervalType.Number
        Chart1.ChartAreas("Default").AxisX.IntervalType = Dundas.Charting.WebControl.DateTimeIntervalType.Days

        ' Clear the error label
        ErrorDisplay_Label.Text = ""
    End Sub

    ''' <summary>
    ''' The graph is cleared before each load, so only one "All Nodes" series exists at a time.
    ''' </summary>
    Protected Sub Add_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Add_Button.Click
        ClearAllGraph()
        AddNode()
    End Sub

    Private Sub AddNode()
        ' Get the database connection information
        Dim ConnectionString As String = ConfigurationManager.ConnectionStrings("TALVITRADataConnectionString").ConnectionString

        ' Declare variables needed for this subroutine 
        Dim strSQL As String = ""
        Dim ToolTip As Boolean
        Dim myConnection As SqlConnection = Nothing
        ToolTip = Tooltip_CheckBox.Checked

        Try
            ' Declare and open the database connection
            Dim selectCMD As SqlCommand
            Dim myReader As SqlDataReader
            Dim SeriesName As String
            Dim myTime As DateTime
            Dim myData As String = ""

            myConnection = New SqlConnection(ConnectionString)
            myConnection.Open()

            ' Get all the data in the database from the selected time range
            strSQL = "SELECT [timestamp],[NodeID],[description] FROM [TALVITRAData].[dbo].[WTR2Readings_EngValue] where  timestamp between @StartDT and @EndDT"
            SeriesName = "All Nodes"
            ' Create the data reader and populate it with the proper data
            selectCMD = New SqlCommand(strSQL, myConnection)
            ' The text boxes are read as dates in the web server's culture, as they were written.
            selectCMD.Parameters.AddWithValue("@StartDT", CDate(StartDT_TextBox.Text))
            selectCMD.Parameters.AddWithValue("@EndDT", CDate(EndDT_TextBox.Text))
            myReader = selectCMD.ExecuteReader
            ' see if there is any data
            If Not myReader.HasRows Then
                ' The reader did not get any data
                myReader.Close()
                selectCMD = Nothing
                myConnection.Close()
                Exit Sub
            End If

            ' Create the series and populate it with the returned data
            Chart1.Series.Add(SeriesName)
            Dim myValue As Double = 0.0

            While myReader.Read()
                myData = CType(myReader(2), String)
                myTime = CDate(myReader(0))
                myValue = CDbl(myReader(1))
                Chart1.Series(SeriesName).Points.AddXY(myTime, myValue)

                ' Add tooltips if the tooltips check box is checked
                If ToolTip Then
                    Chart1.Series(SeriesName).ToolTip = SeriesName + "\n" + ";#VALX{g}" + "\n,#VALY"
                End If

                myData = ""
            End While

            ' over ride the settings form the last series
            Chart1.Series(SeriesName).Type = Dundas.Charting.WebControl.SeriesChartType.Bubble
            Chart1.ChartAreas("Default").AxisX.IntervalType = Dundas.Charting.WebControl.DateTimeIntervalType.Days

            Chart1.Series(SeriesName).MarkerStyle = Dundas.Charting.WebControl.MarkerStyle.Circle
            Chart1.Series(SeriesName).MarkerSize = 10
            Chart1.Series(SeriesName).MarkerColor = Chart1.Series(SeriesName).Color
            Chart1.Series(SeriesName).BorderWidth = 2
            Chart1.Series(SeriesName).XValueType = Dundas.Charting.WebControl.ChartValueTypes.DateTime
            Chart1.Series(SeriesName).YValueType = Dundas.Charting.WebControl.ChartValueTypes.Int

            ' Close objects
            myReader.Close()
            selectCMD = Nothing

            ' Close the database connection
            myConnection.Close()
        Catch exp As Exception
            ' Something has gone wrong close the connection and throw and error
            If (Not myConnection Is Nothing) Then
                myConnection.Close()
            End If
            ' Write the exception
            globalObject.WriteToEventLog(exp.Message, EventLogEntryType.Error)
            ' Display a warning on the chart
            ErrorDisplay_Label.Text = exp.Message
        End Try

    End Sub


    ''' <summary>
    ''' Returns the index of the first series with this name, or -1 when there is none.
    ''' </summary>
    Private Function ContainsSeries(ByVal SeriesName As String) As Integer
        Dim myIndex As Integer = 0
        For myIndex = 0 To Chart1.Series.Count - 1
            If Chart1.Series(myIndex).Name = SeriesName Then
                Return myIndex
            End If
        Next
        Return -1
    End Function

    Protected Sub Remove_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Remove_Button.Click
        If Chart1.Series.Count > 0 Then
            ' Removes only the first series.
            Chart1.Series.RemoveAt(0)
        End If
    End Sub

    Private Sub ClearAllGraph()
        Dim i As Integer = 0
        ' The upper bound is fixed when the loop starts, so removing index 0 Count times empties
        ' the collection.
        For i = 0 To Chart1.Series.Count - 1
            Chart1.Series.RemoveAt(0)
        Next
    End Sub

    ''' <summary>
    ''' The manual Min/Max boxes can be edited only while autoscale is off.
    ''' </summary>
    Protected Sub AutoScale_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoScale_CheckBox.CheckedChanged
        If AutoScale_CheckBox.Checked Then
            Max_TextBox.Enabled = False
            Min_TextBox.Enabled = False
        Else
            Max_TextBox.Enabled = True
            Min_TextBox.Enabled = True
        End If
    End Sub

    Protected Sub ResetZoom_Button_Click(sender As Object, e As EventArgs) Handles ResetZoom_Button.Click
        ' NaN resets the view to the full axis range, undoing any zoom on both axes.
        Chart1.ChartAreas("Default").AxisX.View.Position = Double.NaN
        Chart1.ChartAreas("Default").AxisX.View.Size = Double.NaN
        Chart1.ChartAreas("Default").AxisY.View.Position = Double.NaN
        Chart1.ChartAreas("Default").AxisY.View.Size = Double.NaN
    End Sub

    Protected Sub Chart1_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles Chart1.Click
        'Run the hit test for used defined mouse (x,y) coordinates
        'When using Chart control in conjunction with UpdatePanel control ImageClickEventArgs.X and
        'ImageClickEventArgs.Y properties should be used (event can be handled directly)
        Dim result As HitTestResult = Chart1.HitTest(e.X, e.Y)
        'If the valid chart element is clicked
        If Not (result Is Nothing) And result.PointIndex <> -1 Then
            Dim myDate As New DateTime
            If result.Series Is Nothing Then
                Exit Sub
            End If

            Dim point As DataPoint = result.Series.Points(result.PointIndex)
            If Not (point Is Nothing) Then
                ' Display the point
                myDate = DateTime.FromOADate(point.XValue)
                Chart1.Titles("Title2").Text = "Selected Data Point=" + result.Series.Name + ";" + myDate.ToString + "; " + point.YValues(0).ToString

            End If
        Else
            Chart1.Titles("Title2").Text = "Selected Data Point= None"
        End If
    End Sub

    Protected Sub Update_Button_Click(sender As Object, e As EventArgs) Handles Update_Button.Click
        ClearAllGraph()
        AddNode()
    End Sub

    ''' <summary>
    ''' Rebuilding the series applies the new tooltip setting, because tooltips are assigned only in
    ''' AddNode.
    ''' </summary>
    Protected Sub Tooltip_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles Tooltip_CheckBox.CheckedChanged
        ClearAllGraph()
        AddNode()
    End Sub

    ''' <summary>
    ''' Page_Load has already set the Y cursor from the checkbox; rebuilding reapplies the series
    ''' type and axis settings after that change.
    ''' </summary>
    Protected Sub YAXISZOOM_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles YAXISZOOM_CheckBox.CheckedChanged
        ClearAllGraph()
        AddNode()
    End Sub

End Class
