' Stand-in for ComponentOne's C1.Win.C1Chart (not served by any package registry). It holds only
' the members that RoChart and SW21 call, under the real control's names and types: it keeps the
' chart's data (groups, series, Hole, axes, labels, alarm zones, legend, header), paints it simply,
' repaints when a caller changes what it shows, and converts between data values and pixels.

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

''' <summary>
''' Only XYPlot exists in this stub; C1Chart's enum also offers other chart types such as Bar, Pie
''' and Area.
''' </summary>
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

Public Enum SeriesDisplayEnum
    Show
    Exclude
End Enum

Public Enum AttachMethodEnum
    Coordinate
    DataCoordinate
End Enum

Public Class C1Chart
    Inherits UserControl

    Private ReadOnly _ChartArea As Area
    Private ReadOnly _Legend As Legend
    Private ReadOnly _Header As Title
    Private ReadOnly _Footer As Title
    Private ReadOnly _ChartGroups As ChartGroups
    Private ReadOnly _ChartLabels As ChartLabels
    ''' <summary>Counts changes of the data, so that the axes compute their data range once per change.</summary>
    Friend DataVersion As Integer

    Public Sub New()
        _ChartArea = New Area(Me)
        _Legend = New Legend(Me)
        _Header = New Title(Me)
        _Footer = New Title(Me)
        _ChartGroups = New ChartGroups(Me)
        _ChartLabels = New ChartLabels(Me)
    End Sub

    Public ReadOnly Property ChartArea As Area
        Get
            Return _ChartArea
        End Get
    End Property

    Public ReadOnly Property Legend As Legend
        Get
            Return _Legend
        End Get
    End Property

    Public ReadOnly Property Header As Title
        Get
            Return _Header
        End Get
    End Property

    ''' <summary>
    ''' The footer is stored but never painted in this stub, whereas C1Chart shows the footer text
    ''' when its Visible is set.
    ''' </summary>
    Public ReadOnly Property Footer As Title
        Get
            Return _Footer
        End Get
    End Property

    Public ReadOnly Property ChartGroups As ChartGroups
        Get
            Return _ChartGroups
        End Get
    End Property

    Public ReadOnly Property ChartLabels As ChartLabels
        Get
            Return _ChartLabels
        End Get
    End Property

    ''' <summary>A change of data: the axis ranges are computed anew, and the chart repaints.</summary>
    Friend Sub DataChanged()
        DataVersion += 1
        Invalidate()
    End Sub

    ''' <summary>Pixel rectangle of the plot area: the client area less room for axes, header and legend.</summary>
    Friend Function PlotBounds() As Rectangle
        Dim r As New Rectangle(60, 10, ClientSize.Width - 120, ClientSize.Height - 40)
        If Header.Visible Then
            r.Y += 20
            r.Height -= 20
        End If
        If Legend.Visible Then
            Select Case Legend.Compass
                Case CompassEnum.North
                    r.Y += 20
                    r.Height -= 20
                Case CompassEnum.South
                    r.Height -= 20
                Case CompassEnum.East
                    r.Width -= 150
                Case CompassEnum.West
                    r.X += 150
                    r.Width -= 150
            End Select
        End If
        r.Width = Math.Max(r.Width, 10)
        r.Height = Math.Max(r.Height, 10)
        Return r
    End Function

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim gr = e.Graphics
        Dim r = PlotBounds()
        Using b As New SolidBrush(ChartArea.PlotArea.BackColor)
            gr.FillRectangle(b, r)
        End Using
        Dim oldClip = gr.Clip
        gr.SetClip(r)
        For Each z As AlarmZone In ChartArea.PlotArea.AlarmZones
            If z.Visible Then
                Dim x1, y1, x2, y2 As Integer
                ChartGroups(z.GroupIndex).DataCoordToCoord(0, z.UpperExtent, x1, y1)
                ChartGroups(z.GroupIndex).DataCoordToCoord(0, z.LowerExtent, x2, y2)
                Using b As New SolidBrush(Color.FromArgb(60, z.BackColor))
                    gr.FillRectangle(b, r.Left, Math.Min(y1, y2), r.Width, Math.Abs(y2 - y1))
                End Using
            End If
        Next
        gr.Clip = oldClip
        ChartArea.AxisX.Draw(gr, r, Font)
        ChartArea.AxisY.Draw(gr, r, Font)
        ChartArea.AxisY2.Draw(gr, r, Font)
        gr.DrawRectangle(Pens.Gray, r)
        gr.SetClip(r)
        For g = 0 To 1
            Dim grp = ChartGroups(g)
            For Each s As ChartDataSeries In grp.ChartData.SeriesList
                If s.Display <> SeriesDisplayEnum.Show Then Continue For
                Using pen As New Pen(s.LineStyle.Color, Math.Max(1, s.LineStyle.Thickness))
                    pen.DashStyle = CType(s.LineStyle.Pattern, Drawing2D.DashStyle)
                    Dim pts As New List(Of Point)
                    For i = 0 To Math.Min(s.X.Length, s.Y.Length) - 1
                        Dim y As Double = s.Y(i)
                        If y = grp.ChartData.Hole Then
                            If pts.Count > 1 Then gr.DrawLines(pen, pts.ToArray())
                            pts.Clear()
                        Else
                            Dim px, py As Integer
                            grp.DataCoordToCoord(s.X(i), y, px, py)
                            pts.Add(New Point(px, py))
                        End If
                    Next
                    If pts.Count > 1 Then gr.DrawLines(pen, pts.ToArray())
                End Using
            Next
        Next
        gr.Clip = oldClip
        For Each l As Label In ChartLabels.LabelsCollection
            l.Draw(gr)
        Next
        If Legend.Visible Then DrawLegend(gr, r)
        If Header.Visible AndAlso Header.Text > "" Then gr.DrawString(Header.Text, Font, Brushes.Black, r.Left, 2)
        MyBase.OnPaint(e)
    End Sub

    Private Sub DrawLegend(gr As Graphics, r As Rectangle)
        Dim x As Single
        Dim y As Single
        Select Case Legend.Compass
            Case CompassEnum.North
                x = r.Left
                y = r.Top - 18
            Case CompassEnum.South
                x = r.Left
                y = ClientSize.Height - 18
            Case CompassEnum.East
                x = r.Right + 45
                y = r.Top
            Case CompassEnum.West
                x = 2
                y = r.Top
        End Select
        For g = 0 To 1
            For Each s As ChartDataSeries In ChartGroups(g).ChartData.SeriesList
                If s.Display <> SeriesDisplayEnum.Show Then Continue For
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
        Next
    End Sub
End Class

Public Class Area
    Private ReadOnly _PlotArea As PlotArea
    Private ReadOnly _AxisX, _AxisY, _AxisY2 As Axis

    Friend Sub New(chart As C1Chart)
        _PlotArea = New PlotArea(chart)
        _AxisX = New Axis(chart, 0)
        _AxisY = New Axis(chart, 1)
        _AxisY2 = New Axis(chart, 2)
    End Sub

    Public ReadOnly Property PlotArea As PlotArea
        Get
            Return _PlotArea
        End Get
    End Property

    Public ReadOnly Property AxisX As Axis
        Get
            Return _AxisX
        End Get
    End Property

    Public ReadOnly Property AxisY As Axis
        Get
            Return _AxisY
        End Get
    End Property

    Public ReadOnly Property AxisY2 As Axis
        Get
            Return _AxisY2
        End Get
    End Property
End Class

Public Class PlotArea
    Private ReadOnly Chart As C1Chart
    Private ReadOnly _AlarmZones As AlarmZonesCollection
    Private _BackColor As Color = Color.White

    Friend Sub New(chart As C1Chart)
        Me.Chart = chart
        _AlarmZones = New AlarmZonesCollection(chart)
    End Sub

    Public Property BackColor As Color
        Get
            Return _BackColor
        End Get
        Set(value As Color)
            _BackColor = value
            Chart.Invalidate()
        End Set
    End Property

    Public ReadOnly Property AlarmZones As AlarmZonesCollection
        Get
            Return _AlarmZones
        End Get
    End Property

    ''' <summary>Location of the plot area in the chart's client coordinates.</summary>
    Public ReadOnly Property Location As Point
        Get
            Return Chart.PlotBounds().Location
        End Get
    End Property

    Public ReadOnly Property Size As Size
        Get
            Return Chart.PlotBounds().Size
        End Get
    End Property
End Class

Public Class AlarmZonesCollection
    Inherits System.Collections.CollectionBase

    Private ReadOnly Chart As C1Chart

    Friend Sub New(chart As C1Chart)
        Me.Chart = chart
    End Sub

    Public Function AddNewZone() As AlarmZone
        Dim z As New AlarmZone(Chart)
        List.Add(z)
        Return z
    End Function

    Default Public ReadOnly Property Item(index As Integer) As AlarmZone
        Get
            Return CType(List(index), AlarmZone)
        End Get
    End Property

    Protected Overrides Sub OnClearComplete()
        Chart.Invalidate()
    End Sub
End Class

''' <summary>A band across the plot area between LowerExtent and UpperExtent of its group's Y axis.</summary>
Public Class AlarmZone
    Private ReadOnly Chart As C1Chart
    Private _GroupIndex As Integer
    Private _LowerExtent, _UpperExtent As Double
    Private _BackColor As Color = Color.Red
    Private _Visible As Boolean = True

    Friend Sub New(chart As C1Chart)
        Me.Chart = chart
    End Sub

    Public Property GroupIndex As Integer
        Get
            Return _GroupIndex
        End Get
        Set(value As Integer)
            _GroupIndex = value
            Chart.Invalidate()
        End Set
    End Property

    Public Property LowerExtent As Double
        Get
            Return _LowerExtent
        End Get
        Set(value As Double)
            _LowerExtent = value
            Chart.Invalidate()
        End Set
    End Property

    Public Property UpperExtent As Double
        Get
            Return _UpperExtent
        End Get
        Set(value As Double)
            _UpperExtent = value
            Chart.Invalidate()
        End Set
    End Property

    Public Property BackColor As Color
        Get
            Return _BackColor
        End Get
        Set(value As Color)
            _BackColor = value
            Chart.Invalidate()
        End Set
    End Property

    Public Property Visible As Boolean
        Get
            Return _Visible
        End Get
        Set(value As Boolean)
            _Visible = value
            Chart.Invalidate()
        End Set
    End Property
End Class

Public Class ChartGridStyle
    Private ReadOnly Chart As C1Chart
    Private _Visible As Boolean
    Private _Color As Color = Color.LightGray

    Friend Sub New(chart As C1Chart)
        Me.Chart = chart
    End Sub

    Public Property Visible As Boolean
        Get
            Return _Visible
        End Get
        Set(value As Boolean)
            _Visible = value
            Chart.Invalidate()
        End Set
    End Property

    Public Property Color As Color
        Get
            Return _Color
        End Get
        Set(value As Color)
            _Color = value
            Chart.Invalidate()
        End Set
    End Property
End Class

Public Class Legend
    Private ReadOnly Chart As C1Chart
    Private _Visible As Boolean
    Private _Compass As CompassEnum = CompassEnum.East

    Friend Sub New(chart As C1Chart)
        Me.Chart = chart
    End Sub

    Public Property Visible As Boolean
        Get
            Return _Visible
        End Get
        Set(value As Boolean)
            _Visible = value
            Chart.Invalidate()
        End Set
    End Property

    Public Property Compass As CompassEnum
        Get
            Return _Compass
        End Get
        Set(value As CompassEnum)
            _Compass = value
            Chart.Invalidate()
        End Set
    End Property
End Class

Public Class Title
    Private ReadOnly Chart As C1Chart
    Private _Visible As Boolean
    Private _Text As String = ""

    Friend Sub New(chart As C1Chart)
        Me.Chart = chart
    End Sub

    Public Property Visible As Boolean
        Get
            Return _Visible
        End Get
        Set(value As Boolean)
            _Visible = value
            Chart.Invalidate()
        End Set
    End Property

    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
            Chart.Invalidate()
        End Set
    End Property
End Class

''' <summary>
''' One axis: X (kind 0), Y for group 0 (kind 1) or Y2 for group 1 (kind 2). While AutoMin or
''' AutoMax is set, that limit follows the data of the shown series, computed once per change of
''' the data; setting Min or Max fixes it.
''' </summary>
Public Class Axis
    Private ReadOnly Chart As C1Chart
    Private ReadOnly Kind As Integer
    Private MinValue, MaxValue As Double
    Private _AutoMin As Boolean = True
    Private _AutoMax As Boolean = True
    Private _Visible As Boolean = True
    Private _AnnoFormat As FormatEnum
    Private _Compass As CompassEnum
    Private _ForeColor As Color = Color.Black
    Private ReadOnly _GridMajor, _GridMinor As ChartGridStyle
    Private RangeVersion As Integer = -1
    Private Range() As Double
    ''' <summary>
    ''' Setting this has no effect in this stub, because Draw always works out its own tick step;
    ''' C1Chart uses the axis's fixed major unit when AutoMajor is False.
    ''' </summary>
    Public Property AutoMajor As Boolean = True

    Friend Sub New(chart As C1Chart, kind As Integer)
        Me.Chart = chart
        Me.Kind = kind
        _GridMajor = New ChartGridStyle(chart)
        _GridMinor = New ChartGridStyle(chart)
        If kind = 0 Then
            _Compass = CompassEnum.South
        ElseIf kind = 1 Then
            _Compass = CompassEnum.West
        Else
            _Compass = CompassEnum.East
        End If
    End Sub

    Public Property Min As Double
        Get
            If AutoMin Then Return DataRange()(0)
            Return MinValue
        End Get
        Set(value As Double)
            MinValue = value
            _AutoMin = False
            Chart.Invalidate()
        End Set
    End Property

    Public Property Max As Double
        Get
            If AutoMax Then Return DataRange()(1)
            Return MaxValue
        End Get
        Set(value As Double)
            MaxValue = value
            _AutoMax = False
            Chart.Invalidate()
        End Set
    End Property

    Public Property AutoMin As Boolean
        Get
            Return _AutoMin
        End Get
        Set(value As Boolean)
            _AutoMin = value
            Chart.Invalidate()
        End Set
    End Property

    Public Property AutoMax As Boolean
        Get
            Return _AutoMax
        End Get
        Set(value As Boolean)
            _AutoMax = value
            Chart.Invalidate()
        End Set
    End Property

    Public ReadOnly Property GridMajor As ChartGridStyle
        Get
            Return _GridMajor
        End Get
    End Property

    ''' <summary>
    ''' The minor grid style is kept but never drawn in this stub, unlike C1Chart, which draws minor
    ''' grid lines when GridMinor.Visible is set.
    ''' </summary>
    Public ReadOnly Property GridMinor As ChartGridStyle
        Get
            Return _GridMinor
        End Get
    End Property

    Public Property Visible As Boolean
        Get
            Return _Visible
        End Get
        Set(value As Boolean)
            _Visible = value
            Chart.Invalidate()
        End Set
    End Property

    Public Property AnnoFormat As FormatEnum
        Get
            Return _AnnoFormat
        End Get
        Set(value As FormatEnum)
            _AnnoFormat = value
            Chart.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Stored only: Draw places each axis by its kind (X below the plot, Y on the left, Y2 on the
    ''' right), whereas C1Chart moves an axis to the side its Compass names.
    ''' </summary>
    Public Property Compass As CompassEnum
        Get
            Return _Compass
        End Get
        Set(value As CompassEnum)
            _Compass = value
            Chart.Invalidate()
        End Set
    End Property

    Public Property ForeColor As Color
        Get
            Return _ForeColor
        End Get
        Set(value As Color)
            _ForeColor = value
            Chart.Invalidate()
        End Set
    End Property

    ''' <summary>Smallest and largest value of the shown series on this axis (Hole left out);
    ''' Y ranges are widened to whole steps. Kept until the chart's data changes.</summary>
    Private Function DataRange() As Double()
        If RangeVersion = Chart.DataVersion Then Return Range
        Dim lo = Double.MaxValue
        Dim hi = Double.MinValue
        For g = 0 To 1
            If Kind > 0 AndAlso g <> Kind - 1 Then Continue For
            Dim hole = Chart.ChartGroups(g).ChartData.Hole
            For Each s As ChartDataSeries In Chart.ChartGroups(g).ChartData.SeriesList
                If s.Display <> SeriesDisplayEnum.Show Then Continue For
                For i = 0 To Math.Min(s.X.Length, s.Y.Length) - 1
                    Dim y As Double = s.Y(i)
                    If y = hole Then Continue For
                    Dim v As Double = y
                    If Kind = 0 Then v = s.X(i)
                    lo = Math.Min(lo, v)
                    hi = Math.Max(hi, v)
                Next
            Next
        Next
        If lo > hi Then
            lo = 0
            hi = 1
        End If
        If hi = lo Then
            lo -= 0.5
            hi += 0.5
        End If
        If Kind > 0 Then
            Dim st = StepOf(lo, hi)
            lo = Math.Floor(lo / st) * st
            hi = Math.Ceiling(hi / st) * st
        End If
        Range = {lo, hi}
        RangeVersion = Chart.DataVersion
        Return Range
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
    Friend Function ToPixel(v As Double, r As Rectangle) As Double
        Dim lo = Min
        Dim hi = Max
        If hi = lo Then hi = lo + 1
        If Kind = 0 Then Return r.Left + (v - lo) / (hi - lo) * r.Width
        Return r.Bottom - (v - lo) / (hi - lo) * r.Height
    End Function

    ''' <summary>Value at a pixel position in the plot rectangle r.</summary>
    Friend Function FromPixel(p As Integer, r As Rectangle) As Double
        Dim lo = Min
        Dim hi = Max
        If Kind = 0 Then Return lo + (p - r.Left) / CDbl(r.Width) * (hi - lo)
        Return lo + (r.Bottom - p) / CDbl(r.Height) * (hi - lo)
    End Function

    Private Function Annotation(v As Double) As String
        If Kind > 0 Then Return v.ToString("G6")
        Try
            Select Case AnnoFormat
                Case FormatEnum.HourMinSec
                    Return Date.FromOADate(v).ToString("HH:mm:ss")
                Case FormatEnum.HourMin
                    Return Date.FromOADate(v).ToString("HH:mm")
                Case FormatEnum.DateShortHrsMin
                    Return Date.FromOADate(v).ToString("g")
                Case FormatEnum.DateShort
                    Return Date.FromOADate(v).ToString("d")
            End Select
        Catch ex As ArgumentException
        End Try
        Return v.ToString("G6")
    End Function

    Friend Sub Draw(gr As Graphics, r As Rectangle, font As Font)
        If Not Visible Then Return
        If Kind = 2 AndAlso Chart.ChartGroups(1).ChartData.SeriesList.Count = 0 Then Return
        Dim lo = Min
        Dim hi = Max
        Dim st = StepOf(lo, hi)
        If Kind = 0 Then st = (hi - lo) / Math.Max(1, Math.Floor(r.Width / (gr.MeasureString(Annotation(lo), font).Width + 20)))
        If st <= 0 Then Return
        Using br As New SolidBrush(ForeColor), grid As New Pen(GridMajor.Color)
            Dim v = lo
            If Kind > 0 Then v = Math.Ceiling(lo / st) * st
            Do While v <= hi + st / 1000
                Dim p = CSng(ToPixel(v, r))
                Dim txt = Annotation(v)
                Dim sz = gr.MeasureString(txt, font)
                If Kind = 0 Then
                    If GridMajor.Visible Then gr.DrawLine(grid, p, r.Top, p, r.Bottom)
                    gr.DrawString(txt, font, br, p - sz.Width / 2, r.Bottom + 3)
                ElseIf Kind = 1 Then
                    If GridMajor.Visible Then gr.DrawLine(grid, r.Left, p, r.Right, p)
                    gr.DrawString(txt, font, br, r.Left - sz.Width - 2, p - sz.Height / 2)
                Else
                    If GridMajor.Visible Then gr.DrawLine(grid, r.Left, p, r.Right, p)
                    gr.DrawString(txt, font, br, r.Right + 2, p - sz.Height / 2)
                End If
                v += st
            Loop
        End Using
    End Sub
End Class

Public Class ChartGroups
    Private ReadOnly _Group0, _Group1 As ChartGroup

    Friend Sub New(chart As C1Chart)
        _Group0 = New ChartGroup(chart, 0)
        _Group1 = New ChartGroup(chart, 1)
    End Sub

    Public ReadOnly Property Group0 As ChartGroup
        Get
            Return _Group0
        End Get
    End Property

    Public ReadOnly Property Group1 As ChartGroup
        Get
            Return _Group1
        End Get
    End Property

    Default Public ReadOnly Property Item(index As Integer) As ChartGroup
        Get
            If index = 1 Then Return _Group1
            Return _Group0
        End Get
    End Property
End Class

Public Class ChartGroup
    Private ReadOnly Chart As C1Chart
    Private ReadOnly Index As Integer
    Private ReadOnly _ChartData As ChartData
    ''' <summary>
    ''' ChartType and Stacked are stored but ignored by this stub, which always draws plain,
    ''' unstacked lines; C1Chart draws the group in the chosen chart type and stacks its series when
    ''' Stacked is set.
    ''' </summary>
    Public Property ChartType As Chart2DTypeEnum
    Public Property Stacked As Boolean

    Friend Sub New(chart As C1Chart, index As Integer)
        Me.Chart = chart
        Me.Index = index
        _ChartData = New ChartData(chart)
    End Sub

    Public ReadOnly Property ChartData As ChartData
        Get
            Return _ChartData
        End Get
    End Property

    Private ReadOnly Property YAxis As Axis
        Get
            If Index = 1 Then Return Chart.ChartArea.AxisY2
            Return Chart.ChartArea.AxisY
        End Get
    End Property

    ''' <summary>Client coordinates of a data point of this group.</summary>
    Public Function DataCoordToCoord(XDataCoord As Double, YDataCoord As Double, ByRef XCoord As Integer, ByRef YCoord As Integer) As Boolean
        Dim r = Chart.PlotBounds()
        XCoord = CInt(Math.Max(-10000, Math.Min(10000, Chart.ChartArea.AxisX.ToPixel(XDataCoord, r))))
        YCoord = CInt(Math.Max(-10000, Math.Min(10000, YAxis.ToPixel(YDataCoord, r))))
        Return True
    End Function

    ''' <summary>Data coordinates of this group at a point in client coordinates.</summary>
    Public Function CoordToDataCoord(XCoord As Integer, YCoord As Integer, ByRef XDataCoord As Double, ByRef YDataCoord As Double) As Boolean
        Dim r = Chart.PlotBounds()
        XDataCoord = Chart.ChartArea.AxisX.FromPixel(XCoord, r)
        YDataCoord = YAxis.FromPixel(YCoord, r)
        Return r.Contains(XCoord, YCoord)
    End Function
End Class

Public Class ChartData
    Private ReadOnly Chart As C1Chart
    Private ReadOnly _SeriesList As ChartDataSeriesCollection
    Private _Hole As Double

    Friend Sub New(chart As C1Chart)
        Me.Chart = chart
        _SeriesList = New ChartDataSeriesCollection(chart)
    End Sub

    Public Property Hole As Double
        Get
            Return _Hole
        End Get
        Set(value As Double)
            _Hole = value
            Chart.DataChanged()
        End Set
    End Property

    Public ReadOnly Property SeriesList As ChartDataSeriesCollection
        Get
            Return _SeriesList
        End Get
    End Property
End Class

Public Class ChartDataSeriesCollection
    Inherits System.Collections.CollectionBase

    Private ReadOnly Chart As C1Chart

    Friend Sub New(chart As C1Chart)
        Me.Chart = chart
    End Sub

    Public Function AddNewSeries() As ChartDataSeries
        Dim s As New ChartDataSeries(Chart)
        List.Add(s)
        Return s
    End Function

    Default Public ReadOnly Property Item(index As Integer) As ChartDataSeries
        Get
            Return CType(List(index), ChartDataSeries)
        End Get
    End Property

    ''' <summary>
    ''' Only inserting and clearing count as data changes here, so removing a single series in this
    ''' stub neither repaints nor refreshes automatic axis limits; C1Chart redraws after any change
    ''' to its series list.
    ''' </summary>
    Protected Overrides Sub OnInsertComplete(index As Integer, value As Object)
        Chart.DataChanged()
    End Sub

    Protected Overrides Sub OnClearComplete()
        Chart.DataChanged()
    End Sub
End Class

Public Class ChartDataSeries
    Private ReadOnly Chart As C1Chart
    Private ReadOnly _X, _Y As ChartDataArray
    Private _Label As String = ""
    Private _Display As SeriesDisplayEnum = SeriesDisplayEnum.Show
    Private ReadOnly _LineStyle As ChartLineStyle
    Private ReadOnly _SymbolStyle As New ChartSymbolStyle

    Friend Sub New(chart As C1Chart)
        Me.Chart = chart
        _X = New ChartDataArray(chart)
        _Y = New ChartDataArray(chart)
        _LineStyle = New ChartLineStyle(chart)
    End Sub

    Public Property Label As String
        Get
            Return _Label
        End Get
        Set(value As String)
            _Label = value
            Chart.Invalidate()
        End Set
    End Property

    Public ReadOnly Property X As ChartDataArray
        Get
            Return _X
        End Get
    End Property

    Public ReadOnly Property Y As ChartDataArray
        Get
            Return _Y
        End Get
    End Property

    Public Property Display As SeriesDisplayEnum
        Get
            Return _Display
        End Get
        Set(value As SeriesDisplayEnum)
            _Display = value
            Chart.DataChanged()
        End Set
    End Property

    Public ReadOnly Property LineStyle As ChartLineStyle
        Get
            Return _LineStyle
        End Get
    End Property

    Public ReadOnly Property SymbolStyle As ChartSymbolStyle
        Get
            Return _SymbolStyle
        End Get
    End Property
End Class

''' <summary>Values of one series, kept as Double whatever numeric array is copied in.</summary>
Public Class ChartDataArray
    Private ReadOnly Chart As C1Chart
    Private Values() As Double = {}

    Friend Sub New(chart As C1Chart)
        Me.Chart = chart
    End Sub

    ''' <summary>Replaces all values by those of a numeric or date array.</summary>
    Public Function CopyDataIn(o As Object) As Boolean
        Dim Source = TryCast(o, Array)
        If Source Is Nothing Then Return False
        Dim NewValues(Source.Length - 1) As Double
        For i = 0 To Source.Length - 1
            Dim v = Source.GetValue(i)
            If TypeOf v Is Date Then
                NewValues(i) = CDate(v).ToOADate()
            Else
                NewValues(i) = Convert.ToDouble(v)
            End If
        Next
        Values = NewValues
        Chart.DataChanged()
        Return True
    End Function

    Public Property Length As Integer
        Get
            Return Values.Length
        End Get
        Set(value As Integer)
            ReDim Preserve Values(value - 1)
            Chart.DataChanged()
        End Set
    End Property

    Default Public Property Item(index As Integer) As Object
        Get
            Return Values(index)
        End Get
        Set(value As Object)
            Values(index) = Convert.ToDouble(value)
            Chart.DataChanged()
        End Set
    End Property
End Class

Public Class ChartLineStyle
    Private ReadOnly Chart As C1Chart
    Private _Color As Color = Color.Black
    Private _Pattern As LinePatternEnum
    Private _Thickness As Integer = 1

    Friend Sub New(chart As C1Chart)
        Me.Chart = chart
    End Sub

    Public Property Color As Color
        Get
            Return _Color
        End Get
        Set(value As Color)
            _Color = value
            Chart.Invalidate()
        End Set
    End Property

    Public Property Pattern As LinePatternEnum
        Get
            Return _Pattern
        End Get
        Set(value As LinePatternEnum)
            _Pattern = value
            Chart.Invalidate()
        End Set
    End Property

    Public Property Thickness As Integer
        Get
            Return _Thickness
        End Get
        Set(value As Integer)
            _Thickness = value
            Chart.Invalidate()
        End Set
    End Property
End Class

''' <summary>The stand-in draws no symbols; the shape is kept.</summary>
Public Class ChartSymbolStyle
    Public Property Shape As SymbolShapeEnum
End Class

Public Class ChartLabels
    Private ReadOnly _LabelsCollection As LabelsCollection

    Friend Sub New(chart As C1Chart)
        _LabelsCollection = New LabelsCollection(chart)
    End Sub

    Public ReadOnly Property LabelsCollection As LabelsCollection
        Get
            Return _LabelsCollection
        End Get
    End Property

    Default Public ReadOnly Property Item(index As Integer) As Label
        Get
            Return _LabelsCollection(index)
        End Get
    End Property
End Class

Public Class LabelsCollection
    Inherits System.Collections.CollectionBase

    Private ReadOnly Chart As C1Chart

    Friend Sub New(chart As C1Chart)
        Me.Chart = chart
    End Sub

    Public Function AddNewLabel() As Label
        Dim l As New Label(Chart)
        List.Add(l)
        Return l
    End Function

    Default Public ReadOnly Property Item(index As Integer) As Label
        Get
            Return CType(List(index), Label)
        End Get
    End Property

    Protected Overrides Sub OnRemoveComplete(index As Integer, value As Object)
        Chart.Invalidate()
    End Sub

    Protected Overrides Sub OnClearComplete()
        Chart.Invalidate()
    End Sub
End Class

Public Class AttachMethodData
    Public Property GroupIndex As Integer
    Public Property SeriesIndex As Integer = -1
    Public Property X As Double
    Public Property Y As Double
End Class

''' <summary>A text placed beside its point (client or data coordinates of a group, by AttachMethod),
''' Offset pixels away towards its Compass, with a connecting line.</summary>
Public Class Label
    Private ReadOnly Chart As C1Chart
    Private _Text As String = ""
    Private _Compass As LabelCompassEnum
    Private _Size As Size
    Private Const Offset As Integer = 10
    Public Property AttachMethod As AttachMethodEnum
    Public Property AttachMethodData As New AttachMethodData

    Friend Sub New(chart As C1Chart)
        Me.Chart = chart
    End Sub

    Public Property Text As String
        Get
            Return _Text
        End Get
        Set(value As String)
            _Text = value
            Chart.Invalidate()
        End Set
    End Property

    Public Property Compass As LabelCompassEnum
        Get
            Return _Compass
        End Get
        Set(value As LabelCompassEnum)
            _Compass = value
            Chart.Invalidate()
        End Set
    End Property

    ''' <summary>Size of the label: the size set, else that of its text.</summary>
    Public Property Size As Size
        Get
            If Not _Size.IsEmpty Then Return _Size
            Return TextRenderer.MeasureText(Text, Chart.Font)
        End Get
        Set(value As Size)
            _Size = value
            Chart.Invalidate()
        End Set
    End Property

    ''' <summary>Client coordinates of the point the label belongs to.</summary>
    Private Function Anchor() As Point
        If AttachMethod = AttachMethodEnum.Coordinate Then Return New Point(CInt(AttachMethodData.X), CInt(AttachMethodData.Y))
        Dim px, py As Integer
        Chart.ChartGroups(AttachMethodData.GroupIndex).DataCoordToCoord(AttachMethodData.X, AttachMethodData.Y, px, py)
        Return New Point(px, py)
    End Function

    ''' <summary>Top left corner of the label in the chart's client coordinates.</summary>
    Public ReadOnly Property Location As Point
        Get
            Dim a = Anchor()
            Dim sz = Size
            Dim dx() As Integer = {0, 1, 1, 1, 0, -1, -1, -1}
            Dim dy() As Integer = {-1, -1, 0, 1, 1, 1, 0, -1}
            Dim c = CInt(Compass)
            Dim cx = a.X + dx(c) * (Offset + sz.Width \ 2)
            Dim cy = a.Y + dy(c) * (Offset + sz.Height \ 2)
            Return New Point(cx - sz.Width \ 2, cy - sz.Height \ 2)
        End Get
    End Property

    Friend Sub Draw(gr As Graphics)
        Dim a = Anchor()
        Dim b As New Rectangle(Location, Size)
        gr.DrawLine(Pens.Gray, a.X, a.Y, b.Left + b.Width \ 2, b.Top + b.Height \ 2)
        gr.FillRectangle(Brushes.LightYellow, b)
        gr.DrawRectangle(Pens.Gray, b)
        TextRenderer.DrawText(gr, Text, Chart.Font, b, Color.Black)
    End Sub
End Class
