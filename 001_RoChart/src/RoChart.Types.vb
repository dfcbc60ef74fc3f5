' Declares the enumerations, delegates and value-type structures that the partial RoChart class, a
' C1Chart subclass, uses for tool modes, scrolling, zoom and sync ranges, X-axis labelling, legend
' placement, styling and menu text. Option Strict Off allows implicit narrowing and late binding
' in this file only.
Option Strict Off
Option Explicit On

Partial Public Class RoChart
	Inherits C1.Win.C1Chart.C1Chart

#Region "RoChart Enumerations"

	''' <summary>
	''' None is the implicit value 0, so it is the default for any uninitialised field of this type.
	''' </summary>
	Public Enum eUtil
		None
		Selector
		Magnifier
		Roller
		Measure
	End Enum

	Public Enum eScrollDirection
		UP
		DOWN
		LEFT
		RIGHT
	End Enum

	''' <summary>
	''' First takes the value 0, so Hour here is 1 while eZoomArea.Hour is 0; casting between the
	''' two enums by number shifts every unit by one.
	''' </summary>
	Public Enum eSynchMode
		First
		Hour
		Day
		Week
		Month
		Year
	End Enum

	Public Enum eXAxisDescription
		Automatic
		HourMinuteSecond
		HourMinute
		DateHourMinute
		DateOnly
	End Enum

	Public Enum eZoomArea
		Hour
		Day
		Week
		Month
		Year
	End Enum

	Public Enum eWorkingMode
		Standalone
		OnlineMode
	End Enum

	Public Enum eLegend
		Unvisible
		Top
		Bottom
		Left
		Rigth
	End Enum

	Public Enum eDrawRectangle
		INACTIVE
		ACTIVE
	End Enum

	Public Enum eClickEvent
		SelectGraph
		AttachLabel
	End Enum

#End Region

#Region "RoChart structures"
	Public Delegate Sub RoChartExceptionEventHandler(ByVal Message As String, ByVal StackTrace As String)
	Public Delegate Sub LabelChangedEventHandler()

	''' <summary>
	''' Being a structure, reading an element out of a GraphStyle array yields a copy, so changes
	''' must be written back into the array.
	''' </summary>
	Public Structure GraphStyle
		Public Color As Color
		Public LineStyle As C1.Win.C1Chart.LinePatternEnum
		Public Thickness As Integer
		Public Symbol As C1.Win.C1Chart.SymbolShapeEnum
	End Structure

	Public Structure LineStyle
		Public Color As Color
		Public Style As Drawing2D.DashStyle
		Public Width As Integer
	End Structure

	Public Structure tsChartStyle
		''' <summary>
		''' The array field is a reference, so copying a tsChartStyle shares the same GraphStyle
		''' array, which is Nothing until it is allocated.
		''' </summary>
		Public GraphStyle() As GraphStyle
		Public RollerStyle As LineStyle
		Public SelectedStyle As LineStyle
		Public RectangleStyle As LineStyle
		Public ChartBackgroundColor As Color
		Public PlotAreaBackgroundColor As Color
		Public GridColor As Color
		Public GridAlign As Integer
		Public ShowVerticalGrid As Boolean
		Public ShowHorizontalGrid As Boolean
		Public ShowLegend As eLegend
		Public ManualScale As Boolean
		Public XAxisDescription As eXAxisDescription
		Public ZoomFactor As Single
		Public ScrollFactor As Single
           Public DataReduction As Boolean
           Public UseY2Axis As Boolean
           Public Y1Min As Single
           Public Y1Max As Single
           Public Y2Min As Single
           Public Y2Max As Single
       End Structure
	Public Structure tsChartText
		'Popup menu strings
		Public txtDefaultView As String
		Public txtShowRoller As String
		Public txtShowGraph As String
		Public txtShowExclusive As String
           Public txtShowAlarmZone As String
           Public txtAttachLabel As String
           Public txtShowAll As String
		Public txtEditLabel As String
		Public txtDeleteLabel As String
		Public txtAddLabel As String
           Public txtLabelDefaultText As String
		Public txtLabelOrientation As String
	End Structure
       ''' <summary>
       ''' Points are kept as two separate arrays, with Double values for X and Single values for Y.
       ''' </summary>
       Private Structure tsPointData
           Public XData() As Double
           Public YData() As Single
       End Structure
#End Region

   End Class
