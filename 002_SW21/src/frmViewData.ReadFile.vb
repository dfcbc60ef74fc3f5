' Loads a tagged text measurement file into the viewer form, with one tab per table and notes,
' labels and signatures routed to their own places. ShowTextFile reads the file line by line into
' a growing header buffer and acts on lines that start with "[#". Series blocks add columns and
' lower and upper limits. A "[#D]" tag switches to reading tab-separated rows through FillData,
' then colours out-of-limit cells red and redraws the chart. Columns and rows always go into the
' newest entry of lwDataTables and lwVirtualTables, so each tab is added by AddTabPage before its
' series and data tags are read.
Imports System.Text
Imports System.IO

Partial Public Class frmViewData
    Inherits System.Windows.Forms.Form

    Public Sub ShowTextFile(ByVal FileName As String)

        Dim sr As StreamReader
        ' Holds the raw header lines of the current table, from the line after its title up to the
        ' "[#D]" tag; c indexes the line just read.
        Dim line(50) As String
        Dim temp() As String
        Dim temp2() As String
        Dim tName As String
        Dim d As Integer
        Dim s As String
        Dim c As Integer
        Dim t As Integer
        Dim LabelList() As String
        ' Slots 2k and 2k+1 hold the lower and upper limit of the series tagged "[#k+1]"; a limit
        ' written as "-.-" is marked inactive in LimitActive.
        Dim LimitValue(7) As Single
        Dim LimitActive(7) As Boolean
        ' Each flag records that its series appeared in the current table, so the colouring pass
        ' checks one cell for it; all four are cleared after each table.
        Dim LimLMin As Boolean
        Dim Lim1Min As Boolean
        Dim Lim2Min As Boolean
        Dim Lim3Min As Boolean
        Dim CatchSignature As Boolean

        Try
            Me.Cursor = Cursors.WaitCursor
            sr = New StreamReader(FileName, System.Text.Encoding.Default)

            ' The tab title is the text after the last backslash, e.g. "C:\data\run1.txt" gives
            ' "run1.txt".
            temp = FileName.Split("\")

            tName = temp(temp.Length - 1)

            ' Only while TabPages is still Nothing, i.e. for the first file shown, are the window
            ' title and CurrentFileName set; later files just add tabs.
            If TabPages Is Nothing Then
                Me.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "000003") & " - " & tName
                CurrentFileName = FileName
            End If

            AddTabPage(tName)

            c = -1
            Do
                c = c + 1
                line(c) = sr.ReadLine
                ' NUL characters are removed one at a time until none remain, so the tag tests
                ' below see clean text.
                While line(c).IndexOf(ChrW(0)) > -1
                    line(c) = line(c).Remove(line(c).IndexOf(ChrW(0)), 1)
                End While

                ' The "> """ test admits only non-empty strings. Label lines, starting with this
                ' tag line, are collected until the next "[#" line, which stays in line(c) and is
                ' tested by the checks below in the same pass.
                If line(c).StartsWith("[#L]") And line(c) > "" Then
                    ReDim LabelList(100)
                    d = 0
                    Do
                        ' The list grows like the line buffer, so a block of more than 16 labels
                        ' (6 lines each) still fits.
                        If d > LabelList.Length - 1 Then ReDim Preserve LabelList(d + 100)
                        LabelList(d) = line(c)
                        d = d + 1
                        line(c) = sr.ReadLine
                    Loop Until line(c).StartsWith("[#") And line(c) > ""
                End If

                ' The notes tab and text box are created once per form, so every later "[#N]"
                ' section is appended to the same text. Reading stops at the next "[#" line, left
                ' in line(c) for the following checks, or at end of file.
                If line(c).StartsWith("[#N]") And line(c) > "" Then

                    If NotesTab Is Nothing Then
                        NotesText = New TextBox
                        NotesText.Multiline = True
                        NotesText.Dock = DockStyle.Fill
                        NotesText.ScrollBars = ScrollBars.Vertical

                        NotesTab = New TabPage(INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "001013"))

                        NotesTab.Tag = "NOTE-TAB"

                        NotesTab.Controls.Add(NotesText)
                        TabControl1.Controls.Add(NotesTab)
                        mnuNotes.Checked = True
                    End If

                    Do
                        line(c) = sr.ReadLine()
                        If line(c).StartsWith("[#") And line(c) > "" Then
                            Exit Do
                        Else
                            NotesText.Text = NotesText.Text & line(c) & vbNewLine
                        End If
                    Loop While sr.Peek <> -1
                End If

                ' "[#T1" renames the first tab to the next line; any other "[#T" tag opens a new
                ' tab named by the next line, and the legend is refreshed when the second tab
                ' appears. Either way the header buffer restarts at slot 0 with the line after the
                ' title, and the series count t restarts.
                If line(c).StartsWith("[#T") And line(c) > "" Then
                    If line(c).StartsWith("[#T1") Then
                        line(c) = sr.ReadLine()
                        TabPages(0).Text = line(c)
                    Else
                        line(c) = sr.ReadLine()
                        AddTabPage(line(c))
                        If TabPages.Length = 2 Then
                            UpdateLegend()
                        End If
                    End If
                    t = 0
                    c = 0
                    line(c) = sr.ReadLine()
                End If

                ' A series block is a name line and then two "name=value" limit lines, lower first
                ' and upper second, matching the <= and >= tests of the colouring pass. The name,
                ' with "=" removed and NUL turned into "°", becomes a 100-pixel centred column in
                ' both lists. After c + 3, line(c) is the upper limit line, so no other tag
                ' matches until the next read.
                If line(c).StartsWith("[#1]") And line(c) > "" Then
                    line(c + 1) = sr.ReadLine()
                    line(c + 1) = line(c + 1).Replace(ChrW(0), "°")

                    line(c + 2) = sr.ReadLine()
                    line(c + 3) = sr.ReadLine()

                    temp2 = line(c + 2).Split("=")
                    ' The text after the first "=" is converted by RoVal; a limit line without "="
                    ' makes temp2(1) fail and ends the load through the Catch.
                    LimitValue(0) = RoVal(temp2(1))
                    If temp2(1).Trim = "-.-" Then LimitActive(0) = False Else LimitActive(0) = True

                    temp2 = line(c + 3).Split("=")
                    LimitValue(1) = RoVal(temp2(1))
                    If temp2(1).Trim = "-.-" Then LimitActive(1) = False Else LimitActive(1) = True

                    lwDataTables(lwDataTables.Length - 1).Columns.Add(line(c + 1).Replace("=", ""), 100, HorizontalAlignment.Center)

                    lwVirtualTables(lwDataTables.Length - 1).Columns.Add(line(c + 1).Replace("=", ""), 100, HorizontalAlignment.Center)

                    t = t + 1
                    c = c + 3

                    LimLMin = True
                End If


                ' Same layout as "[#1]", with limits stored in slots 2 and 3.
                If line(c).StartsWith("[#2]") And line(c) > "" Then
                    line(c + 1) = sr.ReadLine()
                    line(c + 1) = line(c + 1).Replace(ChrW(0), "°")

                    line(c + 2) = sr.ReadLine()
                    line(c + 3) = sr.ReadLine()

                    temp2 = line(c + 2).Split("=")
                    LimitValue(2) = RoVal(temp2(1))
                    If temp2(1).Trim = "-.-" Then LimitActive(2) = False Else LimitActive(2) = True

                    temp2 = line(c + 3).Split("=")
                    LimitValue(3) = RoVal(temp2(1))
                    If temp2(1).Trim = "-.-" Then LimitActive(3) = False Else LimitActive(3) = True

                    lwDataTables(lwDataTables.Length - 1).Columns.Add(line(c + 1).Replace("=", ""), 100, HorizontalAlignment.Center)

                    lwVirtualTables(lwDataTables.Length - 1).Columns.Add(line(c + 1).Replace("=", ""), 100, HorizontalAlignment.Center)

                    t = t + 1
                    c = c + 3

                    Lim1Min = True
                End If

                ' Same layout as "[#1]", with limits stored in slots 4 and 5.
                If line(c).StartsWith("[#3]") And line(c) > "" Then
                    line(c + 1) = sr.ReadLine()
                    line(c + 1) = line(c + 1).Replace(ChrW(0), "°")

                    line(c + 2) = sr.ReadLine()
                    line(c + 3) = sr.ReadLine()

                    temp2 = line(c + 2).Split("=")
                    LimitValue(4) = RoVal(temp2(1))
                    If temp2(1).Trim = "-.-" Then LimitActive(4) = False Else LimitActive(4) = True

                    temp2 = line(c + 3).Split("=")
                    LimitValue(5) = RoVal(temp2(1))
                    If temp2(1).Trim = "-.-" Then LimitActive(5) = False Else LimitActive(5) = True

                    lwDataTables(lwDataTables.Length - 1).Columns.Add(line(c + 1).Replace("=", ""), 100, HorizontalAlignment.Center)

                    lwVirtualTables(lwDataTables.Length - 1).Columns.Add(line(c + 1).Replace("=", ""), 100, HorizontalAlignment.Center)

                    t = t + 1
                    c = c + 3

                    Lim2Min = True
                End If

                ' Same layout as "[#1]", with limits stored in slots 6 and 7.
                If line(c).StartsWith("[#4]") And line(c) > "" Then
                    line(c + 1) = sr.ReadLine()
                    line(c + 1) = line(c + 1).Replace(ChrW(0), "°")

                    line(c + 2) = sr.ReadLine()
                    line(c + 3) = sr.ReadLine()

                    temp2 = line(c + 2).Split("=")
                    LimitValue(6) = RoVal(temp2(1))
                    If temp2(1).Trim = "-.-" Then LimitActive(6) = False Else LimitActive(6) = True

                    temp2 = line(c + 3).Split("=")
                    LimitValue(7) = RoVal(temp2(1))
                    If temp2(1).Trim = "-.-" Then LimitActive(7) = False Else LimitActive(7) = True

                    lwDataTables(lwDataTables.Length - 1).Columns.Add(line(c + 1).Replace("=", ""), 100, HorizontalAlignment.Center)

                    lwVirtualTables(lwDataTables.Length - 1).Columns.Add(line(c + 1).Replace("=", ""), 100, HorizontalAlignment.Center)

                    t = t + 1
                    c = c + 3

                    Lim3Min = True

                End If

                If line(c).StartsWith("[#D]") And line(c) > "" Then
                    ' The buffer is cut to the lines read so far, including this tag, and shown in
                    ' the table's header text box.
                    ReDim Preserve line(c)
                    txtDataHeader(txtDataHeader.Length - 1).Lines = line
                    lwDataTables(lwDataTables.Length - 1).BeginUpdate()
                    ' Rows are numbered from 1 and read until "[#/T", an empty line or end of
                    ' file. A row needs at least t + 2 tab-separated fields: with t = 2,
                    ' "a<TAB>b<TAB>1.2" (3 fields) is skipped. The number advances for each row
                    ' that passes, even if FillData does not add it.
                    c = 1
                    Do While sr.Peek > -1
                        s = sr.ReadLine()

                        If s.StartsWith("[#/T") Then Exit Do

                        If s = "" Then
                            Exit Do
                        End If
                        temp2 = s.Split(vbTab)

                        If temp2.Length >= t + 2 Then
                            FillData(temp2, c)
                            c = c + 1
                        End If
                    Loop

                    lwDataTables(lwDataTables.Length - 1).EndUpdate()

                    ' The virtual list gets no items here, only a size equal to the data list's
                    ' item count.
                    lwVirtualTables(lwDataTables.Length - 1).VirtualListSize = lwDataTables(lwDataTables.Length - 1).Items.Count

                    ' The rest of the table is skipped up to "[#/T" or end of file. If the row
                    ' loop stopped at "[#/T", s still holds it and this loop exits at once. An
                    ' "[#E]" line hands the reader to ShowSignature, which continues from sr's
                    ' current position.
                    Do While sr.Peek > -1

                        If s.StartsWith("[#/T") Then Exit Do

                        s = sr.ReadLine
                        If s.StartsWith("[#E]") Then
                            ShowSignature(sr)
                            CatchSignature = True
                        End If
                    Loop

                    ' From sub-item 3, each series present in this table checks one cell in series
                    ' order and moves d on by one. A value at or below an active lower limit, or
                    ' at or above an active upper limit, turns the cell red. Example: with limits
                    ' 10 and 50 for series 1, a sub-item 3 reading 55 is marked red, then series 2
                    ' checks sub-item 4.
                    For c = 0 To lwDataTables(lwDataTables.Length - 1).Items.Count - 1
                        Dim lvItem As ListViewItem
                        lvItem = lwDataTables(lwDataTables.Length - 1).Items(c)
                        For d = 3 To lwDataTables(lwDataTables.Length - 1).Columns.Count - 1
                            If LimLMin Then
                                If LimitActive(0) And RoVal(lvItem.SubItems(d).Text) <= LimitValue(0) Then
                                    lvItem.SubItems(d).BackColor = Color.Red
                                End If
                                If LimitActive(1) And RoVal(lvItem.SubItems(d).Text) >= LimitValue(1) Then
                                    lvItem.SubItems(d).BackColor = Color.Red
                                End If
                                d = d + 1
                            End If

                            If Lim1Min Then
                                If LimitActive(2) And RoVal(lvItem.SubItems(d).Text) <= LimitValue(2) Then
                                    lvItem.SubItems(d).BackColor = Color.Red
                                End If
                                If LimitActive(3) And RoVal(lvItem.SubItems(d).Text) >= LimitValue(3) Then
                                    lvItem.SubItems(d).BackColor = Color.Red
                                End If
                                d = d + 1
                            End If

                            If Lim2Min Then
                                If LimitActive(4) And RoVal(lvItem.SubItems(d).Text) <= LimitValue(4) Then
                                    lvItem.SubItems(d).BackColor = Color.Red
                                End If
                                If LimitActive(5) And RoVal(lvItem.SubItems(d).Text) >= LimitValue(5) Then
                                    lvItem.SubItems(d).BackColor = Color.Red
                                End If

                                d = d + 1
                            End If

                            If Lim3Min Then
                                If LimitActive(6) And RoVal(lvItem.SubItems(d).Text) <= LimitValue(6) Then
                                    lvItem.SubItems(d).BackColor = Color.Red
                                End If
                                If LimitActive(7) And RoVal(lvItem.SubItems(d).Text) >= LimitValue(7) Then
                                    lvItem.SubItems(d).BackColor = Color.Red
                                End If
                            End If
                        Next d
                        lvItem = Nothing
                    Next c

                    ' Clearing the flags lets the next table in the same file start with no
                    ' series.
                    LimLMin = False

                    Lim1Min = False

                    Lim2Min = False

                    Lim3Min = False

                    ShowChart(-1)

                    ' A fresh 51-slot header buffer, with c = -1 so the next pass stores at slot
                    ' 0.
                    ReDim line(50)
                    c = -1

                End If

                ' The next line is stored at c + 1 and a series block there writes up to c + 4,
                ' so the buffer grows before that room runs out. For example, with 51 slots and
                ' c = 47 it grows to 98 slots.
                If c >= line.Length - 4 Then
                    ReDim Preserve line(c + 50)
                End If

            Loop Until sr.Peek = -1

            ' Labels go to the chart once, after the whole file, and only if a "[#L]" block was
            ' found; a later block replaces an earlier one, since ReDim LabelList drops the old
            ' contents.
            If LabelList Is Nothing = False Then
                Chart1.ReadLabels(LabelList)
            End If

            sr.Close()

            ' The first tab is selected after loading, whichever tab was added last.
            TabControl1.SelectedIndex = 0
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' Any failure, including a malformed line, is logged; the form is then hidden, a
            ' localized message shown and the form closed, while the Finally block still closes
            ' the reader.
            SW21.Event_Logg(ex.Message, ex.StackTrace)

            Me.Visible = False
            MsgBox(INI.ReadLanguageFile(IniFile.Languagefile, "[form.Explorer]", "000020"))
            Me.Close()
        Finally
            ' Closed on every path, so a file that fails to load is not left open.
            If Not sr Is Nothing Then sr.Close()
            sr = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds one list row: the item text is the row number, and the first six fields at most
    ''' become sub-items. UseItemStyleForSubItems is False so the per-cell colours set by
    ''' ShowTextFile show. The row is added to the newest data table only when its first field has 6
    ''' to 10 characters, e.g. "12:30:05" (8) is kept and "1" is not. Errors are logged and lose
    ''' only that row, without stopping the load.
    ''' </summary>
    Private Sub FillData(ByRef Data() As String, ByVal Number As Integer)

        Dim lvA As New ListViewItem

        Try
            Dim c As Integer

            c = Data.Length

            lvA.Text = Number
            lvA.UseItemStyleForSubItems = False

            If c > 0 Then lvA.SubItems.Add(Data(0))
            If c > 1 Then lvA.SubItems.Add(Data(1))
            If c > 2 Then lvA.SubItems.Add(Data(2))
            If c > 3 Then lvA.SubItems.Add(Data(3))
            If c > 4 Then lvA.SubItems.Add(Data(4))
            If c > 5 Then lvA.SubItems.Add(Data(5))

            If Data(0).Length > 5 And Data(0).Length < 11 Then
                lwDataTables(lwDataTables.Length - 1).Items.Add(lvA)
            End If

        Catch ex As Exception
            SW21.Event_Logg(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Works like FillData, but keeps five fields at most as sub-items and adds the row without
    ''' checking the first field's length.
    ''' </summary>
    Private Sub FillData2(ByRef Data() As String, ByVal Number As Integer)
        Dim lvA As New ListViewItem

        Try
            Dim c As Integer

            c = Data.Length

            lvA.Text = Number
            lvA.UseItemStyleForSubItems = False

            If c > 0 Then lvA.SubItems.Add(Data(0))
            If c > 1 Then lvA.SubItems.Add(Data(1))
            If c > 2 Then lvA.SubItems.Add(Data(2))
            If c > 3 Then lvA.SubItems.Add(Data(3))
            If c > 4 Then lvA.SubItems.Add(Data(4))

            lwDataTables(lwDataTables.Length - 1).Items.Add(lvA)

        Catch ex As Exception
            SW21.Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub


End Class
