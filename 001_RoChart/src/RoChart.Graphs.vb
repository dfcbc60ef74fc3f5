Option Strict Off
Option Explicit On

Imports C1.Win.C1Chart

Partial Public Class RoChart
    Inherits C1Chart

    ''' <summary>
    ''' True while the Y limits are scaled manually (ScaleManual True), also while the limit boxes
    ''' are hidden because the chart is not shown.
    ''' </summary>
    Private ScaleManually As Boolean

#Region "Graphs"

    ''' <summary>
    ''' Adds one series: YAxis 1 goes to group 1 (second Y axis), any other value to group 0. The
    ''' n-th series added takes GraphStyle(n); a copy of the settings and of the points is kept.
    ''' </summary>
    Public Sub AddGraph(ByVal GraphSettings As GraphSettings, ByVal X() As Double, ByVal Y() As Single)
        Dim n As Integer
        Dim Group As Integer
        Dim Series As ChartDataSeries
        Dim Style As GraphStyle
        Dim Zone As AlarmZone

        Try
            ' The count of series in both groups before this one is added is the new graph's index
            ' n, and it keys Graphs, sOriginalData and the alarm zone of this graph. Graphs starts
            ' with one empty entry, so the first graph (n = 0) reuses that slot.
            n = GraphCount()
            Group = 0
            ' Any YAxis value other than 1, such as 0, 2 or -1, puts the series on group 0.
            If GraphSettings.YAxis = 1 Then Group = 1
            Series = ChartGroups(Group).ChartData.SeriesList.AddNewSeries()
            ' Styles wrap around: with 24 styles, graph n = 25 takes GraphStyle(1).
            Style = Settings.GraphStyle(n Mod Settings.GraphStyle.Length)
            Series.Label = GraphSettings.Name
            Series.X.CopyDataIn(X)
            Series.Y.CopyDataIn(Y)
            Series.LineStyle.Color = Style.Color
            Series.LineStyle.Pattern = Style.LineStyle
            Series.LineStyle.Thickness = Style.Thickness
            Series.SymbolStyle.Shape = Style.Symbol
            If GraphSettings.VisibleState = GraphSettings.eVisibleState.Unvisible Then
                Series.Display = SeriesDisplayEnum.Exclude
            Else
                Series.Display = SeriesDisplayEnum.Show
            End If

            ' ReDim Preserve grows Graphs to n + 1 entries and keeps the earlier ones.
            ReDim Preserve Graphs(n)
            Graphs(n) = New GraphSettings
            ' The group index is stored, not the caller's value, so a caller's YAxis of 2 is kept
            ' as 0. Series(n) relies on this being 0 or 1.
            Graphs(n).YAxis = Group
            Graphs(n).YAxisIsSwitched = GraphSettings.YAxisIsSwitched
            ' Position within its own group's list. For graphs added to groups 0, 1, 0, the
            ' indices are 0, 0, 1.
            Graphs(n).SeriesIndex = ChartGroups(Group).ChartData.SeriesList.Count - 1
            Graphs(n).VisibleState = GraphSettings.VisibleState
            Graphs(n).AlertLow = GraphSettings.AlertLow
            Graphs(n).AlertHigh = GraphSettings.AlertHigh
            Graphs(n).AlertEnable = GraphSettings.AlertEnable
            Graphs(n).ShowAlert = GraphSettings.ShowAlert
            Graphs(n).Description = GraphSettings.Description
            Graphs(n).Name = GraphSettings.Name
            Graphs(n).Unit = GraphSettings.Unit
            ' No shift yet. SynchGraph sets this when it moves the X values.
            Graphs(n).XOffset = 0
            ' Cloned copies of the caller's arrays, so later changes to those arrays do not affect
            ' what SynchReset restores.
            ReDim Preserve sOriginalData(n)
            sOriginalData(n).XData = CType(X.Clone(), Double())
            sOriginalData(n).YData = CType(Y.Clone(), Single())

            ' UpdateAlarmZone finds the zone by n, so it relies on zone n being the one added here
            ' for graph n.
            Zone = ChartArea.PlotArea.AlarmZones.AddNewZone()
            Zone.GroupIndex = Group
            Zone.LowerExtent = GraphSettings.AlertLow
            Zone.UpperExtent = GraphSettings.AlertHigh
            Zone.BackColor = Style.Color
            UpdateAlarmZone(n)
        Catch ex As Exception
            RaiseEvent RoChartException(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>Series of the n-th graph added.</summary>
    Private Function Series(ByVal n As Integer) As ChartDataSeries
        ' Graphs(n).YAxis holds the group (0 or 1) and SeriesIndex holds the position inside that
        ' group's list.
        Return ChartGroups(Graphs(n).YAxis).ChartData.SeriesList(Graphs(n).SeriesIndex)
    End Function

    Private Function GraphCount() As Integer
        ' The total of both groups, which equals the number of graphs added since the last Clear.
        Return ChartGroups.Group0.ChartData.SeriesList.Count + ChartGroups.Group1.ChartData.SeriesList.Count
    End Function

    Private Function IsShown(ByVal n As Integer) As Boolean
        ' Series set to Exclude count as not shown.
        Return Series(n).Display = SeriesDisplayEnum.Show
    End Function

    ''' <summary>The alarm zone of graph n shows while its alert is enabled and shown and the graph is visible.</summary>
    Private Sub UpdateAlarmZone(ByVal n As Integer)
        ' All three conditions must hold. For example, an enabled and shown alert on an excluded
        ' graph keeps its zone hidden.
        ChartArea.PlotArea.AlarmZones(n).Visible = Graphs(n).AlertEnable And Graphs(n).ShowAlert And IsShown(n)
    End Sub

    ''' <summary>Pixel rectangle of the plot area.</summary>
    Private Function PlotAreaBounds() As Rectangle
        ' Chart pixel coordinates, used to place the scale boxes.
        Return New Rectangle(ChartArea.PlotArea.Location, ChartArea.PlotArea.Size)
    End Function

    ''' <summary>Removes every series, label, alarm zone and the data kept for them.</summary>
    Public Sub Clear()
        Try
            ChartGroups.Group0.ChartData.SeriesList.Clear()
            ChartGroups.Group1.ChartData.SeriesList.Clear()
            ChartLabels.LabelsCollection.Clear()
            ChartArea.PlotArea.AlarmZones.Clear()
            ' Back to the single empty entry of the field initializer, so the next AddGraph starts
            ' again at n = 0.
            Graphs = New GraphSettings(0) {}
            ' With no stored data, SynchGraph and SynchReset return at once.
            sOriginalData = Nothing
            SelectedGraph = -1
            SelectedLabel = -1
            ' Resets the axes and drops the zoom history, which refers to data that is now gone.
            ZoomInit()
        Catch ex As Exception
            RaiseEvent RoChartException(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Public Sub ShowY2Axis()
        ' The settings flag and the axis visibility are kept in step.
        Settings.UseY2Axis = True
        ChartArea.AxisY2.Visible = True
    End Sub

    Public Sub HideY2Axis()
        Settings.UseY2Axis = False
        ChartArea.AxisY2.Visible = False
    End Sub

#End Region

#Region "Zoom"

    Private Function Axes() As Axis()
        ' The fixed order X, Y, Y2 is the index 0 to 2 used in every View array.
        Dim a(2) As Axis
        a(0) = ChartArea.AxisX
        a(1) = ChartArea.AxisY
        a(2) = ChartArea.AxisY2
        Return a
    End Function

    Private Function CurrentView() As clZoom.View
        Dim View As New clZoom.View
        Dim a() As Axis = Axes()
        For i As Integer = 0 To 2
            ' An axis counts as automatic only if both ends are. With one fixed end, its Min and
            ' Max are recorded instead.
            View.Auto(i) = a(i).AutoMin And a(i).AutoMax
            View.Min(i) = a(i).Min
            View.Max(i) = a(i).Max
        Next
        Return View
    End Function

    Private Sub ApplyView(ByVal View As clZoom.View)
        Dim a() As Axis = Axes()
        For i As Integer = 0 To 2
            If View.Auto(i) Then
                a(i).AutoMin = True
                a(i).AutoMax = True
            Else
                a(i).Min = View.Min(i)
                a(i).Max = View.Max(i)
            End If
        Next
        ' Marks the default view only when all three axes are automatic.
        Zoom.DefaultView = View.Auto(0) And View.Auto(1) And View.Auto(2)
        ' Moves the boxes and refreshes their texts to the new limits before repainting.
        PlaceScaleBoxes()
        Me.Invalidate()
    End Sub

    ''' <summary>Shows X from XMin to XMax (Y ranges unchanged), keeping the view it leaves.</summary>
    Private Sub ZoomX(ByVal XMin As Double, ByVal XMax As Double)
        ' Two separate snapshots are taken, so changing View below cannot alter the one handed to
        ' Zoom.Leave as history.
        Dim View As clZoom.View = CurrentView()
        Zoom.Leave(CurrentView())
        ' Only X is fixed. Both Y axes keep their captured state.
        View.Auto(0) = False
        View.Min(0) = XMin
        View.Max(0) = XMax
        ApplyView(View)
    End Sub

    ''' <summary>Default view: automatic axes (fixed Y limits while scaled manually), no zoom history.</summary>
    Public Sub ZoomInit()
        Dim View As New clZoom.View
        Try
            ' Keeps the Y limits fixed by ScaleManual or the boxes, so that Clear and the
            ' synchronisation calls, which run ZoomInit, do not turn them back to automatic.
            If ScaleManually Then
                View.Auto(1) = False
                View.Auto(2) = False
                View.Min(1) = ChartArea.AxisY.Min
                View.Max(1) = ChartArea.AxisY.Max
                View.Min(2) = ChartArea.AxisY2.Min
                View.Max(2) = ChartArea.AxisY2.Max
            End If
            ApplyView(View)
            ' After this, ZoomBack and ZoomNext have nothing to step to.
            Zoom.Reset()
        Catch ex As Exception
            RaiseEvent RoChartException(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Public Sub ZoomBack()
        ' Zoom.Back gets the view being left and returns the one to show. With no earlier view
        ' nothing happens.
        If Zoom.PreviousViewCount > 0 Then ApplyView(Zoom.Back(CurrentView()))
    End Sub

    Public Sub ZoomNext()
        If Zoom.NextViewCount > 0 Then ApplyView(Zoom.Next(CurrentView()))
    End Sub

    ''' <summary>Shows one hour, day, week, month or year from the visible start.</summary>
    Public Sub ZoomArea(ByVal Area As eZoomArea)
        ' Indexed by the numeric value of Area, so eZoomArea must run 0 to 4 in this order. Any
        ' other value throws, and the Catch raises it as RoChartException.
        Dim Intervals() As DateInterval = {DateInterval.Hour, DateInterval.Day, DateInterval.WeekOfYear, DateInterval.Month, DateInterval.Year}
        Dim Start As Date
        Try
            ' X values are OLE Automation dates: whole days plus a fraction for the time. For a
            ' Min of 45000.25 (06:00), Hour gives a Max of about 45000.2917.
            Start = Date.FromOADate(ChartArea.AxisX.Min)
            ZoomX(Start.ToOADate, DateAdd(Intervals(Area), 1, Start).ToOADate)
        Catch ex As Exception
            RaiseEvent RoChartException(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>Moves the visible X range by ScrollFactor of its width.</summary>
    Public Sub ScrollArea(ByVal Direction As eScrollDirection)
        Dim XMin As Double = ChartArea.AxisX.Min
        Dim XMax As Double = ChartArea.AxisX.Max
        ' The width stays the same. For X 10 to 20 and a ScrollFactor of 0.5, LEFT gives 5 to 15
        ' and RIGHT gives 15 to 25. Any other direction does nothing.
        Dim Shift As Double = (XMax - XMin) * Settings.ScrollFactor
        If Direction = eScrollDirection.LEFT Then Shift = -Shift
        If Direction = eScrollDirection.LEFT Or Direction = eScrollDirection.RIGHT Then ZoomX(XMin + Shift, XMax + Shift)
    End Sub

#End Region

#Region "Synchronisation"

    ''' <summary>
    ''' Each table adds four graphs. Every later table's X values are shifted so that its first
    ''' sample lines up with the first table's: exactly (First) or by whole hours, days, weeks,
    ''' months or years.
    ''' </summary>
    Public Sub SynchGraph(ByVal Mode As eSynchMode)
        Dim First As Double
        Dim Start As Double
        Dim Diff As Double
        Dim X() As Double

        Try
            ' Starting from the original X values stops repeated calls from adding up their
            ' shifts.
            SynchReset()
            If sOriginalData Is Nothing Then Exit Sub
            ' Every later table is lined up with the first sample of graph 0.
            First = sOriginalData(0).XData(0)
            ' Starts at 4, so the first table (graphs 0 to 3) never moves.
            For n As Integer = 4 To sOriginalData.Length - 1
                ' n - n Mod 4 is the first graph of n's table, for example 6 gives 4, so all four
                ' graphs of a table get the same shift.
                Start = sOriginalData(n - n Mod 4).XData(0)
                ' For example, with First = 100.25 and Start = 97.6, Diff is 2.65. Hour gives
                ' 64/24 ≈ 2.667, Day gives 3 and Week gives 0. Math.Round sends .5 to the even
                ' number, so 2.5 days becomes 2.
                Diff = First - Start
                X = CType(sOriginalData(n).XData.Clone(), Double())
                For i As Integer = 0 To X.Length - 1
                    If Mode = eSynchMode.First Then
                        X(i) += Diff
                    ElseIf Mode = eSynchMode.Hour Then
                        X(i) += Math.Round(Diff * 24) / 24
                    ElseIf Mode = eSynchMode.Day Then
                        X(i) += Math.Round(Diff)
                    ElseIf Mode = eSynchMode.Week Then
                        X(i) += Math.Round(Diff / 7) * 7
                    ElseIf Mode = eSynchMode.Month Then
                        ' DateDiff counts the month boundaries between the two starts and DateAdd
                        ' adds that many calendar months to each sample, keeping its time of day.
                        ' DateAdd moves a day past the month's end to the last valid day, so 31
                        ' January becomes 28 or 29 February.
                        X(i) = DateAdd(DateInterval.Month, DateDiff(DateInterval.Month, Date.FromOADate(Start), Date.FromOADate(First)), Date.FromOADate(X(i))).ToOADate
                    ElseIf Mode = eSynchMode.Year Then
                        X(i) = DateAdd(DateInterval.Year, DateDiff(DateInterval.Year, Date.FromOADate(Start), Date.FromOADate(First)), Date.FromOADate(X(i))).ToOADate
                    End If
                Next
                ' Only the displayed series changes. sOriginalData keeps the unshifted values.
                Series(n).X.CopyDataIn(X)
                ' Records the shift of the first sample. With Month or Year, later samples can be
                ' shifted by different amounts.
                Graphs(n).XOffset = X(0) - sOriginalData(n).XData(0)
            Next
            ' Refits the axes to the moved data.
            ZoomInit()
        Catch ex As Exception
            RaiseEvent RoChartException(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>Puts every graph back on its original X values.</summary>
    Public Sub SynchReset()
        Try
            If sOriginalData Is Nothing Then Exit Sub
            For n As Integer = 0 To sOriginalData.Length - 1
                Series(n).X.CopyDataIn(sOriginalData(n).XData)
                Graphs(n).XOffset = 0
            Next
            ZoomInit()
        Catch ex As Exception
            RaiseEvent RoChartException(ex.Message, ex.StackTrace)
        End Try
    End Sub

#End Region

#Region "Manual scale"

    ''' <summary>
    ''' True shows boxes with the Y limits at the ends of both Y axes (the settings' limits when
    ''' ManualScale is set, else the current ones) and fixes them; False hides them and scales
    ''' automatically again.
    ''' </summary>
    Public Sub ScaleManual(ByVal Manual As Boolean)
        ' Order: Y1Min, Y1Max, Y2Min, Y2Max.
        Dim Boxes() As TextBox = {txtScaleY1Min, txtScaleY1Max, txtScaleY2Min, txtScaleY2Max}
        Try
            ' Set first, because ZoomInit reads it to decide whether the Y limits stay fixed.
            ScaleManually = Manual
            If Manual Then
                If Settings.ManualScale Then
                    ChartArea.AxisY.Min = Settings.Y1Min
                    ChartArea.AxisY.Max = Settings.Y1Max
                    ChartArea.AxisY2.Min = Settings.Y2Min
                    ChartArea.AxisY2.Max = Settings.Y2Max
                Else
                    ' Reads the limits now in effect and writes them back as explicit values, so
                    ' the range on screen is what the boxes show and keep.
                    ChartArea.AxisY.Min = ChartArea.AxisY.Min
                    ChartArea.AxisY.Max = ChartArea.AxisY.Max
                    ChartArea.AxisY2.Min = ChartArea.AxisY2.Min
                    ChartArea.AxisY2.Max = ChartArea.AxisY2.Max
                End If
            Else
                ChartArea.AxisY.AutoMin = True
                ChartArea.AxisY.AutoMax = True
                ChartArea.AxisY2.AutoMin = True
                ChartArea.AxisY2.AutoMax = True
            End If
            For Each Box As TextBox In Boxes
                Box.Visible = Manual
            Next
            ' Positions the boxes and fills their texts even when they are being hidden.
            PlaceScaleBoxes()
        Catch ex As Exception
            RaiseEvent RoChartException(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>Puts the limit boxes at the ends of the Y axes and shows the current limits.</summary>
    Private Sub PlaceScaleBoxes()
        Dim r As Rectangle = PlotAreaBounds()
        ' The Y1 boxes end 2 pixels left of the plot area, with Max at its top and Min at its
        ' bottom. For Left = 50 and width 30, the box starts at x = 18. The Y2 boxes start 2
        ' pixels right of it.
        txtScaleY1Max.Location = New Point(r.Left - txtScaleY1Max.Width - 2, r.Top)
        txtScaleY1Min.Location = New Point(r.Left - txtScaleY1Min.Width - 2, r.Bottom - txtScaleY1Min.Height)
        txtScaleY2Max.Location = New Point(r.Right + 2, r.Top)
        txtScaleY2Min.Location = New Point(r.Right + 2, r.Bottom - txtScaleY2Min.Height)
        ' "0.##" gives at most two decimals, so 12.345 shows as "12.35" and 5 shows as "5", with
        ' the current culture's decimal separator.
        txtScaleY1Min.Text = Format(ChartArea.AxisY.Min, "0.##")
        txtScaleY1Max.Text = Format(ChartArea.AxisY.Max, "0.##")
        txtScaleY2Min.Text = Format(ChartArea.AxisY2.Min, "0.##")
        txtScaleY2Max.Text = Format(ChartArea.AxisY2.Max, "0.##")
    End Sub

    Private Sub ScaleBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtScaleY1Min.KeyDown, txtScaleY1Max.KeyDown, txtScaleY2Min.KeyDown, txtScaleY2Max.KeyDown
        ' Enter applies the value just as leaving the box does.
        If e.KeyCode = Keys.Enter Then ScaleBox_Leave(sender, e)
    End Sub

    ''' <summary>The value entered in a box fixes that limit.</summary>
    Private Sub ScaleBox_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtScaleY1Min.Leave, txtScaleY1Max.Leave, txtScaleY2Min.Leave, txtScaleY2Max.Leave
        Dim Value As Double
        ' A Leave raised after ScaleManual(False) has hidden the boxes does not change the limits.
        If Not sender.Visible Then Exit Sub
        ' The comma is turned into a dot because Val reads only "." as the decimal point. Val
        ' stops at the first character it cannot read, so "12,5x" gives 12.5 and "abc" gives 0.
        Value = Val(sender.Text.Replace(",", "."))
        ' Reference comparison picks which one of the four limits the box sets.
        If sender Is txtScaleY1Min Then ChartArea.AxisY.Min = Value
        If sender Is txtScaleY1Max Then ChartArea.AxisY.Max = Value
        If sender Is txtScaleY2Min Then ChartArea.AxisY2.Min = Value
        If sender Is txtScaleY2Max Then ChartArea.AxisY2.Max = Value
        ' Re-reads all four limits, so the edited box then shows its value in the "0.##" form.
        PlaceScaleBoxes()
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        MyBase.OnResize(e)
        ' A resize moves the plot area, so the boxes are placed again.
        PlaceScaleBoxes()
    End Sub

#End Region

#Region "Labels"

    ''' <summary>
    ''' Adds the labels of a "[#L]" block (Index, Orientation, Text, XPos, YPos, blank line) as
    ''' SaveChartToFile writes them. Index -1 and -2: not attached, group 0 and 1; 0 and 1:
    ''' attached to the first series of group 0 and 1.
    ''' </summary>
    Public Sub ReadLabels(ByVal Lines() As String)
        ' Nothing until the first Index line. An Orientation, Text, XPos or YPos line before it
        ' throws, which ends the reading. Labels added so far stay.
        Dim Lbl As Label = Nothing
        Dim Key As String
        Dim Value As String
        Dim Index As Integer

        Try
            For Each Line As String In Lines
                If Line Is Nothing Then Continue For
                ' Lines without "=", such as the block header or blank separators, are skipped.
                If Line.IndexOf("=") < 0 Then Continue For
                ' The key is the text before the first "=" and the value is everything after it,
                ' so a Text value may itself contain "=". Keys must match exactly, with no
                ' trimming. Unknown keys are ignored.
                Key = Line.Substring(0, Line.IndexOf("="))
                Value = Line.Substring(Line.IndexOf("=") + 1)
                If Key = "Index" Then
                    ' Each Index line starts a new label. The lines after it fill that label until
                    ' the next Index line.
                    Lbl = ChartLabels.LabelsCollection.AddNewLabel()
                    Lbl.AttachMethod = AttachMethodEnum.DataCoordinate
                    Index = CInt(Value)
                    Lbl.AttachMethodData.GroupIndex = 0
                    ' Index -2 and 1 select group 1. Every other value, including 5, selects group
                    ' 0.
                    If Index = -2 Or Index = 1 Then Lbl.AttachMethodData.GroupIndex = 1
                    Lbl.AttachMethodData.SeriesIndex = 0
                    ' Negative indices give series -1. Any index of 0 or more attaches to series
                    ' 0.
                    If Index < 0 Then Lbl.AttachMethodData.SeriesIndex = -1
                    NumberOfUserLabels = ChartLabels.LabelsCollection.Count
                ElseIf Key = "Orientation" Then
                    ' The number is cast directly to the compass value.
                    Lbl.Compass = CType(CInt(Value), LabelCompassEnum)
                ElseIf Key = "Text" Then
                    Lbl.Text = Value
                ElseIf Key = "XPos" Then
                    ' CDate parses with the current culture and is stored as an OLE Automation
                    ' date, to match the X axis.
                    Lbl.AttachMethodData.X = CDate(Value).ToOADate
                ElseIf Key = "YPos" Then
                    Lbl.AttachMethodData.Y = CDbl(Value)
                End If
            Next
            ' Repaints so the new labels appear.
            Me.Invalidate()
        Catch ex As Exception
            RaiseEvent RoChartException(ex.Message, ex.StackTrace)
        End Try
    End Sub

#End Region

End Class
