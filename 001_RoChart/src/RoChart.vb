' Extends a C1Chart with interaction state: zoom history, the active tool, grid alignment and the
' line styles used for drawing. Private fields hold the chart's working state, including the
' active tool, the selected graph, the working mode with a saved copy of point data, user labels,
' style settings and texts. The view-count and IsZoomed properties pass straight through to the
' Zoom member. Util swaps the context menu, cursor and roller as the tool changes, and GridAlign
' moves the major gridlines between the Y and Y2 axes. The three style properties only read and
' write fields of Settings.
Option Strict Off
Option Explicit On

<System.ComponentModel.LicenseProvider(GetType(System.ComponentModel.LicenseProvider))> _
Partial Public Class RoChart
    Inherits C1.Win.C1Chart.C1Chart

    'Event Datendeklaration
    Public Event RoChartException As RoChartExceptionEventHandler
    Public Event LabelChanged As LabelChangedEventHandler

    Dim XPos1 As Integer
    Dim YPos1 As Integer
    Dim XPos2 As Integer
    Dim YPos2 As Integer
    Dim ZoomStatus As eDrawRectangle
    Dim RollerXPos As Integer
    Dim SelectedGraph As Integer
    Dim ClickEventMode As eClickEvent
    Dim YGridAlign As Integer
    Dim CurrentUtil As eUtil
    'Working Mode
    Dim sOriginalData() As tsPointData
    Dim WorkingMode As eWorkingMode

    Dim NumberOfUserLabels As Integer
    Dim SelectedLabel As Integer

    ''' <summary>
    ''' Holds the roller, selected-graph and zoom-rectangle line styles; their setters store the
    ''' value without redrawing, so a new style shows only on a later draw.
    ''' </summary>
    Dim Settings As tsChartStyle
    Dim Txt As tsChartText

    ''' <summary>
    ''' Both view counts come directly from the Zoom member and change only when it records or steps
    ''' through views.
    ''' </summary>
    Public ReadOnly Property PreviousViewCount() As Integer 'Lesen der Anzahl vorher gespeicherter Ansichten
        Get
            Return Zoom.PreviousViewCount
        End Get
    End Property

    Public ReadOnly Property NextViewCount() As Integer     'Lesen der Anzahl nachher gespeicherter Ansichten
        Get
            Return Zoom.NextViewCount
        End Get
    End Property

    Public ReadOnly Property IsZoomed() As Boolean
        ' Abfrage, ob im Chart vergrößert
        ' Rückgabe: true wenn vergrößert
        Get
            ' Any view other than Zoom's default view counts as zoomed.
            Return Not Zoom.DefaultView
        End Get
    End Property


    <System.ComponentModel.Description("Werkzeug auswählen")> _
    Public Property Util() As eUtil
        ' Werkzeug auswählen
        Get
            Return CurrentUtil
        End Get
        Set(ByVal Value As eUtil)
            ' The roller is hidden whenever a tool is set while the roller is active, even if
            ' Value is Roller again; ShowRoller below then shows it anew.
            If CurrentUtil = eUtil.Roller Then
                CurrentUtil = eUtil.None
                HideRoller()
            End If
            ' The magnifier removes the context menu and sets its cursor, so leaving it puts
            ' ContextMenu1 and the default cursor back. Choosing Magnifier again sets both once
            ' more below.
            If CurrentUtil = eUtil.Magnifier Then
                Me.ContextMenu = ContextMenu1
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End If
            ' Values other than the four named tools fall through to None with the default cursor.
            ' For example, Magnifier to Selector restores ContextMenu1 and the default cursor
            ' above, then stores Selector.
            If Value = eUtil.Selector Then
                CurrentUtil = eUtil.Selector
            ElseIf Value = eUtil.Magnifier Then
                CurrentUtil = eUtil.Magnifier
                Me.ContextMenu = Nothing
                ' Loads the cursor from the embedded resource named LupeIn.cur in the assembly of
                ' this control's type, creating a new Cursor on each selection.
                Me.Cursor = New System.Windows.Forms.Cursor(Me.GetType(), "LupeIn.cur")
            ElseIf Value = eUtil.Roller Then
                CurrentUtil = eUtil.Roller
                ShowRoller()
            ElseIf Value = eUtil.Measure Then
                CurrentUtil = eUtil.Measure
            Else
                CurrentUtil = eUtil.None
                Me.Cursor = System.Windows.Forms.Cursors.Default
            End If
        End Set
    End Property
    
    <System.ComponentModel.Description("Grid an Y oder Y2 Achse ausrichten")> _
    Public Property GridAlign() As Integer
        ' Grid an Y oder Y2 Achse ausrichten
        Get
            Return Me.YGridAlign
        End Get
        Set(ByVal Align As Integer)
            ' Any positive Align selects Y2 and is stored as 1; zero or negative selects Y and is
            ' stored as 0. For example, GridAlign = 5 reads back as 1.
            If Align > 0 Then
                Me.YGridAlign = 1
                ' The chosen axis gets automatic major ticks, visible gridlines and is shown; the
                ' other axis only loses its gridlines and keeps its visibility.
                Me.ChartArea.AxisY2.AutoMajor = True
                Me.ChartArea.AxisY2.GridMajor.Visible = True
                Me.ChartArea.AxisY2.Visible = True
                Me.ChartArea.AxisY.GridMajor.Visible = False
            Else
                Me.YGridAlign = 0
                Me.ChartArea.AxisY.AutoMajor = True
                Me.ChartArea.AxisY.GridMajor.Visible = True
                Me.ChartArea.AxisY.Visible = True
                Me.ChartArea.AxisY2.GridMajor.Visible = False
            End If
            Me.Refresh()
        End Set
    End Property
    
    <System.ComponentModel.Description("Eigenschaften des Rollbalkens")> _
    Public Property RollerStyle() As LineStyle
        ' Eigenschaften des Rollbalkens
        Get
            Return Settings.RollerStyle
        End Get
        Set(ByVal Style As LineStyle)
            Settings.RollerStyle = Style
        End Set
    End Property
    
    <System.ComponentModel.Description("Eigenschaften des Selektierten Graphen")> _
    Public Property SelectedGraphStyle() As LineStyle
        ' Eigenschaften des Selektierten Graphen
        Get
            Return Settings.SelectedStyle
        End Get
        Set(ByVal Style As LineStyle)
            Settings.SelectedStyle = Style
        End Set
    End Property
    
    <System.ComponentModel.Description("Eigenschaften des Zoom Fensters")> _
    Public Property ZoomRectangleStyle() As LineStyle
        ' Eigenschaften des Zoom Fensters
        Get
            Return Settings.RectangleStyle
        End Get
        Set(ByVal Style As LineStyle)
            Settings.RectangleStyle = Style
        End Set
    End Property

End Class
