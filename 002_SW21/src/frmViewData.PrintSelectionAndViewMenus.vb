' Prints the selected data tab as plain text pages and handles this form's Info, Help, close,
' chart zoom and chart synchronisation menus. It also computes per-column statistics over a range
' of list rows. Both print handlers are PrintPage callbacks that keep their position in Static
' locals (cnt for the next line, PageNum for the page number) across the calls of one print job.
' They reset those locals when the job ends or fails. Each page is laid out as the tab's header
' text, then one line per list row, then ten blank lines, with a footer at the bottom margin. The
' six synchronisation items are enabled and disabled as a group, and DoSynchReset is the only
' shown code that re-enables them.
Imports System.Drawing.Printing
Imports RoChart.RoChart
Imports System.Text.RegularExpressions

Partial Public Class frmViewData
    Inherits System.Windows.Forms.Form

    'MARK: Print Funktions

    Private Sub pd_PrintSelectedPages(ByVal sender As Object, ByVal ev As Printing.PrintPageEventArgs)

        ' Prints the header text and every list row of the tab at TabControl1.SelectedIndex,
        ' limited to the FromPage..ToPage range of the printer settings. Tab index n reads element
        ' n - 1 of txtDataHeader and lwDataTables.
        Dim line As String
        Dim lineCount As Integer
        Dim numberOfLines As Integer
        Dim rightmargin As Single
        Dim yPos As Single = 0
        Dim linesPerPage As Single
        Dim topmargin As Single

        lineCount = 0
        rightmargin = ev.MarginBounds.Left
        topmargin = ev.MarginBounds.Top

        ' Static locals keep their values between the PrintPage events of one job: cnt is the
        ' index of the next logical line across header, rows and trailing blanks, and PageNum is
        ' the number printed in the footer.
        Static PageNum As Integer = 1
        Static cnt As Integer = 0
        Try
            numberOfLines = txtDataHeader(Me.TabControl1.SelectedIndex - 1).Lines.Length
            ' Two lines are held back for the footer. Example: a margin height of 1000 with a font
            ' height of 20 gives 50 - 2 = 48 body lines.
            linesPerPage = Math.Round(ev.MarginBounds.Height / printFont.GetHeight(ev.Graphics)) - 2
            ' Counts header lines, rows and the ten trailing blank lines. Example: 12 header lines
            ' and 300 rows at 48 lines per page give Ceiling(322 / 48) = 7 pages.
            Dim totalPages As Integer = Math.Ceiling((numberOfLines + lwDataTables(Me.TabControl1.SelectedIndex - 1).Items.Count + 10) / linesPerPage)

            If cnt = 0 Then
                PageNum = ev.PageSettings.PrinterSettings.FromPage
                cnt = CInt(linesPerPage * (PageNum - 1))
            End If
            ' Fills at most linesPerPage lines and stops early once the header, all rows and the
            ' ten blank lines have been printed.
            While lineCount < linesPerPage And cnt < numberOfLines + lwDataTables(Me.TabControl1.SelectedIndex - 1).Items.Count + 10
                If cnt < numberOfLines Then
                    line = txtDataHeader(Me.TabControl1.SelectedIndex - 1).Lines(cnt)
                    ' Tabs from the header text are printed as single spaces.
                    line = line.Replace(Chr(9), Chr(32))
                ElseIf cnt < numberOfLines + lwDataTables(Me.TabControl1.SelectedIndex - 1).Items.Count Then
                    'kompleten Datensatz drucken
                    cnt = cnt - numberOfLines
                    ' A row with no more than one subitem prints as a single space. Otherwise
                    ' subitems 1 and 2 are appended without a check, and subitems 3 to 6 are
                    ' appended only when present.
                    If (lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(cnt).SubItems.Count > 1) Then
                        ' The first column is printed as a four digit number, so "7" becomes
                        ' "0007". At most seven columns are printed.
                        line = Format(RoVal(lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(cnt).SubItems(0).Text), "0000")
                        line += "    " + lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(cnt).SubItems(1).Text
                        line += "    " + lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(cnt).SubItems(2).Text
                        If (lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(cnt).SubItems.Count > 3) Then
                            line += "    " + lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(cnt).SubItems(3).Text
                        End If
                        If (lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(cnt).SubItems.Count > 4) Then
                            line += "    " + lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(cnt).SubItems(4).Text
                        End If
                        If (lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(cnt).SubItems.Count > 5) Then
                            line += "    " + lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(cnt).SubItems(5).Text
                        End If
                        If (lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(cnt).SubItems.Count > 6) Then
                            line += "    " + lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(cnt).SubItems(6).Text
                        End If
                    Else
                        line = " "
                    End If
                    ' cnt was turned into a row index for the lookups above; adding numberOfLines
                    ' restores the logical line index before the loop increments it.
                    cnt += numberOfLines
                Else
                    ' Past the last row, cnt stays unchanged and an empty line is drawn. These are
                    ' the ten padding lines counted into totalPages.
                    cnt = cnt - (numberOfLines + lwDataTables(Me.TabControl1.SelectedIndex - 1).Items.Count)
                    'keine drucken
                    cnt = cnt + (numberOfLines + lwDataTables(Me.TabControl1.SelectedIndex - 1).Items.Count)
                    line = ""
                End If
                ' Lines are stacked downward from the top margin by one font height each, starting
                ' at the left margin held in rightmargin.
                yPos = topmargin + (lineCount * printFont.GetHeight(ev.Graphics))
                ev.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
                                    rightmargin, yPos, New StringFormat())
                lineCount += 1
                cnt += 1
            End While

            ' Footer on the bottom line of the margin area: the current date and time at the left,
            ' the page number centred, and the tab title right-aligned.
            line = Now.ToString
            yPos = ev.MarginBounds.Bottom - (printFont.GetHeight(ev.Graphics))
            ev.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
                                rightmargin, yPos, New StringFormat())
            ' Example: the second page of seven prints as "2/7", centred by subtracting half its
            ' measured width from the middle of the margin area.
            line = Format(PageNum, "0") + "/" + Format(totalPages, "0")
            Dim xPos As Single = ev.MarginBounds.Left + (ev.MarginBounds.Right - _
            ev.MarginBounds.Left) / 2 - (ev.Graphics.MeasureString(line, printFont).Width / 2)
            ev.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, xPos, yPos, New StringFormat())
            line = Me.TabControl1.SelectedTab.Text
            xPos = ev.MarginBounds.Right - ev.Graphics.MeasureString(line, printFont).Width
            ev.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, xPos, yPos, New StringFormat())
            PageNum += 1


            ' The end of the job depends on ToPage, not on whether data remains. Further pages
            ' then only get their blank lines and footer.
            If PageNum <= ev.PageSettings.PrinterSettings.ToPage Then
                ev.HasMorePages = True
                Return
            Else
                'Return to default value
                ev.HasMorePages = False
                cnt = 0
                PageNum = 1
            End If

        Catch ex As Exception
            ' After a failure, HasMorePages is left at its event value, and the statics are reset.
            Event_Logg(ex.Message, ex.StackTrace)

            ' The job ends here, so the next one starts from its first page.
            cnt = 0
            PageNum = 1
        End Try
    End Sub


    ''' <summary>
    ''' This uses the same layout as pd_PrintSelectedPages but prints only the selected rows. It
    ''' always starts at page 1 and ignores the page range. The rows are those selected in the
    ''' visible virtual list: under Mono the hidden data list never holds that selection.
    ''' </summary>
    Private Sub pd_PrintSelected(ByVal sender As Object, ByVal ev As Printing.PrintPageEventArgs)

        Dim line As String
        Dim lineCount As Integer
        Dim numberOfLines As Integer
        Dim rightmargin As Single
        Dim yPos As Single = 0
        Dim linesPerPage As Integer
        Dim topmargin As Single

        lineCount = 0
        rightmargin = ev.MarginBounds.Left
        topmargin = ev.MarginBounds.Top

        Static PageNum As Integer = 1
        Static cnt As Integer = 0
        Try
            numberOfLines = txtDataHeader(Me.TabControl1.SelectedIndex - 1).Lines.Length
            linesPerPage = Math.Round(ev.MarginBounds.Height / printFont.GetHeight(ev.Graphics)) - 2
            ' Uses the same line arithmetic as pd_PrintSelectedPages, with the count of selected
            ' rows in place of all rows. The page count therefore covers only header, selection
            ' and padding.
            Dim totalPages As Integer = Math.Ceiling((numberOfLines + lwVirtualTables(Me.TabControl1.SelectedIndex - 1).SelectedItems.Count + 10) / linesPerPage)

            ' cnt is not moved to a FromPage here, so the first page of every job begins at the
            ' first header line.
            While lineCount < linesPerPage And cnt < numberOfLines + lwVirtualTables(Me.TabControl1.SelectedIndex - 1).SelectedItems.Count + 10
                If cnt < numberOfLines Then
                    line = txtDataHeader(Me.TabControl1.SelectedIndex - 1).Lines(cnt)
                    line = line.Replace(Chr(9), Chr(32))
                ElseIf cnt < numberOfLines + lwVirtualTables(Me.TabControl1.SelectedIndex - 1).SelectedItems.Count Then
                    'kompleten Datensatz drucken
                    cnt = cnt - numberOfLines
                    ' SelectedItems(cnt) is indexed by position in the selection, so rows print in
                    ' selection order and not by their index in the list.
                    If (lwVirtualTables(Me.TabControl1.SelectedIndex - 1).SelectedItems(cnt).SubItems.Count > 1) Then
                        line = Format(RoVal(lwVirtualTables(Me.TabControl1.SelectedIndex - 1).SelectedItems(cnt).SubItems(0).Text), "0000")
                        line += "    " + lwVirtualTables(Me.TabControl1.SelectedIndex - 1).SelectedItems(cnt).SubItems(1).Text
                        line += "    " + lwVirtualTables(Me.TabControl1.SelectedIndex - 1).SelectedItems(cnt).SubItems(2).Text
                        If (lwVirtualTables(Me.TabControl1.SelectedIndex - 1).SelectedItems(cnt).SubItems.Count > 3) Then
                            line += "    " + lwVirtualTables(Me.TabControl1.SelectedIndex - 1).SelectedItems(cnt).SubItems(3).Text
                        End If
                        If (lwVirtualTables(Me.TabControl1.SelectedIndex - 1).SelectedItems(cnt).SubItems.Count > 4) Then
                            line += "    " + lwVirtualTables(Me.TabControl1.SelectedIndex - 1).SelectedItems(cnt).SubItems(4).Text
                        End If
                        If (lwVirtualTables(Me.TabControl1.SelectedIndex - 1).SelectedItems(cnt).SubItems.Count > 5) Then
                            line += "    " + lwVirtualTables(Me.TabControl1.SelectedIndex - 1).SelectedItems(cnt).SubItems(5).Text
                        End If
                        If (lwVirtualTables(Me.TabControl1.SelectedIndex - 1).SelectedItems(cnt).SubItems.Count > 6) Then
                            line += "    " + lwVirtualTables(Me.TabControl1.SelectedIndex - 1).SelectedItems(cnt).SubItems(6).Text
                        End If
                    Else
                        line = " "
                    End If
                    cnt += numberOfLines
                Else
                    cnt = cnt - (numberOfLines + lwVirtualTables(Me.TabControl1.SelectedIndex - 1).SelectedItems.Count)
                    'keine drucken
                    cnt = cnt + (numberOfLines + lwVirtualTables(Me.TabControl1.SelectedIndex - 1).SelectedItems.Count)
                    line = ""
                End If
                yPos = topmargin + (lineCount * printFont.GetHeight(ev.Graphics))
                ev.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
                                    rightmargin, yPos, New StringFormat())
                lineCount += 1
                cnt += 1
            End While

            line = Now.ToString
            yPos = ev.MarginBounds.Bottom - (printFont.GetHeight(ev.Graphics))
            ev.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, _
                                rightmargin, yPos, New StringFormat())
            line = Format(PageNum, "0") + "/" + Format(totalPages, "0")
            Dim xPos As Single = ev.MarginBounds.Left + (ev.MarginBounds.Right - _
            ev.MarginBounds.Left) / 2 - (ev.Graphics.MeasureString(line, printFont).Width / 2)
            ev.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, xPos, yPos, New StringFormat())
            line = Me.TabControl1.SelectedTab.Text
            xPos = ev.MarginBounds.Right - ev.Graphics.MeasureString(line, printFont).Width
            ev.Graphics.DrawString(line, printFont, System.Drawing.Brushes.Black, xPos, yPos, New StringFormat())
            PageNum += 1


            ' Printing continues while logical lines remain. Once the header, the selected rows
            ' and the ten blank lines have been consumed, the job ends and the statics are reset.
            If cnt < numberOfLines + lwVirtualTables(Me.TabControl1.SelectedIndex - 1).SelectedItems.Count + 10 Then
                ev.HasMorePages = True
                Return
            Else
                'Return to default value
                ev.HasMorePages = False
                cnt = 0
                PageNum = 1
            End If

        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)

            ' The job ends here, so the next one starts from its first page.
            cnt = 0
            PageNum = 1
        End Try
    End Sub
    Private Sub mnuInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInfo.Click
        ' The dialog is shown modelessly, so the user can keep working in this form while it is
        ' open.
        Dim dlg As New SplashScreen1
        dlg.Show()
    End Sub

    Private Sub mnuHelpIndex_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuHelpIndex.Click
        Try
            ' Opens the manual as the main window's Help does.
            Dim Manuals() As String = IO.Directory.GetFiles(Application.StartupPath + "\Manual", "IN-E-SW21V*.pdf")
            If Manuals.Length > 0 Then
                ' On Unix the path gets forward slashes and surrounding quotes and is passed to
                ' xdg-open. Elsewhere Process.Start opens the file with its associated program.
                If Environment.OSVersion.Platform = PlatformID.Unix Then Process.Start("xdg-open", """" & Manuals(0).Replace("\", "/") & """") Else Process.Start(Manuals(0))
            End If
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)

        End Try
    End Sub
    Private Sub frmViewData_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Try
            ' Asks only when AskToSaveCurrentFile is set. Yes saves and keeps the form open if
            ' FileSaveAs returns False. Cancel keeps the form open, and No closes without saving.
            If AskToSaveCurrentFile Then
                Dim retBox As MsgBoxResult
                Dim Result As Boolean
                Dim Prompt As String

                ' The prompt text comes from the language file, section "[form.frmViewData]", key
                ' "000001".
                Prompt = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000001")
                retBox = MsgBox(Prompt, MsgBoxStyle.YesNoCancel)

                If retBox = MsgBoxResult.Yes Then
                    Result = FileSaveAs()
                    If Result = False Then
                        e.Cancel = True
                    End If
                ElseIf retBox = MsgBoxResult.Cancel Then
                    e.Cancel = True
                End If
            End If
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub lwLogData_Invalidated(ByVal sender As Object, ByVal e As System.Windows.Forms.InvalidateEventArgs)

        ' Shows the wait cursor while the tab control holds more than one page.
        ' TabControl1_MouseDown sets it back to the default.
        If Me.TabControl1.Controls.Count > 1 Then Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

    End Sub

    Private Sub TabControl1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabControl1.MouseDown

        Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    Private Sub mnuShowHour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowHour.Click
        ' Each zoom item passes its own eZoomArea value to Chart1.ZoomArea and changes no menu
        ' state.
        Chart1.ZoomArea(eZoomArea.Hour)
    End Sub

    Private Sub mnuShowDay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowDay.Click
        Chart1.ZoomArea(eZoomArea.Day)
    End Sub

    Private Sub mnuShowWeek_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowWeek.Click
        Chart1.ZoomArea(eZoomArea.Week)
    End Sub

    Private Sub mnuShowMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowMonth.Click
        Chart1.ZoomArea(eZoomArea.Month)
    End Sub

    Private Sub mnuShowYear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShowYear.Click
        Chart1.ZoomArea(eZoomArea.Year)
    End Sub

    ''' <summary>
    ''' Each synchronisation item applies its mode and marks itself checked. It then disables all
    ''' six modes, so only one mode is active until mnuSynchReset, which it enables, calls
    ''' DoSynchReset.
    ''' </summary>
    Private Sub mnuSynchFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSynchFirst.Click
        Chart1.SynchGraph(eSynchMode.First)

        mnuSynchFirst.Checked = True

        mnuSynchFirst.Enabled = False
        mnuSynchHour.Enabled = False
        mnuSynchDay.Enabled = False
        mnuSynchWeek.Enabled = False
        mnuSynchMonth.Enabled = False
        mnuSynchYear.Enabled = False

        mnuSynchReset.Enabled = True

    End Sub

    Private Sub mnuSynchHour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSynchHour.Click
        Chart1.SynchGraph(eSynchMode.Hour)

        mnuSynchHour.Checked = True

        mnuSynchFirst.Enabled = False
        mnuSynchHour.Enabled = False
        mnuSynchDay.Enabled = False
        mnuSynchWeek.Enabled = False
        mnuSynchMonth.Enabled = False
        mnuSynchYear.Enabled = False

        mnuSynchReset.Enabled = True

    End Sub

    Private Sub mnuSynchDay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSynchDay.Click
        Chart1.SynchGraph(eSynchMode.Day)

        mnuSynchDay.Checked = True

        mnuSynchFirst.Enabled = False
        mnuSynchHour.Enabled = False
        mnuSynchDay.Enabled = False
        mnuSynchWeek.Enabled = False
        mnuSynchMonth.Enabled = False
        mnuSynchYear.Enabled = False

        mnuSynchReset.Enabled = True

    End Sub

    Private Sub mnuSynchWeek_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSynchWeek.Click
        Chart1.SynchGraph(eSynchMode.Week)

        mnuSynchWeek.Checked = True

        mnuSynchFirst.Enabled = False
        mnuSynchHour.Enabled = False
        mnuSynchDay.Enabled = False
        mnuSynchWeek.Enabled = False
        mnuSynchMonth.Enabled = False
        mnuSynchYear.Enabled = False

        mnuSynchReset.Enabled = True

    End Sub

    Private Sub mnuSynchMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSynchMonth.Click
        Chart1.SynchGraph(eSynchMode.Month)

        mnuSynchMonth.Checked = True

        mnuSynchFirst.Enabled = False
        mnuSynchHour.Enabled = False
        mnuSynchDay.Enabled = False
        mnuSynchWeek.Enabled = False
        mnuSynchMonth.Enabled = False
        mnuSynchYear.Enabled = False

        mnuSynchReset.Enabled = True

    End Sub

    Private Sub mnuSynchYear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSynchYear.Click
        Chart1.SynchGraph(eSynchMode.Year)

        mnuSynchYear.Checked = True

        mnuSynchFirst.Enabled = False
        mnuSynchHour.Enabled = False
        mnuSynchDay.Enabled = False
        mnuSynchWeek.Enabled = False
        mnuSynchMonth.Enabled = False
        mnuSynchYear.Enabled = False

        mnuSynchReset.Enabled = True

    End Sub

    ''' <summary>
    ''' Undoes the state set by any mnuSynch*_Click: the chart's synchronisation is reset, all six
    ''' modes are enabled and unchecked again, and Reset is disabled until a mode is chosen.
    ''' </summary>
    Private Sub DoSynchReset()

        Chart1.SynchReset()

        mnuSynchFirst.Enabled = True
        mnuSynchHour.Enabled = True
        mnuSynchDay.Enabled = True
        mnuSynchWeek.Enabled = True
        mnuSynchMonth.Enabled = True
        mnuSynchYear.Enabled = True

        mnuSynchFirst.Checked = False
        mnuSynchHour.Checked = False
        mnuSynchDay.Checked = False
        mnuSynchWeek.Checked = False
        mnuSynchMonth.Checked = False
        mnuSynchYear.Checked = False

        mnuSynchReset.Enabled = False

    End Sub

    Private Sub mnuSynchReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSynchReset.Click
        DoSynchReset()
    End Sub

    ''' <summary>
    ''' Computes, for rows First to Last inclusive, the max and min with their date and time, the
    ''' mean, the sample standard deviation, the count of numeric values and the mean kinetic
    ''' temperature of each value column. Subitem 0 is the index, 1 the date, 2 the time, and 3
    ''' onward the values. An empty table makes Items(0) throw, and Nothing is returned.
    ''' </summary>
    Private Function CalculateStatistik(ByRef Table As ListView, ByVal First As Integer, ByVal Last As Integer) As tsStatistik
        Dim I, J, K As Integer
        Dim Sum(3) As Double
        Dim WertCount As Integer
        Dim Menge As Double
        Dim Statistik As New tsStatistik
        Dim Varianz(3) As Double

        Try
            ' K is the number of value columns, taken from the first row, and each result array
            ' gets one slot per value column. Sum and Varianz are indexed by the same J.
            K = Table.Items(0).SubItems.Count - 3
            ReDim Statistik.MaxTime(K - 1)
            ReDim Statistik.MaxValue(K - 1)
            ReDim Statistik.MinTime(K - 1)
            ReDim Statistik.MinValue(K - 1)
            ReDim Statistik.Mittelwert(K - 1)
            ReDim Statistik.StdAbweichung(K - 1)
            ReDim Statistik.MKT(K - 1)
            ReDim Statistik.Length(K - 1)
            For J = 0 To K - 1
                ' Starting from the opposite extremes lets the first numeric value replace both
                ' the maximum and the minimum.
                Statistik.MaxValue(J) = Single.MinValue
                Statistik.MinValue(J) = Single.MaxValue
            Next
            For I = First To Last
                K = Table.Columns.Count - 3
                For J = 0 To K - 1
                    ' Cells that fail CheckFloat, such as empty or text cells, are skipped, so
                    ' Length(J) counts only numeric values. A strict comparison keeps the time of
                    ' the first row that reaches a tie.
                    If CheckFloat(Table.Items(I).SubItems(J + 3).Text) Then
                        If RoVal(Table.Items(I).SubItems(J + 3).Text) > Statistik.MaxValue(J) Then
                            Statistik.MaxValue(J) = RoVal(Table.Items(I).SubItems(J + 3).Text)
                            Statistik.MaxTime(J) = Table.Items(I).SubItems(1).Text + " " + Table.Items(I).SubItems(2).Text
                        End If
                        If RoVal(Table.Items(I).SubItems(J + 3).Text) < Statistik.MinValue(J) Then
                            Statistik.MinValue(J) = RoVal(Table.Items(I).SubItems(J + 3).Text)
                            Statistik.MinTime(J) = Table.Items(I).SubItems(1).Text + " " + Table.Items(I).SubItems(2).Text
                        End If

                        Sum(J) = Sum(J) + RoVal(Table.Items(I).SubItems(J + 3).Text)
                        Statistik.Length(J) += 1
                    End If
                Next
            Next
            For Each vBind As ColumnHeader In Table.Columns
                ' Only columns whose header contains a Celsius or Fahrenheit marker after its
                ' first character get a mean kinetic temperature, and vBind.Index - 3 maps the
                ' column to its value slot.
                If vBind.Text.IndexOf("°C") > 0 Or vBind.Text.IndexOf("0C") > 0 Then
                    Menge = 0
                    WertCount = 0
                    For I = First To Last
                        If CheckFloat(Table.Items(I).SubItems(vBind.Index).Text) Then
                            Dim cTest As Single = RoVal(Table.Items(I).SubItems(vBind.Index).Text)
                            ' Mean kinetic temperature: each reading is converted to kelvin with
                            ' the 273.16 offset and summed as Exp(-ACT_ENERGY / (GAS_CONST * T)).
                            ' The result is -ACT_ENERGY / GAS_CONST / Ln(mean of those terms),
                            ' converted back to degrees.
                            Menge = Menge + Math.Exp((-ACT_ENERGY) / (GAS_CONST * (RoVal(Table.Items(I).SubItems(vBind.Index).Text) + 273.16)))
                            WertCount += 1
                        End If
                    Next
                    ' With no numeric cell in the range, Menge / WertCount is 0 / 0, which is NaN,
                    ' so the MKT becomes NaN and no exception is raised.
                    Statistik.MKT(vBind.Index - 3) = ((-ACT_ENERGY) / GAS_CONST / Math.Log(Menge / WertCount)) - 273.16
                ElseIf vBind.Text.IndexOf("°F") > 0 Or vBind.Text.IndexOf("0F") > 0 Then
                    Menge = 0
                    WertCount = 0
                    For I = First To Last
                        If CheckFloat(Table.Items(I).SubItems(vBind.Index).Text) Then
                            ' Fahrenheit readings are turned into Celsius with (F - 32) / 1.8
                            ' before the same sum, and the result is converted back with * 1.8 +
                            ' 32.
                            Menge = Menge + Math.Exp((-ACT_ENERGY) / (GAS_CONST * (((RoVal(Table.Items(I).SubItems(vBind.Index).Text) - 32) / 1.8) + 273.16)))
                            WertCount = WertCount + 1
                        End If
                    Next
                    Statistik.MKT(vBind.Index - 3) = ((((-ACT_ENERGY) / GAS_CONST / Math.Log(Menge / WertCount)) - 273.16) * 1.8) + 32
                End If
            Next
            For J = 0 To Statistik.Mittelwert.Length - 1
                ' A column with no numeric values gives 0 / 0, so its mean is NaN.
                Statistik.Mittelwert(J) = Sum(J) / Statistik.Length(J)
            Next
            For I = First To Last
                K = Table.Items(I).SubItems.Count - 3
                For J = 0 To K - 1
                    If CheckFloat(Table.Items(I).SubItems(J + 3).Text) Then
                        Varianz(J) = Varianz(J) + (Math.Abs(RoVal(Table.Items(I).SubItems(J + 3).Text) - Statistik.Mittelwert(J)) ^ 2)
                    End If
                Next
            Next
            For J = 0 To Statistik.Mittelwert.Length - 1
                ' Sample standard deviation divides by Length - 1. Example: 2, 4 and 6 have a mean
                ' of 4 and squared deviations summing to 8, so Sqrt(8 / 2) = 2. A single value
                ' gives 0 / 0, which is NaN.
                Statistik.StdAbweichung(J) = Math.Sqrt(Varianz(J) / (Statistik.Length(J) - 1))
            Next
            Return Statistik
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
            Return Nothing
        End Try
    End Function

    Private Function CheckFloat(ByVal Konst As String) As Boolean
        Try
            ' Accepts an optional minus, digits, and an optional separator followed by digits:
            ' "12", "-3,5" and "1.25" pass, while "+1", ".5", "1e3" and "" do not. Surrounding
            ' spaces are trimmed first. A Nothing argument throws on Trim, is logged, and the
            ' function returns False.
            CheckFloat = System.Text.RegularExpressions.Regex.IsMatch(Konst.Trim, "^-?[\d]+([\.|,][\d]+)?$")
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)

        End Try
    End Function

End Class
