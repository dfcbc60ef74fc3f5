' Implements the menu and toolbar handlers of the data viewer, the building of its tabs, and
' saving its contents as text. Each data table gets one tab holding a virtual ListView that shows
' rows kept in a parallel hidden ListView, with a header TextBox above it; AddTabPage grows these
' parallel arrays together, so one index names the same table in all of them. SaveChartToFile
' writes chart labels, notes, headers and rows in a marker-based section format, and FileSaveAs
' picks the target name before calling it. GetHeaderInfo reads device and process details from
' lines that follow marker lines. Errors are caught in each method and passed to Event_Logg rather
' than rethrown.
Imports System.IO
Imports C1.Win.C1Chart
Imports System.Text

Partial Public Class frmViewData
    Inherits System.Windows.Forms.Form

#Region "Variables for each Tab"

    'Every Tab represent a Table within the File

    'Every Tab contains a ListView with the Data

    'and for a VirtualList

    'The HeaderData

#End Region

    Private Sub mnuPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrint.Click
        Try
            ' The Tag set on each tab page chooses the print routine; tabs with any other Tag
            ' print nothing. The menu passes True to PrintText, while the toolbar print button
            ' passes False for the same tabs.
            If TabControl1.SelectedTab.Tag = "DATA-TAB" Then
                PrintTable()
            ElseIf TabControl1.SelectedTab.Tag = "NOTE-TAB" Then
                PrintText(True, TabControl1.SelectedTab.Tag)
            ElseIf TabControl1.SelectedTab.Tag = "STA-TAB" Then
                PrintText(True, TabControl1.SelectedTab.Tag)
            ElseIf TabControl1.SelectedTab.Tag = "SIG-TAB" Then
                PrintText(True, TabControl1.SelectedTab.Tag)
            ElseIf TabControl1.SelectedTab.Tag = "CHART-TAB" Then
                PrintChart()
            End If
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub mnuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClose.Click
        Me.Close()
    End Sub

    'Show the Toolbar
    Private Sub mnuShowToolbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowToolbar.Click
        ' Both branches set button 3 to Pushed, so only the menu check mark and the toolbar's
        ' visibility change between clicks.
        If mnuShowToolbar.Checked = True Then
            mnuShowToolbar.Checked = False
            ToolBar1.Visible = False
            ToolBar1.Buttons(3).Pushed = True
        Else
            mnuShowToolbar.Checked = True
            ToolBar1.Visible = True
            ToolBar1.Buttons(3).Pushed = True
        End If
    End Sub

    Private Sub mnuLegendTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLegendTop.Click
        ' The legend menu items act as a radio group: each handler checks only its own item and
        ' clears the other four.
        Chart1.Legend.Compass = CompassEnum.North
        Chart1.Legend.Visible = True

        mnuLegendTop.Checked = True
        mnuLegendBottom.Checked = False
        mnuLegendLeft.Checked = False
        mnuLegendRight.Checked = False
        mnuLegendHide.Checked = False
    End Sub

    Private Sub mnuLegendBottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLegendBottom.Click
        Chart1.Legend.Compass = CompassEnum.South
        Chart1.Legend.Visible = True

        mnuLegendTop.Checked = False
        mnuLegendBottom.Checked = True
        mnuLegendLeft.Checked = False
        mnuLegendRight.Checked = False
        mnuLegendHide.Checked = False
    End Sub

    Private Sub mnuLegendLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLegendLeft.Click
        Chart1.Legend.Compass = CompassEnum.West
        Chart1.Legend.Visible = True

        mnuLegendTop.Checked = False
        mnuLegendBottom.Checked = False
        mnuLegendLeft.Checked = True
        mnuLegendRight.Checked = False
        mnuLegendHide.Checked = False
    End Sub

    Private Sub mnuLegendRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLegendRight.Click
        Chart1.Legend.Compass = CompassEnum.East
        Chart1.Legend.Visible = True

        mnuLegendTop.Checked = False
        mnuLegendBottom.Checked = False
        mnuLegendLeft.Checked = False
        mnuLegendRight.Checked = True
        mnuLegendHide.Checked = False
    End Sub

    Private Sub mnuLegendHide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLegendHide.Click
        ' Only visibility is changed here; the last Compass is kept and is reused when one of the
        ' position items shows the legend again.
        Chart1.Legend.Visible = False

        mnuLegendTop.Checked = False
        mnuLegendBottom.Checked = False
        mnuLegendLeft.Checked = False
        mnuLegendRight.Checked = False
        mnuLegendHide.Checked = True
    End Sub

    'Show the Second Yxis
    Private Sub mnuYAxis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuYAxis.Click
        ' The check mark follows the state of the second axis, so every click flips both the check
        ' mark and the axis.
        If mnuYAxis.Checked = True Then
            mnuYAxis.Checked = False
            Chart1.HideY2Axis()
        Else
            mnuYAxis.Checked = True
            Chart1.ShowY2Axis()
        End If
    End Sub

    'Turn AutoScale on and off
    Private Sub mnuScaleManual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuScaleManual.Click
        ' Flips manual scaling and passes the new check state to the chart, so the menu check mark
        ' always matches the argument last passed to ScaleManual.
        If mnuScaleManual.Checked = False Then
            mnuScaleManual.Checked = True
            Chart1.ScaleManual(True)
        Else
            mnuScaleManual.Checked = False
            Chart1.ScaleManual(False)
        End If
    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' The tags are tested one after another in separate If blocks, so each click runs only the
        ' block whose tag matches.
        If e.Button.Tag = "tbbZoomBack" Then Chart1.ZoomBack()
        If e.Button.Tag = "tbbZoomNext" Then Chart1.ZoomNext()

        If e.Button.Tag = "tbbPointer" Then
            ' Pointer, roller and magnifier behave as a radio group. Clicking the pushed pointer
            ' again cannot release it, so one of the three tools is always selected.
            If e.Button.Pushed = True Then
                tbbLupe.Pushed = False
                tbbShowRoller.Pushed = False
                Chart1.Util = RoChart.RoChart.eUtil.Selector
            Else
                tbbPointer.Pushed = True
            End If
        End If

        If e.Button.Tag = "tbbShowRoller" Then
            ' Releasing the roller or the magnifier by clicking it again falls back to the pointer
            ' and the Selector tool.
            If e.Button.Pushed = True Then
                tbbPointer.Pushed = False
                tbbLupe.Pushed = False
                Chart1.Util = RoChart.RoChart.eUtil.Roller
            Else
                tbbPointer.Pushed = True
                Chart1.Util = RoChart.RoChart.eUtil.Selector
            End If
        End If

        If e.Button.Tag = "tbbLupe" Then
            If e.Button.Pushed = True Then
                tbbPointer.Pushed = False
                tbbShowRoller.Pushed = False
                Chart1.Util = RoChart.RoChart.eUtil.Magnifier
            Else
                tbbPointer.Pushed = True
                Chart1.Util = RoChart.RoChart.eUtil.Selector
            End If
        End If

        If e.Button.Tag = "tbbDefaultView" Then Chart1.ZoomInit()

        If e.Button.Tag = "tbbPrint" Then
            If TabControl1.SelectedTab.Tag = "DATA-TAB" Then
                PrintTable()
            ElseIf TabControl1.SelectedTab.Tag = "NOTE-TAB" Then
                PrintText(False, TabControl1.SelectedTab.Tag)
            ElseIf TabControl1.SelectedTab.Tag = "STA-TAB" Then
                PrintText(False, TabControl1.SelectedTab.Tag)
            ElseIf TabControl1.SelectedTab.Tag = "SIG-TAB" Then
                PrintText(False, TabControl1.SelectedTab.Tag)
            ElseIf TabControl1.SelectedTab.Tag = "CHART-TAB" Then
                PrintChart()
            End If
        End If

        ' Scrolling is ignored until the chart has at least one earlier view, for example after
        ' zooming in; at the starting view both scroll buttons do nothing.
        If Chart1.PreviousViewCount > 0 Then
            If e.Button.Tag = "tbbScrollLeft" Then
                Chart1.ScrollArea(RoChart.RoChart.eScrollDirection.LEFT)
            End If
            If e.Button.Tag = "tbbScrollRight" Then
                Chart1.ScrollArea(RoChart.RoChart.eScrollDirection.RIGHT)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows everything the reader has not yet consumed, from its current position to the end, as
    ''' the signature text. The caller must have read up to the signature, because this loop takes
    ''' all the remaining lines.
    ''' </summary>
    Private Sub ShowSignature(ByRef Reader As StreamReader)
        Dim sSignature As New StringBuilder

        Try
            'create signature tab page if it does not exist
            If SignatureTab Is Nothing Then
                SignatureText = New TextBox
                SignatureText.Multiline = True
                SignatureText.Dock = DockStyle.Fill
                SignatureText.ReadOnly = True
                SignatureText.BackColor = Color.White
                SignatureText.ScrollBars = ScrollBars.Vertical
                SignatureText.Font = New Font("Courier New", 8.25!, FontStyle.Regular, GraphicsUnit.Point, 0)
                SignatureTab = New TabPage(INI.ReadLanguageFile(Languagefile, "[form.frmViewData]", "000602"))
                SignatureTab.Tag = "SIG-TAB"
                SignatureTab.Controls.Add(SignatureText)
                TabControl1.Controls.Add(SignatureTab)
            End If

            'get all remaining rows
            While Reader.Peek > -1
                ' ReadLine drops line endings, so CR LF is appended again to keep the line breaks
                ' in the multiline TextBox. Peek returns -1 at end of stream, which ends the loop.
                sSignature.Append(Reader.ReadLine() & Chr(13) & Chr(10))
            End While

            'show signature
            SignatureText.Text = sSignature.ToString
            ' Brings the signature tab to the front after it is filled.
            TabControl1.SelectedTab = SignatureTab
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the user confirms the dialog and False when it is cancelled. True is set
    ''' before SaveChartToFile runs, and that method catches its own errors, so True means a name
    ''' was chosen, not that the write succeeded.
    ''' </summary>
    Private Function FileSaveAs() As Boolean
        Try
            Dim sFileName As String

            SaveFileDialog1.FileName = ""
            SaveFileDialog1.DefaultExt = "xls"
            SaveFileDialog1.AddExtension = True
            SaveFileDialog1.Filter = "*.XLS|*.XLS"
            ' Keeps only the part after the last backslash as the suggested name. For example,
            ' "C:\data\run1.log" gives "run1.log", the ".log" is then removed to give "run1", and
            ' the dialog adds the default extension to make "run1.xls".
            sFileName = CurrentFileName.Split("\")(CurrentFileName.Split("\").Length - 1)
            If sFileName.ToLower.EndsWith(".log") = True Then
                sFileName = sFileName.Remove(sFileName.Length - 4, 4)
            End If
            SaveFileDialog1.FileName = sFileName
            If SaveFileDialog1.ShowDialog = DialogResult.OK Then
                FileSaveAs = True
                SaveChartToFile(SaveFileDialog1.FileName)
                ' The window title and CurrentFileName switch to the new file, so later saves and
                ' prompts refer to it.
                sFileName = SaveFileDialog1.FileName.Split("\")(SaveFileDialog1.FileName.Split("\").Length - 1)
                Me.Text = INI.ReadLanguageFile(Languagefile, "[form.frmViewData]", "000003") & " - " & sFileName
                CurrentFileName = SaveFileDialog1.FileName
            Else
                FileSaveAs = False
            End If
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Supplies rows to a virtual ListView from the hidden ListView with the same index; the
    ''' sender's Tag holds that index, set in AddTabPage. An index past the end returns row 0. If
    ''' the hidden list is empty, Items(0) throws, and the Catch logs it.
    ''' </summary>
    Private Sub listView1_RetrieveVirtualItem(ByVal sender As Object, ByVal e As System.Windows.Forms.RetrieveVirtualItemEventArgs)
        Try
            If e.ItemIndex < lwDataTables(sender.tag).Items.Count Then
                e.Item = lwDataTables(sender.tag).Items(e.ItemIndex)
            Else
                e.Item = lwDataTables(sender.tag).Items(0)
            End If
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Adds one data table tab. ReDim Preserve X(X.Length) raises the upper bound by one, so a
    ''' first call makes one slot at index 0, and each later call adds one slot to every array at
    ''' the same new index.
    ''' </summary>
    Private Sub AddTabPage(ByVal Name As String)
        Try
            'Create TabPage
            If TabPages Is Nothing Then
                ReDim TabPages(0)
                ReDim lwDataTables(0)
                ReDim txtDataHeader(0)
                ReDim lwVirtualTables(0)
            Else
                ReDim Preserve TabPages(TabPages.Length)
                ReDim Preserve lwDataTables(lwDataTables.Length)
                ReDim Preserve txtDataHeader(txtDataHeader.Length)
                ReDim Preserve lwVirtualTables(lwVirtualTables.Length)
            End If
            Dim iIndex As Integer = TabPages.Length - 1
            TabPages(iIndex) = New TabPage(Name)
            TabPages(iIndex).Tag = "DATA-TAB"

            lwVirtualTables(iIndex) = New ListView
            ' This Tag is the index that listView1_RetrieveVirtualItem uses to find the matching
            ' hidden list.
            lwVirtualTables(iIndex).Tag = iIndex
            lwVirtualTables(iIndex).VirtualMode = True
            ' A size of 0 means the virtual list asks for no rows until VirtualListSize is raised
            ' to match the hidden list.
            lwVirtualTables(iIndex).VirtualListSize = 0
            lwVirtualTables(iIndex).Dock = DockStyle.Fill
            lwVirtualTables(iIndex).FullRowSelect = True
            lwVirtualTables(iIndex).GridLines = True
            lwVirtualTables(iIndex).View = View.Details
            lwVirtualTables(iIndex).Columns.Add(INI.ReadLanguageFile(Languagefile, "[form.frmViewData]", "001200"), 50, HorizontalAlignment.Center) 'Nr.
            lwVirtualTables(iIndex).Columns.Add(INI.ReadLanguageFile(Languagefile, "[form.frmViewData]", "001201"), 80, HorizontalAlignment.Center) 'Datum
            lwVirtualTables(iIndex).Columns.Add(INI.ReadLanguageFile(Languagefile, "[form.frmViewData]", "001202"), 80, HorizontalAlignment.Center) 'Uhrzeit
            AddHandler lwVirtualTables(iIndex).RetrieveVirtualItem, AddressOf listView1_RetrieveVirtualItem

            ' This list is never placed on the tab. It holds the real items that the virtual list
            ' displays and that SaveChartToFile writes. Its three columns match the virtual
            ' list's.
            lwDataTables(iIndex) = New ListView
            lwDataTables(iIndex).Dock = DockStyle.Fill
            lwDataTables(iIndex).FullRowSelect = True
            lwDataTables(iIndex).GridLines = True
            lwDataTables(iIndex).View = View.Details
            lwDataTables(iIndex).Columns.Add(INI.ReadLanguageFile(Languagefile, "[form.frmViewData]", "001200"), 50, HorizontalAlignment.Center) 'Nr.
            lwDataTables(iIndex).Columns.Add(INI.ReadLanguageFile(Languagefile, "[form.frmViewData]", "001201"), 80, HorizontalAlignment.Center) 'Datum
            lwDataTables(iIndex).Columns.Add(INI.ReadLanguageFile(Languagefile, "[form.frmViewData]", "001202"), 80, HorizontalAlignment.Center) 'Uhrzeit

            'Place the DataTable to TabPage
            TabPages(iIndex).Controls.Add(lwVirtualTables(iIndex))
            ' Windows Forms docks controls in reverse order of adding, so the header TextBox,
            ' added last, sits at the top edge. The splitter below it lets the user resize the
            ' header, and the Fill list takes the rest.
            Dim spl As New Splitter
            spl.Dock = DockStyle.Top
            TabPages(iIndex).Controls.Add(spl)

            'Create DataHeader to TabPage
            txtDataHeader(iIndex) = New TextBox
            txtDataHeader(iIndex).Dock = DockStyle.Top
            txtDataHeader(iIndex).Height = 200
            txtDataHeader(iIndex).Multiline = True
            txtDataHeader(iIndex).ReadOnly = True
            txtDataHeader(iIndex).BackColor = Color.White
            txtDataHeader(iIndex).ScrollBars = ScrollBars.Vertical
            ' Whether the header shows comes from the stored view settings; a hidden header is
            ' still filled and saved.
            txtDataHeader(iIndex).Visible = IniFile.StrViewData.ShowHeader

            'Place the DataHeader to TabPage
            TabPages(iIndex).Controls.Add(txtDataHeader(iIndex))

            'Add TabPage to TabControl
            TabControl1.TabPages.Add(TabPages(iIndex))
            ' Removing and adding the statistics, notes and signature tabs again moves them behind
            ' the new data tab. This keeps the data tabs first, in the order they were created.
            If StatisticTab IsNot Nothing Then
                TabControl1.Controls.Remove(StatisticTab)
                TabControl1.Controls.Add(StatisticTab)
            End If
            If NotesTab IsNot Nothing Then
                TabControl1.Controls.Remove(NotesTab)
                TabControl1.Controls.Add(NotesTab)
            End If
            If SignatureTab IsNot Nothing Then
                TabControl1.Controls.Remove(SignatureTab)
                TabControl1.Controls.Add(SignatureTab)
            End If
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Writes in this order: labels under [#L], notes under [#N], then each table. When there is
    ''' more than one table, each one is enclosed in [#Tn] and [#/Tn] markers with its tab title,
    ''' numbered from 1. With a single table no markers are written, and only its header lines and
    ''' rows appear.
    ''' </summary>
    Private Sub SaveChartToFile(ByVal FileName As String)
        Dim iGroupIndex As Integer
        Dim iLabelIndex As Integer = 0
        Dim iSeriesIndex As Integer
        Dim iLabelSeriesIndex As Integer
        Dim Writer As StreamWriter
        Dim Fi As System.IO.FileInfo
        Dim sLine As String
        Dim LvItem As ListViewItem

        Try
            Cursor = Cursors.WaitCursor
            Fi = New FileInfo(FileName)
            ' In VB True is -1, so -(Fi.Exists) is 1 for an existing file and 0 otherwise.
            ' ReadOnly is also 1, so the And is nonzero only for an existing read-only file. For
            ' example, attributes 33 (ReadOnly plus Archive) give 33 And 1 And 1 = 1, which
            ' refuses the save.
            If CBool(CInt(Fi.Attributes) And FileAttributes.ReadOnly And -(Fi.Exists)) Then
                MsgBox(INI.ReadLanguageFile(Languagefile, "[form.frmViewData]", "003000"))
                Cursor = Cursors.Default
                Exit Sub
            End If
            ' False overwrites any existing file, and the text is written in the system default
            ' encoding.
            Writer = New StreamWriter(FileName, False, System.Text.Encoding.Default)
            If Chart1.ChartLabels.LabelsCollection.Count > 0 Then
                Writer.WriteLine("[#L]" & "[" & INI.ReadLanguageFile(Languagefile, "[form.frmViewData]", "001012") & "]")
                For iLabelIndex = 0 To CInt(Chart1.ChartLabels.LabelsCollection.Count - 1)
                    'Get GroupIndex from Label
                    iGroupIndex = Chart1.ChartLabels(iLabelIndex).AttachMethodData.GroupIndex
                    'Get SeriesIndex from Label
                    iSeriesIndex = Chart1.ChartLabels(iLabelIndex).AttachMethodData.SeriesIndex
                    ' Index encodes where the label is attached. Series -1 gives -1, or -2 when
                    ' the group is 1. Otherwise group 0 gives 0 and any other group gives 1. For
                    ' example, a label on series 2 of group 1 is saved with Index=1.
                    If iSeriesIndex = -1 Then
                        iLabelSeriesIndex = -1
                        If iGroupIndex = 1 Then iLabelSeriesIndex = -2
                    Else
                        If iGroupIndex = 0 Then
                            iLabelSeriesIndex = 0
                        Else
                            iLabelSeriesIndex = 1
                        End If
                    End If
                    Writer.WriteLine("Index=" & iLabelSeriesIndex)
                    Writer.WriteLine("Orientation=" & CInt(Chart1.ChartLabels(iLabelIndex).Compass))
                    Writer.WriteLine("Text=" & Chart1.ChartLabels(iLabelIndex).Text)
                    ' X is stored as an OLE automation date and written as a date string. Y is
                    ' rounded to three decimals, so 12.3456 becomes "12.346".
                    Writer.WriteLine("XPos=" & Format(Date.FromOADate(Chart1.ChartLabels(iLabelIndex).AttachMethodData.X), ""))
                    Writer.WriteLine("YPos=" & Format(Chart1.ChartLabels(iLabelIndex).AttachMethodData.Y, "0.000"))
                    Writer.WriteLine("")
                Next
            End If
            'Save the Notes
            If NotesText IsNot Nothing Then
                ' Notes are written only when the notes tab exists and holds text.
                If NotesText.Text <> "" Then
                    Writer.WriteLine("[#N]" & INI.ReadLanguageFile(Languagefile, "[form.frmViewData]", "001013"))
                    Writer.WriteLine(NotesText.Text)
                    Writer.WriteLine("")
                End If
            End If
            For iTabIndex As Integer = 0 To lwDataTables.Length - 1
                If lwDataTables.Length > 1 Then
                    Writer.WriteLine("[#T" & Format(iTabIndex + 1, "0") & "]")
                    Writer.WriteLine(TabPages(iTabIndex).Text)
                    Writer.WriteLine("")
                End If
                For iCount As Integer = 0 To txtDataHeader(iTabIndex).Lines.Length - 1
                    Writer.WriteLine(txtDataHeader(iTabIndex).Lines(iCount))
                Next iCount
                For Each LvItem In lwDataTables(iTabIndex).Items
                    ' Column 0, the row number, is not written. Columns 1 to 6 are written, each
                    ' behind a tab, depending on how many columns the table has.
                    sLine = LvItem.SubItems(1).Text
                    sLine = sLine & vbTab & LvItem.SubItems(2).Text
                    ' A table with the three default columns writes only the date and time. Each
                    ' extra column, up to column index 6, adds one more tab-separated value.
                    If lwDataTables(iTabIndex).Columns.Count >= 4 Then
                        sLine = sLine & vbTab & LvItem.SubItems(3).Text
                    End If
                    If lwDataTables(iTabIndex).Columns.Count >= 5 Then
                        sLine = sLine & vbTab & LvItem.SubItems(4).Text
                    End If
                    If lwDataTables(iTabIndex).Columns.Count >= 6 Then
                        sLine = sLine & vbTab & LvItem.SubItems(5).Text
                    End If
                    If lwDataTables(iTabIndex).Columns.Count >= 7 Then
                        sLine = sLine & vbTab & LvItem.SubItems(6).Text
                    End If
                    Writer.WriteLine(sLine)
                Next
                If lwDataTables.Length > 1 Then
                    Writer.WriteLine("[#/T" & Format(iTabIndex + 1, "0") & "]")
                    Writer.WriteLine("")
                End If
            Next iTabIndex
            ' AskToSaveCurrentFile is cleared only when the whole write completes; a failed save
            ' leaves the unsaved state as it was.
            Writer.Close()
            Cursor = Cursors.Default
            AskToSaveCurrentFile = False
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
            ' Closed here too, so a failed save does not keep the file locked.
            If Not Writer Is Nothing Then Writer.Close()
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Searches every line for the markers [#I], [#P] and [#S] and reads values from the lines that
    ''' follow each one. Any field whose marker is absent keeps the value from the first assignment.
    ''' Any exception, for example a missing following line or an interval that cannot be parsed,
    ''' logs the error and returns Nothing, even if some fields were already filled.
    ''' </summary>
    Private Function GetHeaderInfo(ByRef Lines() As String) As tsHeaderInfo
        Dim sLine() As String
        Dim iCount As Integer

        Try
            GetHeaderInfo = Nothing
            For iCount = 0 To Lines.Length - 1
                If Lines(iCount).StartsWith("[#I]") And Lines(iCount) > "" Then
                    ' The line right after [#I] gives the device name, and the line right after
                    ' [#P] gives the process name, each trimmed.
                    GetHeaderInfo.DeviceName = Lines(iCount + 1).Trim
                End If
                If Lines(iCount).StartsWith("[#P]") And Lines(iCount) > "" Then
                    GetHeaderInfo.ProzessName = Lines(iCount + 1).Trim
                End If

                If Lines(iCount).StartsWith("[#S]") And Lines(iCount) > "" Then
                    ' Under [#S] the values come from fixed offsets. Line +1 gives the version, +2
                    ' the serial number, +4 the interval, and +5 the probe info; line +3 is
                    ' skipped. Each value is the text after the first "=", so anything after a
                    ' second "=" is lost.
                    sLine = Lines(iCount + 1).Split("=")
                    GetHeaderInfo.DeviceVersion = sLine(1).Trim
                    sLine = Lines(iCount + 2).Split("=")
                    GetHeaderInfo.DeviceSerialNr = sLine(1).Trim
                    sLine = Lines(iCount + 4).Split("=")
                    ' TimeSpan.Parse needs a value such as "00:00:10", which gives an interval of
                    ' 10 seconds.
                    GetHeaderInfo.Interval = TimeSpan.Parse(sLine(1).Trim)
                    ' The probe line is optional. It is read only when it exists and contains an
                    ' "=", so shorter headers still parse.
                    If Lines.Length > iCount + 5 Then
                        sLine = Lines(iCount + 5).Split("=")
                        If sLine.Length > 1 Then
                            GetHeaderInfo.ProbeInfo = sLine(1).Trim
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
            GetHeaderInfo = Nothing
        End Try
    End Function

End Class
