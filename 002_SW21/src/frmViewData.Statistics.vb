' Computes per-channel statistics over the form's data list views and shows them as text in a
' statistics tab that is created on first use. CalculateStatistik makes two passes over the rows
' inside a time window. The first pass collects counts, minimum and maximum with their timestamps,
' and sums for the mean and the mean kinetic temperature. The second pass sums squared deviations
' from those means. GenerateStatistik builds header lines and one block per value column from a
' row-range overload, then hands the line array to AddAlarmStatistic, which appends a block for
' each run of red-marked cells and a total per column. The finished lines replace the tab's text.
Imports System.Windows.Forms
Imports C1.Win.C1Chart


Partial Public Class frmViewData
    Inherits System.Windows.Forms.Form

#Region " Deklarationen "
    Private d As Integer
    Private f As Integer

#End Region




#Region " Statistikberechnung "
    ''' <summary>
    ''' Calculates the statistic data and returns it as tsStatistik
    ''' </summary>
    Private Function CalculateStatistik(ByVal First As DateTime, ByVal Last As DateTime) As tsStatistik
        ' Any exception, such as a date or time cell that CDate cannot parse, is logged, and the
        ' function returns Nothing instead of partial results.
        Try
            ' Accumulators are indexed by channel slot 0 to 3, matching the four elements each
            ' statistic array gets below.
            Dim MittelwertSumme(3) As Double
            Dim MKTSumme(3) As Double
            Dim i As Integer, j As Integer
            Dim dt As DateTime
            Dim StdAbweichungSumme(3) As Double
            Dim statistic As tsStatistik

            ' Every statistic array gets upper bound 3, so tables may carry at most four value
            ' columns after the three leading ones.
            ReDim statistic.MaxTime(3)
            ReDim statistic.MaxValue(3)
            ReDim statistic.MinTime(3)
            ReDim statistic.MinValue(3)
            ReDim statistic.Mittelwert(3)
            ReDim statistic.StdAbweichung(3)
            ReDim statistic.Length(3)
            ReDim statistic.MKT(3)

            ' Max starts at the smallest Single and Min at the largest, so the first valid value
            ' replaces both; a slot that never sees a valid value keeps these sentinels.
            For i = 0 To 3
                statistic.MaxValue(i) = Single.MinValue
                statistic.MinValue(i) = Single.MaxValue
            Next
            ' All tables feed the same four channel slots (CL11 has four), with column j going to
            ' slot j - 3.
            For i = 0 To lwDataTables.Length - 1
                Dim Item As ListViewItem
                For Each Item In lwDataTables(i).Items
                    ' The row timestamp joins the date in sub-item 1 and the time in sub-item 2
                    ' and is parsed by CDate under the current culture; the window test includes
                    ' both First and Last.
                    dt = CDate(Item.SubItems(1).Text & " " & Item.SubItems(2).Text)
                    If dt >= First And dt <= Last Then
                        For j = 3 To lwDataTables(i).Columns.Count - 1
                            ' Cells that fail CheckFloat are skipped entirely, so Length counts
                            ' only usable values per slot and is the divisor for both the mean and
                            ' the MKT.
                            If CheckFloat(Item.SubItems(j).Text) = True Then
                                statistic.Length(j - 3) += 1
                                Dim Value As Single = RoVal(Item.SubItems(j).Text)
                                ' Strict comparisons keep the first row encountered among equal
                                ' extremes.
                                If Value > statistic.MaxValue(j - 3) Then
                                    statistic.MaxValue(j - 3) = Value
                                    statistic.MaxTime(j - 3) = CDate(Item.SubItems(1).Text & " " & Item.SubItems(2).Text)
                                End If
                                If Value < statistic.MinValue(j - 3) Then
                                    statistic.MinValue(j - 3) = Value
                                    statistic.MinTime(j - 3) = CDate(Item.SubItems(1).Text & " " & Item.SubItems(2).Text)
                                End If
                                MittelwertSumme(j - 3) += Value

                                ' Berechnung der MKT
                                If lwDataTables(i).Columns(j).Text.IndexOf("°C") > 0 Then
                                    MKTSumme(j - 3) += Math.Exp(-ACT_ENERGY / (GAS_CONST * (Value + 273.16)))
                                ElseIf lwDataTables(i).Columns(j).Text.IndexOf("°F") > 0 Then
                                    ' Fahrenheit is first converted to Celsius by (F - 32) / 1.8,
                                    ' so 77 °F becomes 25 °C and then 298.16 K.
                                    MKTSumme(j - 3) += Math.Exp(-ACT_ENERGY / (GAS_CONST * ((((Value - 32) / 1.8) + 273.16))))
                                End If
                            End If
                        Next

                    End If

                Next

            Next

            ' The channel count comes from the first table's columns: with seven columns i runs 0
            ' to 3, with four only slot 0 is finalized here.
            For i = 0 To lwDataTables(0).Columns.Count - 4
                ' With no valid values Length is zero and the floating-point division yields NaN
                ' rather than an exception.
                statistic.Mittelwert(i) = MittelwertSumme(i) / statistic.Length(i)
                ' Berechnung der MKT
                If lwDataTables(0).Columns(i + 3).Text.IndexOf("°C") > 0 Then
                    ' MKT inverts the averaged term and returns to Celsius. Example: if every
                    ' value is 25 °C, each term and the average equal exp(-ACT_ENERGY / (GAS_CONST
                    ' * 298.16)); the log gives back -ACT_ENERGY / (GAS_CONST * 298.16), the
                    ' quotient is 298.16 and the result is 25.
                    statistic.MKT(i) = -ACT_ENERGY / GAS_CONST / Math.Log(MKTSumme(i) / statistic.Length(i)) - 273.16
                ElseIf lwDataTables(0).Columns(i + 3).Text.IndexOf("°F") > 0 Then
                    ' The Fahrenheit result is computed in Celsius and converted back with * 1.8 +
                    ' 32.
                    statistic.MKT(i) = ((-ACT_ENERGY / GAS_CONST / Math.Log(MKTSumme(i) / statistic.Length(i)) - 273.16) * 1.8) + 32
                End If
            Next
            ' Berechung der Standardabweichung
            For i = 0 To lwDataTables.Length - 1
                Dim Item As ListViewItem
                For Each Item In lwDataTables(i).Items
                    dt = CDate(Item.SubItems(1).Text & " " & Item.SubItems(2).Text)
                    If dt >= First And dt <= Last Then
                        ' Here the upper bound comes from the row's sub-item count rather than the
                        ' header column count.
                        For j = 3 To Item.SubItems.Count - 1
                            If CheckFloat(Item.SubItems(j).Text) = True Then
                                ' Math.Abs before squaring does not change the result; each valid
                                ' value adds (value - mean)².
                                StdAbweichungSumme(j - 3) += Math.Pow(Math.Abs(RoVal( _
                                    Item.SubItems(j).Text) - statistic.Mittelwert(j - 3)), 2)
                            End If
                        Next

                    End If
                Next

            Next
            For i = 0 To statistic.Mittelwert.Length - 1
                ' Dividing by Length - 1 gives the sample standard deviation: values 1, 2, 3 have
                ' mean 2 and squared sum 2, and the square root of 2 / 2 is 1. A slot with exactly
                ' one value computes 0 / 0 and gets NaN.
                statistic.StdAbweichung(i) = Math.Sqrt(StdAbweichungSumme(i) / (statistic.Length(i) - 1))
            Next

            CalculateStatistik = statistic
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
            CalculateStatistik = Nothing
        End Try
    End Function
#End Region

#Region " Statistik generieren "
    ''' <summary>
    ''' Generates all statistic informations and displays them in the statistic tab
    ''' </summary>
    ''' <param name="Name">Name to display</param>
    Private Sub GenerateStatistik(ByRef Table As ListView, ByRef Header As TextBox, ByVal Name As String)
        ' Exceptions from here and from AddAlarmStatistic are logged, and the tab keeps its
        ' previous content.
        Try
            ' Slots 0 to 13 hold the name, five header lines, the value count, a blank, then the
            ' first value column's six lines; each further column extends the array by seven.
            Dim StatistikArr(13) As String

            Dim statistic As tsStatistik
            Dim header_info As tsHeaderInfo
            Dim ProzessText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000700")
            Dim LengthText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000701")
            Dim MinText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000702")
            Dim MaxText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000703")
            Dim MittelwertText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000704")
            Dim StdText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000705")
            Dim StatistikTitle As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000203")
            Dim ProzessHeaderText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000706")
            Dim StartTimeText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000707")
            Dim EndTimeText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000708")
            Dim AlarmStartText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000709")
            Dim AlarmEndText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000710")

            ' Statistics are taken over the row range 0 to the last row of Table.
            statistic = CalculateStatistik(Table, 0, Table.Items.Count - 1)
            StatistikArr(0) = Name
            header_info = GetHeaderInfo(Header.Lines)
            StatistikArr(1) = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000022") & ": " & header_info.ProzessName
            StatistikArr(2) = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000023") & ": " & header_info.DeviceName
            StatistikArr(3) = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000024") & ": " & header_info.DeviceVersion
            StatistikArr(4) = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000025") & ": " & header_info.DeviceSerialNr
            StatistikArr(5) = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000026") & ": " & header_info.ProbeInfo
            ' The reported count is the valid-value count of the first value column only.
            StatistikArr(6) = ProzessText & ": " & statistic.Length(0) & " " & LengthText

            StatistikArr(7) = ""
            ' The first block needs column 3; with fewer than four columns, slots 8 to 13 stay
            ' Nothing.
            If Table.Columns.Count >= 4 Then


                StatistikArr(8) = Table.Columns(3).Text
                StatistikArr(9) = MinText & ": " & statistic.MinValue(0) & "  (" & statistic.MinTime(0) & ")"
                StatistikArr(10) = MaxText & ": " & statistic.MaxValue(0) & "  (" & statistic.MaxTime(0) & ")"
                StatistikArr(11) = MittelwertText & ": " & Format(statistic.Mittelwert(0), "0.000")
                StatistikArr(12) = StdText & ": " & Format(statistic.StdAbweichung(0), "0.000")
                ' MKT ausgeben
                If Table.Columns(3).Text.IndexOf("°") > 0 Then
                    StatistikArr(13) = AlarmEndText & ": " & Format(statistic.MKT(0), "0.000")
                Else
                    StatistikArr(13) = ""
                End If

            End If

            If Table.Columns.Count >= 5 Then
                ' ReDim Preserve keeps earlier lines and raises the upper bound by seven: 13 to
                ' 20, then 27, then 34 for four value columns.
                ReDim Preserve StatistikArr(20)
                StatistikArr(14) = ""
                StatistikArr(15) = Table.Columns(4).Text
                StatistikArr(16) = MinText & ": " & statistic.MinValue(1) & "  (" & statistic.MinTime(1) & ")"
                StatistikArr(17) = MaxText & ": " & statistic.MaxValue(1) & "  (" & statistic.MaxTime(1) & ")"
                StatistikArr(18) = MittelwertText & ": " & Format(statistic.Mittelwert(1), "0.000")
                StatistikArr(19) = StdText & ": " & Format(statistic.StdAbweichung(1), "0.000")
                ' MKT ausgeben
                If Table.Columns(4).Text.IndexOf("°") > 0 Then
                    StatistikArr(20) = AlarmEndText & ": " & Format(statistic.MKT(1), "0.000")
                Else
                    StatistikArr(20) = ""
                End If
            End If

            If Table.Columns.Count >= 6 Then
                ReDim Preserve StatistikArr(27)
                StatistikArr(21) = ""
                StatistikArr(22) = Table.Columns(5).Text
                StatistikArr(23) = MinText & ": " & statistic.MinValue(2) & "  (" & statistic.MinTime(2) & ")"
                StatistikArr(24) = MaxText & ": " & statistic.MaxValue(2) & "  (" & statistic.MaxTime(2) & ")"
                StatistikArr(25) = MittelwertText & ": " & Format(statistic.Mittelwert(2), "0.000")
                StatistikArr(26) = StdText & ": " & Format(statistic.StdAbweichung(2), "0.000")
                ' MKT ausgeben
                If Table.Columns(5).Text.IndexOf("°") > 0 Then
                    StatistikArr(27) = AlarmEndText & ": " & Format(statistic.MKT(2), "0.000")
                Else
                    StatistikArr(27) = ""
                End If
            End If

            If Table.Columns.Count >= 7 Then
                ReDim Preserve StatistikArr(34)
                StatistikArr(28) = ""
                StatistikArr(29) = Table.Columns(6).Text
                StatistikArr(30) = MinText & ": " & statistic.MinValue(3) & "  (" & statistic.MinTime(3) & ")"
                StatistikArr(31) = MaxText & ": " & statistic.MaxValue(3) & "  (" & statistic.MaxTime(3) & ")"
                StatistikArr(32) = MittelwertText & ": " & Format(statistic.Mittelwert(3), "0.000")
                StatistikArr(33) = StdText & ": " & Format(statistic.StdAbweichung(3), "0.000")
                ' MKT ausgeben
                If Table.Columns(6).Text.IndexOf("°") > 0 Then
                    StatistikArr(34) = AlarmEndText & ": " & Format(statistic.MKT(3), "0.000")
                Else
                    StatistikArr(34) = ""
                End If
            End If

            ' Alarm blocks are appended after the channel blocks; lines is passed ByRef so the
            ' enlarged array comes back, and header_info.Interval turns row counts into durations.
            AddAlarmStatistic(Table, StatistikArr, header_info.Interval)

            ' The tab and its text box are created together on the first call only; later calls
            ' reuse them, so StatisticText must exist whenever StatisticTab does.
            If IsNothing(StatisticTab) = True Then
                StatisticText = New TextBox()
                StatisticText.Multiline = True
                StatisticText.Dock = DockStyle.Fill
                StatisticText.ReadOnly = True
                StatisticText.BackColor = Color.White
                StatisticText.ScrollBars = ScrollBars.Vertical
                StatisticText.Font = New Font("Courier New", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))

                StatisticTab = New TabPage(StatistikTitle)
                StatisticTab.Tag = "STA-TAB"
                StatisticTab.Controls.Add(StatisticText)
                TabControl1.Controls.Add(StatisticTab)
            End If

            ' Assigning Lines replaces the whole text, so repeated calls do not pile up output.
            StatisticText.Lines = StatistikArr
            TabControl1.SelectedTab = StatisticTab
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
            Exit Sub
        End Try

    End Sub
#End Region

#Region " Alarmstatistik "
    ''' <summary>
    ''' Appends alarm statistics for each value column. Each run of consecutive red cells becomes a
    ''' ten-line block: blank, numbered title, column name, row count, first and last row date and
    ''' time, then min, max, mean and standard deviation over the run's rows. A column with any
    ''' alarm rows also gets a four-line total.
    ''' </summary>
    Private Sub AddAlarmStatistic(ByRef Table As ListView, ByRef lines As String(), ByVal interval As TimeSpan)
        Dim j As Integer, i As Integer, k As Integer
        ' counter numbers blocks across all columns and is never reset, so a later column's first
        ' run continues the numbering.
        Dim counter As Integer
        ' inAlarm is cleared after each column's final check, so a run never spans two columns.
        Dim inAlarm As Boolean

        Dim start As Integer
        Dim stop_ As Integer
        Dim index As Integer
        Dim total_count As Integer
        Dim statistic As tsStatistik

        Dim ProzessText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000700")
        Dim LengthText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000701")
        Dim MinText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000702")
        Dim MaxText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000703")
        Dim MittelwertText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000704")
        Dim StdText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000705")
        Dim StatistikTitle As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000203")
        Dim ProzessHeaderText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000706")
        Dim StartTimeText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000707")
        Dim EndTimeText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000708")
        Dim AlarmStartText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000709")
        Dim AlarmEndText As String = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000710")


        ' The column count comes from the first row's sub-items, so an empty table throws here and
        ' the caller's handler logs it.
        For j = 0 To Table.Items(0).SubItems.Count - 4
            For i = 0 To Table.Items.Count - 1
                ' A cell counts as in alarm only when its BackColor is exactly red by ARGB value.
                ' A run still open at the last row is closed after the loop.
                If Table.Items(i).SubItems(j + 3).BackColor.ToArgb = Color.Red.ToArgb Then
                    If inAlarm = False Then
                        inAlarm = True
                        start = i
                    End If
                Else
                    If inAlarm Then
                        ' The run ends at the row before the first normal one: red rows 2, 3 and 4
                        ' followed by a normal row 5 give start 2, stop_ 4 and a length of 3.
                        stop_ = i - 1
                        inAlarm = False
                        ' Statistics are recomputed over just the run's rows, and only slot j is
                        ' read from the result.
                        statistic = CalculateStatistik(Table, start, stop_)
                        total_count += stop_ - start + 1

                        index = lines.Length
                        counter += 1

                        ' An upper bound of old length + 9 adds exactly ten slots, starting at
                        ' index; 35 lines become 45, with the block in 35 to 44.
                        ReDim Preserve lines(lines.Length + 9)

                        lines(index) = ""
                        lines(index + 1) = ProzessHeaderText & " " & Format(counter, "")
                        lines(index + 2) = Table.Columns(j + 3).Text
                        ' This line holds the number of rows in the run; the next two hold the
                        ' date and time of the first and of the last row.
                        lines(index + 3) = StartTimeText & ": " & Format(stop_ - start + 1, "")
                        lines(index + 4) = EndTimeText & ": " & Table.Items(start).SubItems(1).Text & " " & _
                            Table.Items(start).SubItems(2).Text
                        lines(index + 5) = AlarmStartText & ": " & Table.Items(stop_).SubItems(1).Text & " " & _
                             Table.Items(stop_).SubItems(2).Text
                        lines(index + 6) = MinText & ": " & statistic.MinValue(j) & "  (" & statistic.MinTime(j) & ")"
                        lines(index + 7) = MaxText & ": " & statistic.MaxValue(j) & "  (" & statistic.MaxTime(j) & ")"
                        lines(index + 8) = MittelwertText & ": " & Format(statistic.Mittelwert(j), "0.000")
                        lines(index + 9) = StdText & ": " & Format(statistic.StdAbweichung(j), "0.000")
                    End If
                End If

            Next i

            If inAlarm Then
                stop_ = Table.Items.Count - 1
                inAlarm = False
                ' Same block as above, with the run ending on the table's final row.
                statistic = CalculateStatistik(Table, start, stop_)
                total_count += stop_ - start + 1

                index = lines.Length
                counter += 1

                ReDim Preserve lines(lines.Length + 9)

                lines(index) = ""
                lines(index + 1) = ProzessHeaderText & " " & Format(counter, "")
                lines(index + 2) = Table.Columns(j + 3).Text
                lines(index + 3) = StartTimeText & ": " & Format(stop_ - start + 1, "")
                lines(index + 4) = EndTimeText & ": " & Table.Items(start).SubItems(1).Text & " " & _
                    Table.Items(start).SubItems(2).Text
                lines(index + 5) = AlarmStartText & ": " & Table.Items(stop_).SubItems(1).Text & " " & _
                     Table.Items(stop_).SubItems(2).Text
                lines(index + 6) = MinText & ": " & statistic.MinValue(j) & "  (" & statistic.MinTime(j) & ")"
                lines(index + 7) = MaxText & ": " & statistic.MaxValue(j) & "  (" & statistic.MaxTime(j) & ")"
                lines(index + 8) = MittelwertText & ": " & Format(statistic.Mittelwert(j), "0.000")
                lines(index + 9) = StdText & ": " & Format(statistic.StdAbweichung(j), "0.000")
            End If

            ' Columns without any alarm row get no total block.
            If total_count > 0 Then
                index = lines.Length
                ReDim Preserve lines(lines.Length + 3)
                lines(index) = ""
                lines(index + 1) = "Total " & Table.Columns(j + 3).Text
                lines(index + 2) = ReadLanguageFile(Languagefile, "[form.frmViewData]", "003200") & ": " & _
                    Format(total_count, "")
                lines(index + 3) = ReadLanguageFile(Languagefile, "[form.frmViewData]", "003201") & ": " & _
                    TimeSpan.FromSeconds(total_count * interval.TotalSeconds).ToString
                ' Reset so the next column's total starts from zero.
                total_count = 0
            End If

        Next j

    End Sub

#End Region


#Region " Methods "


#End Region
End Class
