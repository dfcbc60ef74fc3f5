' Prints the data viewer's notes, statistics, table and chart. Each entry point builds a
' PrintDocument with fixed margins and an Arial 10 font, shows a PrintDialog, and then attaches
' one page handler, chosen by the tab tag or by the print range the user picked. PrintText and
' PrintTable attach pd_ScalePage before that handler, so on Mono each page's Graphics is rescaled
' before anything is drawn. The multi-page handlers keep their place in Static variables between
' PrintPage events. Each page draws up to MaxLines rows from that place, writes a footer, asks for
' another page while rows remain, and resets its counters once the last page is done. Errors
' inside the handlers are logged through Event_Logg rather than raised.
Imports System.Drawing.Printing

Partial Public Class frmViewData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' With ShowDialog False the document prints with its default printer settings and the user is
    ''' not asked. TabTag picks the content handler, and a value other than "NOTE-TAB" or "STA-TAB"
    ''' leaves the call without printing anything.
    ''' </summary>
    Private Sub PrintText(ShowDialog As Boolean, TabTag As String)
        Try
            Dim pd As New System.Drawing.Printing.PrintDocument
            ' Handlers fire in the order they were added, so this scale step runs before the
            ' content handler attached below, on every page.
            AddHandler pd.PrintPage, AddressOf pd_ScalePage
            Me.printFont = New System.Drawing.Font("Arial", 10)

            Dim print_dlg As New PrintDialog
            print_dlg.Document = pd

            ' Margins are in hundredths of an inch: half an inch at top, bottom and right, and a
            ' full inch on the left. MarginBounds in the page handlers is the page less these
            ' margins.
            pd.DefaultPageSettings.Margins.Top = 50
            pd.DefaultPageSettings.Margins.Bottom = 50
            pd.DefaultPageSettings.Margins.Left = 100
            pd.DefaultPageSettings.Margins.Right = 50
            ' The dialog offers no page range for these printouts, because the notes and
            ' statistics handlers always start from their first line.
            print_dlg.AllowSomePages = False
            print_dlg.UseEXDialog = True

            If ShowDialog = True Then
                Dim result As DialogResult = print_dlg.ShowDialog()
                ' A cancelled or closed dialog returns before any content handler is attached, so
                ' nothing prints.
                If (result <> Windows.Forms.DialogResult.OK) Then Exit Sub
            End If

            ' The tab tag chooses which text box is printed; only one content handler is attached
            ' per document.
            If TabTag = "NOTE-TAB" Then
                AddHandler pd.PrintPage, AddressOf pd_PrintNotesPage 'addhandler voor het drukken van tekst op papier
                pd.Print() 'druk de text 
                Exit Sub
            ElseIf TabTag = "STA-TAB" Then
                AddHandler pd.PrintPage, AddressOf pd_PrintStaPage 'addhandler voor het drukken van tekst op papier
                pd.Print() 'druk de text 
            End If

        Catch ex As Exception
            ' Any failure while setting up or printing is logged, and the user then sees a message
            ' from the form's section of the language file.
            Event_Logg(ex.Message, ex.StackTrace)
            MessageBox.Show(ReadLanguageFile(Languagefile, "[form.frmViewData]", "000008"))
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Prints the chart on a single page. An optional centred title sits at the top, the chart is
    ''' turned to portrait and sized to leave room for the footers, the footer lines follow below
    ''' it, and the date and program version go on the bottom line.
    ''' </summary>
    Private Sub pd_PrintChart(ByVal sender As Object, _
            ByVal ev As System.Drawing.Printing.PrintPageEventArgs)

        Dim i As Integer
        Dim text As String
        Dim left_margin As Single
        Dim top_margin As Single
        Dim y_pos As Single = 0.0
        Dim x_pos As Single
        left_margin = ev.MarginBounds.Left
        top_margin = ev.MarginBounds.Top

        i = 0

        Try

            If Me.ChartTitleLine > "" Then

                'print de titel
                text = Me.ChartTitleLine
                y_pos = top_margin + (0 * Me.printFont.GetHeight(ev.Graphics))
                ' Centres the text: left margin plus half the margin width, minus half the
                ' measured text width. Margins at 100 and 800 with a text 200 wide give x = 100 +
                ' 350 - 100 = 350.
                x_pos = CSng(ev.MarginBounds.Left + (ev.MarginBounds.Right - ev.MarginBounds.Left) / 2 - ev.Graphics.MeasureString(text, Me.printFont).Width / 2)
                ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, x_pos, y_pos, New StringFormat())
            Else
                ' Subtracting 30 cancels the 30 added when the image is placed, so without a title
                ' the chart starts right on the top margin.
                y_pos = top_margin - 30
            End If


            'zet de chart om in een bitmap en print de bitmap
            Dim drawHeight As Integer
            ' Leaves room below the chart for every footer line plus four more lines. With margin
            ' height 1000, line height 20 and 3 footer lines this gives 1000 - 7 * 20 = 860. No
            ' footer list counts as no footer lines.
            Dim FooterCount As Integer = 0
            If Not ChartFooterLines Is Nothing Then FooterCount = ChartFooterLines.Count
            drawHeight = CInt(ev.MarginBounds.Height - ((FooterCount + 4) * Me.printFont.GetHeight(ev.Graphics)))
            Dim bChart As Bitmap = New Bitmap(Chart1.Width, Chart1.Height)
            Chart1.DrawToBitmap(bChart, New Rectangle(0, 0, Chart1.Width, Chart1.Height))
            ' A quarter turn makes a wide chart run down the length of the portrait page.
            bChart.RotateFlip(RotateFlipType.Rotate270FlipNone)
            Dim width As Integer
            ' Scales the control's height by 1000 over its width and caps the result at 780. A
            ' chart 800 wide and 600 high gives 600 * 1.25 = 750, while one 500 wide and 600 high
            ' would give 1200 and is held to 780.
            width = Math.Min(Chart1.Height * (1000 / Chart1.Width), 780)
            ' Placed at a fixed x of 50 and stretched to width by drawHeight, so the printed
            ' proportions follow those two values, not the bitmap's.
            ' Mono prints images, unlike text, in the hundredths of an inch of this layout, so the
            ' image is drawn without pd_ScalePage's scale, which is then set again for the text.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then ev.Graphics.ResetTransform()
            ev.Graphics.DrawImage(bChart, New Rectangle(50, CInt(y_pos + 30), width, drawHeight))
            ' The chart-sized bitmap is freed as soon as it has been drawn.
            bChart.Dispose()
            ' Puts back the Mono scale that ResetTransform removed, so the footer text lines up
            ' with the margins again; on other runtimes this call changes nothing.
            pd_ScalePage(sender, ev)

            ' The chart's bottom edge is at y_pos + 30 + drawHeight, so the footers start one line
            ' below it.
            y_pos += drawHeight + 30 + Me.printFont.GetHeight(ev.Graphics)

            If Not ChartFooterLines Is Nothing Then
                Do While i < ChartFooterLines.Count
                    'print de footer 
                    text = ChartFooterLines.Item(i)
                    ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, left_margin, y_pos, New StringFormat())
                    y_pos += Me.printFont.GetHeight(ev.Graphics)
                    i += 1
                Loop
            End If

            'print the time and date
            text = Now.ToString
            ' The date and the version share the last line inside the bottom margin: the date on
            ' the left, the version right-aligned.
            y_pos = ev.MarginBounds.Bottom - Me.printFont.GetHeight(ev.Graphics)
            ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, left_margin, y_pos, New StringFormat())

            'print the version of the program
            text = "V" & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location()).FileVersion
            ' Right-aligns the text by subtracting its measured width from the right margin.
            x_pos = ev.MarginBounds.Right - ev.Graphics.MeasureString(text, Me.printFont).Width
            ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, x_pos, y_pos, New StringFormat())

            ' Everything fits on one page, so the job ends here.
            ev.HasMorePages = False

        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Prints the chart alone on page 1 and the footer lines on the pages after it, each page under
    ''' a centred "page x/y" header. CurrentPage and i are Static, so they carry over between the
    ''' PrintPage events of one job. They go back to 1 and 0 when the last page is done, so the next
    ''' job starts from the beginning.
    ''' </summary>
    Private Sub pd_PrintChart2(ByVal sender As Object, _
            ByVal ev As System.Drawing.Printing.PrintPageEventArgs)

        Dim text As String
        Dim left_margin As Single
        Dim top_margin As Single
        Dim x_pos As Single
        Dim PageCount As Integer
        Dim DrawHeight As Integer
        Dim LineHeight As Single = 0.0
        Static CurrentPage As Integer = 1
        Dim print_line As Integer = 2
        Static i As Integer = 0
        Dim MaxLines As Single
        left_margin = ev.MarginBounds.Left
        top_margin = ev.MarginBounds.Top

        Try
            ' Rows that fit between the margins, less two to keep clear of the bottom footer line.
            ' A margin height of 1000 and a line height of 20 give 50 - 2 = 48.
            MaxLines = CSng(Math.Round(ev.MarginBounds.Height / Me.printFont.GetHeight(ev.Graphics)) - 2)

            'Calc lines to be printed on last page
            If Not ChartFooterLines Is Nothing Then
                ' One page for the chart plus the pages for the footer lines. The two header
                ' slots leave MaxLines - 2 footers a page, e.g. 70 footers at 48 lines per page
                ' give 2 + 1 = 3.
                PageCount = CInt(Math.Ceiling(ChartFooterLines.Count / (MaxLines - 2)) + 1)
            Else
                PageCount = 1
            End If

            'print header
            text = ReadLanguageFile(Languagefile, "[form.frmViewData]", "000020") & " " & Format(CurrentPage, "0") & "/" & Format(PageCount, "0") 'page
            ' The header sits in row 0, right at the top margin.
            LineHeight = top_margin + (0 * Me.printFont.GetHeight(ev.Graphics))
            x_pos = CSng(ev.MarginBounds.Left + (ev.MarginBounds.Right - ev.MarginBounds.Left) / 2 - ev.Graphics.MeasureString(text, Me.printFont).Width / 2)
            ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, x_pos, LineHeight, New StringFormat())

            ' The chart appears only on the first page; the CurrentPage > 1 test below keeps the
            ' footers off that page.
            If CurrentPage = 1 Then
                Dim bChart As Bitmap = New Bitmap(Chart1.Width, Chart1.Height)
                Chart1.DrawToBitmap(bChart, New Rectangle(0, 0, Chart1.Width, Chart1.Height))
                bChart.RotateFlip(RotateFlipType.Rotate270FlipNone)
                DrawHeight = CInt(Math.Min(Chart1.Height * (1000 / Chart1.Width), 780))
                ' The rectangle's width is DrawHeight, the capped value worked out as in
                ' pd_PrintChart. Its height fills the margin height less 60, starting 30 below the
                ' top margin.
                ev.Graphics.DrawImage(bChart, New Rectangle(50, CInt(top_margin + 30), DrawHeight, ev.MarginBounds.Height - 60))
                bChart.Dispose()
            End If

            If Not (ChartFooterLines Is Nothing) And CurrentPage > 1 Then
                ' Footer rows start at slot 2, below the header, so a page holds MaxLines - 2 of
                ' them, as PageCount assumes. i continues from where the previous page stopped.
                Do While print_line < MaxLines And i < ChartFooterLines.Count
                    'print de footer 
                    text = ChartFooterLines.Item(i)
                    LineHeight = top_margin + (print_line * Me.printFont.GetHeight(ev.Graphics))
                    ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, left_margin, LineHeight, New StringFormat())
                    print_line += 1
                    i += 1
                Loop
            End If

            'print the time and date
            text = Now.ToString
            LineHeight = ev.MarginBounds.Bottom - Me.printFont.GetHeight(ev.Graphics)
            ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, left_margin, LineHeight, New StringFormat())

            'print the version of the program
            text = "V" & System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location()).FileVersion
            x_pos = ev.MarginBounds.Right - ev.Graphics.MeasureString(text, Me.printFont).Width
            ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, x_pos, LineHeight, New StringFormat())


            CurrentPage = CurrentPage + 1 'set 1 page higher

            ' Another page is requested while footers remain; otherwise both counters are reset.
            ' With no footer list the job is the chart page alone.
            If Not ChartFooterLines Is Nothing AndAlso i < ChartFooterLines.Count Then
                ev.HasMorePages = True 'keep printing
            Else
                ev.HasMorePages = False
                i = 0
                CurrentPage = 1
            End If

        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Prints the lines of NotesText as a paged document, followed by ten blank rows. NoteLine is
    ''' the Static position in that sequence and CurrentPage numbers the pages; both persist across
    ''' pages and reset after the last one.
    ''' </summary>
    Private Sub pd_PrintNotesPage(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)

        Dim text As String
        Dim left_margin As Single
        Dim top_margin As Single
        Dim y_pos As Single = 0.0
        Dim x_pos As Single
        Dim PageCount As Integer
        Dim print_line As Integer = 0
        Static CurrentPage As Integer = 1
        Static NoteLine As Integer = 0
        Dim MaxLines As Single
        left_margin = ev.MarginBounds.Left
        top_margin = ev.MarginBounds.Top

        Try
            MaxLines = CSng(Math.Round(ev.MarginBounds.Height / Me.printFont.GetHeight(ev.Graphics)) - 2)
            ' The page total counts the ten blank rows too: 100 note lines at 48 rows a page give
            ' ceil(110 / 48) = 3.
            PageCount = CInt(Math.Ceiling((NotesText.Lines.Length + 10) / MaxLines))

            ' Fills rows down from the top margin until the page holds MaxLines rows or every note
            ' line and blank row has been drawn.
            While print_line < MaxLines And NoteLine < (NotesText.Lines.Length + 10)

                ' Positions past the last note line stand for the trailing blank rows.
                If NoteLine < NotesText.Lines.Length Then
                    text = NotesText.Lines(NoteLine)
                Else
                    NoteLine = NoteLine - NotesText.Lines.Length
                    NoteLine = NoteLine + NotesText.Lines.Length
                    text = ""
                End If

                ' Row n sits n line heights below the top margin.
                y_pos = top_margin + (print_line * Me.printFont.GetHeight(ev.Graphics))
                ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, left_margin, y_pos, New StringFormat())
                print_line += 1
                NoteLine += 1
            End While

            'print the time and date
            text = Now.ToString
            ' The bottom line carries the date on the left, the page number centred and the
            ' selected tab's name on the right.
            y_pos = ev.MarginBounds.Bottom - Me.printFont.GetHeight(ev.Graphics)
            ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, left_margin, y_pos, New StringFormat())

            'print the page
            text = Format(CurrentPage, "0") & "/" & Format(PageCount, "0")
            x_pos = CSng(ev.MarginBounds.Left + (ev.MarginBounds.Right - ev.MarginBounds.Left) / 2 - ev.Graphics.MeasureString(text, Me.printFont).Width / 2)
            ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, x_pos, y_pos, New StringFormat())

            text = Me.TabControl1.SelectedTab.Text
            x_pos = CSng(ev.MarginBounds.Right - ev.Graphics.MeasureString(text, Me.printFont).Width)
            ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, x_pos, y_pos, New StringFormat())

            'set 1 page higher
            CurrentPage = CurrentPage + 1

            ' While rows remain another page is requested; after the last one the Static counters
            ' return to their starting values for the next job.
            If NoteLine < NotesText.Lines.Length + 10 Then
                ev.HasMorePages = True 'keep printing
            Else
                ev.HasMorePages = False
                NoteLine = 0
                CurrentPage = 1
            End If

        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Prints StatisticText the same way as the notes, but with a centred title at the top of every
    ''' page, so the text rows start at slot 2.
    ''' </summary>
    Private Sub pd_PrintStaPage(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)

        Dim text As String
        Dim left_margin As Single
        Dim top_margin As Single
        Dim y_pos As Single = 0.0
        Dim x_pos As Single
        Dim PageCount As Integer
        Dim print_line As Integer = 2
        Static CurrentPage As Integer = 1
        Static StaLine As Integer = 0
        Dim MaxLines As Single
        Dim NoteTitle As String
        left_margin = ev.MarginBounds.Left
        top_margin = ev.MarginBounds.Top

        Try

            ' Before anything is drawn, the chart's header is also set to the name of the selected
            ' tab.
            Me.Chart1.Header.Text = Me.TabControl1.SelectedTab.Text

            ' The title starts with the text of the tab at index 1 and adds each tab from index 2
            ' onward whose Tag is "DATA-TAB", joined by " / ". If tab 1 reads X and two tagged
            ' tabs read A and B, the title is "X / A / B".
            NoteTitle = Me.TabControl1.TabPages(1).Text
            For intTeller As Integer = 2 To Me.TabControl1.TabCount - 1
                If Me.TabControl1.TabPages(intTeller).Tag = "DATA-TAB" Then
                    NoteTitle = NoteTitle & " / " & Me.TabControl1.TabPages(intTeller).Text
                End If
            Next
            MaxLines = CSng(Math.Round(ev.MarginBounds.Height / Me.printFont.GetHeight(ev.Graphics)) - 2)
            ' The title takes the first two line slots, so a page holds MaxLines - 2 lines.
            PageCount = CInt(Math.Ceiling((StatisticText.Lines.Length + 10) / (MaxLines - 2)))

            'print the Note Title
            x_pos = CSng(ev.MarginBounds.Left + (ev.MarginBounds.Right - ev.MarginBounds.Left) / 2 - ev.Graphics.MeasureString(NoteTitle, Me.printFont).Width / 2)
            ev.Graphics.DrawString(NoteTitle, Me.printFont, System.Drawing.Brushes.Black, x_pos, top_margin, New StringFormat())

            ' Rows 2 to MaxLines - 1 hold text, so a page takes MaxLines - 2 lines, which matches
            ' PageCount.
            While print_line < MaxLines And StaLine < (StatisticText.Lines.Length + 10)

                If StaLine < StatisticText.Lines.Length Then
                    text = StatisticText.Lines(StaLine)
                Else
                    StaLine = StaLine - StatisticText.Lines.Length
                    StaLine = StaLine + StatisticText.Lines.Length
                    text = ""
                End If

                y_pos = top_margin + (print_line * Me.printFont.GetHeight(ev.Graphics))
                ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, left_margin, y_pos, New StringFormat())
                print_line += 1
                StaLine += 1
            End While

            'print the time and date
            text = Now.ToString
            ' The footer is laid out as in the notes printout: date, page number, then the tab
            ' name.
            y_pos = ev.MarginBounds.Bottom - Me.printFont.GetHeight(ev.Graphics)
            ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, left_margin, y_pos, New StringFormat())

            'print the page
            text = Format(CurrentPage, "0") & "/" & Format(PageCount, "0")
            x_pos = CSng(ev.MarginBounds.Left + (ev.MarginBounds.Right - ev.MarginBounds.Left) / 2 - ev.Graphics.MeasureString(text, Me.printFont).Width / 2)
            ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, x_pos, y_pos, New StringFormat())

            text = Me.TabControl1.SelectedTab.Text
            x_pos = CSng(ev.MarginBounds.Right - ev.Graphics.MeasureString(text, Me.printFont).Width)
            ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, x_pos, y_pos, New StringFormat())

            'set 1 page higher
            CurrentPage = CurrentPage + 1

            ' While rows remain another page is requested; after the last one StaLine and
            ' CurrentPage are reset.
            If StaLine < StatisticText.Lines.Length + 10 Then
                ev.HasMorePages = True 'keep printing
            Else
                ev.HasMorePages = False
                StaLine = 0
                CurrentPage = 1
            End If

        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Runs first on every printed page. Mono's printer graphics place coordinates in points while the
    ''' page and margin bounds are in hundredths of an inch, so the page is scaled to match them. Mono
    ''' prints the whole job through one Graphics, so the scale is set anew on each page, not added.
    ''' </summary>
    Private Sub pd_ScalePage(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        If Type.GetType("Mono.Runtime") IsNot Nothing Then
            ev.Graphics.ResetTransform()
            ' 0.72 converts hundredths of an inch to points, since an inch is 100 of the one and
            ' 72 of the other; a coordinate of 1000 is drawn at 720 points.
            ev.Graphics.ScaleTransform(0.72F, 0.72F)
        End If
    End Sub

    ''' <summary>
    ''' Prints the data table of the selected tab: its header text, then one row per data list item.
    ''' The dialog is given the page count beforehand, and the range the user picks decides which of
    ''' three page handlers is attached.
    ''' </summary>
    Private Sub PrintTable()

        Try
            Dim pd As New System.Drawing.Printing.PrintDocument
            AddHandler pd.PrintPage, AddressOf pd_ScalePage
            Me.printFont = New System.Drawing.Font("Arial", 10)
            Dim print_dlg As New PrintDialog
            print_dlg.Document = pd

            ' The arrays are indexed one below the tab index, so with the first tab selected this
            ' index is -1. Rows are selected in the visible virtual list: under Mono the hidden data
            ' list never holds that selection.
            If Me.lwVirtualTables(Me.TabControl1.SelectedIndex - 1).SelectedItems.Count > 0 Then
                ' The Selection choice is offered only when rows are selected in the visible list.
                print_dlg.AllowSelection = True
            End If

            pd.DefaultPageSettings.Margins.Top = 50
            pd.DefaultPageSettings.Margins.Bottom = 50
            pd.DefaultPageSettings.Margins.Left = 100
            pd.DefaultPageSettings.Margins.Right = 50

            Dim max_num_lines As Integer
            ' Estimates rows per page from the default page height and the font's Height, less two
            ' rows. With a page height of 1100, margins of 50 and 50, and a font height of 20,
            ' this gives 1000 / 20 = 50, and 50 - 2 = 48.
            max_num_lines = CInt(Math.Round((pd.DefaultPageSettings.Bounds.Height - pd.DefaultPageSettings.Margins.Top - pd.DefaultPageSettings.Margins.Bottom) / Me.printFont.Height, 0) - 2)
            Dim num_pages As Integer
            ' Header lines plus data items plus ten blank rows, divided by rows per page and
            ' rounded up. 5 header lines and 100 items at 48 rows give ceil(115 / 48) = 3.
            num_pages = CInt(Math.Ceiling((Me.txtDataHeader(Me.TabControl1.SelectedIndex - 1).Lines.Length + Me.lwDataTables(Me.TabControl1.SelectedIndex - 1).Items.Count + 10) / max_num_lines))

            ' Show the pages parameter in the PrintDialog
            print_dlg.PrinterSettings.FromPage = 1
            ' The dialog's page range runs from 1 to the estimated number of pages.
            print_dlg.PrinterSettings.MinimumPage = 1
            print_dlg.PrinterSettings.ToPage = num_pages
            print_dlg.PrinterSettings.MaximumPage = num_pages
            print_dlg.AllowSomePages = True
            print_dlg.UseEXDialog = True
            Dim result As DialogResult = print_dlg.ShowDialog()

            ' A cancelled dialog falls through, and nothing is printed.
            If (result = Windows.Forms.DialogResult.OK) Then

                ' Each branch adds exactly one content handler, after pd_ScalePage, and starts
                ' printing.
                If print_dlg.PrinterSettings.PrintRange = PrintRange.Selection Then
                    'print the selected tabels
                    AddHandler pd.PrintPage, AddressOf pd_PrintSelected

                    pd.Print() 'druk de text
                ElseIf print_dlg.PrinterSettings.PrintRange = PrintRange.SomePages Then
                    'print the selected pages
                    AddHandler pd.PrintPage, AddressOf pd_PrintSelectedPages

                    pd.Print() 'druk de text
                Else
                    'print all
                    AddHandler pd.PrintPage, AddressOf pd_PrintPage

                    pd.Print() 'druk de text
                End If

            End If

        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
            MessageBox.Show(ReadLanguageFile(Languagefile, "[form.frmViewData]", "000008"))
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Prints the whole table of the selected tab as one run of rows: the header lines, one row per
    ''' data item, then ten blank rows. PrintLine is the Static index into that run across pages and
    ''' CurrentPage numbers the pages; both reset after the last page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object,
        ByVal ev As System.Drawing.Printing.PrintPageEventArgs)

        Dim text As String
        Dim left_margin As Single
        Dim top_margin As Single
        Dim y_pos As Single = 0.0
        Dim x_pos As Single
        Dim PageCount As Integer
        Dim print_line As Integer = 0
        Static CurrentPage As Integer = 1
        Static PrintLine As Integer = 0
        Dim MaxLines As Single
        Dim TotalHeaderLines As Integer
        Dim spaceString As String = "    "

        left_margin = ev.MarginBounds.Left
        top_margin = ev.MarginBounds.Top

        Try
            ' Index SelectedIndex - 1 links the header box, the data list and the selected tab, as
            ' in PrintTable.
            TotalHeaderLines = Me.txtDataHeader(Me.TabControl1.SelectedIndex - 1).Lines.Length

            MaxLines = CSng(Math.Round(ev.MarginBounds.Height / Me.printFont.GetHeight(ev.Graphics)) - 2)
            PageCount = CInt(Math.Ceiling((TotalHeaderLines + Me.lwDataTables(Me.TabControl1.SelectedIndex - 1).Items.Count + 10) / MaxLines))

            ' Stops when the page holds MaxLines rows or when the run of rows is finished.
            While print_line < MaxLines And PrintLine < (TotalHeaderLines + Me.lwDataTables(Me.TabControl1.SelectedIndex - 1).Items.Count + 10)

                If PrintLine < TotalHeaderLines Then

                    text = Me.txtDataHeader(Me.TabControl1.SelectedIndex - 1).Lines(PrintLine)
                    ' Tab characters in the header are drawn as single spaces.
                    text = text.Replace(ControlChars.Tab, " ")

                ElseIf PrintLine < TotalHeaderLines + Me.lwDataTables(Me.TabControl1.SelectedIndex - 1).Items.Count Then

                    'print the position
                    PrintLine = PrintLine - TotalHeaderLines

                    ' Items with one sub-item or fewer print as a single space. For the others,
                    ' the first column is formatted to at least four digits, then columns 1 and 2
                    ' and any of columns 3 to 6 are appended, each after four spaces. A first
                    ' column that RoVal turns into 7, followed by "a" and "b", prints as "0007
                    ' a    b".
                    If Me.lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(PrintLine).SubItems.Count > 1 Then
                        'print the other parts
                        text = Format(RoVal(Me.lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(PrintLine).SubItems(0).Text), "0000")
                        text = text & spaceString & Me.lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(PrintLine).SubItems(1).Text
                        text = text & spaceString & Me.lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(PrintLine).SubItems(2).Text
                        If Me.lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(PrintLine).SubItems.Count > 3 Then
                            text = text & spaceString & Me.lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(PrintLine).SubItems(3).Text
                        End If
                        If Me.lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(PrintLine).SubItems.Count > 4 Then
                            text = text & spaceString & Me.lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(PrintLine).SubItems(4).Text
                        End If
                        If Me.lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(PrintLine).SubItems.Count > 5 Then
                            text = text & spaceString & Me.lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(PrintLine).SubItems(5).Text
                        End If
                        If Me.lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(PrintLine).SubItems.Count > 6 Then
                            text = text & spaceString & Me.lwDataTables(Me.TabControl1.SelectedIndex - 1).Items(PrintLine).SubItems(6).Text
                        End If
                    Else
                        text = " "
                    End If
                    PrintLine = PrintLine + TotalHeaderLines

                Else

                    ' Positions past the last item stand for the trailing blank rows.
                    PrintLine = PrintLine - (TotalHeaderLines + Me.lwDataTables(Me.TabControl1.SelectedIndex - 1).Items.Count)
                    PrintLine = PrintLine + (TotalHeaderLines + Me.lwDataTables(Me.TabControl1.SelectedIndex - 1).Items.Count)
                    text = ""
                End If

                ' Row n of the page sits n line heights below the top margin.
                y_pos = top_margin + (print_line * Me.printFont.GetHeight(ev.Graphics))
                ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, left_margin, y_pos, New StringFormat())
                print_line += 1
                PrintLine += 1

            End While

            'print the time and date
            text = Now.ToString
            ' The bottom line holds the date, the centred page number and the tab name, as in the
            ' other printouts.
            y_pos = ev.MarginBounds.Bottom - Me.printFont.GetHeight(ev.Graphics)
            ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, left_margin, y_pos, New StringFormat())

            'print the page
            text = Format(CurrentPage, "0") & "/" & Format(PageCount, "0")
            x_pos = CSng(ev.MarginBounds.Left + (ev.MarginBounds.Right - ev.MarginBounds.Left) / 2 - ev.Graphics.MeasureString(text, Me.printFont).Width / 2)
            ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, x_pos, y_pos, New StringFormat())


            text = Me.TabControl1.SelectedTab.Text
            x_pos = CSng(ev.MarginBounds.Right - ev.Graphics.MeasureString(text, Me.printFont).Width)
            ev.Graphics.DrawString(text, Me.printFont, System.Drawing.Brushes.Black, x_pos, y_pos, New StringFormat())

            'set 1 page higher
            CurrentPage = CurrentPage + 1

            ' While rows remain another page is requested; after the last one both Static counters
            ' return to their starting values.
            If PrintLine < TotalHeaderLines + Me.lwDataTables(Me.TabControl1.SelectedIndex - 1).Items.Count + 10 Then
                ev.HasMorePages = True 'keep printing
            Else
                ev.HasMorePages = False
                PrintLine = 0
                CurrentPage = 1
            End If

        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try

    End Sub


End Class
