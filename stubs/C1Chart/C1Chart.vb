' Stand-in for ComponentOne's C1.Win.C1Chart (not served by any package registry). It holds only
' the members that RoChart and SW21 call: it keeps the chart's data (groups, series, Hole, axes,
' labels, alarm zones, legend, header) and paints it simply, and converts between data values and
' pixels for RoChart's mouse tools.

Public Enum LinePatternEnum
    Solid
    Dash
    Dot
    DashDot
    DashDotDot
End Enum

Public Enum SymbolShapeEnum
    None
    Dot
    Box
    Tri
    Diamond
    Star
    Cross
    Circle
End Enum

Public Enum Chart2DTypeEnum
    XYPlot
End Enum

Public Enum CompassEnum
    North
    South
    East
    West
End Enum

Public Enum FormatEnum
    NumericManual
    HourMinSec
    HourMin
    DateShortHrsMin
    DateShort
End Enum

Public Enum LabelCompassEnum
    North
    NorthEast
    East
    SouthEast
    South
    SouthWest
    West
    NorthWest
End Enum

Public Class C1Chart
    Inherits UserControl

    Public ReadOnly ChartArea As Area
    Public ReadOnly Legend As New Legend
    Public ReadOnly Header As New Title
    Public ReadOnly Footer As New Title
    Public ReadOnly ChartGroups As ChartGroups
    Public ReadOnly ChartLabels As New ChartLabels

    Public Sub New()
        ChartArea = New Area(Me)
        ChartGroups = New ChartGroups(Me)
    End Sub

    ''' <summary>Pixel rectangle of the plot area inside the control.</summary>
    Public Function PlotRectangle() As Rectangle
        Dim r As New Rectangle(60, 10, ClientSize.Width - 120, ClientSize.Height - 40)
        If Header.Visible Then r.Y += 20 : r.Height -= 20
        If Legend.Visible Then
            Select Case Legend.Compass
                Case CompassEnum.North : r.Y += 20 : r.Height -= 20
                Case CompassEnum.South : r.Height -= 20
                Case CompassEnum.East : r.Width -= 150
                Case CompassEnum.West : r.X += 150 : r.Width -= 150
            End Select
        End If
        r.Width = Math.Max(r.Width, 10)
        r.Height = Math.Max(r.Height, 10)
        Return r
    End Function

    ''' <summary>Series of both groups in order, with their group index.</summary>
    Friend Iterator Function AllSeries() As IEnumerable(Of KeyValuePair(Of Integer, ChartDataSeries))
        For g = 0 To 1
            For Each s In ChartGroups(g).ChartData.SeriesList
                Yield New KeyValuePair(Of Integer, ChartDataSeries)(g, s)
            Next
        Next
    End Function

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim gr = e.Graphics
        Dim r = PlotRectangle()
        Using b As New SolidBrush(ChartArea.PlotArea.BackColor)
            gr.FillRectangle(b, r)
        End Using
        For Each z In ChartArea.PlotArea.AlarmZones
            If z.Visible Then
                Dim ax = If(z.GroupIndex = 1, ChartArea.AxisY2, ChartArea.AxisY)
                Dim y1 = ax.ToPixel(z.UpperExtent, r), y2 = ax.ToPixel(z.LowerExtent, r)
                Using b As New SolidBrush(Color.FromArgb(60, z.BackColor))
                    gr.FillRectangle(b, r.Left, CSng(Math.Max(Math.Min(y1, y2), r.Top)), r.Width, CSng(Math.Min(Math.Abs(y2 - y1), r.Height)))
                End Using
            End If
        Next
        ChartArea.AxisX.Draw(gr, r, Font)
        ChartArea.AxisY.Draw(gr, r, Font)
        ChartArea.AxisY2.Draw(gr, r, Font)
        gr.DrawRectangle(Pens.Gray, r)
        Dim oldClip = gr.Clip
        gr.SetClip(r)
        For Each p In AllSeries()
            Dim s = p.Value, grp = ChartGroups(p.Key)
            If Not s.Visible OrElse s.X Is Nothing OrElse s.Y Is Nothing Then Continue For
            Using pen As New Pen(s.LineStyle.Color, Math.Max(1, s.LineStyle.Thickness))
                pen.DashStyle = CType(s.LineStyle.Pattern, Drawing2D.DashStyle)
                Dim pts As New List(Of PointF)
                For i = 0 To Math.Min(s.X.Length, s.Y.Length) - 1
                    If s.Y(i) = grp.ChartData.Hole Then
                        If pts.Count > 1 Then gr.DrawLines(pen, pts.ToArray())
                        pts.Clear()
                    Else
                        Dim px, py As Integer
                        grp.DataCoordToCoord(s.X(i), s.Y(i), px, py)
                        pts.Add(New PointF(px, py))
                    End If
                Next
                If pts.Count > 1 Then gr.DrawLines(pen, pts.ToArray())
            End Using
        Next
        gr.Clip = oldClip
        For Each l In ChartLabels.LabelsCollection
            If l.Visible Then l.Draw(Me, gr)
        Next
        If Legend.Visible Then DrawLegend(gr, r)
        If Header.Visible AndAlso Header.Text > "" Then gr.DrawString(Header.Text, Font, Brushes.Black, r.Left, 2)
        MyBase.OnPaint(e)
    End Sub

    Private Sub DrawLegend(gr As Graphics, r As Rectangle)
        Dim x As Single, y As Single
        Select Case Legend.Compass
            Case CompassEnum.North : x = r.Left : y = r.Top - 18
            Case CompassEnum.South : x = r.Left : y = ClientSize.Height - 18
            Case CompassEnum.East : x = r.Right + 45 : y = r.Top
            Case CompassEnum.West : x = 2 : y = r.Top
        End Select
        For Each p In AllSeries()
            Dim s = p.Value
            If Not s.Visible Then Continue For
            Using pen As New Pen(s.LineStyle.Color, Math.Max(1, s.LineStyle.Thickness))
                gr.DrawLine(pen, x, y + 7, x + 15, y + 7)
            End Using
            gr.DrawString(s.Label, Font, Brushes.Black, x + 18, y)
            If Legend.Compass = CompassEnum.North Or Legend.Compass = CompassEnum.South Then
                x += 25 + gr.MeasureString(s.Label, Font).Width
            Else
                y += 15
            End If
        Next
    End Sub
End Class

Public Class Area
    Public ReadOnly PlotArea As New PlotArea
    Public ReadOnly AxisX, AxisY, AxisY2 As Axis

    Friend Sub New(chart As C1Chart)
        AxisX = New Axis(chart, 0)
        AxisY = New Axis(chart, 1)
        AxisY2 = New Axis(chart, 2)
    End Sub
End Class

Public Class PlotArea
    Public BackColor As Color = Color.White
    Public ReadOnly AlarmZones As New List(Of AlarmZone)
End Class

Public Class AlarmZone
    Public GroupIndex As Integer
    Public LowerExtent As Double
    Public UpperExtent As Double
    Public BackColor As Color = Color.Red
    Public Visible As Boolean = True
End Class

Public Class ChartGridStyle
    Public Visible As Boolean
    Public Color As Color = Color.LightGray
End Class

Public Class Legend
    Public Visible As Boolean
    Public Compass As CompassEnum = CompassEnum.East
End Class

Public Class Title
    Public Visible As Boolean
    Public Text As String = ""
End Class

''' <summary>
''' One axis: X (kind 0), Y for group 0 (kind 1) or Y2 for group 1 (kind 2). While AutoMin or
''' AutoMax is set, that limit follows the data of the visible series; setting Min or Max fixes it.
''' </summary>
Public Class Axis
    Private ReadOnly Chart As C1Chart
    Private ReadOnly Kind As Integer
    Private MinValue, MaxValue As Double
    Public AutoMin As Boolean = True
    Public AutoMax As Boolean = True
    Public AutoMajor As Boolean = True
    Public ReadOnly GridMajor As New ChartGridStyle
    Public ReadOnly GridMinor As New ChartGridStyle
    Public Visible As Boolean = True
    Public AnnoFormat As FormatEnum
    Public Compass As CompassEnum
    Public ForeColor As Color = Color.Black

    Friend Sub New(chart As C1Chart, kind As Integer)
        Me.Chart = chart
        Me.Kind = kind
        Compass = If(kind = 0, CompassEnum.South, If(kind = 1, CompassEnum.West, CompassEnum.East))
    End Sub

    Public Property Min As Double
        Get
            If AutoMin Then Return DataRange()(0)
            Return MinValue
        End Get
        Set(value As Double)
            MinValue = value
            AutoMin = False
        End Set
    End Property

    Public Property Max As Double
        Get
            If AutoMax Then Return DataRange()(1)
            Return MaxValue
        End Get
        Set(value As Double)
            MaxValue = value
            AutoMax = False
        End Set
    End Property

    ''' <summary>Smallest and largest value of the visible series on this axis (Hole left out);
    ''' Y ranges are widened to whole steps.</summary>
    Private Function DataRange() As Double()
        Dim lo = Double.MaxValue, hi = Double.MinValue
        For Each p In Chart.AllSeries()
            Dim s = p.Value
            If Not s.Visible OrElse s.X Is Nothing OrElse s.Y Is Nothing Then Continue For
            If Kind > 0 AndAlso p.Key <> Kind - 1 Then Continue For
            Dim hole = Chart.ChartGroups(p.Key).ChartData.Hole
            For i = 0 To Math.Min(s.X.Length, s.Y.Length) - 1
                If s.Y(i) = hole Then Continue For
                Dim v = If(Kind = 0, s.X(i), s.Y(i))
                lo = Math.Min(lo, v) : hi = Math.Max(hi, v)
            Next
        Next
        If lo > hi Then lo = 0 : hi = 1
        If hi = lo Then lo -= 0.5 : hi += 0.5
        If Kind > 0 Then
            Dim st = StepOf(lo, hi)
            lo = Math.Floor(lo / st) * st : hi = Math.Ceiling(hi / st) * st
        End If
        Return {lo, hi}
    End Function

    Private Shared Function StepOf(lo As Double, hi As Double) As Double
        Dim raw = (hi - lo) / 6
        Dim mag = Math.Pow(10, Math.Floor(Math.Log10(raw)))
        For Each f In {1, 2, 5, 10}
            If f * mag >= raw Then Return f * mag
        Next
        Return 10 * mag
    End Function

    ''' <summary>Pixel position of a value in the plot rectangle r.</summary>
    Public Function ToPixel(v As Double, r As Rectangle) As Single
        Dim lo = Min, hi = Max
        If hi = lo Then hi = lo + 1
        If Kind = 0 Then Return CSng(r.Left + (v - lo) / (hi - lo) * r.Width)
        Return CSng(r.Bottom - (v - lo) / (hi - lo) * r.Height)
    End Function

    ''' <summary>Value at a pixel position in the plot rectangle r.</summary>
    Public Function FromPixel(p As Integer, r As Rectangle) As Double
        Dim lo = Min, hi = Max
        If Kind = 0 Then Return lo + (p - r.Left) / CDbl(r.Width) * (hi - lo)
        Return lo + (r.Bottom - p) / CDbl(r.Height) * (hi - lo)
    End Function

    Private Function Annotation(v As Double) As String
        If Kind > 0 Then Return v.ToString("G6")
        Try
            Select Case AnnoFormat
                Case FormatEnum.HourMinSec : Return Date.FromOADate(v).ToString("HH:mm:ss")
                Case FormatEnum.HourMin : Return Date.FromOADate(v).ToString("HH:mm")
                Case FormatEnum.DateShortHrsMin : Return Date.FromOADate(v).ToString("g")
                Case FormatEnum.DateShort : Return Date.FromOADate(v).ToString("d")
            End Select
        Catch ex As ArgumentException
        End Try
        Return v.ToString("G6")
    End Function

    Friend Sub Draw(gr As Graphics, r As Rectangle, font As Font)
        If Not Visible Then Return
        If Kind = 2 AndAlso Chart.ChartGroups(1).ChartData.SeriesList.Count = 0 Then Return
        Dim lo = Min, hi = Max
        Dim st = StepOf(lo, hi)
        If Kind = 0 Then st = (hi - lo) / Math.Max(1, Math.Floor(r.Width / (gr.MeasureString(Annotation(lo), font).Width + 20)))
        If st <= 0 Then Return
        Using br As New SolidBrush(ForeColor), grid As New Pen(GridMajor.Color)
            Dim v = If(Kind = 0, lo, Math.Ceiling(lo / st) * st)
            Do While v <= hi + st / 1000
                Dim p = ToPixel(v, r), txt = Annotation(v)
                Dim sz = gr.MeasureString(txt, font)
                If Kind = 0 Then
                    If GridMajor.Visible Then gr.DrawLine(grid, p, r.Top, p, r.Bottom)
                    gr.DrawString(txt, font, br, p - sz.Width / 2, r.Bottom + 3)
                Else
                    If GridMajor.Visible Then gr.DrawLine(grid, r.Left, p, r.Right, p)
                    gr.DrawString(txt, font, br, If(Kind = 1, r.Left - sz.Width - 2, r.Right + 2), p - sz.Height / 2)
                End If
                v += st
            Loop
        End Using
    End Sub
End Class

Public Class ChartGroups
    Public ReadOnly Group0, Group1 As ChartGroup

    Friend Sub New(chart As C1Chart)
        Group0 = New ChartGroup(chart, 0)
        Group1 = New ChartGroup(chart, 1)
    End Sub

    Default Public ReadOnly Property Item(index As Integer) As ChartGroup
        Get
            Return If(index = 1, Group1, Group0)
        End Get
    End Property
End Class

Public Class ChartGroup
    Private ReadOnly Chart As C1Chart
    Private ReadOnly Index As Integer
    Public ChartType As Chart2DTypeEnum
    Public Stacked As Boolean
    Public ReadOnly ChartData As New ChartData

    Friend Sub New(chart As C1Chart, index As Integer)
        Me.Chart = chart
        Me.Index = index
    End Sub

    Private ReadOnly Property YAxis As Axis
        Get
            Return If(Index = 1, Chart.ChartArea.AxisY2, Chart.ChartArea.AxisY)
        End Get
    End Property

    ''' <summary>Pixel position in the control of a data point of this group.</summary>
    Public Sub DataCoordToCoord(x As Double, y As Double, ByRef px As Integer, ByRef py As Integer)
        Dim r = Chart.PlotRectangle()
        px = CInt(Math.Max(-10000, Math.Min(10000, Chart.ChartArea.AxisX.ToPixel(x, r))))
        py = CInt(Math.Max(-10000, Math.Min(10000, YAxis.ToPixel(y, r))))
    End Sub

    ''' <summary>Data values of this group at a pixel position in the control.</summary>
    Public Sub CoordToDataCoord(px As Integer, py As Integer, ByRef x As Double, ByRef y As Double)
        Dim r = Chart.PlotRectangle()
        x = Chart.ChartArea.AxisX.FromPixel(px, r)
        y = YAxis.FromPixel(py, r)
    End Sub
End Class

Public Class ChartData
    Public Hole As Double
    Public ReadOnly SeriesList As New ChartDataSeriesCollection
End Class

Public Class ChartDataSeriesCollection
    Inherits List(Of ChartDataSeries)

    Public Function AddNewSeries() As ChartDataSeries
        Dim s As New ChartDataSeries
        Add(s)
        Return s
    End Function
End Class

Public Class ChartDataSeries
    Public Label As String = ""
    Public X() As Double
    Public Y() As Double
    Public Visible As Boolean = True
    Public ReadOnly LineStyle As New ChartLineStyle
    Public SymbolShape As SymbolShapeEnum
End Class

Public Class ChartLineStyle
    Public Color As Color = Color.Black
    Public Pattern As LinePatternEnum
    Public Thickness As Integer = 1
End Class

Public Class ChartLabels
    Public ReadOnly LabelsCollection As New LabelsCollection

    Default Public ReadOnly Property Item(index As Integer) As Label
        Get
            Return LabelsCollection(index)
        End Get
    End Property
End Class

Public Class LabelsCollection
    Inherits List(Of Label)

    Public Function AddNewLabel() As Label
        Dim l As New Label
        Add(l)
        Return l
    End Function
End Class

Public Class AttachMethodData
    Public GroupIndex As Integer
    Public SeriesIndex As Integer = -1
    Public X As Double
    Public Y As Double
End Class

''' <summary>A text attached at a data point of a group; drawn beside it at its Compass with a
''' connecting line.</summary>
Public Class Label
    Public Text As String = ""
    Public Compass As LabelCompassEnum
    Public Visible As Boolean = True
    Public ForeColor As Color = Color.Black
    Public ReadOnly AttachMethodData As New AttachMethodData

    ''' <summary>Rectangle of the text in the control's pixels.</summary>
    Public Function Bounds(chart As C1Chart, gr As Graphics) As RectangleF
        Dim px, py As Integer
        chart.ChartGroups(AttachMethodData.GroupIndex).DataCoordToCoord(AttachMethodData.X, AttachMethodData.Y, px, py)
        Dim sz = gr.MeasureString(Text, chart.Font)
        Dim dx() As Single = {0, 1, 1, 1, 0, -1, -1, -1}
        Dim dy() As Single = {-1, -1, 0, 1, 1, 1, 0, -1}
        Dim c = CInt(Compass)
        Dim cx = px + dx(c) * (20 + sz.Width / 2), cy = py + dy(c) * (15 + sz.Height / 2)
        Return New RectangleF(cx - sz.Width / 2, cy - sz.Height / 2, sz.Width, sz.Height)
    End Function

    Friend Sub Draw(chart As C1Chart, gr As Graphics)
        Dim px, py As Integer
        chart.ChartGroups(AttachMethodData.GroupIndex).DataCoordToCoord(AttachMethodData.X, AttachMethodData.Y, px, py)
        Dim b = Bounds(chart, gr)
        gr.DrawLine(Pens.Gray, px, py, b.Left + b.Width / 2, b.Top + b.Height / 2)
        gr.FillRectangle(Brushes.LightYellow, b)
        gr.DrawRectangle(Pens.Gray, b.X, b.Y, b.Width, b.Height)
        Using br As New SolidBrush(ForeColor)
            gr.DrawString(Text, chart.Font, br, b.X, b.Y)
        End Using
    End Sub
End Class
