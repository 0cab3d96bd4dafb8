' Stand-in for the Dundas.Charting.WebControl chart (a commercial control that no registry serves).
' Written from this site's calls only: it keeps its series and points across postbacks, draws them
' to a PNG with System.Drawing, posts a click on the image back as Click with its X/Y, finds the
' nearest drawn point for HitTest and writes the PNG for Save. Tool tips show on hover over a point.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Dundas.Charting.WebControl

    Public Enum SeriesChartType
        Point = 0
        Bubble = 1
        Line = 2
    End Enum

    Public Enum MarkerStyle
        None = 0
        Circle = 1
    End Enum

    Public Enum ChartValueTypes
        Auto = 0
        DateTime = 1
        Int = 2
    End Enum

    Public Enum DateTimeIntervalType
        Auto = 0
        Number = 1
        Days = 2
    End Enum

    <Flags()>
    Public Enum CallbackStateContent
        SeriesPoints = 1
        AxisScaleView = 2
        PlotAreaContent = 4
        AxisContent = 8
        All = 15
    End Enum

    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValues As Double()
    End Class

    Public Class DataPointCollection
        Inherits List(Of DataPoint)

        Public Sub AddXY(ByVal x As Object, ByVal y As Object)
            Dim xv As Double = If(TypeOf x Is DateTime, CDate(x).ToOADate(), Convert.ToDouble(x, CultureInfo.InvariantCulture))
            Add(New DataPoint With {.XValue = xv, .YValues = New Double() {Convert.ToDouble(y, CultureInfo.InvariantCulture)}})
        End Sub
    End Class

    Public Class Series
        Implements INamed
        Public Property Name As String Implements INamed.Name
        Public Property Enabled As Boolean = True
        Public Property Type As SeriesChartType = SeriesChartType.Line
        Public Property MarkerStyle As MarkerStyle = MarkerStyle.None
        Public Property MarkerSize As Integer = 5
        Public Property MarkerColor As Color = Color.Empty
        Public Property Color As Color = Color.Empty
        Public Property BorderWidth As Integer = 1
        Public Property LegendText As String = ""
        Public Property ToolTip As String = ""
        ''' <summary>
        ''' Stored and kept across postbacks but never drawn, unlike Dundas, which draws a shadow
        ''' offset by this many pixels.
        ''' </summary>
        Public Property ShadowOffset As Integer
        Public Property XValueType As ChartValueTypes
        Public Property YValueType As ChartValueTypes
        Public ReadOnly Property Points As New DataPointCollection

        Friend Function ToState() As Object()
            Dim xs(Points.Count - 1) As Double, ys(Points.Count - 1) As Double
            For i As Integer = 0 To Points.Count - 1
                xs(i) = Points(i).XValue : ys(i) = Points(i).YValues(0)
            Next
            Return New Object() {Name, Enabled, CInt(Type), CInt(MarkerStyle), MarkerSize, MarkerColor.ToArgb(), Color.ToArgb(), BorderWidth, LegendText, ToolTip, ShadowOffset, CInt(XValueType), CInt(YValueType), xs, ys}
        End Function

        Friend Shared Function FromState(ByVal s As Object()) As Series
            Dim result As New Series With {.Name = CStr(s(0)), .Enabled = CBool(s(1)), .Type = CType(s(2), SeriesChartType), .MarkerStyle = CType(s(3), MarkerStyle),
                .MarkerSize = CInt(s(4)), .MarkerColor = Color.FromArgb(CInt(s(5))), .Color = Color.FromArgb(CInt(s(6))), .BorderWidth = CInt(s(7)), .LegendText = CStr(s(8)),
                .ToolTip = CStr(s(9)), .ShadowOffset = CInt(s(10)), .XValueType = CType(s(11), ChartValueTypes), .YValueType = CType(s(12), ChartValueTypes)}
            Dim xs As Double() = CType(s(13), Double()), ys As Double() = CType(s(14), Double())
            For i As Integer = 0 To xs.Length - 1
                result.Points.Add(New DataPoint With {.XValue = xs(i), .YValues = New Double() {ys(i)}})
            Next
            Return result
        End Function
    End Class

    Public Interface INamed
        ReadOnly Property Name As String
    End Interface

    ''' <summary> A list whose items are also found by name (Nothing when none has it).</summary>
    Public Class NamedCollection(Of T As INamed)
        Inherits List(Of T)

        Default Public Overloads ReadOnly Property Item(ByVal name As String) As T
            Get
                Return Find(Function(x) x.Name = name)
            End Get
        End Property
    End Class

    Public Class SeriesCollection
        Inherits NamedCollection(Of Series)
        Private Shared ReadOnly Palette As Color() = {Color.RoyalBlue, Color.OrangeRed, Color.ForestGreen, Color.Goldenrod, Color.DarkViolet, Color.Teal, Color.Crimson, Color.SaddleBrown, Color.DeepPink, Color.SlateGray}

        Public Overloads Function Add(ByVal name As String) As Series
            Dim s As New Series With {.Name = name, .Color = Palette(Count Mod Palette.Length)}
            Add(s)
            Return s
        End Function
    End Class

    Public Class AxisDataView
        Public Property Position As Double = Double.NaN
        Public Property Size As Double = Double.NaN
    End Class

    Public Class Axis
        Public Property Minimum As Double = Double.NaN
        Public Property Maximum As Double = Double.NaN
        ''' <summary>
        ''' Interval and IntervalType are never read, and Draw always splits each axis into five
        ''' equal steps, unlike Dundas, which places grid lines and labels at the interval set here.
        ''' </summary>
        Public Property Interval As Double
        Public Property IntervalType As DateTimeIntervalType
        Public Property StartFromZero As Boolean
        Public Property Title As String = ""
        Public ReadOnly Property View As New AxisDataView
    End Class

    Public Class Cursor
        ''' <summary>
        ''' Never read, so enabling it has no effect here, unlike Dundas, where it lets the user
        ''' select a range with the cursor in the browser.
        ''' </summary>
        Public Property UserEnabled As Boolean
    End Class

    Public Class ChartArea
        Implements INamed
        Public Property Name As String Implements INamed.Name
        Public ReadOnly Property AxisX As New Axis
        Public ReadOnly Property AxisY As New Axis
        Public ReadOnly Property CursorX As New Cursor
        Public ReadOnly Property CursorY As New Cursor
    End Class

    Public Class Title
        Implements INamed
        Public Property Name As String Implements INamed.Name
        Public Property Text As String = ""
    End Class

    Public Class HitTestResult
        Public Property Series As Series
        Public Property PointIndex As Integer = -1
    End Class

    <ParseChildren(True), PersistChildren(False)>
    Public Class Chart
        Inherits System.Web.UI.WebControls.WebControl
        Implements IPostBackEventHandler

        Private Const Left As Integer = 70, Top As Integer = 50, Bottom As Integer = 45, LegendWidth As Integer = 170

        ''' <summary>
        ''' AJAXZoomEnabled and CallbackStateContent are only stored, so no zooming or callback
        ''' happens and only a click's postback reaches the server, unlike Dundas, where they turn
        ''' on AJAX zooming and choose what a callback carries.
        ''' </summary>
        Public Property AJAXZoomEnabled As Boolean
        Public Property CallbackStateContent As CallbackStateContent

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property ChartAreas As New NamedCollection(Of ChartArea)

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Titles As New NamedCollection(Of Title)

        Public ReadOnly Property Series As New SeriesCollection

        Public Event Click As ImageClickEventHandler

        Private ReadOnly Property PixelWidth As Integer
            Get
                Return If(Width.IsEmpty, 700, CInt(Width.Value))
            End Get
        End Property

        Private ReadOnly Property PixelHeight As Integer
            Get
                Return If(Height.IsEmpty, 400, CInt(Height.Value))
            End Get
        End Property

        Protected Overrides Function SaveViewState() As Object
            Dim seriesState As New List(Of Object)
            For Each s As Series In Series
                seriesState.Add(s.ToState())
            Next
            Dim titleState As New List(Of Object)
            For Each t As Title In Titles
                titleState.Add(t.Text)
            Next
            Dim views As New List(Of Object)
            For Each a As ChartArea In ChartAreas
                views.Add(New Double() {a.AxisX.View.Position, a.AxisX.View.Size, a.AxisY.View.Position, a.AxisY.View.Size})
            Next
            Return New Object() {MyBase.SaveViewState(), seriesState.ToArray(), titleState.ToArray(), views.ToArray()}
        End Function

        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            Dim state As Object() = CType(savedState, Object())
            MyBase.LoadViewState(state(0))
            Series.Clear()
            For Each s As Object In CType(state(1), Object())
                Series.Add(Global.Dundas.Charting.WebControl.Series.FromState(CType(s, Object())))
            Next
            Dim titleState As Object() = CType(state(2), Object())
            For i As Integer = 0 To Math.Min(titleState.Length, Titles.Count) - 1
                Titles(i).Text = CStr(titleState(i))
            Next
            Dim views As Object() = CType(state(3), Object())
            For i As Integer = 0 To Math.Min(views.Length, ChartAreas.Count) - 1
                Dim v As Double() = CType(views(i), Double())
                ChartAreas(i).AxisX.View.Position = v(0) : ChartAreas(i).AxisX.View.Size = v(1)
                ChartAreas(i).AxisY.View.Position = v(2) : ChartAreas(i).AxisY.View.Size = v(3)
            Next
        End Sub

        Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            Dim xy As String() = eventArgument.Split(","c)
            RaiseEvent Click(Me, New ImageClickEventArgs(CInt(Val(xy(0))), CInt(Val(xy(1)))))
        End Sub

        ''' <summary>The series and point drawn nearest to (x, y), within 12 pixels.</summary>
        Public Function HitTest(ByVal x As Integer, ByVal y As Integer) As HitTestResult
            Dim result As New HitTestResult
            Dim best As Double = 12
            For Each p As DrawnPoint In Layout()
                Dim d As Double = Math.Sqrt((p.X - x) ^ 2 + (p.Y - y) ^ 2)
                ' Takes the nearest drawn point within 12 pixels, and on an equal distance the
                ' later one wins, unlike Dundas, which reports whatever chart element lies under
                ' the pixel, including elements that are not points.
                If d <= best Then best = d : result.Series = p.Series : result.PointIndex = p.Index
            Next
            Return result
        End Function

        Public Sub Save(ByVal path As String)
            Using image As Bitmap = Draw(Layout()), file As New FileStream(path, FileMode.Create)
                image.Save(file, ImageFormat.Png)
            End Using
        End Sub

        ''' <summary>
        ''' Sends the image inline as a data URI on every render, unlike Dundas, which writes it to
        ''' an image file that the page links to.
        ''' </summary>
        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            Dim png As String
            Dim drawn As List(Of DrawnPoint) = Layout()
            Using image As Bitmap = Draw(drawn), ms As New MemoryStream
                image.Save(ms, ImageFormat.Png)
                png = Convert.ToBase64String(ms.ToArray())
            End Using
            Dim post As String = Page.ClientScript.GetPostBackEventReference(Me, "@XY@")
            Dim titles As New List(Of String)
            For Each t As Title In Me.Titles
                titles.Add(t.Text)
            Next
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ClientID)
            writer.AddAttribute(HtmlTextWriterAttribute.Src, "data:image/png;base64," & png)
            writer.AddAttribute(HtmlTextWriterAttribute.Alt, String.Join(" | ", titles))
            writer.AddAttribute("usemap", "#" & ClientID & "_map")
            writer.AddAttribute(HtmlTextWriterAttribute.Onclick, post.Replace("'@XY@'", "event.offsetX+','+event.offsetY"))
            writer.RenderBeginTag(HtmlTextWriterTag.Img)
            writer.RenderEndTag()
            writer.AddAttribute(HtmlTextWriterAttribute.Name, ClientID & "_map")
            writer.RenderBeginTag(HtmlTextWriterTag.Map)
            For Each p As DrawnPoint In drawn
                If p.Series.ToolTip = "" Then Continue For
                Dim xy As String = CInt(p.X) & "," & CInt(p.Y)
                writer.AddAttribute(HtmlTextWriterAttribute.Shape, "circle")
                writer.AddAttribute(HtmlTextWriterAttribute.Coords, xy & ",5")
                writer.AddAttribute(HtmlTextWriterAttribute.Title, ToolTipText(p))
                writer.AddAttribute(HtmlTextWriterAttribute.Href, "javascript:" & post.Replace("@XY@", xy))
                writer.RenderBeginTag(HtmlTextWriterTag.Area)
                writer.RenderEndTag()
            Next
            writer.RenderEndTag()
        End Sub

        ' #SER, #VALX{g}, #VALY, #VALY{F1}, #VALY{F2} and \n in a series' tool tip.
        Private Function ToolTipText(ByVal p As DrawnPoint) As String
            Dim point As DataPoint = p.Series.Points(p.Index)
            Dim x As String = If(p.Series.XValueType = ChartValueTypes.DateTime, DateTime.FromOADate(point.XValue).ToString("g"), point.XValue.ToString())
            Return p.Series.ToolTip.Replace("#SER", p.Series.Name).Replace("#VALX{g}", x).Replace("#VALX", x) _
                .Replace("#VALY{F1}", point.YValues(0).ToString("F1")).Replace("#VALY{F2}", point.YValues(0).ToString("F2")) _
                .Replace("#VALY", point.YValues(0).ToString()).Replace("\n", vbLf)
        End Function

        Private Class DrawnPoint
            Public Series As Series
            Public Index As Integer
            Public X As Double
            Public Y As Double
        End Class

        Private Class Scale
            Public XMin As Double, XMax As Double, YMin As Double, YMax As Double
        End Class

        ' The axis ranges: Minimum/Maximum (NaN = from the data), narrowed by the axis views.
        Private Function GetScale() As Scale
            Dim s As New Scale With {.XMin = Double.MaxValue, .XMax = Double.MinValue, .YMin = Double.MaxValue, .YMax = Double.MinValue}
            For Each ser As Series In Me.Series
                If Not ser.Enabled Then Continue For
                For Each p As DataPoint In ser.Points
                    s.XMin = Math.Min(s.XMin, p.XValue) : s.XMax = Math.Max(s.XMax, p.XValue)
                    s.YMin = Math.Min(s.YMin, p.YValues(0)) : s.YMax = Math.Max(s.YMax, p.YValues(0))
                Next
            Next
            If s.XMin > s.XMax Then s.XMin = 0 : s.XMax = 1 : s.YMin = 0 : s.YMax = 1
            Dim area As ChartArea = If(ChartAreas.Count > 0, ChartAreas(0), New ChartArea)
            If area.AxisY.StartFromZero Then s.YMin = Math.Min(0, s.YMin)
            If Not Double.IsNaN(area.AxisY.Minimum) Then s.YMin = area.AxisY.Minimum
            If Not Double.IsNaN(area.AxisY.Maximum) Then s.YMax = area.AxisY.Maximum
            If s.XMax = s.XMin Then s.XMin -= 0.5 : s.XMax += 0.5
            If s.YMax <= s.YMin Then s.YMin -= 1 : s.YMax = s.YMin + 2
            If Not Double.IsNaN(area.AxisX.View.Position) AndAlso Not Double.IsNaN(area.AxisX.View.Size) Then s.XMin = area.AxisX.View.Position : s.XMax = s.XMin + area.AxisX.View.Size
            If Not Double.IsNaN(area.AxisY.View.Position) AndAlso Not Double.IsNaN(area.AxisY.View.Size) Then s.YMin = area.AxisY.View.Position : s.YMax = s.YMin + area.AxisY.View.Size
            Return s
        End Function

        Private Function Layout() As List(Of DrawnPoint)
            Dim s As Scale = GetScale()
            Dim plotWidth As Double = PixelWidth - Left - LegendWidth, plotHeight As Double = PixelHeight - Top - Bottom
            Dim points As New List(Of DrawnPoint)
            For Each ser As Series In Me.Series
                If Not ser.Enabled Then Continue For
                For i As Integer = 0 To ser.Points.Count - 1
                    Dim p As DataPoint = ser.Points(i)
                    If p.XValue < s.XMin OrElse p.XValue > s.XMax OrElse p.YValues(0) < s.YMin OrElse p.YValues(0) > s.YMax Then Continue For
                    points.Add(New DrawnPoint With {.Series = ser, .Index = i,
                        .X = Left + (p.XValue - s.XMin) / (s.XMax - s.XMin) * plotWidth,
                        .Y = Top + plotHeight - (p.YValues(0) - s.YMin) / (s.YMax - s.YMin) * plotHeight})
                Next
            Next
            Return points
        End Function

        Private Function Draw(ByVal drawn As List(Of DrawnPoint)) As Bitmap
            Dim image As New Bitmap(PixelWidth, PixelHeight)
            Dim s As Scale = GetScale()
            Dim plotWidth As Integer = PixelWidth - Left - LegendWidth, plotHeight As Integer = PixelHeight - Top - Bottom
            Dim dates As Boolean = Series.Exists(Function(x) x.XValueType = ChartValueTypes.DateTime)
            Using g As Graphics = Graphics.FromImage(image), font As New Font(FontFamily.GenericSansSerif, 8), titleFont As New Font(FontFamily.GenericSansSerif, 10, FontStyle.Bold)
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                g.Clear(Color.White)
                Dim y As Single = 4
                For Each t As Title In Titles
                    g.DrawString(t.Text, titleFont, Brushes.Black, Left, y) : y += 18
                Next
                For i As Integer = 0 To 5
                    Dim gy As Single = CSng(Top + plotHeight - i * plotHeight / 5)
                    g.DrawLine(Pens.Gainsboro, Left, gy, Left + plotWidth, gy)
                    g.DrawString((s.YMin + i * (s.YMax - s.YMin) / 5).ToString("G4"), font, Brushes.Black, 2, gy - 6)
                    Dim gx As Single = CSng(Left + i * plotWidth / 5)
                    Dim xv As Double = s.XMin + i * (s.XMax - s.XMin) / 5
                    Dim label As String = If(dates AndAlso xv > -657435 AndAlso xv < 2958465, DateTime.FromOADate(xv).ToString("g"), xv.ToString("G4"))
                    g.DrawString(label, font, Brushes.Black, gx - 30, Top + plotHeight + 4)
                Next
                g.DrawRectangle(Pens.Black, Left, Top, plotWidth, plotHeight)
                If ChartAreas.Count > 0 AndAlso ChartAreas(0).AxisY.Title <> "" Then g.DrawString(ChartAreas(0).AxisY.Title, font, Brushes.Black, 2, Top - 14)
                g.SetClip(New Rectangle(Left, Top, plotWidth + 1, plotHeight + 1))
                For Each ser As Series In Me.Series
                    Dim mine As List(Of DrawnPoint) = drawn.FindAll(Function(p) p.Series Is ser)
                    Using pen As New Pen(ser.Color, Math.Max(1, ser.BorderWidth)), brush As New SolidBrush(If(ser.MarkerColor.IsEmpty OrElse ser.MarkerColor.A = 0, ser.Color, ser.MarkerColor))
                        If ser.Type = SeriesChartType.Line AndAlso mine.Count > 1 Then g.DrawLines(pen, mine.ConvertAll(Function(p) New PointF(CSng(p.X), CSng(p.Y))).ToArray())
                        Dim r As Single = If(ser.Type = SeriesChartType.Line AndAlso ser.MarkerStyle = MarkerStyle.None, 0, Math.Max(2, ser.MarkerSize) / 2.0F)
                        For Each p As DrawnPoint In mine
                            If r > 0 Then g.FillEllipse(brush, CSng(p.X) - r, CSng(p.Y) - r, 2 * r, 2 * r)
                        Next
                    End Using
                Next
                g.ResetClip()
                y = Top
                For Each ser As Series In Me.Series
                    If Not ser.Enabled Then Continue For
                    Using brush As New SolidBrush(ser.Color)
                        g.FillRectangle(brush, Left + plotWidth + 10, y + 2, 10, 10)
                    End Using
                    g.DrawString(If(ser.LegendText <> "", ser.LegendText, ser.Name), font, Brushes.Black, Left + plotWidth + 24, y)
                    y += 15
                Next
            End Using
            Return image
        End Function
    End Class
End Namespace
