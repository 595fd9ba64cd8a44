' A stand-in for Mono's unusable System.Windows.Forms.DataVisualization.Charting (Mono's assembly
' throws NotImplementedException as soon as a chart area is added). It provides only the members
' the program uses: a double-buffered Chart control that draws point and line series, plus the
' chart area, axis, legend and series settings that the designer and the code assign.

Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Point
        FastPoint
        Line
        FastLine
    End Enum

    Public Enum MarkerStyle
        None
        Square
        Circle
        Diamond
        Triangle
        Cross
    End Enum

    Public Enum ChartDashStyle
        NotSet
        Dash
        DashDot
        DashDotDot
        Dot
        Solid
    End Enum

    Public Enum ChartColorPalette
        None
        Bright
        Grayscale
        Excel
        Light
        Pastel
        EarthTones
        SemiTransparent
        Berry
        Chocolate
        Fire
        SeaGreen
        BrightPastel
    End Enum

    Public Class LabelStyle
        Public Property Enabled As Boolean = True
    End Class

    Public Class Grid
        Public Property Enabled As Boolean = True
        Public Property LineColor As Color = Color.Black
        Public Property LineDashStyle As ChartDashStyle = ChartDashStyle.Solid
    End Class

    Public Class TickMark
        Public Property Enabled As Boolean = True
    End Class

    Public Class AxisScaleView
        Public Property Zoomable As Boolean = True
    End Class

    Public Class Cursor
        Public Property IsUserSelectionEnabled As Boolean
        Public Property AutoScroll As Boolean = True
    End Class

    Public Class Axis
        Public Property IsStartedFromZero As Boolean = True
        Public Property MaximumAutoSize As Single = 75
        ''' <summary>
        ''' Minimum and Maximum are stored but never read when drawing, so the range always comes
        ''' from the data. The real axis uses a set value as a fixed limit.
        ''' </summary>
        Public Property Maximum As Double = Double.NaN
        Public Property Minimum As Double = Double.NaN
        Public Property LineWidth As Integer = 1
        ''' <summary>
        ''' This stub draws no axis labels or tick marks, whatever LabelStyle and MajorTickMark
        ''' hold, while the real chart draws both.
        ''' </summary>
        Public Property LabelStyle As New LabelStyle()
        Public Property MajorGrid As New Grid()
        Public Property MinorGrid As New Grid() With {.Enabled = False}
        Public Property MajorTickMark As New TickMark()
        Public Property ScaleView As New AxisScaleView()
    End Class

    Public Class ChartArea
        Public Property Name As String = ""
        Public Property BackColor As Color = Color.Empty
        Public Property BorderWidth As Integer = 1
        Public Property AxisX As New Axis()
        Public Property AxisY As New Axis()
        Public Property AxisX2 As New Axis()
        ''' <summary>
        ''' The cursors and ScaleView are only stored: this stub offers no selection or zooming,
        ''' unlike the real chart.
        ''' </summary>
        Public Property CursorX As New Cursor()
        Public Property CursorY As New Cursor()

        ' The plot rectangle and data range of the last paint, used to map points to pixels.
        Friend PlotRect As RectangleF
        Friend MinX, MaxX, MinY, MaxY As Double

        Friend Function ToPixel(x As Double, y As Double) As PointF
            Return New PointF(CSng(PlotRect.Left + (x - MinX) / (MaxX - MinX) * PlotRect.Width),
                              CSng(PlotRect.Bottom - (y - MinY) / (MaxY - MinY) * PlotRect.Height))
        End Function
    End Class

    ''' <summary>
    ''' Legends are kept only so they can be looked up by name; this stub never draws one, while the
    ''' real chart does.
    ''' </summary>
    Public Class Legend
        Public Property Name As String = ""
        Public Property Enabled As Boolean = True
    End Class

    Public Class BorderSkin
        Public Property PageColor As Color = Color.White
    End Class

    Public Class DataPoint
        Friend Owner As Series
        Private _markerColor As Color = Color.Empty
        Private _color As Color = Color.Empty

        Public Property XValue As Double
        Public Property YValues As Double()

        Public Sub New(x As Double, y As Double())
            XValue = x
            YValues = y
        End Sub

        ' As in the real control, an unset point colour reads back as the series colour.
        Public Property MarkerColor As Color
            Get
                If _markerColor.IsEmpty AndAlso Owner IsNot Nothing Then Return Owner.MarkerColor
                Return _markerColor
            End Get
            Set(value As Color)
                _markerColor = value
                If Owner IsNot Nothing Then Owner.Changed()
            End Set
        End Property

        Public Property Color As Color
            Get
                If _color.IsEmpty AndAlso Owner IsNot Nothing Then Return Owner.Color
                Return _color
            End Get
            Set(value As Color)
                _color = value
                If Owner IsNot Nothing Then Owner.Changed()
            End Set
        End Property
    End Class

    Public Class DataPointCollection
        Implements IEnumerable(Of DataPoint)

        Private ReadOnly _items As New List(Of DataPoint)
        Private ReadOnly _owner As Series

        Friend Sub New(owner As Series)
            _owner = owner
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As DataPoint
            Get
                Return _items(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Sub Add(p As DataPoint)
            InsertAt(_items.Count, p)
        End Sub

        Public Function AddXY(xValue As Object, ParamArray yValue As Object()) As Integer
            InsertAt(_items.Count, MakePoint(xValue, yValue))
            Return _items.Count - 1
        End Function

        Public Sub InsertXY(index As Integer, xValue As Object, ParamArray yValue As Object())
            InsertAt(index, MakePoint(xValue, yValue))
        End Sub

        Public Sub Clear()
            _items.Clear()
            _owner.Changed()
        End Sub

        Private Sub InsertAt(index As Integer, p As DataPoint)
            p.Owner = _owner
            _items.Insert(index, p)
            _owner.Changed()
        End Sub

        Private Shared Function MakePoint(xValue As Object, yValue As Object()) As DataPoint
            ' A typed array such as Double() arrives as the single element of the ParamArray.
            Dim ys As New List(Of Double)
            For Each v In yValue
                If TypeOf v Is Array Then
                    For Each w In CType(v, Array)
                        ys.Add(ToDouble(w))
                    Next
                Else
                    ys.Add(ToDouble(v))
                End If
            Next
            If ys.Count = 0 Then ys.Add(0)
            Return New DataPoint(ToDouble(xValue), ys.ToArray())
        End Function

        Private Shared Function ToDouble(v As Object) As Double
            If v Is Nothing OrElse IsDBNull(v) Then Return 0
            If TypeOf v Is DateTime Then Return CDate(v).ToOADate()
            Return CDbl(v)
        End Function

        Public Function GetEnumerator() As IEnumerator(Of DataPoint) Implements IEnumerable(Of DataPoint).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class Series
        Friend Chart As Chart

        Public Property Name As String = ""
        Public Property ChartArea As String = ""
        Public Property Legend As String = ""
        ''' <summary>
        ''' The default here is Line, while the real Series defaults to Column, a type this stub's
        ''' enum lacks.
        ''' </summary>
        Public Property ChartType As SeriesChartType = SeriesChartType.Line
        Public Property Color As Color = Color.Empty
        Public Property MarkerColor As Color = Color.Empty
        Public Property MarkerStyle As MarkerStyle = MarkerStyle.None
        Public Property BorderWidth As Integer = 1
        Public Property ToolTip As String = ""
        Public ReadOnly Property Points As DataPointCollection

        Public Sub New()
            Points = New DataPointCollection(Me)
        End Sub

        Friend Sub Changed()
            If Chart IsNot Nothing Then Chart.Invalidate()
        End Sub
    End Class

    ' List-based collection shared by the chart's ChartAreas, Legends and Series.
    Public Class NamedCollection(Of T)
        Implements IEnumerable(Of T)

        Friend ReadOnly Items As New List(Of T)
        Private ReadOnly _getName As Func(Of T, String)

        Friend Sub New(getName As Func(Of T, String))
            _getName = getName
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As T
            Get
                Return Items(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As T
            Get
                For Each x In Items
                    If _getName(x) = name Then Return x
                Next
                Throw New ArgumentException("No element named '" & name & "'.")
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Overridable Sub Add(item As T)
            Items.Add(item)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return Items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As Collections.IEnumerator Implements Collections.IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class ChartAreaCollection
        Inherits NamedCollection(Of ChartArea)
        Friend Sub New()
            MyBase.New(Function(a) a.Name)
        End Sub
    End Class

    Public Class LegendCollection
        Inherits NamedCollection(Of Legend)
        Friend Sub New()
            MyBase.New(Function(l) l.Name)
        End Sub
    End Class

    Public Class SeriesCollection
        Inherits NamedCollection(Of Series)
        Private ReadOnly _chart As Chart

        Friend Sub New(chart As Chart)
            MyBase.New(Function(s) s.Name)
            _chart = chart
        End Sub

        Public Overrides Sub Add(item As Series)
            item.Chart = _chart
            MyBase.Add(item)
            _chart.Invalidate()
        End Sub
    End Class

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        Private Const MarkerSize As Integer = 5
        Private ReadOnly _tip As New System.Windows.Forms.ToolTip()
        Private _tipText As String = ""

        Public ReadOnly Property ChartAreas As New ChartAreaCollection()
        Public ReadOnly Property Legends As New LegendCollection()
        Public ReadOnly Property Series As SeriesCollection
        Public ReadOnly Property BorderSkin As New BorderSkin()
        Public Property BorderlineColor As Color = Color.White
        Public Property BorderlineDashStyle As ChartDashStyle = ChartDashStyle.NotSet
        Public Property BackImageTransparentColor As Color = Color.Empty
        Public Property BackSecondaryColor As Color = Color.Empty
        ''' <summary>
        ''' Palette is never read: a series without a colour takes one of four fixed colours by its
        ''' index, not the colours of the real palette.
        ''' </summary>
        Public Property Palette As ChartColorPalette = ChartColorPalette.BrightPastel

        Public Sub New()
            Series = New SeriesCollection(Me)
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or
                     ControlStyles.SupportsTransparentBackColor, True)
            BackColor = Color.White
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Invalidate()
        End Sub

        Private Shared Function ToDash(style As ChartDashStyle) As DashStyle
            Select Case style
                Case ChartDashStyle.Dash : Return DashStyle.Dash
                Case ChartDashStyle.DashDot : Return DashStyle.DashDot
                Case ChartDashStyle.DashDotDot : Return DashStyle.DashDotDot
                Case ChartDashStyle.Dot : Return DashStyle.Dot
                Case Else : Return DashStyle.Solid
            End Select
        End Function

        ' Series belonging to an area; a series with no area name goes to the first area.
        Private Function SeriesOf(area As ChartArea) As List(Of Series)
            Dim result As New List(Of Series)
            For Each s In Series
                If s.ChartArea = area.Name OrElse (s.ChartArea = "" AndAlso ChartAreas(0) Is area) Then result.Add(s)
            Next
            Return result
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            If ChartAreas.Count > 0 Then
                ' Areas are stacked vertically, each taking an equal share of the height.
                Dim h = CSng(ClientSize.Height / ChartAreas.Count)
                For i = 0 To ChartAreas.Count - 1
                    DrawArea(g, ChartAreas(i), New RectangleF(0, i * h, ClientSize.Width, h))
                Next
            End If
            If BorderlineDashStyle <> ChartDashStyle.NotSet AndAlso BorderlineColor.A > 0 Then
                Using pen As New Pen(BorderlineColor)
                    pen.DashStyle = ToDash(BorderlineDashStyle)
                    g.DrawRectangle(pen, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1)
                End Using
            End If
        End Sub

        Private Sub DrawArea(g As Graphics, area As ChartArea, bounds As RectangleF)
            Dim list = SeriesOf(area)
            area.PlotRect = RectangleF.Inflate(bounds, -10, -8)
            If area.PlotRect.Width <= 1 OrElse area.PlotRect.Height <= 1 Then Return
            If area.BackColor.A > 0 Then
                Using b As New SolidBrush(area.BackColor)
                    g.FillRectangle(b, area.PlotRect)
                End Using
            End If

            ' Data range over all series of this area, plus a 5% margin on each side.
            Dim minX = Double.MaxValue, maxX = Double.MinValue, minY = Double.MaxValue, maxY = Double.MinValue
            For Each s In list
                For Each p In s.Points
                    minX = Math.Min(minX, p.XValue) : maxX = Math.Max(maxX, p.XValue)
                    minY = Math.Min(minY, p.YValues(0)) : maxY = Math.Max(maxY, p.YValues(0))
                Next
            Next
            If minX > maxX Then minX = 0 : maxX = 1 : minY = 0 : maxY = 1
            ' An axis that starts from zero (the default) takes zero into its range.
            If area.AxisX.IsStartedFromZero Then minX = Math.Min(minX, 0) : maxX = Math.Max(maxX, 0)
            If area.AxisY.IsStartedFromZero Then minY = Math.Min(minY, 0) : maxY = Math.Max(maxY, 0)
            If maxX - minX <= 0 Then minX -= 1 : maxX += 1
            If maxY - minY <= 0 Then minY -= 1 : maxY += 1
            Dim mx = (maxX - minX) * 0.05, my = (maxY - minY) * 0.05
            area.MinX = minX - mx : area.MaxX = maxX + mx
            area.MinY = minY - my : area.MaxY = maxY + my

            Dim r = area.PlotRect
            ' Grid lines split the plot into fixed equal parts, five for major grids and ten for
            ' minor grids, not at axis intervals as in the real chart.
            DrawGrid(g, area.AxisX.MajorGrid, r, 5, True)
            DrawGrid(g, area.AxisY.MajorGrid, r, 5, False)
            DrawGrid(g, area.AxisX.MinorGrid, r, 10, True)
            DrawGrid(g, area.AxisY.MinorGrid, r, 10, False)
            If area.AxisX.LineWidth > 0 Then
                Using pen As New Pen(Color.Black, area.AxisX.LineWidth)
                    g.DrawLine(pen, r.Left, r.Bottom, r.Right, r.Bottom)
                End Using
            End If
            If area.AxisY.LineWidth > 0 Then
                Using pen As New Pen(Color.Black, area.AxisY.LineWidth)
                    g.DrawLine(pen, r.Left, r.Top, r.Left, r.Bottom)
                End Using
            End If

            For Each s In list
                ' Line series are drawn without markers even when MarkerStyle is set, whereas the
                ' real chart draws markers on lines too.
                If s.ChartType = SeriesChartType.Line OrElse s.ChartType = SeriesChartType.FastLine Then
                    DrawLines(g, area, s)
                Else
                    DrawMarkers(g, area, s)
                End If
            Next
        End Sub

        Private Shared Sub DrawGrid(g As Graphics, grid As Grid, r As RectangleF, divisions As Integer, vertical As Boolean)
            If Not grid.Enabled OrElse grid.LineColor.A = 0 Then Return
            Using pen As New Pen(grid.LineColor)
                pen.DashStyle = ToDash(grid.LineDashStyle)
                For i = 1 To divisions - 1
                    If vertical Then
                        Dim x = r.Left + r.Width * i / divisions
                        g.DrawLine(pen, x, r.Top, x, r.Bottom)
                    Else
                        Dim y = r.Top + r.Height * i / divisions
                        g.DrawLine(pen, r.Left, y, r.Right, y)
                    End If
                Next
            End Using
        End Sub

        Private Function DefaultColor(s As Series) As Color
            If Not s.Color.IsEmpty Then Return s.Color
            Dim defaults = {Color.FromArgb(65, 140, 240), Color.FromArgb(252, 180, 65), Color.FromArgb(224, 64, 10), Color.FromArgb(5, 100, 146)}
            Return defaults(Math.Max(0, Series.Items.IndexOf(s)) Mod defaults.Length)
        End Function

        Private Sub DrawLines(g As Graphics, area As ChartArea, s As Series)
            If s.Points.Count < 2 Then Return
            Dim pts As New List(Of PointF)
            For Each p In s.Points
                pts.Add(area.ToPixel(p.XValue, p.YValues(0)))
            Next
            Using pen As New Pen(DefaultColor(s), Math.Max(1, s.BorderWidth))
                g.DrawLines(pen, pts.ToArray())
            End Using
        End Sub

        Private Sub DrawMarkers(g As Graphics, area As ChartArea, s As Series)
            Dim style = If(s.MarkerStyle = MarkerStyle.None, MarkerStyle.Circle, s.MarkerStyle)
            Dim seriesColor = If(s.MarkerColor.IsEmpty, DefaultColor(s), s.MarkerColor)
            Dim half = MarkerSize / 2.0F
            For Each p In s.Points
                Dim c = p.MarkerColor
                If c.IsEmpty Then c = seriesColor
                Dim pt = area.ToPixel(p.XValue, p.YValues(0))
                Dim box As New RectangleF(pt.X - half, pt.Y - half, MarkerSize, MarkerSize)
                Using b As New SolidBrush(c)
                    Select Case style
                        Case MarkerStyle.Square
                            g.FillRectangle(b, box)
                        Case MarkerStyle.Diamond
                            g.FillPolygon(b, {New PointF(pt.X, box.Top), New PointF(box.Right, pt.Y), New PointF(pt.X, box.Bottom), New PointF(box.Left, pt.Y)})
                        Case MarkerStyle.Triangle
                            g.FillPolygon(b, {New PointF(pt.X, box.Top), New PointF(box.Right, box.Bottom), New PointF(box.Left, box.Bottom)})
                        Case MarkerStyle.Cross
                            Using pen As New Pen(c, 2)
                                g.DrawLine(pen, box.Left, pt.Y, box.Right, pt.Y)
                                g.DrawLine(pen, pt.X, box.Top, pt.X, box.Bottom)
                            End Using
                        Case Else
                            g.FillEllipse(b, box)
                    End Select
                End Using
            Next
        End Sub

        ' Shows a series' ToolTip over the point under the mouse, with #INDEX, #VALX and #VAL
        ' replaced by the point's index and values, and the two characters \n as a line break.
        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim text = ""
            For Each area In ChartAreas
                If area.PlotRect.Width <= 1 OrElse area.PlotRect.Height <= 1 Then Continue For
                For Each s In SeriesOf(area)
                    If String.IsNullOrEmpty(s.ToolTip) Then Continue For
                    For i = 0 To s.Points.Count - 1
                        Dim p = s.Points(i)
                        Dim pt = area.ToPixel(p.XValue, p.YValues(0))
                        If Math.Abs(pt.X - e.X) <= MarkerSize AndAlso Math.Abs(pt.Y - e.Y) <= MarkerSize Then
                            ' Only these four keywords are replaced here; the real chart
                            ' understands many more.
                            text = s.ToolTip.Replace("\n", vbLf).Replace("#INDEX", i.ToString()) _
                                .Replace("#VALX", p.XValue.ToString()).Replace("#VALY", p.YValues(0).ToString()) _
                                .Replace("#VAL", p.YValues(0).ToString())
                        End If
                    Next
                Next
            Next
            If text <> _tipText Then
                _tipText = text
                _tip.SetToolTip(Me, text)
            End If
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _tip.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
