Option Strict Off
Option Explicit On

Imports C1.Win.C1Chart

Partial Public Class RoChart
    Inherits C1Chart

#Region "Roller"

    ''' <summary>Shows the roller line at the middle of the plot area.</summary>
    Private Sub ShowRoller()
        ' Half the plot width is taken with integer division, so an odd width such as 301 puts the
        ' roller at Left + 150; RoChart_Paint draws it from RollerXPos.
        Dim r As Rectangle = PlotAreaBounds()
        RollerXPos = r.Left + r.Width \ 2
        Me.Invalidate()
    End Sub

    Private Sub HideRoller()
        ' Only repaints, so the line stays on screen while CurrentUtil is still Roller, because
        ' RoChart_Paint draws it in that case.
        Me.Invalidate()
    End Sub

    ''' <summary>Y value of graph n at X: the last sample at or before X, Nothing outside its data or in a gap.</summary>
    Private Function ValueAt(ByVal n As Integer, ByVal X As Double) As Object
        Dim s As ChartDataSeries = Series(n)
        ' The hole value is read from the group of the graph's own Y axis, because it is compared
        ' with this series' values.
        Dim Hole As Double = ChartGroups(Graphs(n).YAxis).ChartData.Hole
        Dim Found As Object = Nothing
        Dim Y As Double
        ' An X past the last sample gives Nothing rather than holding the last value. An X before
        ' the first sample also gives Nothing, because the loop then exits at once.
        If s.X.Length > 0 Then
            If X > s.X(s.X.Length - 1) Then Return Nothing
        End If
        ' A linear scan that needs X in ascending order: it keeps the latest sample at or before
        ' X, and a hole there clears the result. For X = {1, 2, 3}, Y = {10, hole, 30} and X =
        ' 2.5: i=0 gives 10, i=1 gives Nothing, i=2 stops since 3 > 2.5, so the result is Nothing
        ' (a gap); at X = 1.5 it is 10.
        For i As Integer = 0 To s.X.Length - 1
            If s.X(i) > X Then Exit For
            Y = s.Y(i)
            If Y = Hole Then
                Found = Nothing
            Else
                Found = Y
            End If
        Next
        Return Found
    End Function

#End Region

#Region "Selection"

    ''' <summary>Distance in pixels from (px, py) to the line of graph n.</summary>
    Private Function GraphDistance(ByVal n As Integer, ByVal px As Integer, ByVal py As Integer) As Double
        Dim s As ChartDataSeries = Series(n)
        Dim Group As ChartGroup = ChartGroups(Graphs(n).YAxis)
        ' Stays Double.MaxValue when the series has no points or only holes.
        Dim Best As Double = Double.MaxValue
        Dim x0, y0, x1, y1 As Integer
        Dim dx, dy, t As Double
        Dim HasPrevious As Boolean = False
        For i As Integer = 0 To s.X.Length - 1
            ' A hole breaks the line, so the next point starts a new run instead of joining across
            ' the gap.
            If s.Y(i) = Group.ChartData.Hole Then
                HasPrevious = False
                Continue For
            End If
            ' Points are converted to pixels with the graph's own group, so distances are measured
            ' on screen, not in data units.
            Group.DataCoordToCoord(s.X(i), s.Y(i), x1, y1)
            ' The first point of a run becomes a zero-length segment, so t stays 0 and the
            ' distance is to that point alone; a lone point between holes can still be picked.
            If Not HasPrevious Then
                x0 = x1
                y0 = y1
            End If
            dx = x1 - x0
            dy = y1 - y0
            t = 0
            ' t is the click's projection onto the segment, clamped to 0..1 so the nearest point
            ' stays between the ends. Example: segment (0,0) to (10,0) and click (4,3) give t =
            ' 40/100 = 0.4, nearest point (4,0), distance 3; a click at (15,0) clamps t to 1,
            ' distance 5.
            If dx <> 0 Or dy <> 0 Then t = Math.Max(0, Math.Min(1, ((px - x0) * dx + (py - y0) * dy) / (dx * dx + dy * dy)))
            Best = Math.Min(Best, Math.Sqrt((x0 + t * dx - px) ^ 2 + (y0 + t * dy - py) ^ 2))
            x0 = x1
            y0 = y1
            HasPrevious = True
        Next
        Return Best
    End Function

    ''' <summary>The visible graph nearest to (px, py) within SELECT_GRAPH_DIST pixels, else -1.</summary>
    Private Function GraphAt(ByVal px As Integer, ByVal py As Integer) As Integer
        Dim Found As Integer = -1
        ' Starting Best at the limit makes it both the pick radius and the running minimum; with
        ' <= a tie goes to the later graph.
        Dim Best As Double = SELECT_GRAPH_DIST
        Dim d As Double
        For n As Integer = 0 To GraphCount() - 1
            ' Hidden graphs cannot be picked.
            If IsShown(n) Then
                d = GraphDistance(n, px, py)
                If d <= Best Then
                    Best = d
                    Found = n
                End If
            End If
        Next
        Return Found
    End Function

    ''' <summary>The label whose text lies at (px, py), else -1.</summary>
    Private Function LabelAt(ByVal px As Integer, ByVal py As Integer) As Integer
        ' Searching from the last label back means that where labels overlap, the one with the
        ' highest index is found.
        For i As Integer = ChartLabels.LabelsCollection.Count - 1 To 0 Step -1
            If New Rectangle(ChartLabels(i).Location, ChartLabels(i).Size).Contains(px, py) Then Return i
        Next
        Return -1
    End Function

    Private Sub SelectAt(ByVal px As Integer, ByVal py As Integer)
        ' A click elsewhere closes the editor as Escape does, so no text goes to another label.
        txtLabelEditor.Visible = False
        ' A label under the pointer takes priority; the graphs are searched only when no label is
        ' hit, so a click selects a label or a graph, never both.
        SelectedLabel = LabelAt(px, py)
        SelectedGraph = -1
        If SelectedLabel < 0 Then SelectedGraph = GraphAt(px, py)
        ' Clears the flag on every other graph, so at most one graph is marked; with SelectedGraph
        ' = -1 all are cleared.
        For n As Integer = 0 To GraphCount() - 1
            Graphs(n).IsSelected = (n = SelectedGraph)
        Next
        ' Repaints so RoChart_Paint draws or removes the highlight.
        Me.Invalidate()
    End Sub

    ''' <summary>Attaches the selected label to the point of the graph nearest to (px, py).</summary>
    Private Sub AttachLabelAt(ByVal px As Integer, ByVal py As Integer)
        Dim n As Integer
        Dim x, y As Double
        Dim Value As Object
        Dim Lbl As Label

        ' The mode is reset before any check, so attach mode lasts one click even when no graph is
        ' near or no label is selected.
        ClickEventMode = eClickEvent.SelectGraph
        n = GraphAt(px, py)
        If n < 0 Or SelectedLabel < 0 Then Exit Sub
        ' The click is converted with the graph's own group, so y is in the scale of the axis that
        ' graph uses.
        ChartGroups(Graphs(n).YAxis).CoordToDataCoord(px, py, x, y)
        ' X stays at the clicked position; only Y snaps to the graph's value there, falling back
        ' to the clicked y in a gap or outside the data.
        Value = ValueAt(n, x)
        Lbl = ChartLabels(SelectedLabel)
        Lbl.AttachMethodData.GroupIndex = Graphs(n).YAxis
        Lbl.AttachMethodData.SeriesIndex = Graphs(n).SeriesIndex
        Lbl.AttachMethodData.X = x
        If Value Is Nothing Then
            Lbl.AttachMethodData.Y = y
        Else
            Lbl.AttachMethodData.Y = CDbl(Value)
        End If
        Me.Invalidate()
        RaiseEvent LabelChanged()
    End Sub

#End Region

#Region "Mouse"

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Try
            ' Both corners start at the press point, so a rectangle begun here has zero size;
            ' XPos1 and YPos1 also place a label added from the context menu.
            XPos1 = e.X
            YPos1 = e.Y
            XPos2 = e.X
            YPos2 = e.Y
            ' Attach mode is checked first, so it takes the next left click whatever tool is
            ' current. In Selector mode any button selects, so a right click also selects what
            ' lies under it.
            If e.Button = MouseButtons.Left And ClickEventMode = eClickEvent.AttachLabel Then
                AttachLabelAt(e.X, e.Y)
            ElseIf CurrentUtil = eUtil.Selector Then
                SelectAt(e.X, e.Y)
            ElseIf CurrentUtil = eUtil.Magnifier And e.Button = MouseButtons.Left Then
                ZoomStatus = eDrawRectangle.ACTIVE
            ElseIf CurrentUtil = eUtil.Roller Then
                RollerXPos = e.X
                Me.Invalidate()
            End If
        Catch ex As Exception
            ' Exceptions reach listeners as message and stack trace instead of leaving the event
            ' handler.
            RaiseEvent RoChartException(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' While a zoom rectangle is being drawn, only its moving corner follows the pointer; the
        ' roller follows it with no button pressed.
        If ZoomStatus = eDrawRectangle.ACTIVE Then
            XPos2 = e.X
            YPos2 = e.Y
            Me.Invalidate()
        ElseIf CurrentUtil = eUtil.Roller Then
            RollerXPos = e.X
            Me.Invalidate()
        End If
    End Sub

    ''' <summary>The magnifier zooms to the rectangle drawn, on X, Y and Y2.</summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        Dim View As clZoom.View
        MyBase.OnMouseUp(e)
        Try
            ' Only a press that started a magnifier rectangle goes on from here; any other release
            ' does nothing more.
            If ZoomStatus <> eDrawRectangle.ACTIVE Then Exit Sub
            ZoomStatus = eDrawRectangle.INACTIVE
            XPos2 = e.X
            YPos2 = e.Y
            ' A drag of 3 pixels or less in either direction counts as a click and ends drawing
            ' without a zoom; a drag from (100,100) to (140,102) has height 2 and is ignored.
            If Math.Abs(XPos2 - XPos1) > 3 And Math.Abs(YPos2 - YPos1) > 3 Then
                View = New clZoom.View
                ' All three axes become manual, so the chosen range is kept.
                View.Auto = New Boolean() {False, False, False}
                ' Screen Y grows downward, so the lower pixel edge (larger Y) gives the minimum
                ' data value and the upper edge the maximum.
                ChartGroups.Group0.CoordToDataCoord(Math.Min(XPos1, XPos2), Math.Max(YPos1, YPos2), View.Min(0), View.Min(1))
                ChartGroups.Group0.CoordToDataCoord(Math.Max(XPos1, XPos2), Math.Min(YPos1, YPos2), View.Max(0), View.Max(1))
                ' Group1 supplies the Y2 range; these calls also write index 0 again, so the X
                ' range kept is the one Group1 converts.
                ChartGroups.Group1.CoordToDataCoord(Math.Min(XPos1, XPos2), Math.Max(YPos1, YPos2), View.Min(0), View.Min(2))
                ChartGroups.Group1.CoordToDataCoord(Math.Max(XPos1, XPos2), Math.Min(YPos1, YPos2), View.Max(0), View.Max(2))
                ' The current view is pushed before the new one is applied, so zoom back returns
                ' to it; forward history is dropped.
                Zoom.Leave(CurrentView())
                ApplyView(View)
            End If
            ' Repaints in both cases so the rectangle is removed.
            Me.Invalidate()
        Catch ex As Exception
            RaiseEvent RoChartException(ex.Message, ex.StackTrace)
        End Try
    End Sub

#End Region

#Region "Paint"

    ''' <summary>Draws the selected graph (when shown), the zoom rectangle and the roller with its values.</summary>
    Private Sub RoChart_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        Dim gr As Graphics = e.Graphics
        Dim r As Rectangle
        Dim p As Pen
        Try
            r = PlotAreaBounds()
            ' The index is checked against the graph count because SelectedGraph can be -1 or no
            ' longer match a graph.
            If SelectedGraph >= 0 And SelectedGraph < GraphCount() Then
                If IsShown(SelectedGraph) Then DrawSelectedGraph(gr, r)
            End If
            If ZoomStatus = eDrawRectangle.ACTIVE Then
                ' The pen is created for each paint and disposed right after drawing.
                p = NewPen(Settings.RectangleStyle)
                gr.DrawRectangle(p, Math.Min(XPos1, XPos2), Math.Min(YPos1, YPos2), Math.Abs(XPos2 - XPos1), Math.Abs(YPos2 - YPos1))
                p.Dispose()
            End If
            ' The roller is drawn only while the tool is the roller and its X lies inside the plot
            ' area, so a pointer outside hides it.
            If CurrentUtil = eUtil.Roller And RollerXPos >= r.Left And RollerXPos <= r.Right Then DrawRoller(gr, r)
        Catch ex As Exception
            RaiseEvent RoChartException(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>The selected graph in SelectedStyle, inside the plot area.</summary>
    Private Sub DrawSelectedGraph(ByVal gr As Graphics, ByVal r As Rectangle)
        Dim s As ChartDataSeries = Series(SelectedGraph)
        Dim Group As ChartGroup = ChartGroups(Graphs(SelectedGraph).YAxis)
        Dim Points As New List(Of Point)
        Dim px, py As Integer
        Dim OldClip As Region = gr.Clip
        Dim p As Pen = NewPen(Settings.SelectedStyle)
        ' Clipping to the plot area keeps the highlight off the axes; the previous clip is
        ' restored at the end.
        gr.SetClip(r)
        ' The loop runs one step past the last index so the final run is drawn; each hole draws
        ' the run so far and starts a new one. A run of a single point is never drawn, because
        ' DrawLines gets only runs of two or more points.
        For i As Integer = 0 To s.X.Length
            If i = s.X.Length Then
                If Points.Count > 1 Then gr.DrawLines(p, Points.ToArray())
            ElseIf s.Y(i) = Group.ChartData.Hole Then
                If Points.Count > 1 Then gr.DrawLines(p, Points.ToArray())
                Points.Clear()
            Else
                Group.DataCoordToCoord(s.X(i), s.Y(i), px, py)
                Points.Add(New Point(px, py))
            End If
        Next
        p.Dispose()
        gr.Clip = OldClip
    End Sub

    ''' <summary>The roller line with the date and the value of each shown graph at it.</summary>
    Private Sub DrawRoller(ByVal gr As Graphics, ByVal r As Rectangle)
        Dim x, y As Double
        Dim Text As String
        Dim Value As Object
        Dim Size As SizeF
        Dim Left As Single
        Dim p As Pen = NewPen(Settings.RollerStyle)
        gr.DrawLine(p, RollerXPos, r.Top, RollerXPos, r.Bottom)
        p.Dispose()
        ' Only x is used: the pixel column in data units, read as an OLE Automation date because
        ' the X values are stored that way.
        ChartGroups.Group0.CoordToDataCoord(RollerXPos, r.Top, x, y)
        ' "g" gives the current culture's short date and short time.
        Text = Format(Date.FromOADate(x), "g")
        For n As Integer = 0 To GraphCount() - 1
            If IsShown(n) Then
                ' Each shown graph is read at the same x; graphs in a gap or outside their data
                ' add no line.
                Value = ValueAt(n, x)
                ' "0.0#" keeps one or two decimals: 3.14159 shows as 3.14 and 2 as 2.0.
                If Value IsNot Nothing Then Text &= vbCrLf & Graphs(n).Name & ": " & Format(Value, "0.0#") & " " & Graphs(n).Unit
            End If
        Next
        Size = gr.MeasureString(Text, Me.Font)
        Left = RollerXPos + 4
        ' The text box goes right of the line unless it would pass the plot's right edge. Example:
        ' RollerXPos 500, width 120, right edge 600: 504 + 120 = 624 > 600, so Left = 500 - 4 -
        ' 120 = 376.
        If RollerXPos + 4 + Size.Width > r.Right Then Left = RollerXPos - 4 - Size.Width
        ' The white box keeps the text readable over the graph lines.
        gr.FillRectangle(Brushes.White, Left, r.Top + 2, Size.Width, Size.Height)
        gr.DrawString(Text, Me.Font, Brushes.Black, Left, r.Top + 2)
    End Sub

    Private Shared Function NewPen(ByVal Style As LineStyle) As Pen
        ' A stored width below 1 is raised to 1, so the line stays visible.
        Dim p As New Pen(Style.Color, Math.Max(1, Style.Width))
        p.DashStyle = Style.Style
        Return p
    End Function

#End Region

#Region "Context menu"

    ''' <summary>The label orientations in the order of the orientation menu.</summary>
    Private Shared ReadOnly Orientations() As LabelCompassEnum = {LabelCompassEnum.North, LabelCompassEnum.NorthEast, LabelCompassEnum.East,
        LabelCompassEnum.SouthEast, LabelCompassEnum.South, LabelCompassEnum.SouthWest, LabelCompassEnum.West, LabelCompassEnum.NorthWest}

    ''' <summary>Fills the menu with the texts of Txt, enabled and checked by what is selected.</summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles ContextMenu1.Popup
        ' Both flags check the upper bound as well as -1, because a stored index may no longer
        ' match a graph or label.
        Dim Graph As Boolean = SelectedGraph >= 0 And SelectedGraph < GraphCount()
        Dim Lbl As Boolean = SelectedLabel >= 0 And SelectedLabel < ChartLabels.LabelsCollection.Count
        ' OrientationItems, Names and Orientations share one order: item i shows Names(i) and
        ' stands for Orientations(i), and the click handler relies on that index.
        Dim OrientationItems() As MenuItem = {MenuItemLabelNorth, MenuItemLabelNorthEast, MenuItemLabelEast, MenuItemLabelSouthEast,
            MenuItemLabelSouth, MenuItemLabelSouthWest, MenuItemLabelWest, MenuItemLabelNorthWest}
        Dim Names() As String = {"N", "NE", "E", "SE", "S", "SW", "W", "NW"}

        Try
            ' Both menus are cleared and rebuilt on each popup, so the submenu order is always
            ' that of OrientationItems.
            ContextMenu1.MenuItems.Clear()
            MenuItemLabelOrientation.MenuItems.Clear()
            MenuItemDefaultView.Text = Txt.txtDefaultView
            MenuItemShowRoller.Text = Txt.txtShowRoller
            MenuItemShowRoller.Checked = CurrentUtil = eUtil.Roller
            MenuItemShowGraph.Text = Txt.txtShowGraph
            MenuItemShowGraph.Enabled = Graph
            MenuItemShowGraph.Checked = False
            MenuItemShowExclusive.Text = Txt.txtShowExclusive
            MenuItemShowExclusive.Enabled = Graph
            MenuItemShowAll.Text = Txt.txtShowAll
            MenuItemShowAlarm.Text = Txt.txtShowAlarmZone
            ' The alarm item starts disabled and unchecked; only a selected graph with its alarm
            ' enabled turns it on.
            MenuItemShowAlarm.Enabled = False
            MenuItemShowAlarm.Checked = False
            If Graph Then
                MenuItemShowGraph.Checked = IsShown(SelectedGraph)
                MenuItemShowAlarm.Enabled = Graphs(SelectedGraph).AlertEnable
                MenuItemShowAlarm.Checked = Graphs(SelectedGraph).ShowAlert
            End If
            MenuItemAddLabel.Text = Txt.txtAddLabel
            MenuItemAttachLabel.Text = Txt.txtAttachLabel
            MenuItemEditLabel.Text = Txt.txtEditLabel
            MenuItemDeleteLabel.Text = Txt.txtDeleteLabel
            MenuItemLabelOrientation.Text = Txt.txtLabelOrientation
            MenuItemAttachLabel.Enabled = Lbl
            MenuItemEditLabel.Enabled = Lbl
            MenuItemDeleteLabel.Enabled = Lbl
            MenuItemLabelOrientation.Enabled = Lbl
            For i As Integer = 0 To 7
                OrientationItems(i).Text = Names(i)
                OrientationItems(i).RadioCheck = True
                OrientationItems(i).Checked = False
                ' The radio mark shows the selected label's current orientation; with no label
                ' none is checked.
                If Lbl Then OrientationItems(i).Checked = ChartLabels(SelectedLabel).Compass = Orientations(i)
                MenuItemLabelOrientation.MenuItems.Add(OrientationItems(i))
            Next
            ContextMenu1.MenuItems.AddRange(New MenuItem() {MenuItemDefaultView, MenuItemShowRoller, New MenuItem("-"), MenuItemShowGraph,
                MenuItemShowExclusive, MenuItemShowAll, MenuItemShowAlarm, New MenuItem("-"), MenuItemAddLabel, MenuItemAttachLabel,
                MenuItemEditLabel, MenuItemDeleteLabel, MenuItemLabelOrientation})
        Catch ex As Exception
            RaiseEvent RoChartException(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub MenuItemDefaultView_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemDefaultView.Click
        ZoomInit()
    End Sub

    Private Sub MenuItemShowRoller_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemShowRoller.Click
        ' Toggles through Util between roller and selector, so turning the roller off always
        ' returns to the selector, not to any other tool.
        If CurrentUtil = eUtil.Roller Then
            Util = eUtil.Selector
        Else
            Util = eUtil.Roller
        End If
    End Sub

    Private Sub SetVisible(ByVal n As Integer, ByVal State As GraphSettings.eVisibleState)
        Graphs(n).VisibleState = State
        ' Unvisible excludes the series; Visible and ExclusiveVisible both show it. The alarm zone
        ' is updated afterwards so it follows the graph's visibility.
        If State = GraphSettings.eVisibleState.Unvisible Then
            Series(n).Display = SeriesDisplayEnum.Exclude
        Else
            Series(n).Display = SeriesDisplayEnum.Show
        End If
        UpdateAlarmZone(n)
    End Sub

    Private Sub MenuItemShowGraph_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemShowGraph.Click
        ' Needs a valid SelectedGraph; the popup enables this item only when a graph is selected.
        If IsShown(SelectedGraph) Then
            SetVisible(SelectedGraph, GraphSettings.eVisibleState.Unvisible)
        Else
            SetVisible(SelectedGraph, GraphSettings.eVisibleState.Visible)
        End If
        Me.Invalidate()
    End Sub

    Private Sub MenuItemShowExclusive_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemShowExclusive.Click
        For n As Integer = 0 To GraphCount() - 1
            ' Every other graph is hidden, including graphs that had no data.
            If n = SelectedGraph Then
                SetVisible(n, GraphSettings.eVisibleState.ExclusiveVisible)
            Else
                SetVisible(n, GraphSettings.eVisibleState.Unvisible)
            End If
        Next
        Me.Invalidate()
    End Sub

    ''' <summary>Shows every graph that has data (a table's empty channel slots stay hidden).</summary>
    Private Sub MenuItemShowAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemShowAll.Click
        Dim Hole As Double
        Dim s As ChartDataSeries
        For n As Integer = 0 To GraphCount() - 1
            Hole = ChartGroups(Graphs(n).YAxis).ChartData.Hole
            s = Series(n)
            ' A graph counts as having data when any Y differs from its group's hole; graphs
            ' without data are left as they are, not hidden.
            For i As Integer = 0 To s.Y.Length - 1
                If s.Y(i) <> Hole Then
                    SetVisible(n, GraphSettings.eVisibleState.Visible)
                    Exit For
                End If
            Next
        Next
        Me.Invalidate()
    End Sub

    Private Sub MenuItemShowAlarm_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemShowAlarm.Click
        ' The popup enables this item only when the selected graph has AlertEnable set.
        Graphs(SelectedGraph).ShowAlert = Not Graphs(SelectedGraph).ShowAlert
        UpdateAlarmZone(SelectedGraph)
    End Sub

    ''' <summary>Adds a label with the default text at the clicked point and opens its editor.</summary>
    Private Sub MenuItemAddLabel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemAddLabel.Click
        Dim Lbl As Label
        Dim x, y As Double
        Try
            Lbl = ChartLabels.LabelsCollection.AddNewLabel()
            Lbl.AttachMethod = AttachMethodEnum.DataCoordinate
            ' XPos1 and YPos1 hold the last mouse press, converted with Group0, so the label sits
            ' at that point on the X and Y axes.
            ChartGroups.Group0.CoordToDataCoord(XPos1, YPos1, x, y)
            Lbl.AttachMethodData.X = x
            Lbl.AttachMethodData.Y = y
            Lbl.Text = Txt.txtLabelDefaultText
            ' The new label is last in the collection, so its index is Count - 1.
            NumberOfUserLabels = ChartLabels.LabelsCollection.Count
            SelectedLabel = NumberOfUserLabels - 1
            RaiseEvent LabelChanged()
            ' Calls the edit handler directly, so the default text is selected for typing at once.
            MenuItemEditLabel_Click(sender, e)
        Catch ex As Exception
            RaiseEvent RoChartException(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub MenuItemAttachLabel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemAttachLabel.Click
        ClickEventMode = eClickEvent.AttachLabel
    End Sub

    ''' <summary>Opens the editor over the selected label.</summary>
    Private Sub MenuItemEditLabel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemEditLabel.Click
        Dim Lbl As Label = ChartLabels(SelectedLabel)
        ' The editor sits at the label's top-left corner, at least 120 pixels wide or 20 wider
        ' than the label; its height is kept.
        txtLabelEditor.SetBounds(Lbl.Location.X, Lbl.Location.Y, Math.Max(120, Lbl.Size.Width + 20), txtLabelEditor.Height)
        txtLabelEditor.Text = Lbl.Text
        txtLabelEditor.Visible = True
        txtLabelEditor.Focus()
        txtLabelEditor.SelectAll()
    End Sub

    ''' <summary>Enter keeps the text typed, Escape drops it.</summary>
    Private Sub txtLabelEditor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtLabelEditor.KeyDown
        ' Mono leaves the keyboard focus on the editor once it is hidden (Windows moves it on), so
        ' keys typed after it was closed are not for a label.
        If txtLabelEditor.Visible = False Then Exit Sub
        If e.KeyCode = Keys.Enter Then
            ChartLabels(SelectedLabel).Text = txtLabelEditor.Text
            txtLabelEditor.Visible = False
            RaiseEvent LabelChanged()
        ElseIf e.KeyCode = Keys.Escape Then
            txtLabelEditor.Visible = False
        End If
    End Sub

    Private Sub MenuItemDeleteLabel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemDeleteLabel.Click
        ChartLabels.LabelsCollection.RemoveAt(SelectedLabel)
        NumberOfUserLabels = ChartLabels.LabelsCollection.Count
        ' Labels after the removed one shift down, so the selection is cleared instead of pointing
        ' at another label.
        SelectedLabel = -1
        RaiseEvent LabelChanged()
    End Sub

    Private Sub MenuItemLabelOrientation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemLabelNorth.Click,
            MenuItemLabelNorthEast.Click, MenuItemLabelEast.Click, MenuItemLabelSouthEast.Click, MenuItemLabelSouth.Click,
            MenuItemLabelSouthWest.Click, MenuItemLabelWest.Click, MenuItemLabelNorthWest.Click
        ' IndexOf gives the clicked item's place in the submenu, which the popup fills in the
        ' order of Orientations, so it maps straight to the compass value.
        ChartLabels(SelectedLabel).Compass = Orientations(MenuItemLabelOrientation.MenuItems.IndexOf(sender))
        RaiseEvent LabelChanged()
    End Sub

#End Region

End Class
