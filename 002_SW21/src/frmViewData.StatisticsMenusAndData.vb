' Computes and displays statistics, and handles the data, notes and view menus of the data viewer
' form. GenerateStatistik reads the visible X range of Chart1 and formats per-column figures and
' red-marked exposure runs into one read-only text tab. ExtractData merges every loaded table into
' table 0, drops rows outside a time range and rebuilds the chart with its labels; Combine and
' Reduce differ only in the range they pass. The popup handlers rebuild or enable menu items from
' the current tabs and chart history when each menu opens. lwDataTables, lwVirtualTables, TabPages
' and txtDataHeader are parallel arrays indexed by table number, and ExtractData trims all four
' together.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports C1.Win.C1Chart

Partial Public Class frmViewData
    Inherits System.Windows.Forms.Form


    ':::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
    '
    '   Routinen
    '
    ':::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
    Private Sub GenerateStatistik()
        Try
            ':::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
            '
            ' Berechnung der Statistikerkenndaten
            '
            Dim i As Integer

            ' The range is the chart's current X axis, so the statistics cover only the zoomed
            ' part, not every loaded row.
            Dim First, Last As DateTime

            Dim HeaderInfo As tsHeaderInfo


            ' The axis limits are OLE Automation date values and are turned back into DateTime
            ' here.
            First = DateTime.FromOADate(Chart1.ChartArea.AxisX.Min)
            Last = DateTime.FromOADate(Chart1.ChartArea.AxisX.Max)

            Dim Titel, LabelVon, LabelBis, LabelMin, LabelMax, LabelMean, LabelStdAbw, LabelTotalTime, LabelReleaseCount, LabelHousekeeping, LabelMKT, LabelValues As String

            ' Every caption comes from the form's section of the language file, so the output
            ' follows the selected language.
            LabelHousekeeping = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000700")   ' Housekeeping

            LabelValues = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000701")
            LabelMin = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000702")           ' Minimum
            LabelMax = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000703")           ' Maximum
            LabelMean = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000704")          ' Mittelwert
            LabelStdAbw = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000705")        ' StdAbw

            Titel = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000203")              ' Statistik
            LabelTotalTime = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000706")     ' Aeq.
            LabelReleaseCount = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000707")  ' Aeq.Releases
            LabelVon = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000708")           ' Von
            LabelBis = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000709")           ' Bis
            LabelMKT = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000710")           ' MKT

            ':::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
            '
            ' Statistik über gesamten Zeitbereich 
            '
            Dim tsStat As tsStatistik
            ' The statistics arrays are indexed from 0 for the data columns, so index i belongs to
            ' list column i + 3.
            tsStat = CalculateStatistik(First, Last)
            ' The buffer starts with 101 entries: 3 header lines, then 8 lines for each data
            ' column. It is trimmed to the used length before the exposure blocks are appended.
            Dim Text(100) As String
            Dim TextCount As Integer = 0

            Text(TextCount) = LabelVon & ": " & First.ToString
            Text(TextCount + 1) = LabelBis & ": " & Last.ToString
            Text(TextCount + 2) = ""
            TextCount = TextCount + 3

            ' i + 3 walks every column from 3 to the last, since columns 1 and 2 hold date and
            ' time and column 0 holds the row number.
            For i = 0 To lwDataTables(0).Columns.Count - 4 ' Aeq. etc ignorieren
                Text(TextCount) = lwDataTables(0).Columns(i + 3).Text

                Text(TextCount + 1) = LabelHousekeeping & ": " & tsStat.Length(i) & " " & LabelValues
                Text(TextCount + 2) = LabelMin & ": " & tsStat.MinValue(i) & "  (" & tsStat.MinTime(i) & ")"
                Text(TextCount + 3) = LabelMax & ": " & tsStat.MaxValue(i) & "  (" & tsStat.MaxTime(i) & ")"
                Text(TextCount + 4) = LabelMean & ": " & Format(tsStat.Mittelwert(i), "0.000")
                Text(TextCount + 5) = LabelStdAbw & ": " & Format(tsStat.StdAbweichung(i), "0.000")

                ' The MKT line appears only when the column header contains the degree sign after
                ' its first character. Otherwise a blank line keeps every block at 8 lines.
                If lwDataTables(0).Columns(i + 3).Text.IndexOf("°") > 0 Then
                    Text(TextCount + 6) = LabelMKT & ": " & Format(tsStat.MKT(i), "0.000")
                Else
                    Text(TextCount + 6) = ""
                End If
                Text(TextCount + 7) = ""

                TextCount += 8
            Next

            ':::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
            '
            '   Statistik Aeq. Exposure Time
            '
            ReDim Preserve Text(TextCount - 1)

            ' These arrays have three slots, indexed d - 3 for columns 3, 4 and 5. A run state
            ' stays open across tables, so a run can span the end of one table and the start of
            ' the next.
            Dim ExposureCount(2) As Integer
            Dim Expo_First(2), Expo_Last(2) As DateTime
            Dim ExposureStarted(2) As Boolean
            ' Total counts red rows for the current column and is reset only after its total block
            ' is written.
            Dim Total As Integer = 0
            ' ExposureNr is never reset, so exposure numbering continues across all three columns.
            Dim ExposureNr As Integer = 0

            For d As Integer = 3 To 5 ' Aeq. Columns
                For i = 0 To lwDataTables.Length - 1
                    ' A table without column d stops the table loop for this column, so tables
                    ' after it are not scanned for that column.
                    If lwDataTables(i).Items(0).SubItems.Count <= d Then Exit For

                    ' The header of the last table scanned supplies the interval used for the
                    ' total duration below.
                    HeaderInfo = GetHeaderInfo(txtDataHeader(i).Lines)

                    For Each item As ListViewItem In lwDataTables(i).Items

                        Dim TS As DateTime
                        ' The timestamp is parsed from the date and time columns; rows outside
                        ' First..Last neither start nor end a run.
                        TS = CDate(item.SubItems(1).Text & " " & item.SubItems(2).Text)

                        If TS >= First And TS <= Last Then
                            ' Colors are compared by ARGB value, so a named Red and an equal
                            ' unnamed color count as the same.
                            If item.SubItems(d).BackColor.ToArgb = Color.Red.ToArgb Then ' Exposure erreicht
                                ' A run is a series of consecutive red rows. Its first red row
                                ' records the start time and sets the count to 1.
                                If Not ExposureStarted(d - 3) Then ' Exposure zum ersten mal überschritten
                                    ExposureStarted(d - 3) = True
                                    ExposureCount(d - 3) = 1
                                    Expo_First(d - 3) = CDate(item.SubItems(1).Text & " " & item.SubItems(2).Text)
                                Else
                                    ExposureCount(d - 3) += 1
                                End If
                                ' The end time moves to every red row, so it ends up at the last
                                ' red row of the run.
                                Expo_Last(d - 3) = CDate(item.SubItems(1).Text & " " & item.SubItems(2).Text)
                            Else
                                ' The first non-red row after a run closes it; a non-red row while
                                ' no run is open changes nothing.
                                If ExposureStarted(d - 3) Then ' Exposure endet
                                    ExposureStarted(d - 3) = False

                                    ' The run's statistics are taken over its own time span, then
                                    ' read at index d - 3 for this column.
                                    tsStat = CalculateStatistik(Expo_First(d - 3), Expo_Last(d - 3))
                                    Total += ExposureCount(d - 3)
                                    TextCount = Text.Length
                                    ExposureNr += 1
                                    ' Growing by 10 entries gives exactly the slots from TextCount
                                    ' to TextCount + 9 written below.
                                    ReDim Preserve Text(Text.Length + 9)

                                    Text(TextCount) = ""
                                    Text(TextCount + 1) = LabelTotalTime & " " & Format(ExposureNr, "")
                                    Text(TextCount + 2) = lwDataTables(i).Columns(d).Text
                                    Text(TextCount + 3) = LabelReleaseCount & ": " & Format(ExposureCount(d - 3), "")
                                    Text(TextCount + 4) = LabelVon & ": " & Expo_First(d - 3).ToString
                                    Text(TextCount + 5) = LabelBis & ": " & Expo_Last(d - 3).ToString

                                    Text(TextCount + 6) = LabelMin & ": " & tsStat.MinValue(d - 3) & "  (" & tsStat.MinTime(d - 3) & ")"
                                    Text(TextCount + 7) = LabelMax & ": " & tsStat.MaxValue(d - 3) & "  (" & tsStat.MaxTime(d - 3) & ")"

                                    Text(TextCount + 8) = LabelMean & ": " & Format(tsStat.Mittelwert(d - 3), "0.000")
                                    Text(TextCount + 9) = LabelStdAbw & ": " & Format(tsStat.StdAbweichung(d - 3), "0.000")
                                End If
                            End If
                        End If
                    Next
                Next

                ' A run still open after the last table ends at the last red row. It is closed
                ' here when the last table's first row has column d.
                If lwDataTables(lwDataTables.Length - 1).Items(0).SubItems.Count > d Then ' Letzte Exposure Zeit

                    If ExposureStarted(d - 3) Then ' Exposure endet
                        tsStat = CalculateStatistik(Expo_First(d - 3), Expo_Last(d - 3))
                        Total += ExposureCount(d - 3)
                        TextCount = Text.Length
                        ExposureNr += 1

                        ReDim Preserve Text(Text.Length + 9)

                        Text(TextCount) = ""
                        Text(TextCount + 1) = LabelTotalTime & " " & Format(ExposureNr, "")
                        Text(TextCount + 2) = lwDataTables(lwDataTables.Length - 1).Columns(d).Text

                        Text(TextCount + 3) = LabelReleaseCount & ": " & Format(ExposureCount(d - 3), "")
                        Text(TextCount + 4) = LabelVon & ": " & Expo_First(d - 3).ToString
                        Text(TextCount + 5) = LabelBis & ": " & Expo_Last(d - 3).ToString

                        Text(TextCount + 6) = LabelMin & ": " & tsStat.MinValue(d - 3) & "  (" & tsStat.MinTime(d - 3) & ")"
                        Text(TextCount + 7) = LabelMax & ": " & tsStat.MaxValue(d - 3) & "  (" & tsStat.MaxTime(d - 3) & ")"

                        Text(TextCount + 8) = LabelMean & ": " & Format(tsStat.Mittelwert(d - 3), "0.000")
                        Text(TextCount + 9) = LabelStdAbw & ": " & Format(tsStat.StdAbweichung(d - 3), "0.000")
                    End If

                    ' The total block is written only when at least one red row was counted. For
                    ' example, 12 rows with a 60-second interval give 00:12:00.
                    If Total > 0 Then
                        TextCount = Text.Length
                        ReDim Preserve Text(Text.Length + 3)
                        Text(TextCount) = ""

                        Text(TextCount + 1) = "Total " & lwDataTables(lwDataTables.Length - 1).Columns(d).Text
                        Text(TextCount + 2) = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "003200") & ": " & Format(Total, "")

                        Text(TextCount + 3) = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "003201") & ": " & TimeSpan.FromSeconds(Total * HeaderInfo.Interval.TotalSeconds).ToString

                        Total = 0
                    End If
                End If
            Next

            ' The statistics tab is created on the first call and reused later; only its lines are
            ' replaced.
            If StatisticTab Is Nothing Then
                StatisticText = New TextBox
                StatisticText.Multiline = True
                StatisticText.Dock = DockStyle.Fill
                StatisticText.ReadOnly = True
                StatisticText.BackColor = Color.White
                StatisticText.ScrollBars = ScrollBars.Vertical
                StatisticText.Font = New Font("Courier New", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))

                StatisticTab = New TabPage(Titel)
                ' The tag STA-TAB keeps this page out of the statistics menu, which lists only
                ' DATA-TAB pages.
                StatisticTab.Tag = "STA-TAB"
                StatisticTab.Controls.Add(StatisticText)
                TabControl1.Controls.Add(StatisticTab)
            End If

            ' Assigning Lines replaces the whole text, and the tab is brought to the front.
            StatisticText.Lines = Text
            TabControl1.SelectedTab = StatisticTab

        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Shared Click handler for every item that mnuStatistik_Popup adds; the item's caption decides
    ''' which statistics run.
    ''' </summary>
    Private Sub StatisticClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Cursor = Cursors.WaitCursor
        ' sender.text is resolved at run time. The item whose caption is the language text 000331
        ' runs the statistics over the visible range of all tables.
        If sender.text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000331") Then ' Gesamtzeit
            GenerateStatistik()
        Else
            ' Statistik eines Input Files für Gesamtzeit 
            For Each TS As TabPage In TabControl1.TabPages
                ' Any other caption is matched against the tab captions. The matching page's first
                ' child is passed as its list and its third child as its header text box, so data
                ' tabs must keep that child order.
                If sender.text = TS.Text Then
                    GenerateStatistik(CType(TS.Controls(0), ListView), CType(TS.Controls(2), TextBox), TS.Text)
                End If
            Next
        End If
        ' The cursor is reset after the work ends; GenerateStatistik catches and logs its own
        ' exceptions.
        Cursor = Cursors.Default
    End Sub

    ':::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
    '
    '
    '   Menu
    '
    '
    ':::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::

    Private Sub mnuStatistik_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuStatistik.Popup
        ' The menu is rebuilt on each popup so it lists the tabs that exist now. Clearing first
        ' keeps items and their Click handlers from piling up.
        mnuStatistik.MenuItems.Clear()
        mnuStatistik.MenuItems.Add(INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000331"))  ' Gesammtzeit
        AddHandler mnuStatistik.MenuItems(mnuStatistik.MenuItems.Count - 1).Click, AddressOf StatisticClick

        For Each TS As TabPage In TabControl1.TabPages
            ' Only pages tagged DATA-TAB get an entry, so the statistics and notes tabs never
            ' appear.
            If TS.Tag = "DATA-TAB" Then
                mnuStatistik.MenuItems.Add(TS.Text)
                AddHandler mnuStatistik.MenuItems(mnuStatistik.MenuItems.Count - 1).Click, AddressOf StatisticClick
            End If
        Next
    End Sub
    ''' <summary>
    ''' Toggles the notes tab: the first click creates it and the next click removes it.
    ''' </summary>
    Private Sub mnuNotes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNotes.Click
        Try
            If NotesTab Is Nothing Then
                NotesText = New TextBox
                NotesText.Multiline = True
                NotesText.Dock = DockStyle.Fill
                NotesText.ScrollBars = ScrollBars.Vertical

                ' Text saved when the tab was last closed is restored, so closing and reopening
                ' keeps the notes.
                If NotesTextLines IsNot Nothing Then NotesText.Lines = NotesTextLines

                NotesTab = New TabPage(INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000215"))
                NotesTab.Tag = "NOTE-TAB"
                NotesTab.Controls.Add(NotesText)
                TabControl1.Controls.Add(NotesTab)

                mnuNotes.Checked = True
                TabControl1.SelectedTab = NotesTab

                ' The flag is set when the notes tab opens, not when it closes.
                AskToSaveCurrentFile = True
            Else
                ' The lines are saved before the tab is removed, because the text box goes with
                ' it.
                NotesTextLines = NotesText.Lines
                ' Mono keeps the index of a removed selected tab and then shows no page or fails to
                ' paint the tab control, so the tab before it is selected first.
                If TabControl1.SelectedTab Is NotesTab Then TabControl1.SelectedIndex = TabControl1.SelectedIndex - 1
                TabControl1.Controls.Remove(NotesTab)
                NotesTab = Nothing
                mnuNotes.Checked = False
            End If

        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ':::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
    ' 
    ' Combine oder Reduce Kopiert Messwerte in der Tabelle
    '
    '   Combine  : DateTime.MinValue bis DateTime.MaxValue 
    '              --> alles
    '   Reduce   : First bis Last
    '
    ':::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
    Private Sub ExtractData(ByVal First As DateTime, ByVal Last As DateTime)

        ' Table 0 becomes the single combined table. Rows from First to Last stay and are numbered
        ' from 1, and every other table and tab is removed.
        Try
            Dim i, n, idx As Integer, TS, LastTS As DateTime
            Dim features() As String
            Dim Items() As ListViewItem

            ' Everything below runs only while more than one table is loaded; with one table the
            ' call returns without change.
            If TabPages.Length > 1 Then

                Cursor = Cursors.WaitCursor
                ':::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
                '
                ' Disable Virtual Mode
                '
                lwVirtualTables(0).VirtualListSize = 0
                ' With size 0 and no handler, the displayed list requests no items while rows move
                ' between tables.
                RemoveHandler lwVirtualTables(0).RetrieveVirtualItem, AddressOf listView1_RetrieveVirtualItem

                ':::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
                '
                ' Zuerst alle Werte, welche verschoben werden müssen verschieben,
                ' danach entfernen
                '
                Dim idxRow As Integer = lwDataTables(0).Items.Count + 1

                TabPages(0).Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000601") ' Combined -All-

                ' idxRow starts one past table 0's row count, so rows appended whole keep counting
                ' after its last row. Final numbers are assigned again after the merge.
                For i = 1 To TabPages.Length - 1
                    ' Disable Virtual Mode
                    lwVirtualTables(i).VirtualListSize = 0
                    RemoveHandler lwVirtualTables(i).RetrieveVirtualItem, AddressOf listView1_RetrieveVirtualItem

                    ' TS is table 0's current last timestamp, which moves forward as each later
                    ' table is appended.
                    TS = CDate(lwDataTables(0).Items(lwDataTables(0).Items.Count - 1).SubItems(1).Text & " " & lwDataTables(0).Items(lwDataTables(0).Items.Count - 1).SubItems(2).Text)
                    LastTS = CDate(lwDataTables(i).Items(lwDataTables(i).Items.Count - 1).SubItems(1).Text & " " & lwDataTables(i).Items(lwDataTables(i).Items.Count - 1).SubItems(2).Text)

                    ' Tables are merged in array order and never sorted as a whole. A table that
                    ' ends later than table 0 is appended in full, in its own row order.
                    If LastTS > TS Then
                        ' Wenn neuer TS grösser als letzter gesamt TS -> alles kopieren
                        ' Mono enumerates the live collection, so rows are moved from a copy of it.
                        ReDim Items(lwDataTables(i).Items.Count - 1)
                        lwDataTables(i).Items.CopyTo(Items, 0)
                        For Each item As ListViewItem In Items
                            lwDataTables(i).Items.Remove(item)
                            item.Text = idxRow
                            idxRow += 1
                            lwDataTables(0).Items.Add(item)
                        Next
                    Else
                        ' Otherwise table 0 is scanned backward for the last row earlier than the
                        ' other table's last timestamp. If none is found the loop ends at -1, and
                        ' inserting starts at position 0.
                        For idx = lwDataTables(0).Items.Count - 1 To 0 Step -1
                            TS = CDate(lwDataTables(0).Items(idx).SubItems(1).Text & " " & lwDataTables(0).Items(idx).SubItems(2).Text)
                            If TS < LastTS Then Exit For
                        Next
                        ReDim Items(lwDataTables(i).Items.Count - 1)
                        lwDataTables(i).Items.CopyTo(Items, 0)
                        For Each item As ListViewItem In Items
                            ' Rows go in one after another at idx + 1, idx + 2, and so on, keeping
                            ' their order. For example, a stop at row 5 puts the first moved row
                            ' at 6.
                            idx += 1
                            lwDataTables(i).Items.Remove(item)
                            lwDataTables(0).Items.Insert(idx, item)
                        Next
                    End If
                Next

                ' Indexe neu vergeben
                lwDataTables(0).BeginUpdate()
                ' Rows outside First..Last are removed and the rest are renumbered from 1. Combine
                ' passes MinValue to MaxValue, so it only renumbers.
                idxRow = 1
                ReDim Items(lwDataTables(0).Items.Count - 1)
                lwDataTables(0).Items.CopyTo(Items, 0)
                For Each item As ListViewItem In Items
                    TS = CDate(item.SubItems(1).Text & " " & item.SubItems(2).Text)
                    If TS < First Or TS > Last Then
                        lwDataTables(0).Items.Remove(item)
                    Else
                        item.Text = idxRow
                        idxRow += 1
                    End If
                Next
                lwDataTables(0).EndUpdate()

                ' Enable Virtual Mode
                ' The handler comes first: Mono asks a list that was shown for its items as soon as
                ' VirtualListSize is set. Mono also leaves the column header of a list that was shown
                ' blank when the size changes on a hidden tab, so the table's tab is selected for it.
                AddHandler lwVirtualTables(0).RetrieveVirtualItem, AddressOf listView1_RetrieveVirtualItem
                TabControl1.SelectedTab = TabPages(0)
                ' The virtual size is set from the merged row count, so the display shows exactly
                ' the rows kept.
                lwVirtualTables(0).VirtualListSize = lwDataTables(0).Items.Count

                For i = 1 To TabPages.Length - 1
                    ' Only the tab controls are removed here; the arrays are cut to their first
                    ' element right after.
                    TabControl1.TabPages.Remove(TabPages(i))
                Next

                ' All four parallel arrays are cut together so their indexes keep matching.
                ReDim Preserve lwDataTables(0)
                ReDim Preserve lwVirtualTables(0)
                ReDim Preserve TabPages(0)
                ReDim Preserve txtDataHeader(0)

                ':::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::
                ' 
                ' Labels wieder neu setzen
                '
                '
                Dim Index, SerieIndex, GroupIndex As Integer
                ' Labels are written out as text before Chart1.Clear so they can be read back onto
                ' the rebuilt chart.
                If Chart1.ChartLabels.LabelsCollection.Count > 0 Then
                    ' Entry 0 is the header. Each label takes 6 entries from 6*i+1 on; for
                    ' example, label 2 uses entries 13 to 18, so n labels end at entry 6*n.
                    ReDim features(6 * Chart1.ChartLabels.LabelsCollection.Count)
                    features(0) = "[#L]"
                    For i = 0 To Chart1.ChartLabels.LabelsCollection.Count - 1
                        GroupIndex = Chart1.ChartLabels(i).AttachMethodData.GroupIndex
                        SerieIndex = Chart1.ChartLabels(i).AttachMethodData.SeriesIndex

                        ' A label with no series gets Index -1, a label on group 0 gets 0, and any
                        ' other group gets 1.
                        If SerieIndex = -1 Then
                            Index = -1
                        ElseIf GroupIndex = 0 Then
                            Index = 0
                        Else
                            Index = 1
                        End If

                        features(6 * i + 1) = "Index=" & Index
                        features(6 * i + 2) = "Orientation=" & Chart1.ChartLabels(i).Compass
                        features(6 * i + 3) = "Text=" & Chart1.ChartLabels(i).Text
                        ' XPos is stored as a date converted from the OLE Automation X value. YPos
                        ' is stored with three decimals.
                        features(6 * i + 4) = "XPos=" & Format(DateTime.FromOADate(Chart1.ChartLabels(i).AttachMethodData.X), "")
                        features(6 * i + 5) = "YPos=" & Format(Chart1.ChartLabels(i).AttachMethodData.Y, "0.000")

                        ' Each label's block of 6 entries ends with an empty entry.
                        features(6 * i + 6) = ""
                    Next
                End If
                ' The chart is cleared and drawn again from the merged table 0 before the labels
                ' are restored.
                Chart1.Clear()
                ShowChart(-1)

                ' features is left Nothing when there were no labels, so ReadLabels is skipped.
                If features Is Nothing = False Then
                    Chart1.ReadLabels(features)
                End If
                TabControl1.SelectedIndex = 0
                Cursor = Cursors.Default
            End If

        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Combine merges all tables and keeps every row, since no timestamp falls outside
    ''' MinValue..MaxValue.
    ''' </summary>
    Private Sub mnuCombine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuCombine.Click
        Try
            Dim First, Last As DateTime
            First = DateTime.MinValue
            Last = DateTime.MaxValue

            ExtractData(First, Last)

        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Reduce merges all tables and keeps only the rows inside the chart's visible X range.
    ''' </summary>
    Private Sub mnuReduce_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuReduce.Click
        Try
            Dim First As DateTime = DateTime.FromOADate(Chart1.ChartArea.AxisX.Min)
            Dim Last As DateTime = DateTime.FromOADate(Chart1.ChartArea.AxisX.Max)

            ExtractData(First, Last)
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Combine is offered only while several tables are loaded, and Reduce only while the first tab
    ''' is selected.
    ''' </summary>
    Private Sub mnuData_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuData.Popup
        Try
            If TabPages.Length > 1 Then
                mnuCombine.Enabled = True
            Else
                mnuCombine.Enabled = False
            End If
            If TabControl1.SelectedIndex = 0 Then
                mnuReduce.Enabled = True
            Else
                mnuReduce.Enabled = False
            End If

        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Synch is offered only while more than one table is loaded.
    ''' </summary>
    Private Sub mnuExtras_Popup(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExtras.Popup
        Try
            If TabPages.Length > 1 Then
                mnuSynch.Enabled = True
            Else
                mnuSynch.Enabled = False
            End If

        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The zoom items are enabled by mnuView_Popup only on the chart tab and only when that
    ''' direction of view history exists.
    ''' </summary>
    Private Sub mnuDefaultView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDefaultView.Click
        Chart1.ZoomInit()
    End Sub
    Private Sub mnuPreviousView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPreviousView.Click
        Chart1.ZoomBack()
    End Sub
    Private Sub mnuNextView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNextView.Click
        Chart1.ZoomNext()
    End Sub

    ''' <summary>
    ''' Both range-scroll items are enabled only on the chart tab when Chart1 reports a previous
    ''' view.
    ''' </summary>
    Private Sub mnuNextRange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNextRange.Click
        Chart1.ScrollArea(RoChart.RoChart.eScrollDirection.RIGHT)
    End Sub
    Private Sub mnuPreviousRange_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPreviousRange.Click
        Chart1.ScrollArea(RoChart.RoChart.eScrollDirection.LEFT)
    End Sub

    ''' <summary>
    ''' Every item starts disabled, so on any tab but the chart none of them can be used.
    ''' </summary>
    Private Sub mnuView_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuView.Popup
        mnuDefaultView.Enabled = False
        mnuPreviousView.Enabled = False
        mnuNextView.Enabled = False
        mnuShowRange.Enabled = False
        mnuPreviousRange.Enabled = False
        mnuNextRange.Enabled = False

        If TabControl1.SelectedTab Is tpChart Then
            mnuDefaultView.Enabled = True
            mnuShowRange.Enabled = True
            ' PreviousViewCount enables the previous view and both range-scroll items;
            ' NextViewCount enables only the next view.
            If Chart1.PreviousViewCount > 0 Then
                mnuPreviousView.Enabled = True
                mnuPreviousRange.Enabled = True
                mnuNextRange.Enabled = True
            End If
            If Chart1.NextViewCount > 0 Then
                mnuNextView.Enabled = True
            End If
        End If
    End Sub


End Class
