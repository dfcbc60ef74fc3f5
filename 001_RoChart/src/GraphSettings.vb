' Holds the display settings for one chart series as plain public fields: its Y axis, visibility
' state, selection, alert limits, descriptive text and X offset.
#Region "GraphSettings"

Public Class GraphSettings

	Public YAxis As Integer '1=left, 2=right
	Public YAxisIsSwitched As Boolean
	Public SeriesIndex As Integer
	Public VisibleState As eVisibleState
	Public IsSelected As Boolean
	Public AlertLow As Single
	Public AlertHigh As Single
	Public AlertEnable As Boolean
	Public ShowAlert As Boolean
	Public Description As String
	Public Name As String
	Public Unit As String
	Public XOffset As Double

	Public Enum eVisibleState
		''' <summary>
		''' An uninitialised VisibleState field holds none, because none is the value 0.
		''' </summary>
		none = 0
		Unvisible = 1
		Visible = 2
		ExclusiveVisible = 3
	End Enum

End Class

#End Region
