' Builds a RoChart, a C1Chart that hosts its own in-place text boxes, a context menu and its
' editing state, in one of three ways. The parameterless constructor runs only the base
' constructor. The Mode constructor fills in built-in defaults: 24 line styles, highlight and
' rectangle pens, and placeholder menu texts. The full constructor takes styles and texts from the
' caller and also sets double-buffered painting, legend position, X-axis format and colours. Both
' parameterised constructors clear series, labels and alarm zones, reset selection and zoom, hide
' and attach the text boxes, and set the Hole gap marker.
Imports C1.Win.C1Chart

Partial Public Class RoChart
    Inherits C1Chart

#Region "Private definitions"

    ''' <summary>
    ''' Both parameterised constructors call Stop on this timer, so it stays disabled after
    ''' construction until other code enables it.
    ''' </summary>
    Private WithEvents tmrReScaleTimer As New System.Windows.Forms.Timer
    ''' <summary>
    ''' In-place editor for chart label text; the constructors create it hidden and add it to the
    ''' chart's own Controls.
    ''' </summary>
    Private WithEvents txtLabelEditor As New TextBox
    ''' <summary>
    ''' Four in-place boxes for the Y1 and Y2 scale bounds; like the label editor, they start hidden
    ''' and become child controls of the chart. Only the full constructor sets their width (30
    ''' pixels).
    ''' </summary>
    Private WithEvents txtScaleY1Min As New System.Windows.Forms.TextBox
    Private WithEvents txtScaleY1Max As New System.Windows.Forms.TextBox
    Private WithEvents txtScaleY2Min As New System.Windows.Forms.TextBox
    Private WithEvents txtScaleY2Max As New System.Windows.Forms.TextBox
    ''' <summary>
    ''' Declared without WithEvents, unlike the neighbouring controls, so no Handles clause can bind
    ''' to events of this object.
    ''' </summary>
    Private Zoom As New clZoom
    ''' <summary>
    ''' Both parameterised constructors assign this menu as the chart's ContextMenu; the
    ''' parameterless one does not.
    ''' </summary>
    Private WithEvents ContextMenu1 As New System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' WithEvents lets Handles clauses in any part of the partial class bind directly to the Click
    ''' events of these menu items.
    ''' </summary>
    Private WithEvents MenuItemShowGraph As New System.Windows.Forms.MenuItem
    Private WithEvents MenuItemShowExclusive As New System.Windows.Forms.MenuItem
    Private WithEvents MenuItemShowAll As New System.Windows.Forms.MenuItem
    Private WithEvents MenuItemShowRoller As New System.Windows.Forms.MenuItem
    Private WithEvents MenuItemDefaultView As New System.Windows.Forms.MenuItem
    Private WithEvents MenuItemShowAlarm As New System.Windows.Forms.MenuItem
    Private WithEvents MenuItemAddLabel As New System.Windows.Forms.MenuItem
    Private WithEvents MenuItemAttachLabel As New System.Windows.Forms.MenuItem
    Private WithEvents MenuItemEditLabel As New System.Windows.Forms.MenuItem
    Private WithEvents MenuItemDeleteLabel As New System.Windows.Forms.MenuItem
    Private WithEvents MenuItemLabelOrientation As New System.Windows.Forms.MenuItem
    Private WithEvents MenuItemLabelNorth As New System.Windows.Forms.MenuItem
    Private WithEvents MenuItemLabelNorthEast As New System.Windows.Forms.MenuItem
    Private WithEvents MenuItemLabelEast As New System.Windows.Forms.MenuItem
    Private WithEvents MenuItemLabelSouthEast As New System.Windows.Forms.MenuItem
    Private WithEvents MenuItemLabelSouth As New System.Windows.Forms.MenuItem
    Private WithEvents MenuItemLabelSouthWest As New System.Windows.Forms.MenuItem
    Private WithEvents MenuItemLabelWest As New System.Windows.Forms.MenuItem
    Private WithEvents MenuItemLabelNorthWest As New System.Windows.Forms.MenuItem
    ''' <summary>
    ''' VB array bounds are upper indices, so (0) creates a one-element array holding index 0 only.
    ''' </summary>
    Private Graphs() As GraphSettings = New GraphSettings(0) {}
    Private Const SELECT_GRAPH_DIST As Integer = 16

#End Region

#Region "Graph constructor"

    ''' <summary>
    ''' Runs only the base C1Chart constructor, so none of the setup below happens: no styles or
    ''' texts are filled in, Hole stays unset, and the text boxes are never added to Controls.
    ''' </summary>
    Public Sub New()
        MyBase.New()


    End Sub

    ''' <summary>
    ''' Sets up the chart with built-in defaults instead of caller data; the language texts can be
    ''' replaced afterwards through UpdateLanguageData.
    ''' </summary>
    Public Sub New(ByVal Mode As eWorkingMode)
        MyBase.New()

        Try

            ' Upper bound 23 gives 24 styles, indices 0 to 23. Every entry is a solid line with no
            ' symbol; indices 3 and 6 are 2 pixels thick and the rest are 1.
            Settings.GraphStyle = New GraphStyle(23) {}
            Settings.GraphStyle(0).Color = System.Drawing.Color.Blue
            Settings.GraphStyle(0).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(0).Thickness = 1
            Settings.GraphStyle(0).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(1).Color = System.Drawing.Color.Red
            Settings.GraphStyle(1).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(1).Thickness = 1
            Settings.GraphStyle(1).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(2).Color = System.Drawing.Color.Green
            Settings.GraphStyle(2).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(2).Thickness = 1
            Settings.GraphStyle(2).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(3).Color = System.Drawing.Color.DarkBlue
            Settings.GraphStyle(3).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(3).Thickness = 2
            Settings.GraphStyle(3).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(4).Color = System.Drawing.Color.DarkRed
            Settings.GraphStyle(4).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(4).Thickness = 1
            Settings.GraphStyle(4).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(5).Color = System.Drawing.Color.DarkGreen
            Settings.GraphStyle(5).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(5).Thickness = 1
            Settings.GraphStyle(5).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(6).Color = System.Drawing.Color.Black
            Settings.GraphStyle(6).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(6).Thickness = 2
            Settings.GraphStyle(6).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(7).Color = System.Drawing.Color.BlueViolet
            Settings.GraphStyle(7).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(7).Thickness = 1
            Settings.GraphStyle(7).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(8).Color = System.Drawing.Color.Aqua
            Settings.GraphStyle(8).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(8).Thickness = 1
            Settings.GraphStyle(8).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(9).Color = System.Drawing.Color.Brown
            Settings.GraphStyle(9).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(9).Thickness = 1
            Settings.GraphStyle(9).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(10).Color = System.Drawing.Color.Chocolate
            Settings.GraphStyle(10).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(10).Thickness = 1
            Settings.GraphStyle(10).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(11).Color = System.Drawing.Color.Coral
            Settings.GraphStyle(11).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(11).Thickness = 1
            Settings.GraphStyle(11).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(12).Color = System.Drawing.Color.DarkCyan
            Settings.GraphStyle(12).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(12).Thickness = 1
            Settings.GraphStyle(12).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(13).Color = System.Drawing.Color.DarkKhaki
            Settings.GraphStyle(13).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(13).Thickness = 1
            Settings.GraphStyle(13).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(14).Color = System.Drawing.Color.DarkGoldenrod
            Settings.GraphStyle(14).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(14).Thickness = 1
            Settings.GraphStyle(14).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(15).Color = System.Drawing.Color.DarkMagenta
            Settings.GraphStyle(15).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(15).Thickness = 1
            Settings.GraphStyle(15).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(16).Color = System.Drawing.Color.DarkOliveGreen
            Settings.GraphStyle(16).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(16).Thickness = 1
            Settings.GraphStyle(16).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(17).Color = System.Drawing.Color.DarkOrange
            Settings.GraphStyle(17).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(17).Thickness = 1
            Settings.GraphStyle(17).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(18).Color = System.Drawing.Color.DarkSalmon
            Settings.GraphStyle(18).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(18).Thickness = 1
            Settings.GraphStyle(18).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(19).Color = System.Drawing.Color.DarkSlateGray
            Settings.GraphStyle(19).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(19).Thickness = 1
            Settings.GraphStyle(19).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(20).Color = System.Drawing.Color.DarkViolet
            Settings.GraphStyle(20).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(20).Thickness = 1
            Settings.GraphStyle(20).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(21).Color = System.Drawing.Color.DeepPink
            Settings.GraphStyle(21).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(21).Thickness = 1
            Settings.GraphStyle(21).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(22).Color = System.Drawing.Color.Olive
            Settings.GraphStyle(22).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(22).Thickness = 1
            Settings.GraphStyle(22).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            Settings.GraphStyle(23).Color = System.Drawing.Color.Tomato
            Settings.GraphStyle(23).LineStyle = C1.Win.C1Chart.LinePatternEnum.Solid
            Settings.GraphStyle(23).Thickness = 1
            Settings.GraphStyle(23).Symbol = C1.Win.C1Chart.SymbolShapeEnum.None
            ' Pens for the selected graph (solid yellow, width 2), the dashed rectangle and the
            ' roller line.
            Settings.SelectedStyle.Color = System.Drawing.Color.Yellow
            Settings.SelectedStyle.Style = System.Drawing.Drawing2D.DashStyle.Solid
            Settings.SelectedStyle.Width = 2
            Settings.RectangleStyle.Color = System.Drawing.Color.Black
            Settings.RectangleStyle.Style = System.Drawing.Drawing2D.DashStyle.Dash
            Settings.RectangleStyle.Width = 1
            Settings.RollerStyle.Color = System.Drawing.Color.Black
            Settings.RollerStyle.Width = 1
            Settings.RollerStyle.Style = System.Drawing.Drawing2D.DashStyle.Solid

            ' Default menu and label captions. They stay in effect until UpdateLanguageData
            ' replaces Txt as a whole.
            Txt.txtAddLabel = "xAdd Label"
            Txt.txtAttachLabel = "xAttach Label"
            Txt.txtDefaultView = "xDefault View"
            Txt.txtDeleteLabel = "xDelete Label"
            Txt.txtEditLabel = "xEdit Label"
            Txt.txtLabelDefaultText = "x{Enter Your Text}"
            Txt.txtShowAlarmZone = "xShow Alarmzone"
            Txt.txtShowAll = "xShow All"
            Txt.txtShowExclusive = "xShow Exclusive"
            Txt.txtShowGraph = "xShow Graph"
            Txt.txtShowRoller = "xShow Roller"

            tmrReScaleTimer.Stop()

            ' Unlike the full constructor, this one sets the plot and chart background colours to
            ' fixed values and always shows the legend.
            Me.ContextMenu = Me.ContextMenu1
            Me.ChartArea.PlotArea.BackColor = Color.WhiteSmoke
            Me.BackColor = Color.Gainsboro
            ChartArea.AxisY.AutoMajor = True
            ChartArea.AxisY.GridMajor.Visible = True
            ChartArea.AxisY.GridMajor.Color = Color.LightGray

            Legend.Visible = True
            Header.Visible = False
            Footer.Visible = False

            ' Clearing both groups, the labels and the alarm zones makes the chart start with no
            ' data, whatever the base constructor left in them.
            ChartGroups.Group0.ChartData.SeriesList.Clear()
            ChartGroups.Group1.ChartData.SeriesList.Clear()
            ChartLabels.LabelsCollection.Clear()
            ChartArea.PlotArea.AlarmZones.Clear()
            WorkingMode = Mode
            ' The mode picks the starting tool: OnlineMode starts with eUtil.None, and every other
            ' mode starts with eUtil.Selector.
            If WorkingMode = eWorkingMode.OnlineMode Then CurrentUtil = eUtil.None Else CurrentUtil = eUtil.Selector
            ZoomStatus = eDrawRectangle.INACTIVE
            ClickEventMode = eClickEvent.SelectGraph
            ' Graph and label selections start at -1, an index no array can hold, so nothing is
            ' selected at first.
            SelectedGraph = -1
            SelectedLabel = -1
            ' The editors are hidden before they are added as child controls, so they never appear
            ' over the plot until code makes them visible.
            txtLabelEditor.Visible = False
            txtScaleY1Max.Visible = False
            txtScaleY1Min.Visible = False
            txtScaleY2Max.Visible = False
            txtScaleY2Min.Visible = False

            Me.Controls.Add(txtLabelEditor)
            Me.Controls.Add(txtScaleY1Max)
            Me.Controls.Add(txtScaleY1Min)
            Me.Controls.Add(txtScaleY2Max)
            Me.Controls.Add(txtScaleY2Min)

            ' C1Chart treats a data value equal to Hole as missing, so a sample stored as
            ' Single.MaxValue leaves a gap in the line rather than a spike. Both groups use the
            ' same marker, so either Y axis can hold gaps.
            ChartGroups.Group0.ChartData.Hole = Single.MaxValue
            ' The Hole marker is set last in the Try, so if any earlier step throws, the gap
            ' marker is never set.
            ChartGroups.Group1.ChartData.Hole = Single.MaxValue


        Catch ex As Exception

            ' The exception is not rethrown here. The caller still receives the object, with setup
            ' stopped at the failing step.
            RaiseEvent RoChartException(ex.Message, ex.StackTrace)

        End Try

    End Sub

    ''' <summary>
    ''' Builds the chart from caller-supplied style and text data. Settings is read only after it is
    ''' assigned, and any failure is rethrown.
    ''' </summary>
    Public Sub New(ByVal Mode As eWorkingMode, ByRef InitData As tsChartStyle, ByRef LanguageData As tsChartText)

        MyBase.New()

        Try
            ' These three flags together make the control paint only in WM_PAINT, into an
            ' off-screen buffer, which cuts flicker. Only this constructor sets them.
            Me.SetStyle(ControlStyles.DoubleBuffer, True)
            Me.SetStyle(ControlStyles.UserPaint, True)
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

            tmrReScaleTimer.Stop()
            Me.ContextMenu = Me.ContextMenu1
            ChartArea.AxisY.AutoMajor = True


            Header.Visible = False
            Footer.Visible = False

            ' Both groups are plotted as unstacked XY plots, so each series is drawn from its own
            ' X and Y values.
            ChartGroups.Group0.ChartType = Chart2DTypeEnum.XYPlot
            ChartGroups.Group0.Stacked = False
            ChartGroups.Group1.ChartType = Chart2DTypeEnum.XYPlot
            ChartGroups.Group1.Stacked = False
            ChartGroups.Group0.ChartData.SeriesList.Clear()
            ChartGroups.Group1.ChartData.SeriesList.Clear()
            ChartLabels.LabelsCollection.Clear()
            ChartArea.PlotArea.AlarmZones.Clear()
            ZoomStatus = eDrawRectangle.INACTIVE
            ClickEventMode = eClickEvent.SelectGraph
            SelectedGraph = -1
            SelectedLabel = -1
            txtLabelEditor.Visible = False
            txtScaleY1Max.Visible = False
            txtScaleY1Min.Visible = False
            txtScaleY2Max.Visible = False
            txtScaleY2Min.Visible = False
            txtScaleY1Min.Width = 30
            txtScaleY1Max.Width = 30
            txtScaleY2Min.Width = 30
            txtScaleY2Max.Width = 30


            Me.Controls.Add(txtLabelEditor)
            Me.Controls.Add(txtScaleY1Max)
            Me.Controls.Add(txtScaleY1Min)
            Me.Controls.Add(txtScaleY2Max)
            Me.Controls.Add(txtScaleY2Min)

            ' Same gap marker as the other constructor, set on both chart groups.
            ChartGroups.Group0.ChartData.Hole = Single.MaxValue
            ChartGroups.Group1.ChartData.Hole = Single.MaxValue
            WorkingMode = Mode
            ' Every use of Settings below this line reads the caller's data, so this assignment
            ' must stay ahead of the legend, axis and colour code.
            Settings = InitData

            If WorkingMode = eWorkingMode.OnlineMode Then CurrentUtil = eUtil.None Else CurrentUtil = eUtil.Selector

            ' Legend position follows ShowLegend: Top gives North, Rigth gives East, Bottom gives
            ' South and Left gives West. Unvisible hides the legend. Any other value leaves it
            ' visible at whatever compass it already had.
            If Settings.ShowLegend = eLegend.Unvisible Then
                Legend.Visible = False
            Else
                Legend.Visible = True
                If Settings.ShowLegend = eLegend.Top Then Legend.Compass = CompassEnum.North
                If Settings.ShowLegend = eLegend.Rigth Then Legend.Compass = CompassEnum.East
                If Settings.ShowLegend = eLegend.Bottom Then Legend.Compass = CompassEnum.South
                If Settings.ShowLegend = eLegend.Left Then Legend.Compass = CompassEnum.West
            End If


            ' Each X-axis description maps to one C1Chart format. For example, DateOnly gives
            ' FormatEnum.DateShort. A value outside these four leaves AnnoFormat unchanged.
            If Settings.XAxisDescription = eXAxisDescription.HourMinuteSecond Then ChartArea.AxisX.AnnoFormat = FormatEnum.HourMinSec
            If Settings.XAxisDescription = eXAxisDescription.HourMinute Then ChartArea.AxisX.AnnoFormat = FormatEnum.HourMin
            If Settings.XAxisDescription = eXAxisDescription.DateHourMinute Then ChartArea.AxisX.AnnoFormat = FormatEnum.DateShortHrsMin
            If Settings.XAxisDescription = eXAxisDescription.DateOnly Then ChartArea.AxisX.AnnoFormat = FormatEnum.DateShort

            Me.BackColor = Settings.ChartBackgroundColor
            ChartArea.PlotArea.BackColor = Settings.PlotAreaBackgroundColor

            ' One grid colour is applied to all three axes.
            ChartArea.AxisX.GridMajor.Color = Settings.GridColor
            ChartArea.AxisY.GridMajor.Color = Settings.GridColor
            ChartArea.AxisY2.GridMajor.Color = Settings.GridColor

            ' Horizontal grid lines come from the Y axis's major grid and vertical ones from the X
            ' axis's. The visibility of the AxisY2 major grid is not set here.
            ChartArea.AxisY.GridMajor.Visible = Settings.ShowHorizontalGrid
            ChartArea.AxisX.GridMajor.Visible = Settings.ShowVerticalGrid

            ' Minor grids are always off, whatever the settings say.
            ChartArea.AxisX.GridMinor.Visible = False
            ChartArea.AxisY.GridMinor.Visible = False
            ChartArea.AxisY2.GridMinor.Visible = False

            'Standard axis Y (left axis) should be under RoChart control
            ChartArea.AxisY.Compass = CompassEnum.West
            ' The left axis takes the colour of graph style 0 and the right axis that of style 1,
            ' so InitData.GraphStyle needs at least two entries. With fewer, the index error goes
            ' to the Catch and is rethrown.
            ChartArea.AxisY.ForeColor = Settings.GraphStyle(0).Color
            ChartArea.AxisY.Visible = True
            ' Automatic minimum and maximum let C1Chart fit the left axis range to the data it
            ' holds.
            ChartArea.AxisY.AutoMin = True
            ChartArea.AxisY.AutoMax = True
            ' This runs after the colour assignment above it, so in OnlineMode the axis ends up
            ' black rather than the graph colour.
            If WorkingMode = eWorkingMode.OnlineMode Then ChartArea.AxisY.ForeColor = Color.Black

            ' Standard right axis Y2
            ChartArea.AxisY2.Compass = CompassEnum.East
            ' Same scheme as the left axis: graph style 1 colour and an automatic range, with
            ' black overriding the colour in OnlineMode.
            ChartArea.AxisY2.ForeColor = Settings.GraphStyle(1).Color
            ChartArea.AxisY2.Visible = True
            ChartArea.AxisY2.AutoMin = True
            ChartArea.AxisY2.AutoMax = True
            If WorkingMode = eWorkingMode.OnlineMode Then ChartArea.AxisY2.ForeColor = Color.Black

            ' Txt is assigned last, so if any step above fails, the exception leaves before the
            ' caller's texts are stored.
            Txt = LanguageData

        Catch ex As Exception
            ' Nobody can have subscribed to RoChartException while the constructor runs, so the
            ' failure is also thrown on to the caller instead of leaving a half-built chart.
            RaiseEvent RoChartException(ex.Message, ex.StackTrace)
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Swaps the whole Txt set in a single assignment. Any text already copied out of Txt elsewhere
    ''' is not refreshed by this method.
    ''' </summary>
    Public Sub UpdateLanguageData(ByVal LanguageData As tsChartText)
        Txt = LanguageData
    End Sub

#End Region

End Class
