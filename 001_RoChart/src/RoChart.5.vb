Option Strict Off
Option Explicit On

Imports C1.Win.C1Chart

Partial Public Class RoChart
    Inherits C1Chart

#Region "Roller"

    ''' <summary>Shows the roller line at the middle of the plot area.</summary>
    Private Sub ShowRoller()
        Dim r As Rectangle = PlotRectangle()
        RollerXPos = r.Left + r.Width \ 2
        Me.Invalidate()
    End Sub

    Private Sub HideRoller()
        Me.Invalidate()
    End Sub

    ''' <summary>Y value of graph n at X: the last sample at or before X, Nothing outside its data or in a gap.</summary>
    Private Function ValueAt(ByVal n As Integer, ByVal X As Double) As Object
        Dim s As ChartDataSeries = Series(n)
        Dim Found As Object = Nothing
        For i As Integer = 0 To s.X.Length - 1
            If s.X(i) > X Then Exit For
            Found = If(s.Y(i) = ChartGroups(GraphSettings1(n).YAxis).ChartData.Hole, Nothing, CObj(s.Y(i)))
        Next
        Return Found
    End Function

#End Region

#Region "Selection"

    ''' <summary>Distance in pixels from (px, py) to the line of graph n.</summary>
    Private Function GraphDistance(ByVal n As Integer, ByVal px As Integer, ByVal py As Integer) As Double
        Dim s As ChartDataSeries = Series(n)
        Dim Group As ChartGroup = ChartGroups(GraphSettings1(n).YAxis)
        Dim Best As Double = Double.MaxValue
        Dim x0, y0, x1, y1 As Integer
        Dim HasPrevious As Boolean = False
        For i As Integer = 0 To s.X.Length - 1
            If s.Y(i) = Group.ChartData.Hole Then
                HasPrevious = False
                Continue For
            End If
            Group.DataCoordToCoord(s.X(i), s.Y(i), x1, y1)
            If Not HasPrevious Then x0 = x1 : y0 = y1
            Dim dx As Double = x1 - x0, dy As Double = y1 - y0
            Dim t As Double = 0
            If dx <> 0 Or dy <> 0 Then t = Math.Max(0, Math.Min(1, ((px - x0) * dx + (py - y0) * dy) / (dx * dx + dy * dy)))
            Best = Math.Min(Best, Math.Sqrt((x0 + t * dx - px) ^ 2 + (y0 + t * dy - py) ^ 2))
            x0 = x1 : y0 = y1
            HasPrevious = True
        Next
        Return Best
    End Function

    ''' <summary>The visible graph nearest to (px, py) within SELECT_GRAPH_DIST pixels, else -1.</summary>
    Private Function GraphAt(ByVal px As Integer, ByVal py As Integer) As Integer
        Dim Found As Integer = -1
        Dim Best As Double = SELECT_GRAPH_DIST
        For n As Integer = 0 To GraphCount() - 1
            If Not Series(n).Visible Then Continue For
            Dim d As Double = GraphDistance(n, px, py)
            If d <= Best Then Best = d : Found = n
        Next
        Return Found
    End Function

    ''' <summary>The label whose text lies at (px, py), else -1.</summary>
    Private Function LabelAt(ByVal px As Integer, ByVal py As Integer) As Integer
        Using gr As Graphics = Me.CreateGraphics()
            For i As Integer = ChartLabels.LabelsCollection.Count - 1 To 0 Step -1
                If ChartLabels(i).Bounds(Me, gr).Contains(px, py) Then Return i
            Next
        End Using
        Return -1
    End Function

    Private Sub SelectAt(ByVal px As Integer, ByVal py As Integer)
        SelectedLabel = LabelAt(px, py)
        SelectedGraph = If(SelectedLabel >= 0, -1, GraphAt(px, py))
        For n As Integer = 0 To GraphCount() - 1
            GraphSettings1(n).IsSelected = (n = SelectedGraph)
        Next
        Me.Invalidate()
    End Sub

    ''' <summary>Attaches the selected label to the point of the graph nearest to (px, py).</summary>
    Private Sub AttachLabelAt(ByVal px As Integer, ByVal py As Integer)
        ClickEventMode = eClickEvent.SelectGraph
        Dim n As Integer = GraphAt(px, py)
        If n < 0 Or SelectedLabel < 0 Then Exit Sub
        Dim x, y As Double
        ChartGroups(GraphSettings1(n).YAxis).CoordToDataCoord(px, py, x, y)
        Dim Value As Object = ValueAt(n, x)
        Dim Lbl As Label = ChartLabels(SelectedLabel)
        Lbl.AttachMethodData.GroupIndex = GraphSettings1(n).YAxis
        Lbl.AttachMethodData.SeriesIndex = GraphSettings1(n).SeriesIndex
        Lbl.AttachMethodData.X = x
        Lbl.AttachMethodData.Y = If(Value Is Nothing, y, CDbl(Value))
        Me.Invalidate()
        RaiseEvent LabelChanged()
    End Sub

#End Region

#Region "Mouse"

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Try
            XPos1 = e.X : YPos1 = e.Y
            XPos2 = e.X : YPos2 = e.Y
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
            RaiseEvent RoChartException(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If ZoomStatus = eDrawRectangle.ACTIVE Then
            XPos2 = e.X : YPos2 = e.Y
            Me.Invalidate()
        ElseIf CurrentUtil = eUtil.Roller Then
            RollerXPos = e.X
            Me.Invalidate()
        End If
    End Sub

    ''' <summary>The magnifier zooms to the rectangle drawn, on X, Y and Y2.</summary>
    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        Try
            If ZoomStatus <> eDrawRectangle.ACTIVE Then Exit Sub
            ZoomStatus = eDrawRectangle.INACTIVE
            XPos2 = e.X : YPos2 = e.Y
            If Math.Abs(XPos2 - XPos1) > 3 And Math.Abs(YPos2 - YPos1) > 3 Then
                Dim View As New clZoom.View With {.Auto = {False, False, False}}
                ChartGroups.Group0.CoordToDataCoord(Math.Min(XPos1, XPos2), Math.Max(YPos1, YPos2), View.Min(0), View.Min(1))
                ChartGroups.Group0.CoordToDataCoord(Math.Max(XPos1, XPos2), Math.Min(YPos1, YPos2), View.Max(0), View.Max(1))
                ChartGroups.Group1.CoordToDataCoord(Math.Min(XPos1, XPos2), Math.Max(YPos1, YPos2), View.Min(0), View.Min(2))
                ChartGroups.Group1.CoordToDataCoord(Math.Max(XPos1, XPos2), Math.Min(YPos1, YPos2), View.Max(0), View.Max(2))
                Zoom.Leave(CurrentView())
                ApplyView(View)
            End If
            Me.Invalidate()
        Catch ex As Exception
            RaiseEvent RoChartException(ex.Message, ex.StackTrace)
        End Try
    End Sub

#End Region

#Region "Paint"

    ''' <summary>Draws the selected graph, the zoom rectangle and the roller with its values.</summary>
    Private Sub RoChart_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        Try
            Dim gr As Graphics = e.Graphics
            Dim r As Rectangle = PlotRectangle()
            If SelectedGraph >= 0 And SelectedGraph < GraphCount() Then
                Dim s As ChartDataSeries = Series(SelectedGraph)
                Dim Group As ChartGroup = ChartGroups(GraphSettings1(SelectedGraph).YAxis)
                Using p As Pen = NewPen(Settings.SelectedStyle)
                    Dim Points As New List(Of Point)
                    For i As Integer = 0 To s.X.Length
                        If i = s.X.Length OrElse s.Y(i) = Group.ChartData.Hole Then
                            If Points.Count > 1 Then gr.DrawLines(p, Points.ToArray())
                            Points.Clear()
                        Else
                            Dim px, py As Integer
                            Group.DataCoordToCoord(s.X(i), s.Y(i), px, py)
                            Points.Add(New Point(px, py))
                        End If
                    Next
                End Using
            End If
            If ZoomStatus = eDrawRectangle.ACTIVE Then
                Using p As Pen = NewPen(Settings.RectangleStyle)
                    gr.DrawRectangle(p, Math.Min(XPos1, XPos2), Math.Min(YPos1, YPos2), Math.Abs(XPos2 - XPos1), Math.Abs(YPos2 - YPos1))
                End Using
            End If
            If CurrentUtil = eUtil.Roller And RollerXPos >= r.Left And RollerXPos <= r.Right Then
                Using p As Pen = NewPen(Settings.RollerStyle)
                    gr.DrawLine(p, RollerXPos, r.Top, RollerXPos, r.Bottom)
                End Using
                Dim x, y As Double
                ChartGroups.Group0.CoordToDataCoord(RollerXPos, r.Top, x, y)
                Dim Text As String = Format(Date.FromOADate(x), "g")
                For n As Integer = 0 To GraphCount() - 1
                    Dim Value As Object = If(Series(n).Visible, ValueAt(n, x), Nothing)
                    If Value IsNot Nothing Then Text &= vbCrLf & GraphSettings1(n).Name & ": " & Format(Value, "0.0#") & " " & GraphSettings1(n).Unit
                Next
                Dim Size As SizeF = gr.MeasureString(Text, Me.Font)
                Dim Left As Single = If(RollerXPos + 4 + Size.Width > r.Right, RollerXPos - 4 - Size.Width, RollerXPos + 4)
                gr.FillRectangle(Brushes.White, Left, r.Top + 2, Size.Width, Size.Height)
                gr.DrawString(Text, Me.Font, Brushes.Black, Left, r.Top + 2)
            End If
        Catch ex As Exception
            RaiseEvent RoChartException(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Shared Function NewPen(ByVal Style As LineStyle) As Pen
        Dim p As New Pen(Style.Color, Math.Max(1, Style.Width))
        p.DashStyle = Style.Style
        Return p
    End Function

#End Region

#Region "Context menu"

    ''' <summary>Fills the menu with the texts of Txt, enabled and checked by what is selected.</summary>
    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles ContextMenu1.Popup
        Dim Graph As Boolean = SelectedGraph >= 0 And SelectedGraph < GraphCount()
        Dim Lbl As Boolean = SelectedLabel >= 0 And SelectedLabel < ChartLabels.LabelsCollection.Count
        Dim Orientations() As MenuItem = {MenuItemLabelNorth, MenuItemLabelNorthEast, MenuItemLabelEast, MenuItemLabelSouthEast,
            MenuItemLabelSouth, MenuItemLabelSouthWest, MenuItemLabelWest, MenuItemLabelNorthWest}
        Dim Names() As String = {"N", "NE", "E", "SE", "S", "SW", "W", "NW"}

        ContextMenu1.MenuItems.Clear()
        MenuItemLabelOrientation.MenuItems.Clear()
        MenuItemDefaultView.Text = Txt.txtDefaultView
        MenuItemShowRoller.Text = Txt.txtShowRoller
        MenuItemShowRoller.Checked = CurrentUtil = eUtil.Roller
        MenuItemHideGraph.Text = Txt.txtShowGraph
        MenuItemHideGraph.Enabled = Graph
        MenuItemHideGraph.Checked = Graph AndAlso Series(SelectedGraph).Visible
        MenuItemShowExclusive.Text = Txt.txtShowExclusive
        MenuItemShowExclusive.Enabled = Graph
        MenuItemShowAll.Text = Txt.txtShowAll
        MenuItemShowAlarm.Text = Txt.txtShowAlarmZone
        MenuItemShowAlarm.Enabled = Graph AndAlso GraphSettings1(SelectedGraph).AlertEnable
        MenuItemShowAlarm.Checked = Graph AndAlso GraphSettings1(SelectedGraph).ShowAlert
        MenuItemAddLabel.Text = Txt.txtAddLabel
        MenuItemAttachLabel.Text = Txt.txtAttachLabel
        MenuItemEditLabel.Text = Txt.txtEditLabel
        MenuItemDeleteLabel.Text = Txt.txtDeleteLabel
        MenuItemLabelOrientation.Text = Txt.txtLabelOrientation
        For Each Item As MenuItem In {MenuItemAttachLabel, MenuItemEditLabel, MenuItemDeleteLabel, MenuItemLabelOrientation}
            Item.Enabled = Lbl
        Next
        For i As Integer = 0 To 7
            Orientations(i).Text = Names(i)
            Orientations(i).RadioCheck = True
            Orientations(i).Checked = Lbl AndAlso ChartLabels(SelectedLabel).Compass = i
            MenuItemLabelOrientation.MenuItems.Add(Orientations(i))
        Next
        ContextMenu1.MenuItems.AddRange({MenuItemDefaultView, MenuItemShowRoller, New MenuItem("-"), MenuItemHideGraph,
            MenuItemShowExclusive, MenuItemShowAll, MenuItemShowAlarm, New MenuItem("-"), MenuItemAddLabel, MenuItemAttachLabel,
            MenuItemEditLabel, MenuItemDeleteLabel, MenuItemLabelOrientation})
    End Sub

    Private Sub MenuItemDefaultView_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemDefaultView.Click
        ZoomInit()
    End Sub

    Private Sub MenuItemShowRoller_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemShowRoller.Click
        Util = If(CurrentUtil = eUtil.Roller, eUtil.Selector, eUtil.Roller)
    End Sub

    Private Sub SetVisible(ByVal n As Integer, ByVal State As GraphSettings.eVisibleState)
        GraphSettings1(n).VisibleState = State
        Series(n).Visible = State <> GraphSettings.eVisibleState.Unvisible
        UpdateAlarmZone(n)
    End Sub

    Private Sub MenuItemHideGraph_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemHideGraph.Click
        SetVisible(SelectedGraph, If(Series(SelectedGraph).Visible, GraphSettings.eVisibleState.Unvisible, GraphSettings.eVisibleState.Visible))
        Me.Invalidate()
    End Sub

    Private Sub MenuItemShowExclusive_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemShowExclusive.Click
        For n As Integer = 0 To GraphCount() - 1
            SetVisible(n, If(n = SelectedGraph, GraphSettings.eVisibleState.ExclusiveVisible, GraphSettings.eVisibleState.Unvisible))
        Next
        Me.Invalidate()
    End Sub

    ''' <summary>Shows every graph that has data (a table's empty channel slots stay hidden).</summary>
    Private Sub MenuItemShowAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemShowAll.Click
        For n As Integer = 0 To GraphCount() - 1
            Dim Hole As Double = ChartGroups(GraphSettings1(n).YAxis).ChartData.Hole
            If Series(n).Y.Any(Function(v) v <> Hole) Then SetVisible(n, GraphSettings.eVisibleState.Visible)
        Next
        Me.Invalidate()
    End Sub

    Private Sub MenuItemShowAlarm_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemShowAlarm.Click
        GraphSettings1(SelectedGraph).ShowAlert = Not GraphSettings1(SelectedGraph).ShowAlert
        UpdateAlarmZone(SelectedGraph)
        Me.Invalidate()
    End Sub

    ''' <summary>Adds a label with the default text at the clicked point and opens its editor.</summary>
    Private Sub MenuItemAddLabel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemAddLabel.Click
        Dim Lbl As Label = ChartLabels.LabelsCollection.AddNewLabel()
        ChartGroups.Group0.CoordToDataCoord(XPos1, YPos1, Lbl.AttachMethodData.X, Lbl.AttachMethodData.Y)
        Lbl.Text = Txt.txtLabelDefaultText
        NumberOfUserLabels = ChartLabels.LabelsCollection.Count
        SelectedLabel = NumberOfUserLabels - 1
        RaiseEvent LabelChanged()
        MenuItemEditLabel_Click(sender, e)
    End Sub

    Private Sub MenuItemAttachLabel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemAttachLabel.Click
        ClickEventMode = eClickEvent.AttachLabel
    End Sub

    ''' <summary>Opens the editor over the selected label.</summary>
    Private Sub MenuItemEditLabel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemEditLabel.Click
        Using gr As Graphics = Me.CreateGraphics()
            Dim b As RectangleF = ChartLabels(SelectedLabel).Bounds(Me, gr)
            txtLabelEditor.SetBounds(CInt(b.X), CInt(b.Y), Math.Max(120, CInt(b.Width) + 20), txtLabelEditor.Height)
        End Using
        txtLabelEditor.Text = ChartLabels(SelectedLabel).Text
        txtLabelEditor.Visible = True
        txtLabelEditor.Focus()
        txtLabelEditor.SelectAll()
    End Sub

    ''' <summary>Enter keeps the text typed, Escape drops it.</summary>
    Private Sub txtLabelEditor_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtLabelEditor.KeyDown
        If e.KeyCode = Keys.Enter Then
            ChartLabels(SelectedLabel).Text = txtLabelEditor.Text
            txtLabelEditor.Visible = False
            RaiseEvent LabelChanged()
            Me.Invalidate()
        ElseIf e.KeyCode = Keys.Escape Then
            txtLabelEditor.Visible = False
        End If
    End Sub

    Private Sub MenuItemDeleteLabel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemDeleteLabel.Click
        ChartLabels.LabelsCollection.RemoveAt(SelectedLabel)
        NumberOfUserLabels = ChartLabels.LabelsCollection.Count
        SelectedLabel = -1
        RaiseEvent LabelChanged()
        Me.Invalidate()
    End Sub

    Private Sub MenuItemLabelOrientation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemLabelNorth.Click,
            MenuItemLabelNorthEast.Click, MenuItemLabelEast.Click, MenuItemLabelSouthEast.Click, MenuItemLabelSouth.Click,
            MenuItemLabelSouthWest.Click, MenuItemLabelWest.Click, MenuItemLabelNorthWest.Click
        ChartLabels(SelectedLabel).Compass = CType(MenuItemLabelOrientation.MenuItems.IndexOf(sender), LabelCompassEnum)
        RaiseEvent LabelChanged()
        Me.Invalidate()
    End Sub

#End Region

End Class
