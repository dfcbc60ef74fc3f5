' Builds the chart tab of the data viewer form and fills the chart from one loaded data table.
' FormInit creates the RoChart control with settings from the ini file, docks it in the chart tab,
' and sets localized texts for the toolbar, menus and window. ShowChart reads up to four series
' definitions from a header text, turns the table's rows into time stamps and values, and adds
' four series to the chart for that table. Both methods use form state (lwDataTables,
' txtDataHeader, TabPages, Chart1). ShowChart relies on Chart1, which FormInit creates. Each
' method logs any exception through Event_Logg instead of rethrowing it.
Option Explicit On
#If TRIALMODE = 0 Then
Imports RoChart
#Else
Imports RoChartTrial
#End If
Imports Microsoft.VisualBasic.FileIO
Partial Public Class frmViewData
    Inherits System.Windows.Forms.Form

#Region " Methods "

    ''' <summary>
    ''' Adds the four series of one table to Chart1. With no argument, the last entry of
    ''' lwDataTables is used. Rows are expected to hold the date in sub-item 1, the time in sub-item
    ''' 2, and values from column 3 onward.
    ''' </summary>
    Private Sub ShowChart(Optional ByVal tableIndex As Integer = -1)
        Dim txtLabels(1) As String
        ' Alert limits stored in pairs per series: h(2k) is the low limit and h(2k+1) the high
        ' limit of series k (0 to 3).
        Dim h(7) As Single
        ' Per series, False when the low-limit text in the header is exactly " -.-". The value is
        ' passed on as AlertEnable.
        Dim showGraph(3) As Boolean
        Dim txtLabelCount As Integer = 0
        Dim txtName(3) As String
        Dim txtUnit(3) As String
        Dim GraphSettings As New RoChart.GraphSettings()

        If tableIndex = -1 Then
            ' With three tables loaded, Length is 3, so the default index becomes 2, the newest
            ' table.
            tableIndex = Me.lwDataTables.Length - 1
        End If

        ' Sized for every row at first. Rows marked "error" are dropped later by trimming with
        ' ReDim Preserve.
        Dim lbTime(lwDataTables(tableIndex).Items.Count - 1) As Double
        ' One-point x and y arrays shared by every placeholder series that is added for a missing
        ' slot.
        Dim lbValue1(0) As Double
        Dim lvValue(0) As Single
        Dim mValues1() As Single
        Dim mValues2() As Single
        Dim mValues3() As Single
        Dim mValues4() As Single
        Dim foundGraph1, foundGraph2, foundGraph3, foundGraph4 As Boolean
        Dim i, x As Integer

        Try
            ' The placeholder y value is Single.MaxValue, and its only x value is set later to the
            ' first time stamp.
            lvValue(0) = Single.MaxValue

            ' An empty table adds nothing to the chart and does not call ZoomInit.
            If lwDataTables(tableIndex).Items.Count = 0 Then Exit Sub

            ' The header is always taken from the last entry of txtDataHeader, whatever tableIndex
            ' is.
            Dim lines() As String = txtDataHeader(txtDataHeader.Length - 1).Lines()
            i = -1
            ' Scans every header line for the markers "[#1]" to "[#4]". Each marker must be
            ' followed by three lines: "name = unit", "...= low limit" and "...= high limit". If
            ' fewer lines follow, the index goes out of range and the outer Catch logs it.
            Do
                i = i + 1
                If lines(i).StartsWith("[#1]") And lines(i) > "" Then
                    ' Only the text before and after the first '=' is used. For a line like "Temp
                    ' = °C", the name is "Temp" and the unit is "°C".
                    txtLabels = lines(i + 1).Split(New Char() {"="c})
                    txtName(0) = txtLabels(0).Trim
                    txtUnit(0) = txtLabels(1).Trim
                    txtLabels = lines(i + 2).Split(New Char() {"="c})
                    h(0) = roVal(txtLabels(1))
                    ' The comparison uses the raw text after '=', leading space included, so only
                    ' " -.-" turns the alert off. "-.-" with no space would not.
                    If txtLabels(1) = " -.-" Then
                        showGraph(0) = False
                    Else
                        showGraph(0) = True
                    End If
                    txtLabels = lines(i + 3).Split(New Char() {"="c})
                    h(1) = roVal(txtLabels(1))
                    ' txtLabelCount is incremented per series found, but nothing below reads it.
                    txtLabelCount += 1
                    foundGraph1 = True
                    ' The value array of a series is allocated only when its marker is present.
                    ' For an absent series it stays Nothing until the ReDim Preserve below.
                    ReDim mValues1(lwDataTables(tableIndex).Items.Count - 1)
                End If
                If lines(i).StartsWith("[#2]") And lines(i) > "" Then
                    txtLabels = lines(i + 1).Split(New Char() {"="c})
                    txtName(1) = txtLabels(0).Trim
                    txtUnit(1) = txtLabels(1).Trim
                    txtLabels = lines(i + 2).Split(New Char() {"="c})
                    h(2) = roVal(txtLabels(1))
                    If txtLabels(1) = " -.-" Then
                        showGraph(1) = False
                    Else
                        showGraph(1) = True
                    End If
                    txtLabels = lines(i + 3).Split(New Char() {"="c})
                    h(3) = roVal(txtLabels(1))
                    txtLabelCount += 1
                    foundGraph2 = True
                    ReDim mValues2(lwDataTables(tableIndex).Items.Count - 1)
                End If
                If lines(i).StartsWith("[#3]") And lines(i) > "" Then
                    txtLabels = lines(i + 1).Split(New Char() {"="c})
                    txtName(2) = txtLabels(0).Trim
                    txtUnit(2) = txtLabels(1).Trim
                    txtLabels = lines(i + 2).Split(New Char() {"="c})
                    h(4) = roVal(txtLabels(1))
                    If txtLabels(1) = " -.-" Then
                        showGraph(2) = False
                    Else
                        showGraph(2) = True
                    End If
                    txtLabels = lines(i + 3).Split(New Char() {"="c})
                    h(5) = roVal(txtLabels(1))
                    txtLabelCount += 1
                    foundGraph3 = True
                    ReDim mValues3(lwDataTables(tableIndex).Items.Count - 1)
                End If
                If lines(i).StartsWith("[#4]") And lines(i) > "" Then
                    txtLabels = lines(i + 1).Split(New Char() {"="c})
                    txtName(3) = txtLabels(0).Trim
                    txtUnit(3) = txtLabels(1).Trim
                    txtLabels = lines(i + 2).Split(New Char() {"="c})
                    h(6) = roVal(txtLabels(1))
                    If txtLabels(1) = " -.-" Then
                        showGraph(3) = False
                    Else
                        showGraph(3) = True
                    End If
                    txtLabels = lines(i + 3).Split(New Char() {"="c})
                    h(7) = roVal(txtLabels(1))
                    txtLabelCount += 1
                    foundGraph4 = True
                    ReDim mValues4(lwDataTables(tableIndex).Items.Count - 1)
                End If
            Loop Until i >= lines.Length - 1

            ' First pass checks the dates with the current culture. Every non-error row must parse
            ' and be strictly later than the one before it. minDate holds the previous time stamp,
            ' starting at Date.MinValue.
            Dim DateOK As Boolean = True
            Dim dProv As Date
            Dim maxDate As Date = Date.MaxValue
            Dim minDate As Date = Date.MinValue
            Dim dtStr As String
            For Each item As ListViewItem In lwDataTables(tableIndex).Items
                ' Rows marked "error" are left out of the chart, so they are not checked either.
                If item.SubItems(1).Text = "error" Then Continue For
                dtStr = item.SubItems(1).Text & " " & item.SubItems(2).Text
                If Not Date.TryParse(dtStr, dProv) Then
                    DateOK = False
                    Exit For
                End If
                ' Equal or falling time stamps also fail the pass. For example, 10:00 followed by
                ' 10:00 sets DateOK to False.
                If dProv <= minDate Then
                    DateOK = False
                    Exit For
                End If
                minDate = dProv
            Next

            Dim culture = Globalization.CultureInfo.InvariantCulture
            Dim DateOK2 As Boolean = False
            ' The second pass runs only when the first failed. It repeats the same check with the
            ' invariant culture.
            If Not DateOK Then
                DateOK2 = True
                maxDate = Date.MaxValue
                minDate = Date.MinValue
                Dim dtStr2 As String
                For Each item As ListViewItem In lwDataTables(tableIndex).Items
                    If item.SubItems(1).Text = "error" Then Continue For
                    dtStr2 = item.SubItems(1).Text & " " & item.SubItems(2).Text
                    ' The format for the invariant culture is month/day/year. A current-culture
                    ' day/month file with days above 12 can fail the first pass and pass here.
                    If Not Date.TryParse(dtStr2, culture, System.Globalization.DateTimeStyles.None, dProv) Then
                        DateOK2 = False
                        Exit For
                    End If
                    If dProv <= minDate Then
                        DateOK2 = False
                        Exit For
                    End If
                    minDate = dProv
                Next
            End If

            ' Fills the time and value arrays. Parsing uses whichever culture passed its check.
            Try
                Dim dt As Date
                ' i counts only plotted rows, so it is both the array slot and, at the end, the
                ' number of points.
                i = 0
                Dim dtStr3 As String
                For Each lvitem As ListViewItem In Me.lwDataTables(tableIndex).Items
                    If lvitem.SubItems(1).Text <> "error" Then
                        dtStr3 = lvitem.SubItems(1).Text & " " & lvitem.SubItems(2).Text
                        If DateOK Then
                            dt = Date.Parse(dtStr3)
                        ElseIf DateOK2 Then
                            dt = Date.Parse(dtStr3, culture, System.Globalization.DateTimeStyles.None)
                        Else
                            ' When neither pass succeeded, this FormatException is not the
                            ' InvalidCastException caught below. It reaches the outer Catch, so it
                            ' is logged and nothing is added to the chart.
                            Throw New FormatException
                        End If
                        ' The x value is an OLE Automation date: days since 30 Dec 1899, with the
                        ' time as a fraction.
                        lbTime(i) = dt.ToOADate
                        ' The found series take consecutive columns starting at 3, in order 1 to
                        ' 4. x is advanced inside the body after each series except the last, and
                        ' Next advances it once more. Example: with series 1 and 2 found and five
                        ' columns, column 3 goes to series 1 and column 4 to series 2. x then ends
                        ' at 6 and the loop stops.
                        For x = 3 To Me.lwDataTables(tableIndex).Columns.Count - 1
                            If foundGraph1 Then
                                ' A cell that is empty or ends with "-" becomes the chart's Hole
                                ' value, so the series shows a gap at that time.
                                If lvitem.SubItems(x).Text.EndsWith("-") Or lvitem.SubItems(x).Text = "" Then
                                    mValues1(i) = Me.Chart1.ChartGroups.Group0.ChartData.Hole
                                Else
                                    mValues1(i) = roVal(lvitem.SubItems(x).Text)
                                End If
                                x += 1
                            End If
                            ' Series 2 reads the column left after series 1. If series 1 is
                            ' absent, series 2 reads column 3.
                            If foundGraph2 Then
                                If lvitem.SubItems(x).Text.EndsWith("-") Or lvitem.SubItems(x).Text = "" Then
                                    mValues2(i) = Me.Chart1.ChartGroups.Group0.ChartData.Hole
                                Else
                                    mValues2(i) = roVal(lvitem.SubItems(x).Text)
                                End If
                                x += 1
                            End If
                            If foundGraph3 Then
                                If lvitem.SubItems(x).Text.EndsWith("-") Or lvitem.SubItems(x).Text = "" Then
                                    mValues3(i) = Me.Chart1.ChartGroups.Group0.ChartData.Hole
                                Else
                                    mValues3(i) = roVal(lvitem.SubItems(x).Text)
                                End If
                                x += 1
                            End If
                            ' x is not advanced here because the loop's Next moves it to the next
                            ' column.
                            If foundGraph4 Then
                                If lvitem.SubItems(x).Text.EndsWith("-") Or lvitem.SubItems(x).Text = "" Then
                                    mValues4(i) = Me.Chart1.ChartGroups.Group0.ChartData.Hole
                                Else
                                    mValues4(i) = roVal(lvitem.SubItems(x).Text)
                                End If
                            End If
                        Next
                        i += 1
                    End If
                Next
                ' Cuts every array down to the i plotted rows, dropping the slots left for "error"
                ' rows. An array that was still Nothing becomes a new array of that length.
                ReDim Preserve lbTime(i - 1)
                ReDim Preserve mValues1(i - 1)
                ReDim Preserve mValues2(i - 1)
                ReDim Preserve mValues3(i - 1)
                ReDim Preserve mValues4(i - 1)
            Catch ex As InvalidCastException
                ' On an InvalidCastException during the fill, all arrays are refilled from
                ' scratch. The row number (0, 1, 2, ...) is used as the x value, every row
                ' including "error" rows is taken, and no trimming is done.
                For i = 0 To lwDataTables(tableIndex).Items.Count - 1
                    lbTime(i) = i
                    With Me.lwDataTables(tableIndex).Items.Item(i)
                        For x = 3 To Me.lwDataTables(tableIndex).Columns.Count - 1
                            If foundGraph1 Then
                                If .SubItems(x).Text.EndsWith("-") Or .SubItems(x).Text = "" Then
                                    mValues1(i) = Me.Chart1.ChartGroups.Group0.ChartData.Hole
                                Else
                                    mValues1(i) = roVal(.SubItems(x).Text)
                                End If
                                x += 1
                            End If
                            If foundGraph2 Then
                                If .SubItems(x).Text.EndsWith("-") Or .SubItems(x).Text = "" Then
                                    mValues2(i) = Me.Chart1.ChartGroups.Group0.ChartData.Hole
                                Else
                                    mValues2(i) = roVal(.SubItems(x).Text)
                                End If
                                x += 1
                            End If
                            If foundGraph3 Then
                                If .SubItems(x).Text.EndsWith("-") Or .SubItems(x).Text = "" Then
                                    mValues3(i) = Me.Chart1.ChartGroups.Group0.ChartData.Hole
                                Else
                                    mValues3(i) = roVal(.SubItems(x).Text)
                                End If
                                x += 1
                            End If
                            If foundGraph4 Then
                                If .SubItems(x).Text.EndsWith("-") Or .SubItems(x).Text = "" Then
                                    mValues4(i) = Me.Chart1.ChartGroups.Group0.ChartData.Hole
                                Else
                                    mValues4(i) = roVal(.SubItems(x).Text)
                                End If
                            End If
                        Next
                    End With
                Next
            End Try

            ' Places the placeholder point at the first time stamp, inside the range of the real
            ' data.
            lbValue1(0) = lbTime(0)
            ' Each of the four slots always adds one series: the real data when its marker was
            ' found, otherwise the hidden one-point placeholder. The order is slot 1 to slot 4.
            If foundGraph1 Then
                ' With several tabs, the name is prefixed by the tab text, e.g. "Table2 / Temp".
                ' TabPages is indexed with the same tableIndex as lwDataTables.
                If TabPages.Length = 1 Then GraphSettings.Name = txtName(0)
                If TabPages.Length > 1 Then GraphSettings.Name = TabPages(tableIndex).Text & " / " & txtName(0)
                GraphSettings.Unit = txtUnit(0)
                GraphSettings.AlertLow = h(0)
                GraphSettings.AlertHigh = h(1)
                GraphSettings.AlertEnable = showGraph(0)
                GraphSettings.VisibleState = RoChart.GraphSettings.eVisibleState.Visible
                ' Alert zones are configured from the header but start hidden.
                GraphSettings.ShowAlert = False
                ' Slots 1, 2 and 4 use axis index 0. Only slot 3 uses index 1.
                GraphSettings.YAxis = 0
                ' Counts the series in both chart groups before adding a visible one. At 24 or
                ' more, a localized message is shown and the method ends, so the remaining slots
                ' and ZoomInit are skipped.
                If Me.Chart1.ChartGroups.Group0.ChartData.SeriesList.Count + Me.Chart1.ChartGroups.Group1.ChartData.SeriesList.Count >= 24 Then
                    MsgBox(INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "003001"))
                    Exit Sub
                End If
                Chart1.AddGraph(GraphSettings, lbTime, mValues1)
            Else
                ' The same GraphSettings object is reused for every slot. A placeholder changes
                ' only VisibleState, so it carries the name, unit and limits from the previous
                ' slot, or the defaults if it is first.
                GraphSettings.VisibleState = RoChart.GraphSettings.eVisibleState.Unvisible
                ' Placeholder series do not go through the 24-series check.
                Chart1.AddGraph(GraphSettings, lbValue1, lvValue)
            End If

            If foundGraph2 Then
                If TabPages.Length = 1 Then GraphSettings.Name = txtName(1)
                If TabPages.Length > 1 Then GraphSettings.Name = TabPages(tableIndex).Text & " / " & txtName(1)
                GraphSettings.Unit = txtUnit(1)
                GraphSettings.AlertLow = h(2)
                GraphSettings.AlertHigh = h(3)
                GraphSettings.AlertEnable = showGraph(1)
                GraphSettings.VisibleState = RoChart.GraphSettings.eVisibleState.Visible
                GraphSettings.ShowAlert = False
                GraphSettings.YAxis = 0
                If Me.Chart1.ChartGroups.Group0.ChartData.SeriesList.Count + Me.Chart1.ChartGroups.Group1.ChartData.SeriesList.Count >= 24 Then
                    MsgBox(INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "003001"))
                    Exit Sub
                End If
                Chart1.AddGraph(GraphSettings, lbTime, mValues2)
            Else
                GraphSettings.VisibleState = RoChart.GraphSettings.eVisibleState.Unvisible
                Chart1.AddGraph(GraphSettings, lbValue1, lvValue)
            End If

            If foundGraph3 Then
                If TabPages.Length = 1 Then GraphSettings.Name = txtName(2)
                If TabPages.Length > 1 Then GraphSettings.Name = TabPages(tableIndex).Text & " / " & txtName(2)
                GraphSettings.Unit = txtUnit(2)
                GraphSettings.AlertLow = h(4)
                GraphSettings.AlertHigh = h(5)
                GraphSettings.AlertEnable = showGraph(2)
                GraphSettings.VisibleState = RoChart.GraphSettings.eVisibleState.Visible
                GraphSettings.ShowAlert = False
                ' Index 1 puts series 3 on the second y axis, whose labels FormInit colors green.
                GraphSettings.YAxis = 1
                If Me.Chart1.ChartGroups.Group0.ChartData.SeriesList.Count + Me.Chart1.ChartGroups.Group1.ChartData.SeriesList.Count >= 24 Then
                    MsgBox(INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "003001"))
                    Exit Sub
                End If
                Chart1.AddGraph(GraphSettings, lbTime, mValues3)
            Else
                GraphSettings.VisibleState = RoChart.GraphSettings.eVisibleState.Unvisible
                Chart1.AddGraph(GraphSettings, lbValue1, lvValue)
            End If


            If foundGraph4 Then
                If TabPages.Length = 1 Then GraphSettings.Name = txtName(3)
                If TabPages.Length > 1 Then GraphSettings.Name = TabPages(tableIndex).Text & " / " & txtName(3)
                GraphSettings.Unit = txtUnit(3)
                GraphSettings.AlertLow = h(6)
                GraphSettings.AlertHigh = h(7)
                GraphSettings.AlertEnable = showGraph(3)
                GraphSettings.VisibleState = RoChart.GraphSettings.eVisibleState.Visible
                GraphSettings.ShowAlert = False
                GraphSettings.YAxis = 0
                If Me.Chart1.ChartGroups.Group0.ChartData.SeriesList.Count + Me.Chart1.ChartGroups.Group1.ChartData.SeriesList.Count >= 24 Then
                    MsgBox(INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "003001"))
                    Exit Sub
                End If
                Chart1.AddGraph(GraphSettings, lbTime, mValues4)
            Else
                GraphSettings.VisibleState = RoChart.GraphSettings.eVisibleState.Unvisible
                Chart1.AddGraph(GraphSettings, lbValue1, lvValue)
            End If
            ' Resets the zoom after all four series of this table are added.
            Chart1.ZoomInit()
        Catch ex As Exception
            ' Any other failure is only logged. Series already added before the failure stay in
            ' the chart.
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the form's chart and texts. Every text comes from the language file section
    ''' "[form.frmViewData]" through a numeric key. A failing step skips everything after it and
    ''' logs the error.
    ''' </summary>
    Private Sub FormInit()
        Try
            ' Double buffering with UserPaint and AllPaintingInWmPaint makes the form paint itself
            ' in one pass to an off-screen buffer.
            Me.SetStyle(ControlStyles.DoubleBuffer Or _
            ControlStyles.UserPaint Or _
            ControlStyles.AllPaintingInWmPaint, True)

            'Chart Style part ++
            LanguageData.txtAddLabel = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "001000")
            ' LanguageData must be filled before the chart is constructed below, because the
            ' constructor receives it.
            LanguageData.txtAttachLabel = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "001001")
            LanguageData.txtDefaultView = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "001002")
            LanguageData.txtDeleteLabel = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "001003")
            LanguageData.txtEditLabel = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "001004")
            LanguageData.txtLabelDefaultText = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "001005")
            LanguageData.txtShowAlarmZone = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "001006")
            LanguageData.txtShowAll = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "001007")
            LanguageData.txtShowExclusive = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "001008")
            LanguageData.txtShowGraph = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "001009")
            LanguageData.txtShowRoller = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "001010")
            LanguageData.txtLabelOrientation = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "001011")

            ' Builds the chart in standalone mode from the chart settings in the ini data. It
            ' replaces whatever Chart1 held before.
            Chart1 = New RoChart.RoChart(RoChart.RoChart.eWorkingMode.Standalone, IniFile.StrViewData.ChartData, LanguageData)
            ' Added to the chart tab and docked to fill it, so it resizes with the tab.
            tpChart.Controls.Add(Chart1)
            Chart1.Dock = DockStyle.Fill
            Chart1.Refresh()
            If IniFile.StrViewData.ShowBackgroundImage Then
                ' Loads the background picture from the "picture" folder next to the executable.
                ' If the file is missing, FromFile throws, the remaining setup is skipped, and the
                ' error is logged.
                Chart1.BackgroundImage = System.Drawing.Image.FromFile(Application.StartupPath & "\picture\Wlogo1.bmp")
                ' Both the control and its plot area are made transparent so the picture shows
                ' through.
                Chart1.BackColor = Drawing.Color.Transparent
                Chart1.ChartArea.PlotArea.BackColor = Drawing.Color.Transparent
            End If
            ' Labels of the second y axis are green, the axis used by slot 3 in ShowChart.
            Chart1.ChartArea.AxisY2.ForeColor = System.Drawing.Color.Green
            'Chart Style part --

            tbbPrint.ToolTipText = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000160")
            ' Several keys are shared with the menu items below, such as 000205 and 000206, so the
            ' tooltip and menu item show the same text.
            tbbZoomBack.ToolTipText = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000205")
            tbbZoomNext.ToolTipText = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000206")
            tbbDefaultView.ToolTipText = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000204")
            tbbLupe.ToolTipText = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000803")
            tbbShowRoller.ToolTipText = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000804")
            tbbPointer.ToolTipText = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000805")
            ' The pointer tool starts as the active toolbar button.
            tbbPointer.Pushed = True
            tbbScrollLeft.ToolTipText = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000208")
            tbbScrollRight.ToolTipText = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000209")

            ' Only the value 1 selects the second tab. Any other value leaves the designer's
            ' default selection.
            If IniFile.StrViewData.SelectedTab = 1 Then
                Me.TabControl1.SelectedIndex = 1
            End If

            ' Menu check marks are set from the stored settings. Only True values are set here, so
            ' a False setting keeps the designer's check state.
            If IniFile.StrViewData.ChartData.ManualScale Then Me.mnuScaleManual.Checked = True
            If IniFile.StrViewData.ChartData.UseY2Axis Then Me.mnuYAxis.Checked = True
            ' When the toolbar is not shown, the menu item is left unchecked and the toolbar is
            ' hidden.
            If IniFile.StrViewData.ShowToolbar Then
                Me.mnuShowToolbar.Checked = True
            Else
                Me.ToolBar1.Visible = False
            End If

            ' Exactly one legend menu item is checked, matching the stored legend position. A
            ' value outside these five checks none.
            If IniFile.StrViewData.ChartData.ShowLegend = RoChart.RoChart.eLegend.Unvisible Then mnuLegendHide.Checked = True
            If IniFile.StrViewData.ChartData.ShowLegend = RoChart.RoChart.eLegend.Top Then mnuLegendTop.Checked = True
            If IniFile.StrViewData.ChartData.ShowLegend = RoChart.RoChart.eLegend.Bottom Then mnuLegendBottom.Checked = True
            If IniFile.StrViewData.ChartData.ShowLegend = RoChart.RoChart.eLegend.Left Then mnuLegendLeft.Checked = True
            If IniFile.StrViewData.ChartData.ShowLegend = RoChart.RoChart.eLegend.Rigth Then mnuLegendRight.Checked = True

            mnuFile.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000100")
            mnuAddTable.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000105")
            mnuSave.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000110")
            mnuSaveAs.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000111")
            mnuPrint.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000113")
            mnuClose.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000120")
            mnuSignature.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000112")
            mnuView.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000200")
            mnuShowToolbar.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000201")
            mnuDefaultView.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000204")
            mnuPreviousView.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000205")
            mnuNextView.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000206")
            mnuShowRange.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000207")
            mnuPreviousRange.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000208")
            mnuNextRange.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000209")
            mnuShowHour.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000210")
            mnuShowDay.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000211")
            mnuShowWeek.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000212")
            mnuShowMonth.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000213")
            mnuShowYear.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000214")
            mnuNotes.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000215")
            mnuChart.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000250")
            mnuLegend.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000251")
            mnuLegendTop.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000252")
            mnuLegendBottom.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000253")
            mnuLegendLeft.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000254")
            mnuLegendRight.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000255")
            mnuLegendHide.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000256")
            mnuYAxis.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000257")
            mnuScaleManual.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000258")
            mnuExtras.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000320")
            mnuData.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000330")
            mnuCombine.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000332")
            mnuReduce.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000331")
            mnuSynch.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000333")
            mnuSynchFirst.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000334")
            ' The synchronize submenu reuses the hour to year keys 000210 to 000214 from the range
            ' menu.
            mnuSynchHour.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000210")
            mnuSynchDay.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000211")
            mnuSynchWeek.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000212")
            mnuSynchMonth.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000213")
            mnuSynchYear.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000214")
            mnuSynchReset.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000340")
            mnuStatistik.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000203")
            mnuOptions.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000341")
            mnuAddCalc.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000342")
            mnuScaleX.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "003100")
            mnuHelp.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000400")
            mnuHelpIndex.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000410")
            mnuInfo.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000420")

            ' Sets the window title and the caption of the tab that holds the chart.
            Me.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000003")
            tpChart.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000600")
        Catch ex As Exception
            ' Logs the message and stack trace. The form stays open with whatever was set up
            ' before the failure.
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

#End Region

End Class
