Imports System.Drawing.Printing

''' <summary>The viewer's print jobs: paging of the PrintPage handlers, and a real print to the PDF printer.</summary>
<Collection("SW21")>
Public Class PrintTests

    Private Shared ReadOnly Margins As New Rectangle(100, 100, 627, 969)
    Private Shared ReadOnly PrintFont As New Font("Arial", 10)

    ''' <summary>Runs a PrintPage handler on bitmap pages until it has no more pages; the page count.</summary>
    Private Shared Function Pages(frm As SW21.frmViewData, Handler As String, Optional FromPage As Integer = 1, Optional ToPage As Integer = 1) As Integer
        SetField(frm, "printFont", PrintFont)
        Dim Settings As New PageSettings(New PrinterSettings With {.FromPage = FromPage, .ToPage = ToPage})
        Dim Count As Integer = 0
        Using Page As New Bitmap(827, 1169), g = Graphics.FromImage(Page)
            Dim ev As PrintPageEventArgs
            Do
                ev = New PrintPageEventArgs(g, Margins, New Rectangle(0, 0, 827, 1169), Settings)
                Invoke(frm, Handler, frm, ev)
                Count += 1
            Loop While ev.HasMorePages And Count < 100
        End Using
        Return Count
    End Function

    Private Shared Function LinesPerPage() As Integer
        Using Page As New Bitmap(10, 10), g = Graphics.FromImage(Page)
            Return CInt(Math.Round(Margins.Height / PrintFont.GetHeight(g)) - 2)
        End Using
    End Function

    <Fact>
    Public Sub TablePagesAllSomeAndSelection()
        Using frm = OpenViewer(WriteCp11File("print.XLS", #3/1/2026 8:00:00 AM#, 150))
            frm.TabControl1.SelectedIndex = 1
            Dim Header = DirectCast(Field(frm, "txtDataHeader"), TextBox())(0).Lines.Length
            Dim All = CInt(Math.Ceiling((Header + 150 + 10) / LinesPerPage()))
            Assert.Equal(All, Pages(frm, "pd_PrintPage"))
            Assert.Equal(All, Pages(frm, "pd_PrintPage"))
            Assert.Equal(2, Pages(frm, "pd_PrintSelectedPages", 2, 3))
            Assert.Equal(1, Pages(frm, "pd_PrintSelectedPages", 2, 2))
            Dim Table = DirectCast(Field(frm, "lwDataTables"), ListView())(0)
            ' Mono counts a ListView's selected items only once it has a window.
            Assert.NotEqual(IntPtr.Zero, Table.Handle)
            For i = 0 To 79
                Table.Items(i).Selected = True
            Next
            Assert.Equal(CInt(Math.Ceiling((Header + 80 + 10) / LinesPerPage())), Pages(frm, "pd_PrintSelected"))
        End Using
    End Sub

    <Fact>
    Public Sub NotesStatisticsAndChartPages()
        Using frm = OpenViewer(WriteCp11File("printn.XLS", #3/1/2026 8:00:00 AM#, 20))
            MenuOf(frm, "mnuNotes").PerformClick()
            DirectCast(Field(frm, "NotesText"), TextBox).Lines = Enumerable.Range(1, 70).Select(Function(i) "note " & i).ToArray()
            Assert.Equal(CInt(Math.Ceiling(80 / LinesPerPage())), Pages(frm, "pd_PrintNotesPage"))
            Invoke(frm, "GenerateStatistik")
            Dim StaLines = DirectCast(Field(frm, "StatisticText"), TextBox).Lines.Length
            Assert.Equal(CInt(Math.Ceiling((StaLines + 10) / LinesPerPage())), Pages(frm, "pd_PrintStaPage"))
            SetField(frm, "ChartTitleLine", "title")
            SetField(frm, "ChartFooterLines", New List(Of String))
            Assert.Equal(1, Pages(frm, "pd_PrintChart"))
        End Using
    End Sub

    <Fact>
    Public Sub TablePrintsToPdfPrinter()
        Dim Out = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "PDF")
        Dim Before = If(IO.Directory.Exists(Out), IO.Directory.GetFiles(Out).Length, 0)
        Using frm = OpenViewer(WriteCp11File("printpdf.XLS", #3/1/2026 8:00:00 AM#, 60))
            frm.TabControl1.SelectedIndex = 1
            Using Boxes As New Dialogs()
                Boxes.Answer = Function(f)
                                   f.DialogResult = DialogResult.OK
                                   Return True
                               End Function
                Invoke(frm, "PrintTable")
            End Using
        End Using
        Dim Deadline = Now.AddSeconds(30)
        Do Until (IO.Directory.Exists(Out) AndAlso IO.Directory.GetFiles(Out, "*.pdf").Length > Before) Or Now > Deadline
            Threading.Thread.Sleep(500)
        Loop
        Assert.True(IO.Directory.GetFiles(Out, "*.pdf").Length > Before)
    End Sub

End Class
