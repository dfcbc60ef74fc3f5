' Restores the window's saved position and size on load and saves them back on closing, so the
' chart view reopens where it was left. The form also lets the user set the chart's time axis
' range through a dialog. Alongside these sit a file type enum, a statistics structure, a header
' structure and a close event delegate.
#Region " Imports "
Imports C1.Win.C1Chart
Imports RoChart
Imports RoUSBLib
Imports System.Drawing.Imaging
Imports Microsoft.VisualBasic
#End Region

Partial Public Class frmViewData
    Inherits System.Windows.Forms.Form

#Region " Deklarations "
    Public Enum eFileType
        TextFile
        BinaryFile
    End Enum

#Region " Structures "

  ''' <summary>
  ''' Every member is an array, so one instance holds a value per index; the arrays are not sized
  ''' here.
  ''' </summary>
  Private Structure tsStatistik
        Dim Length()            As Integer
        Dim MinValue()          As Single
        Dim MinTime()           As Date
        Dim MaxValue()          As Single
        Dim MaxTime()           As Date
        Dim Mittelwert()        As Single
        Dim StdAbweichung()     As Single
        Dim MKT()               As Single
    End Structure

    Private Structure tsHeaderInfo
        Dim ProzessName         As String
        Dim DeviceName          As String
        Dim DeviceSerialNr      As String
        Dim DeviceVersion       As String
        Dim ProbeInfo           As String
        Dim Interval            As TimeSpan
    End Structure

#End Region

#Region " Shared Variables "
#End Region

#Region " Events "

    Public Delegate Sub CloseFormEventEventHandler(ByVal SaveFile As Boolean)

#End Region

#End Region

#Region " Methods "

    Private Sub frmViewData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ACT_ENERGY = IniFile.StrViewData.ActEnergy
        ' Each saved value is used only if it lies on screen, otherwise a default applies: on a
        ' 1080-pixel-high screen a saved Y of 1040 fails the test against 1030, so the form opens
        ' at 50.
        Me.Top = IIf(My.Settings.ChartViewYPos >= 0 And My.Settings.ChartViewYPos < My.Computer.Screen.Bounds.Height - 50, My.Settings.ChartViewYPos, 50)
        Me.Left = IIf(My.Settings.ChartViewXPos >= 0 And My.Settings.ChartViewXPos < My.Computer.Screen.Bounds.Width - 50, My.Settings.ChartViewXPos, 50)
        ' Width and height must be at least 100 and smaller than the screen, else 600 by 500 is
        ' used.
        Me.Width = IIf(My.Settings.ChartViewWidth >= 100 And My.Settings.ChartViewWidth < My.Computer.Screen.Bounds.Width, My.Settings.ChartViewWidth, 600)
        Me.Height = IIf(My.Settings.ChartViewHeight >= 100 And My.Settings.ChartViewHeight < My.Computer.Screen.Bounds.Height, My.Settings.ChartViewHeight, 500)
        If My.Settings.ChartViewMaximized Then WindowState = FormWindowState.Maximized

    End Sub

    Private Sub frmViewData_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The maximized flag is stored on its own, so load can apply the normal bounds first and
        ' then maximize.
        My.Settings.ChartViewMaximized = IIf(Me.WindowState = FormWindowState.Maximized, True, False)
        If Me.WindowState = FormWindowState.Normal Then
            My.Settings.ChartViewYPos = Me.Top
            My.Settings.ChartViewXPos = Me.Left
            My.Settings.ChartViewWidth = Me.Width
            My.Settings.ChartViewHeight = Me.Height
        Else
            ' While maximized or minimized, RestoreBounds gives the normal-state bounds, so the
            ' maximized size is never saved as the normal one.
            My.Settings.ChartViewYPos = RestoreBounds.Top
            My.Settings.ChartViewXPos = RestoreBounds.Left
            My.Settings.ChartViewWidth = RestoreBounds.Width
            My.Settings.ChartViewHeight = RestoreBounds.Height
        End If
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuScaleX.Click, MenuItem2.Click

        ' The axis limits are OLE Automation date numbers, converted here so the pickers can show
        ' them.
        Dim StrTimeMin As Date = Date.FromOADate(Chart1.ChartArea.AxisX.Min)
        Dim StrTimeMax As Date = Date.FromOADate(Chart1.ChartArea.AxisX.Max)

        Dim DlgScaleXAxis As New frmScaleXAxis
        DlgScaleXAxis.DateMin.Value = StrTimeMin
        DlgScaleXAxis.TimeMin.Value = StrTimeMin
        DlgScaleXAxis.DateMax.Value = StrTimeMax
        DlgScaleXAxis.TimeMax.Value = StrTimeMax

        If DlgScaleXAxis.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The calendar day comes from the date picker and the time of day from the time
            ' picker.
            Dim sTheTimeMin As Date = DlgScaleXAxis.DateMin.Value.Date.Add(DlgScaleXAxis.TimeMin.Value.TimeOfDay)
            Dim sTheTimeMax As Date = DlgScaleXAxis.DateMax.Value.Date.Add(DlgScaleXAxis.TimeMax.Value.TimeOfDay)

            ' An end earlier than the start is not rejected but set one day after the start, so
            ' Max never falls below Min.
            If sTheTimeMax < sTheTimeMin Then sTheTimeMax = sTheTimeMin.AddDays(1)

            Chart1.ChartArea.AxisX.Min = sTheTimeMin.ToOADate
            Chart1.ChartArea.AxisX.Max = sTheTimeMax.ToOADate

        End If
        ' A form shown with ShowDialog is not disposed on closing, so it is disposed here after
        ' either result.
        DlgScaleXAxis.Dispose()

    End Sub
#End Region

End Class
