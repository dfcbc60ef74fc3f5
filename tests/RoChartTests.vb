Imports C1.Win.C1Chart

''' <summary>RoChart as the viewer builds it (frmViewData's FormInit and ShowChart).</summary>
<Collection("SW21")>
Public Class RoChartTests

    ''' <summary>
    ''' This is the same first timestamp as DevicesFixture.First.
    ''' </summary>
    Private Shared ReadOnly Start As Date = #3/1/2026 8:00:00 AM#

    ''' <summary>
    ''' The chart's protected mouse handler named by Name is called by reflection with a single
    ''' click and no wheel movement, so no real input is needed.
    ''' </summary>
    Private Shared Sub Mouse(Chart As RoChart.RoChart, Name As String, Button As MouseButtons, X As Integer, Y As Integer)
        Invoke(Chart, Name, New MouseEventArgs(Button, 1, X, Y, 0))
    End Sub

    ''' <summary>
    ''' Calling OnPopup lets the menu update its items for the chart's current state; later tests
    ''' index the returned items in the order asserted in PopupAndLabelsRaiseLabelChanged.
    ''' </summary>
    Private Shared Function Popup(Chart As RoChart.RoChart) As Menu.MenuItemCollection
        Invoke(Chart.ContextMenu, "OnPopup", EventArgs.Empty)
        Return Chart.ContextMenu.MenuItems
    End Function

    <Fact>
    Public Sub AddGraphPutsChannelThreeOnSecondAxis()
        Using frm = OpenViewer(WriteCp11File("graphs.XLS", Start, 24))
            Dim Chart = ChartOf(frm)
            ' Group0 is the first Y axis group and Group1 the second.
            Dim G0 = Chart.ChartGroups.Group0.ChartData.SeriesList, G1 = Chart.ChartGroups.Group1.ChartData.SeriesList
            Assert.Equal({"Humidity", "Temperature"}, G0.Cast(Of ChartDataSeries).Select(Function(s) s.Label).ToArray())
            ' Both CO2 series go on the second axis, but only the first is shown and coloured
            ' green.
            Assert.Equal({"CO2", "CO2"}, G1.Cast(Of ChartDataSeries).Select(Function(s) s.Label).ToArray())
            Assert.Equal(Color.Green.ToArgb, G1(0).LineStyle.Color.ToArgb)
            Assert.Equal({True, False}, G1.Cast(Of ChartDataSeries).Select(Function(s) s.Display = SeriesDisplayEnum.Show).ToArray())
            Assert.Equal(40.0, G0(0).Y(0), 3)
            ' Index 23 is the 24th and last record of the file, so every record lands in the
            ' series in order.
            Assert.Equal(730.0, G1(0).Y(23), 3)
            ' A style set too short for both Y axes fails the chart's construction instead of
            ' leaving it half built.
            Dim Style = SW21.IniFile.StrViewData.ChartData
            ' The shared style from the ini data is cut to one graph style, fewer than both axes
            ' need.
            Style.GraphStyle = {Style.GraphStyle(0)}
            Assert.Throws(Of IndexOutOfRangeException)(Function() New RoChart.RoChart(RoChart.RoChart.eWorkingMode.Standalone, Style, New RoChart.RoChart.tsChartText()))
        End Using
    End Sub

    <Fact>
    Public Sub MagnifierZoomsBackNextAndDefault()
        Using frm = OpenViewer(WriteCp11File("zoom.XLS", Start, 24))
            Dim Chart = ChartOf(frm)
            Dim X = Chart.ChartArea.AxisX
            Dim FullMin = X.Min, FullMax = X.Max
            Dim Expected, Y As Double
            ' The data X under pixel 200, computed before zooming, is where the drag starts and so
            ' is the expected new minimum.
            Chart.ChartGroups.Group0.CoordToDataCoord(200, 150, Expected, Y)
            Chart.Util = RoChart.RoChart.eUtil.Magnifier
            Mouse(Chart, "OnMouseDown", MouseButtons.Left, 200, 150)
            Mouse(Chart, "OnMouseMove", MouseButtons.Left, 300, 300)
            ' Dragging from x 200 to 400 with the magnifier zooms to that span and pushes the full
            ' view onto the back history.
            Mouse(Chart, "OnMouseUp", MouseButtons.Left, 400, 300)
            Assert.Equal(Expected, X.Min, 6)
            Assert.True(Chart.IsZoomed)
            Assert.Equal(1, Chart.PreviousViewCount)
            Dim ZoomMin = X.Min, ZoomMax = X.Max
            ' ZoomBack restores the full range and moves the zoomed view to the forward history,
            ' so ZoomNext can reapply the exact same bounds.
            Chart.ZoomBack()
            Assert.Equal({FullMin, FullMax}, {X.Min, X.Max})
            Assert.Equal(1, Chart.NextViewCount)
            Assert.False(Chart.IsZoomed)
            Chart.ZoomNext()
            Assert.Equal({ZoomMin, ZoomMax}, {X.Min, X.Max})
            ' ZoomInit empties both histories and returns to the full range.
            Chart.ZoomInit()
            Assert.False(Chart.IsZoomed)
            Assert.Equal(0, Chart.PreviousViewCount + Chart.NextViewCount)
            Assert.Equal(FullMax, X.Max)
            ' Switching from Magnifier back to Selector must restore the default cursor.
            Chart.Util = RoChart.RoChart.eUtil.Magnifier
            Chart.Util = RoChart.RoChart.eUtil.Selector
            Assert.Equal(Cursors.Default, Chart.Cursor)
        End Using
    End Sub

    <Fact>
    Public Sub ReadLabelsOfSavedBlock()
        Using frm = OpenViewer(WriteCp11File("labels.XLS", Start, 24))
            Dim Chart = ChartOf(frm)
            Dim At As Date = Start.AddHours(3)
            ' The block holds a header line, key=value entries, an empty line between labels and
            ' Nothing as the end; by the asserts, Index -2 lands on group 1 with series -1, Index
            ' 0 on group 0 series 0, and Orientation 2 becomes East.
            Chart.ReadLabels({"[#L][Labels]", "Index=-2", "Orientation=2", "Text=a=b", "XPos=" & Format(At, ""), "YPos=" & Format(12.5, "0.000"), "",
                              "Index=0", "Orientation=7", "Text=second", "XPos=" & Format(At, ""), "YPos=1", "", Nothing})
            Dim Labels = Chart.ChartLabels.LabelsCollection
            Assert.Equal(2, Labels.Count)
            Assert.Equal({1, -1}, {Labels(0).AttachMethodData.GroupIndex, Labels(0).AttachMethodData.SeriesIndex})
            Assert.Equal(LabelCompassEnum.East, Labels(0).Compass)
            ' Text keeps everything after its first "=", so an "=" inside the text survives.
            Assert.Equal("a=b", Labels(0).Text)
            ' X is stored as an OLE Automation date number.
            Assert.Equal(At, Date.FromOADate(Labels(0).AttachMethodData.X))
            Assert.Equal(12.5, Labels(0).AttachMethodData.Y)
            Assert.Equal({0, 0}, {Labels(1).AttachMethodData.GroupIndex, Labels(1).AttachMethodData.SeriesIndex})
        End Using
    End Sub

    <Fact>
    Public Sub PopupAndLabelsRaiseLabelChanged()
        Using frm = OpenViewer(WriteCp11File("popup.XLS", Start, 24))
            Dim Chart = ChartOf(frm)
            Dim Changes As Integer = 0
            ' Each LabelChanged raise is counted; the add, edit, attach, orientation and delete
            ' steps below must come to five raises in all.
            AddHandler Chart.LabelChanged, Sub() Changes += 1
            Dim Items = Popup(Chart)
            Dim Texts = Items.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray()
            Assert.Equal({"Default view", "Show roller", "-", "Show graph", "Show exclusive", "Show all", "Show alarm zone", "-",
                          "Add label", "Attach label", "Edit label", "Delete label", "Label orientation"}, Texts)
            ' Show graph is disabled while no graph is selected.
            Assert.False(Items(3).Enabled)
            ' A right click sets the place where the Add label item then creates a label and opens
            ' the editor.
            Mouse(Chart, "OnMouseDown", MouseButtons.Right, 300, 300)
            Items(8).PerformClick()
            Dim Editor = DirectCast(Field(Chart, "_txtLabelEditor"), TextBox)
            Assert.True(Editor.Visible)
            ' A left click elsewhere hides the editor; the Enter after it still commits the new
            ' label, so ChartLabels(0) exists.
            Mouse(Chart, "OnMouseDown", MouseButtons.Left, 100, 100)
            Assert.False(Editor.Visible)
            Invoke(Editor, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Dim At = Chart.ChartLabels(0).Location
            ' Clicking 2 pixels inside the label's location selects it, and Edit label opens the
            ' editor with its placeholder text.
            Mouse(Chart, "OnMouseDown", MouseButtons.Left, At.X + 2, At.Y + 2)
            Popup(Chart)(10).PerformClick()
            Assert.Equal("{Enter your text}", Editor.Text)
            Editor.Text = "Door open"
            Invoke(Editor, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            Assert.Equal("Door open", Chart.ChartLabels(0).Text)
            Items = Popup(Chart)
            Items(9).PerformClick()
            Dim Co2 = Chart.ChartGroups.Group1, px, py As Integer
            Co2.DataCoordToCoord(Co2.ChartData.SeriesList(0).X(10), Co2.ChartData.SeriesList(0).Y(10), px, py)
            ' In attach mode, a click 2 pixels below the 11th CO2 point ties the label to group 1
            ' series 0 and takes that point's Y.
            Mouse(Chart, "OnMouseDown", MouseButtons.Left, px, py + 2)
            Assert.Equal({1, 0}, {Chart.ChartLabels(0).AttachMethodData.GroupIndex, Chart.ChartLabels(0).AttachMethodData.SeriesIndex})
            Assert.Equal(600.0, Chart.ChartLabels(0).AttachMethodData.Y)
            Items = Popup(Chart)
            ' Item 4 of the Label orientation submenu sets South.
            Items(12).MenuItems(4).PerformClick()
            Assert.Equal(LabelCompassEnum.South, Chart.ChartLabels(0).Compass)
            Items(11).PerformClick()
            Assert.Equal(0, Chart.ChartLabels.LabelsCollection.Count)
            Assert.Equal(5, Changes)
        End Using
    End Sub

    ''' <summary>Pixels (every second one each way) of the chart drawn in the selected graph's colour.</summary>
    Private Shared Function SelectedPixels(Chart As RoChart.RoChart) As Integer
        Dim Count As Integer = 0
        ' The selection colour comes from the chart's private Settings field.
        Dim Selected = DirectCast(Field(Chart, "Settings"), RoChart.RoChart.tsChartStyle).SelectedStyle.Color.ToArgb
        Using Page As New Bitmap(Chart.Width, Chart.Height)
            ' The whole chart is rendered off screen, and every second pixel in each direction is
            ' counted against the selection colour.
            Chart.DrawToBitmap(Page, New Rectangle(0, 0, Chart.Width, Chart.Height))
            For x = 0 To Page.Width - 1 Step 2
                For y = 0 To Page.Height - 1 Step 2
                    If Page.GetPixel(x, y).ToArgb = Selected Then Count += 1
                Next
            Next
        End Using
        Return Count
    End Function

    <Fact>
    Public Sub SelectorPicksNearestGraphForMenu()
        Using frm = OpenViewer(WriteCp11File("select.XLS", Start, 24))
            Dim Chart = ChartOf(frm)
            Dim Co2 = Chart.ChartGroups.Group1
            Dim px, py As Integer
            Co2.DataCoordToCoord(Co2.ChartData.SeriesList(0).X(5), Co2.ChartData.SeriesList(0).Y(5), px, py)
            ' A click a few pixels off the sixth CO2 point selects the nearest graph, which
            ' enables Show graph and checks it.
            Mouse(Chart, "OnMouseDown", MouseButtons.Left, px + 2, py + 3)
            Dim Items = Popup(Chart)
            Assert.True(Items(3).Enabled And Items(3).Checked)
            Assert.True(SelectedPixels(Chart) > 0)
            ' Unchecking Show graph sets Exclude, and no pixel in the selection colour remains.
            Items(3).PerformClick()
            Assert.Equal(SeriesDisplayEnum.Exclude, Co2.ChartData.SeriesList(0).Display)
            Assert.Equal(0, SelectedPixels(Chart))
            Items = Popup(Chart)
            Items(3).PerformClick()
            ' Show exclusive hides both first-axis graphs and leaves the selected CO2 graph shown.
            Items(4).PerformClick()
            Assert.Equal({False, False}, Chart.ChartGroups.Group0.ChartData.SeriesList.Cast(Of ChartDataSeries).Select(Function(s) s.Display = SeriesDisplayEnum.Show).ToArray())
            Assert.Equal(SeriesDisplayEnum.Show, Co2.ChartData.SeriesList(0).Display)
            ' Show all shows the first-axis graphs again, but the second CO2 series stays hidden
            ' as it was from the start.
            Items(5).PerformClick()
            Assert.Equal({True, True}, Chart.ChartGroups.Group0.ChartData.SeriesList.Cast(Of ChartDataSeries).Select(Function(s) s.Display = SeriesDisplayEnum.Show).ToArray())
            Assert.Equal({True, False}, Co2.ChartData.SeriesList.Cast(Of ChartDataSeries).Select(Function(s) s.Display = SeriesDisplayEnum.Show).ToArray())
            ' Show roller switches the chart's tool to Roller.
            Items(1).PerformClick()
            Assert.Equal(RoChart.RoChart.eUtil.Roller, Chart.Util)
        End Using
    End Sub

End Class
