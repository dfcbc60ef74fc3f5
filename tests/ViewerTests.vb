Imports C1.Win.C1Chart

''' <summary>The viewer (frmViewData) as File ▸ Open creates it, on files the program writes.</summary>
<Collection("SW21")>
Public Class ViewerTests

    ''' <summary>
    ''' With hourly spacing, record i of a written file lies at Start plus i hours.
    ''' </summary>
    Private Shared ReadOnly Start As Date = #3/1/2026 8:00:00 AM#

    ''' <summary>Clicks the toolbar button with Tag; a toggle button changes its state first, as a click does.</summary>
    Private Shared Sub Press(frm As SW21.frmViewData, Tag As String)
        ' Single throws unless exactly one button carries Tag.
        Dim Button = frm.ToolBar1.Buttons.Cast(Of ToolBarButton).Single(Function(b) CStr(b.Tag) = Tag)
        If Button.Style = ToolBarButtonStyle.ToggleButton Then Button.Pushed = Not Button.Pushed
        ' The private handler is called through reflection, with the toolbar as sender.
        Invoke(frm, "ToolBar1_ButtonClick", frm.ToolBar1, New ToolBarButtonClickEventArgs(Button))
    End Sub

    Private Shared Function Table(frm As SW21.frmViewData, Index As Integer) As ListView
        ' lwDataTables holds one ListView per file, index 0 being the first file's table.
        Return DirectCast(Field(frm, "lwDataTables"), ListView())(Index)
    End Function

    <Fact>
    Public Sub ShowsFileWithLimitCellsRedAndChart()
        ' 24 records, with raw humidity 2001 at record 4.
        Dim Path = WriteCp11File("show.XLS", Start, 24, GapAt:=4)
        ' Low 42, high 60: the red cells are the readings at or past a limit, 40, 41, 42 at
        ' records 0 to 2 and 60 to 63 at records 20 to 23, plus the gap at record 4 shown as --.-.
        SetLimits(Path, "[#1]", "42", "60")
        Using frm = OpenViewer(Path)
            Assert.Equal({"Chart", Path}, frm.TabControl1.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToArray())
            Dim Rows = Table(frm, 0)
            Assert.Equal(24, Rows.Items.Count)
            ' Row 0 holds row number, date, time, humidity, temperature and CO2 of the first
            ' record.
            Assert.Equal({"1", "03/01/2026", "08:00:00", "40.00", "25.00", "500"}, Rows.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray())
            Dim Red = Rows.Items.Cast(Of ListViewItem).Where(Function(r) r.SubItems(3).BackColor.ToArgb = Color.Red.ToArgb).Select(Function(r) r.SubItems(3).Text).ToArray()
            Assert.Equal({"40.00", "41.00", "42.00", "--.-", "60.00", "61.00", "62.00", "63.00"}, Red)
            Assert.Contains("Test room", DirectCast(Field(frm, "txtDataHeader"), TextBox())(0).Text)
            Dim Humidity = ChartOf(frm).ChartGroups.Group0.ChartData.SeriesList(0)
            Assert.Equal(Start.AddHours(23), Date.FromOADate(Humidity.X(23)))
            ' The gap reading is plotted as Single.MaxValue.
            Assert.Equal(Single.MaxValue, CSng(Humidity.Y(4)))
        End Using
        ' A long device description puts the first series block at line 48 of the read buffer.
        Dim Lines As New List(Of String)(IO.File.ReadAllLines(Path, Text.Encoding.Default))
        ' 39 filler lines after the first two lines push all later content down.
        Lines.InsertRange(2, Enumerable.Range(1, 39).Select(Function(i) "line " & i))
        IO.File.WriteAllLines(Path, Lines, Text.Encoding.Default)
        ' Boxes.Texts must stay empty: reopening the longer file may raise no message, and all 24
        ' rows must still load.
        Using Boxes As New Dialogs()
            Using frm = OpenViewer(Path)
                Assert.Empty(Boxes.Texts)
                Assert.Equal(24, Table(frm, 0).Items.Count)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ShowsSignatureBlock()
        Dim Path = WriteCp11File("signed.XLS", Start, 5)
        ' An [#E] block after the data adds a Signature tab holding the block's lines, while the
        ' data table stays at five rows.
        IO.File.AppendAllText(Path, vbCrLf & "[#E]" & vbCrLf & "Signed: A. Tester" & vbCrLf, Text.Encoding.Default)
        Using frm = OpenViewer(Path)
            Assert.Equal({"Chart", Path, "Signature"}, frm.TabControl1.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToArray())
            Assert.Equal("Signed: A. Tester" & vbCrLf, DirectCast(Field(frm, "SignatureText"), TextBox).Text)
            Assert.Equal(5, Table(frm, 0).Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub AddTablesStopsAtTwentyFourSeries()
        Using Boxes As New Dialogs()
            Using frm = OpenViewer(WriteCp11File("add0.XLS", Start, 5))
                ' Six more files after the first, seven in all, run past the limit; loading stops
                ' at 24 series across both groups with exactly one warning.
                For i = 1 To 6
                    frm.ShowTextFile(WriteCp11File("add" & i & ".XLS", Start.AddDays(i), 5))
                Next
                Dim Chart = ChartOf(frm)
                Assert.Equal(24, Chart.ChartGroups.Group0.ChartData.SeriesList.Count + Chart.ChartGroups.Group1.ChartData.SeriesList.Count)
                Assert.Equal({"At most 24 tables can be shown!"}, Boxes.Texts)
                ' Add Table at the limit raises a second message.
                MenuOf(frm, "mnuAddTable").PerformClick()
                Assert.Equal(2, Boxes.Texts.Count)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SaveAsAndSaveRoundTripTablesNotesAndLabels()
        Dim Path = IO.Path.Combine(IO.Path.GetTempPath(), "saved-as.XLS")
        ' Deleted first so that Exists afterwards proves Save As wrote it.
        IO.File.Delete(Path)
        Using frm = OpenViewer(WriteCp11File("save1.XLS", Start, 10))
            Using Boxes As New Dialogs()
                ' The save dialog is answered with Path.
                Boxes.Answer = Dialogs.SaveAs(Path)
                MenuOf(frm, "mnuSaveAs").PerformClick()
            End Using
            Assert.True(IO.File.Exists(Path))
            ' Adding a second file, notes and a label after Save As makes changes; Save then
            ' writes them to the Save As target, as the reopen shows, and clears
            ' AskToSaveCurrentFile.
            frm.ShowTextFile(WriteCl11File("save2.XLS", Start.AddDays(1), 8))
            MenuOf(frm, "mnuNotes").PerformClick()
            DirectCast(Field(frm, "NotesText"), TextBox).Text = "checked by A" & vbCrLf & "second line"
            ' Index=1 with Orientation=3 must come back as a label on group 1, series 0, with
            ' SouthEast compass.
            ChartOf(frm).ReadLabels({"Index=1", "Orientation=3", "Text=peak", "XPos=" & Format(Start.AddHours(2), ""), "YPos=520.000"})
            MenuOf(frm, "mnuSave").PerformClick()
            Assert.False(CBool(Field(frm, "AskToSaveCurrentFile")))
        End Using
        Using frm = OpenViewer(Path)
            ' Tab titles are the full paths of both source files, then Notes.
            Assert.Equal({"Chart", "/tmp/save1.XLS", "/tmp/save2.XLS", "Notes"}, frm.TabControl1.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToArray())
            Assert.Equal({10, 8}, {Table(frm, 0).Items.Count, Table(frm, 1).Items.Count})
            ' Rows of the CL11 table have seven columns.
            Assert.Equal(7, Table(frm, 1).Items(7).SubItems.Count)
            ' TrimEnd ignores trailing whitespace on the reloaded notes.
            Assert.Equal("checked by A" & vbCrLf & "second line", DirectCast(Field(frm, "NotesText"), TextBox).Text.TrimEnd())
            Dim Lbl = ChartOf(frm).ChartLabels(0)
            Assert.Equal({"peak", "1", "0"}, {Lbl.Text, CStr(Lbl.AttachMethodData.GroupIndex), CStr(Lbl.AttachMethodData.SeriesIndex)})
            Assert.Equal(LabelCompassEnum.SouthEast, Lbl.Compass)
        End Using
    End Sub

    <Fact>
    Public Sub CloseAsksToSaveWhenChanged()
        Using frm = OpenViewer(WriteCp11File("close.XLS", Start, 5))
            ' Showing notes counts as a change, so closing prompts to save.
            MenuOf(frm, "mnuNotes").PerformClick()
            ' Answering the prompt with Cancel keeps the form open; with No it closes unsaved and
            ' is disposed.
            Using Boxes As New Dialogs(DialogResult.Cancel)
                MenuOf(frm, "mnuClose").PerformClick()
                Assert.Equal({"The data has changed. Save it?"}, Boxes.Texts)
            End Using
            Assert.True(frm.Visible)
            Using Boxes As New Dialogs(DialogResult.No)
                MenuOf(frm, "mnuClose").PerformClick()
            End Using
            Assert.True(frm.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub ViewMenusRangeToolbarAndNotes()
        ' 72 hourly records, from Start to Start plus 71 hours.
        Using frm = OpenViewer(WriteCp11File("view.XLS", Start, 72))
            Dim X = ChartOf(frm).ChartArea.AxisX
            ' Show Day sets a 24-hour window from Start; Next Range steps by half of it, 12 hours.
            MenuOf(frm, "mnuShowDay").PerformClick()
            Assert.Equal(Start.AddDays(1), Date.FromOADate(X.Max))
            MenuOf(frm, "mnuNextRange").PerformClick()
            Assert.Equal(Start.AddHours(12), Date.FromOADate(X.Min))
            ' Previous View restores the day window, Default View the whole range up to the last
            ' record.
            MenuOf(frm, "mnuPreviousView").PerformClick()
            Assert.Equal(Start, Date.FromOADate(X.Min))
            MenuOf(frm, "mnuDefaultView").PerformClick()
            Assert.Equal(Start.AddHours(71), Date.FromOADate(X.Max))
            MenuOf(frm, "mnuShowDay").PerformClick()
            Press(frm, "tbbScrollRight")
            Assert.Equal(Start.AddHours(12), Date.FromOADate(X.Min))
            ' Ending at Start minus 12 hours means Zoom Back returned to the day window at Start
            ' and Scroll Left moved by half of its 24 hours.
            Press(frm, "tbbZoomBack")
            Press(frm, "tbbScrollLeft")
            Assert.Equal(Start.AddHours(-12), Date.FromOADate(X.Min))
            Press(frm, "tbbDefaultView")
            Assert.False(ChartOf(frm).IsZoomed)
            ' Each tool button switches the chart tool: Roller, Magnifier, then Selector.
            Press(frm, "tbbShowRoller")
            Assert.Equal(RoChart.RoChart.eUtil.Roller, ChartOf(frm).Util)
            Press(frm, "tbbLupe")
            Assert.Equal(RoChart.RoChart.eUtil.Magnifier, ChartOf(frm).Util)
            Press(frm, "tbbPointer")
            Assert.Equal(RoChart.RoChart.eUtil.Selector, ChartOf(frm).Util)
            MenuOf(frm, "mnuShowToolbar").PerformClick()
            Assert.False(frm.ToolBar1.Visible)
            ' Notes and statistics tabs are added; with index 2 selected, hiding notes leaves
            ' three tabs and a visible selected tab, and showing notes again brings back its text.
            MenuOf(frm, "mnuNotes").PerformClick()
            DirectCast(Field(frm, "NotesText"), TextBox).Text = "kept"
            Invoke(frm, "GenerateStatistik")
            frm.TabControl1.SelectedIndex = 2
            MenuOf(frm, "mnuNotes").PerformClick()
            Assert.Equal(3, frm.TabControl1.TabCount)
            Assert.True(frm.TabControl1.SelectedTab.Visible)
            MenuOf(frm, "mnuNotes").PerformClick()
            Assert.Equal("kept", DirectCast(Field(frm, "NotesText"), TextBox).Text)
            MenuOf(frm, "mnuInfo").PerformClick()
            ' Info opens exactly one splash screen, which must be closed before going on.
            Application.OpenForms.OfType(Of SW21.SplashScreen1).Single().Close()
            ' Opened records the path that Help Index hands to xdg-open.
            Assert.EndsWith("Manual/IN-E-SW21V1.pdf", Opened(Sub() MenuOf(frm, "mnuHelpIndex").PerformClick()))
        End Using
    End Sub

    <Fact>
    Public Sub ChartMenusLegendSecondAxisAndManualScale()
        Using frm = OpenViewer(WriteCp11File("chart.XLS", Start, 24))
            Dim Chart = ChartOf(frm)
            ' Legend top sets North, Hide makes the legend invisible, and the Y axis item hides
            ' the second Y axis.
            MenuOf(frm, "mnuLegendTop").PerformClick()
            Assert.Equal(CompassEnum.North, Chart.Legend.Compass)
            MenuOf(frm, "mnuLegendHide").PerformClick()
            Assert.False(Chart.Legend.Visible)
            MenuOf(frm, "mnuYAxis").PerformClick()
            Assert.False(Chart.ChartArea.AxisY2.Visible)
            ' Manual scale shows the chart's scale boxes, private fields of the chart; Enter in
            ' the Y1 max box applies 85.
            MenuOf(frm, "mnuScaleManual").PerformClick()
            Dim Y1Max = DirectCast(Field(Chart, "_txtScaleY1Max"), TextBox)
            Assert.True(DirectCast(Field(Chart, "_txtScaleY2Min"), TextBox).Visible)
            Y1Max.Text = "85"
            ' OnKeyDown is protected, so Enter is raised through reflection.
            Invoke(Y1Max, "OnKeyDown", New KeyEventArgs(Keys.Enter))
            ' After switching to tab 1 and Synch First, the first Y axis must still end at 85.
            frm.TabControl1.SelectedIndex = 1
            MenuOf(frm, "mnuSynchFirst").PerformClick()
            Assert.Equal(85.0, Chart.ChartArea.AxisY.Max)
            frm.TabControl1.SelectedIndex = 0
            ' A second Manual scale click returns to an automatic maximum and hides the boxes.
            MenuOf(frm, "mnuScaleManual").PerformClick()
            Assert.True(Chart.ChartArea.AxisY.AutoMax)
            Assert.False(Y1Max.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub CombineAndReduceMergeTables()
        ' late covers 13:00 to 16:00, early 08:00 to 10:00, last 08:00 and 09:00 of the next day;
        ' combined in time order they give the nine rows checked below, renumbered 1 to 9.
        Using frm = OpenViewer(WriteCp11File("late.XLS", Start.AddHours(5), 4))
            frm.ShowTextFile(WriteCp11File("early.XLS", Start, 3))
            frm.ShowTextFile(WriteCp11File("last.XLS", Start.AddDays(1), 2))
            ' Tab 1 is shown and events pumped before returning to the chart tab, so the table
            ' page has been displayed once before Combine.
            frm.TabControl1.SelectedIndex = 1
            Application.DoEvents()
            frm.TabControl1.SelectedIndex = 0
            ' 17 labels under an [#L] heading, each ending with an empty line; XPos cycles through
            ' hours 1, 2, 3, 4, 0 after Start (i Mod 5).
            Dim Labels As New List(Of String) From {"[#L]"}
            For i = 1 To 17
                Labels.AddRange({"Index=-1", "Orientation=2", "Text=L" & i, "XPos=" & Format(Start.AddHours(i Mod 5), ""), "YPos=40.000", ""})
            Next
            ChartOf(frm).ReadLabels(Labels.ToArray())
            ' Combine must raise no message, keep all 17 labels and leave the default cursor.
            Using Boxes As New Dialogs()
                MenuOf(frm, "mnuCombine").PerformClick()
                Assert.Empty(Boxes.Texts)
            End Using
            Assert.Equal(17, ChartOf(frm).ChartLabels.LabelsCollection.Count)
            Assert.Equal(Cursors.Default, frm.Cursor)
            Dim Saved = IO.Path.Combine(IO.Path.GetTempPath(), "combined.XLS")
            ' The combined view, saved and reopened, must also load without a message and with 17
            ' labels.
            Invoke(frm, "SaveChartToFile", Saved)
            Using Boxes As New Dialogs()
                Using Reopened = OpenViewer(Saved)
                    Assert.Empty(Boxes.Texts)
                    Assert.Equal(17, ChartOf(Reopened).ChartLabels.LabelsCollection.Count)
                End Using
            End Using
            Dim Rows = Table(frm, 0).Items.Cast(Of ListViewItem)
            Assert.Equal({"1", "2", "3", "4", "5", "6", "7", "8", "9"}, Rows.Select(Function(r) r.Text).ToArray())
            Assert.Equal({"08:00:00", "09:00:00", "10:00:00", "13:00:00", "14:00:00", "15:00:00", "16:00:00", "08:00:00", "09:00:00"}, Rows.Select(Function(r) r.SubItems(2).Text).ToArray())
            Assert.Equal({"Chart", "Combined -All-"}, frm.TabControl1.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToArray())
            Assert.Equal(9, ChartOf(frm).ChartGroups.Group0.ChartData.SeriesList(0).X.Length)
            frm.TabControl1.SelectedIndex = 1
            Application.DoEvents()
            Dim List = DirectCast(Field(frm, "lwVirtualTables"), ListView())(0)
            ' Copies a 12-pixel strip from the top of the virtual table on screen; at least one
            ' pixel on row 6 darker than half brightness shows its header is drawn, which needs
            ' the form visible on screen.
            Using Header As New Bitmap(List.Width, 12)
                Using g = Graphics.FromImage(Header)
                    g.CopyFromScreen(List.PointToScreen(Point.Empty), Point.Empty, Header.Size)
                End Using
                Assert.Contains(True, Enumerable.Range(0, Header.Width).Select(Function(x) Header.GetPixel(x, 6).GetBrightness() < 0.5))
            End Using
        End Using
        ' 48 hourly records plus a file three days later; Show Day then Reduce keeps the window's
        ' readings, hours 0 to 24 of Start inclusive, so 25 rows numbered up to 25.
        Using frm = OpenViewer(WriteCp11File("r1.XLS", Start, 48))
            frm.ShowTextFile(WriteCp11File("r2.XLS", Start.AddDays(3), 5))
            MenuOf(frm, "mnuShowDay").PerformClick()
            MenuOf(frm, "mnuReduce").PerformClick()
            Assert.Equal(25, Table(frm, 0).Items.Count)
            Assert.Equal("25", Table(frm, 0).Items(24).Text)
        End Using
    End Sub

    <Fact>
    Public Sub SynchroniseMenuAndReset()
        Using frm = OpenViewer(WriteCp11File("s1.XLS", Start, 5))
            frm.ShowTextFile(WriteCp11File("s2.XLS", Start.AddDays(2).AddHours(3), 5))
            ' Series 2 of group 0 belongs to the second file, which starts two days and three
            ' hours after Start.
            Dim Second = ChartOf(frm).ChartGroups.Group0.ChartData.SeriesList(2)
            ' At the second file's record 1 the lookup finds nothing on series 0 but 41 on series
            ' 4, 41 being the humidity of record 1 in every written file.
            Assert.Null(Invoke(ChartOf(frm), "ValueAt", 0, CDbl(Second.X(1))))
            Assert.Equal(41.0, CDbl(Invoke(ChartOf(frm), "ValueAt", 4, CDbl(Second.X(1)))), 3)
            ' Synch Hour moves the second file to begin at Start; Synch Day keeps its time of day,
            ' 3 hours after Start, shifting only the date; Reset restores its own times.
            MenuOf(frm, "mnuSynchHour").PerformClick()
            Assert.Equal(Start, Date.FromOADate(Second.X(0)))
            MenuOf(frm, "mnuSynchDay").PerformClick()
            Assert.Equal(Start.AddHours(3), Date.FromOADate(Second.X(0)))
            MenuOf(frm, "mnuSynchReset").PerformClick()
            Assert.Equal(Start.AddDays(2).AddHours(3), Date.FromOADate(Second.X(0)))
        End Using
    End Sub

    <Fact>
    Public Sub StatisticsTotalAndPerFile()
        Dim Path = WriteCp11File("stat.XLS", Start, 10)
        ' No low limit ("-.-") and high 47: readings 47, 48 and 49 alarm, three in one period.
        SetLimits(Path, "[#1]", "-.-", "47")
        Using frm = OpenViewer(Path)
            Dim Stat = MenuOf(frm, "mnuStatistik")
            Invoke(Stat, "OnPopup", EventArgs.Empty)
            ' Item 0 is Total, then one item per file, titled by its path.
            Assert.Equal({"Total", Path}, Stat.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray())
            Stat.MenuItems(0).PerformClick()
            Dim Text = DirectCast(Field(frm, "StatisticText"), TextBox).Text
            ' Humidity 40 to 49 gives mean 44.5; squared deviations sum to 82.5, divided by n - 1
            ' = 9 and rooted gives 3.028. The constant 25.00 temperature gives MKT 25.000.
            Assert.Contains("Mean: 44.500", Text)
            Assert.Contains("Std. dev.: 3.028", Text)
            Assert.Contains("MKT: 25.000", Text)
            Assert.Contains("Readings: 3", Text)
            Assert.Contains("Alarm count: 3", Text)
            Stat.MenuItems(1).PerformClick()
            Text = DirectCast(Field(frm, "StatisticText"), TextBox).Text
            ' The per-file report adds the device description and the maximum.
            Assert.Contains("Device: Test room", Text)
            Assert.Contains("Maximum: 49", Text)
        End Using
    End Sub

    <Fact>
    Public Sub ScaleXAxisDialogSetsRange()
        Using frm = OpenViewer(WriteCp11File("scalex.XLS", Start, 48))
            Using Boxes As New Dialogs()
                ' The dialog gets a min of 06:00 and a max of 05:00 on the day after Start, so the
                ' max lies before the min; the expected range runs from 06:00 that day to 06:00
                ' the next.
                Boxes.Answer = Function(f)
                                   Dim Dlg = DirectCast(f, SW21.frmScaleXAxis)
                                   Assert.Equal("Scale X axis", Dlg.Text)
                                   Dlg.DateMin.Value = Start.AddDays(1)
                                   Dlg.TimeMin.Value = Start.Date.AddHours(6)
                                   Dlg.DateMax.Value = Start.AddDays(1)
                                   Dlg.TimeMax.Value = Start.Date.AddHours(5)
                                   Dlg.btOK.PerformClick()
                                   Return True
                               End Function
                MenuOf(frm, "mnuScaleX").PerformClick()
            End Using
            Dim X = ChartOf(frm).ChartArea.AxisX
            Assert.Equal({Start.Date.AddDays(1).AddHours(6), Start.Date.AddDays(2).AddHours(6)}, {Date.FromOADate(X.Min), Date.FromOADate(X.Max)})
        End Using
    End Sub

End Class
