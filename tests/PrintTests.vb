Imports System.Drawing.Printing

''' <summary>The viewer's print jobs: paging of the PrintPage handlers, and a real print to the PDF printer.</summary>
<Collection("SW21")>
Public Class PrintTests

    ''' <summary>
    ''' With the 827 by 1169 pages drawn below, this rectangle leaves 100 on every side (100 + 627 +
    ''' 100 across, 100 + 969 + 100 down), so Margins.Bottom is 1069; the expected page counts and
    ''' pixel bounds are derived from it.
    ''' </summary>
    Private Shared ReadOnly Margins As New Rectangle(100, 100, 627, 969)
    ''' <summary>
    ''' The same font is written into the form's printFont before each run and used by LinesPerPage,
    ''' so the expected counts use the line height the handlers measure with.
    ''' </summary>
    Private Shared ReadOnly PrintFont As New Font("Arial", 10)

    ''' <summary>
    ''' Runs a PrintPage handler on bitmap pages as Mono prints a job: one Graphics for every page,
    ''' pd_ScalePage first on each. The page count; Scales gets each page's scale, LastPage the last page.
    ''' </summary>
    Private Shared Function Pages(frm As SW21.frmViewData, Handler As String, Optional FromPage As Integer = 1, Optional ToPage As Integer = 1,
                                  Optional Scales As List(Of Single) = Nothing, Optional LastPage As Bitmap = Nothing) As Integer
        ' The field is set on every call, so a handler never measures with whatever font the form
        ' held before.
        SetField(frm, "printFont", PrintFont)
        ' FromPage and ToPage travel inside the page settings' PrinterSettings, where a
        ' selected-pages handler can read the requested range; with the defaults the range is 1 to
        ' 1.
        Dim Settings As New PageSettings(New PrinterSettings With {.FromPage = FromPage, .ToPage = ToPage})
        Dim Count As Integer = 0
        ' A caller's bitmap is drawn over page after page, so after the loop it holds only the
        ' final page; without one, a throwaway bitmap of the same size is used.
        Dim Page As Bitmap = If(LastPage, New Bitmap(827, 1169))
        ' One Graphics serves the whole job, so a transform left on it carries into the next page;
        ' the single distinct scale asserted in the table test depends on this.
        Using g = Graphics.FromImage(Page)
            Dim ev As PrintPageEventArgs
            ' A fresh PrintPageEventArgs starts with HasMorePages False, so the loop ends when a
            ' handler stops asking for more; the cap of 100 ends a run whose handler never stops.
            Do
                g.Clear(Color.White)
                ev = New PrintPageEventArgs(g, Margins, New Rectangle(0, 0, 827, 1169), Settings)
                Invoke(frm, "pd_ScalePage", frm, ev)
                Invoke(frm, Handler, frm, ev)
                ' Elements(0) is the matrix's horizontal scale factor after pd_ScalePage and the
                ' handler have run.
                If Scales IsNot Nothing Then Scales.Add(g.Transform.Elements(0))
                Count += 1
            Loop While ev.HasMorePages And Count < 100
        End Using
        Return Count
    End Function

    Private Shared Function LinesPerPage() As Integer
        ' The small bitmap only supplies a Graphics, because GetHeight(g) depends on that
        ' surface's resolution.
        Using Page As New Bitmap(10, 10), g = Graphics.FromImage(Page)
            ' The printable height is divided by one line's height, rounded, and reduced by two;
            ' for a line height of 16 this gives Round(60.56) - 2 = 59 lines.
            Return CInt(Math.Round(Margins.Height / PrintFont.GetHeight(g)) - 2)
        End Using
    End Function

    <Fact>
    Public Sub TablePagesAllSomeAndSelection()
        Using frm = OpenViewer(WriteCp11File("print.XLS", #3/1/2026 8:00:00 AM#, 150))
            frm.TabControl1.SelectedIndex = 1
            Dim Header = DirectCast(Field(frm, "txtDataHeader"), TextBox())(0).Lines.Length
            ' Each printout is expected to hold the header lines, one line per record and 10 more;
            ' with 12 header lines and 59 lines per page, 172 / 59 rounds up to 3 pages.
            Dim All = CInt(Math.Ceiling((Header + 150 + 10) / LinesPerPage()))
            Dim Scales As New List(Of Single)
            Assert.Equal(All, Pages(frm, "pd_PrintPage", Scales:=Scales))
            ' A second run must give the same count, so printing may not leave state behind that
            ' changes the next job.
            Assert.Equal(All, Pages(frm, "pd_PrintPage"))
            Assert.Equal(1, Scales.Distinct().Count())
            ' Pages 2 to 3 of the range give exactly two pages.
            Assert.Equal(2, Pages(frm, "pd_PrintSelectedPages", 2, 3))
            ' The last page printed alone shows what the whole printout shows there: the last rows,
            ' then blank padding lines. Only the footer line (time, page) may differ.
            Using Whole As New Bitmap(827, 1169), Alone As New Bitmap(827, 1169)
                Pages(frm, "pd_PrintPage", LastPage:=Whole)
                Pages(frm, "pd_PrintSelectedPages", All, All, Scales, Alone)
                ' Rows stop 1.5 line heights above the bottom margin so the footer line is left
                ' out; every second pixel in each direction is compared.
                For y = 0 To CInt(Scales.Last() * (Margins.Bottom - 1.5 * PrintFont.GetHeight())) Step 2
                    For x = 0 To 826 Step 2
                        Assert.Equal(Whole.GetPixel(x, y).ToArgb, Alone.GetPixel(x, y).ToArgb)
                    Next
                Next
            End Using
            Dim Visible = DirectCast(Field(frm, "lwVirtualTables"), ListView())(0)
            For i = 0 To 79
                Visible.SelectedIndices.Add(i)
            Next
            ' Only the 80 selected rows are counted, with the same header and 10 extra lines as
            ' above.
            Assert.Equal(CInt(Math.Ceiling((Header + 80 + 10) / LinesPerPage())), Pages(frm, "pd_PrintSelected"))
        End Using
    End Sub

    <Fact>
    Public Sub NotesStatisticsAndChartPages()
        Using frm = OpenViewer(WriteCp11File("printn.XLS", #3/1/2026 8:00:00 AM#, 20))
            MenuOf(frm, "mnuNotes").PerformClick()
            DirectCast(Field(frm, "NotesText"), TextBox).Lines = Enumerable.Range(1, 70).Select(Function(i) "note " & i).ToArray()
            ' 70 note lines plus the same 10 extra lines give 80.
            Assert.Equal(CInt(Math.Ceiling(80 / LinesPerPage())), Pages(frm, "pd_PrintNotesPage"))
            Invoke(frm, "GenerateStatistik")
            Dim StaLines = DirectCast(Field(frm, "StatisticText"), TextBox).Lines.Length
            Assert.Equal(CInt(Math.Ceiling((StaLines + 10) / LinesPerPage())), Pages(frm, "pd_PrintStaPage"))
            SetField(frm, "ChartTitleLine", "title")
            SetField(frm, "ChartFooterLines", New List(Of String))
            Using Page As New Bitmap(827, 1169)
                Assert.Equal(1, Pages(frm, "pd_PrintChart", LastPage:=Page))
                ' The chart image reaches down to the four lines above the bottom margin.
                Assert.NotEqual(Color.White.ToArgb, Page.GetPixel(60, CInt(Margins.Bottom - 5 * PrintFont.GetHeight())).ToArgb)
                ' With no footer list, any message box the handler opens is caught by Dialogs; the
                ' run must still give one page, show no box and draw the chart as far down as
                ' before.
                SetField(frm, "ChartFooterLines", Nothing)
                Using Boxes As New Dialogs()
                    Assert.Equal(1, Pages(frm, "pd_PrintChart", LastPage:=Page))
                    Assert.Empty(Boxes.Texts)
                End Using
                Assert.NotEqual(Color.White.ToArgb, Page.GetPixel(60, CInt(Margins.Bottom - 5 * PrintFont.GetHeight())).ToArgb)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SelectedRowsPrintToPdfPrinter()
        Dim Out = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "PDF")
        ' Files already in the folder are counted first, so only a new file ends the wait below.
        Dim Before = If(IO.Directory.Exists(Out), IO.Directory.GetFiles(Out).Length, 0)
        Dim Row As String
        Dim Offered As Boolean
        Using frm = OpenViewer(WriteCl11File("printpdf.XLS", #3/1/2026 8:00:00 AM#, 60))
            frm.TabControl1.SelectedIndex = 1
            Dim Visible = DirectCast(Field(frm, "lwVirtualTables"), ListView())(0)
            ' Rows 4 to 7 (zero-based) are the ones printed with the numbers 0005 to 0008.
            For i = 4 To 7
                Visible.SelectedIndices.Add(i)
            Next
            ' The first subitem is skipped and the rest are joined with single spaces, so the text
            ' can be matched against the PDF line once its spacing is collapsed.
            Row = String.Join(" ", Visible.Items(7).SubItems.Cast(Of ListViewItem.ListViewSubItem).Skip(1).Select(Function(s) s.Text))
            Using Boxes As New Dialogs()
                ' The print dialog is answered inside its modal loop: the Selection radio button's
                ' Enabled state is recorded, the button is checked and OK is clicked; returning
                ' True clears Answer.
                Boxes.Answer = Function(f)
                                   Dim Selection = Dialogs.Controls(f).OfType(Of RadioButton).Single(Function(r) r.Text = "&Selection")
                                   Offered = Selection.Enabled
                                   Selection.Checked = True
                                   Dialogs.Controls(f).OfType(Of Button).Single(Function(b) b.Text = "OK").PerformClick()
                                   Return True
                               End Function
                Invoke(frm, "PrintTable")
            End Using
        End Using
        Assert.True(Offered)
        Dim Deadline = Now.AddSeconds(30)
        ' Printing to the PDF printer ends after PrintTable returns, so the folder is polled every
        ' 500 ms for up to 30 seconds.
        Do Until (IO.Directory.Exists(Out) AndAlso IO.Directory.GetFiles(Out, "*.pdf").Length > Before) Or Now > Deadline
            Threading.Thread.Sleep(500)
        Loop
        Dim Pdf = IO.Directory.GetFiles(Out, "*.pdf").OrderBy(Function(p) IO.File.GetLastWriteTime(p)).Last()
        ' The extra second gives the printer time to finish writing the newest file before it is
        ' read.
        Threading.Thread.Sleep(1000)
        Dim ToText = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & Pdf & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' pdftotext writes the text with its layout kept to standard output, and only lines
        ' starting with "000", the numbered rows, are kept.
        Dim Lines = ToText.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) l.StartsWith("000")).ToArray()
        Assert.Equal({"0005", "0006", "0007", "0008"}, Lines.Select(Function(l) l.Substring(0, 4)).ToArray())
        ' Runs of whitespace from the layout are collapsed to single spaces before the last row is
        ' compared.
        Assert.Equal("0008 " & Row, Text.RegularExpressions.Regex.Replace(Lines(3).Trim(), "\s+", " "))
    End Sub

End Class
