Imports System.Reflection

''' <summary>Start of the program: SW21.ini, the language file and the main window.</summary>
<Collection("SW21")>
Public Class StartTests

    <Fact>
    Public Sub MainWindowStartsTranslated()
        Using frm As New SW21.frmAzDevices()
            frm.Show()
            ' DoEvents processes pending messages so the load handlers and translations run before
            ' the texts are read.
            Application.DoEvents()
            Assert.Equal("File", frm.DateiToolStripMenuItem.Text)
            Assert.Equal("Open", frm.ÖffnenToolStripMenuItem.Text)
            ' The tabs name the same three devices that DevicesFixture serves.
            Assert.Equal({"CP11", "CL11", "HF1"}, frm.TabControl1.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToArray())
            Assert.EndsWith("Manual/IN-E-SW21V1.pdf", Opened(Sub() frm.HelpToolStripMenuItem.PerformClick()))
        End Using
    End Sub

    <Fact>
    Public Sub FileOpenListsDownloadsAndOpensViewer()
        Dim Path = WriteCp11File("open.XLS", #3/1/2026 8:00:00 AM#, 5)
        Dim Listed As String() = Nothing
        Using frm As New SW21.frmAzDevices(), Boxes As New Dialogs()
            frm.Show()
            ' The open dialog is answered twice: first the file's folder is typed and opened, and
            ' returning False keeps Answer for the next tick; then the listing is read, the full
            ' path is opened and True ends answering.
            Boxes.Answer = Function(f)
                               Dim Name = Dialogs.Controls(f).Where(Function(c) c.GetType() Is GetType(ComboBox)).ElementAt(1)
                               Dim Open = Dialogs.Controls(f).OfType(Of Button).Single(Function(b) b.Text = "Open")
                               If Listed Is Nothing Then
                                   Name.Text = IO.Path.GetDirectoryName(Path)
                                   Open.PerformClick()
                                   ' An empty array marks the first pass as done.
                                   Listed = {}
                                   Return False
                               End If
                               Listed = Dialogs.Controls(f).OfType(Of ListView).Single().Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
                               Name.Text = Path
                               Open.PerformClick()
                               Return True
                           End Function
            frm.ÖffnenToolStripMenuItem.PerformClick()
            Assert.Contains("open.XLS", Listed)
            Using Viewer = Application.OpenForms.OfType(Of SW21.frmViewData).Single()
                ' The opened viewer's second tab carries the file's full path.
                Assert.Equal(Path, Viewer.TabControl1.TabPages(1).Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LanguageSwitchExitAndAbout()
        Dim German = IO.Path.Combine(Application.StartupPath, "Deutsch.txt")
        ' Deutsch.txt is the English file with key 000300 changed to Datei, so a language switch
        ' shows on the File menu.
        IO.File.WriteAllText(German, IO.File.ReadAllText(IO.Path.Combine(Application.StartupPath, "English.txt")).Replace("000300=File", "000300=Datei"))
        Try
            Using frm As New SW21.frmAzDevices()
                frm.Show()
                Application.DoEvents()
                frm.LanguageToolStripMenuItem.ShowDropDown()
                Dim Items = frm.LanguageToolStripMenuItem.DropDownItems.Cast(Of ToolStripMenuItem).ToList()
                ' The languages are sorted because the order of the drop-down items is not
                ' asserted.
                Assert.Equal({"Deutsch", "English"}, Items.Select(Function(i) i.Text).OrderBy(Function(t) t).ToArray())
                Assert.True(Items.Single(Function(i) i.Text = "English").Checked)
                Items.Single(Function(i) i.Text = "Deutsch").PerformClick()
                Assert.Equal("Datei", frm.DateiToolStripMenuItem.Text)
                ' The chosen language is stored in the settings.
                Assert.Equal("Deutsch", SW21.My.Settings.Language)
                frm.LanguageToolStripMenuItem.ShowDropDown()
                frm.LanguageToolStripMenuItem.DropDownItems.Cast(Of ToolStripMenuItem).Single(Function(i) i.Text = "English").PerformClick()
                Assert.Equal("File", frm.DateiToolStripMenuItem.Text)
                frm.AboutToolStripMenuItem.PerformClick()
                Dim About = Application.OpenForms.OfType(Of SW21.SplashScreen1).First()
                Assert.Equal(SW21.Main.AppVersion, About.lblVersion.Text)
                About.Close()
                frm.Left = 123
                frm.BeendenToolStripMenuItem.PerformClick()
                ' Exit stores the window's left position in the settings.
                Assert.Equal(123, SW21.My.Settings.FormXPos)
            End Using
        Finally
            ' The German file is removed even on failure, so other tests see only English.
            IO.File.Delete(German)
        End Try
    End Sub

    ''' <summary>A start of the program: the settings are read anew, as at a new process.</summary>
    Private Shared Function StartMain() As SW21.frmAzDevices
        ' Replacing the private shared default instance makes My.Settings load again from storage,
        ' as at a new process.
        GetType(SW21.My.MySettings).GetField("defaultInstance", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, New SW21.My.MySettings())
        Dim frm As New SW21.frmAzDevices()
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>Deletes the test runner's saved settings (Mono keeps them in a user.config below LocalApplicationData).</summary>
    Private Shared Sub DeleteSavedSettings()
        ' Only user.config paths containing the runner's file name followed by an underscore are
        ' deleted.
        Dim Runner = IO.Path.GetFileName(Assembly.GetEntryAssembly().Location) & "_"
        For Each Config In IO.Directory.GetFiles(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "user.config", IO.SearchOption.AllDirectories)
            If Config.Contains(Runner) Then IO.File.Delete(Config)
        Next
    End Sub

    <Fact>
    Public Sub SecondStartKeepsDefaultsPositionAndLanguage()
        ' The current settings object is kept so it can be put back in Finally.
        Dim Saved = SW21.My.Settings
        Dim German = IO.Path.Combine(Application.StartupPath, "Deutsch.txt")
        IO.File.WriteAllText(German, IO.File.ReadAllText(IO.Path.Combine(Application.StartupPath, "English.txt")).Replace("000300=File", "000300=Datei"))
        Try
            ' The first start runs without saved settings, so defaults apply.
            DeleteSavedSettings()
            Dim frm = StartMain()
            frm.Left = 140
            frm.BeendenToolStripMenuItem.PerformClick()
            SW21.My.Settings.Save()
            ' A fresh MySettings reads back what Save wrote: still English after the first exit.
            Assert.Equal("English", New SW21.My.MySettings().Language)
            frm = StartMain()
            ' The second start keeps the saved position 140 and shows the default chart width 500.
            Assert.Equal({"File", "140", "500"}, {frm.DateiToolStripMenuItem.Text, CStr(frm.Left), CStr(SW21.My.Settings.ChartViewWidth)})
            frm.LanguageToolStripMenuItem.ShowDropDown()
            frm.LanguageToolStripMenuItem.DropDownItems.Cast(Of ToolStripMenuItem).Single(Function(i) i.Text = "Deutsch").PerformClick()
            frm.BeendenToolStripMenuItem.PerformClick()
            SW21.My.Settings.Save()
            frm = StartMain()
            Assert.Equal("Datei", frm.DateiToolStripMenuItem.Text)
            frm.Close()
        Finally
            IO.File.Delete(German)
            DeleteSavedSettings()
            ' The earlier settings object and the language data are restored so later tests start
            ' from the same state.
            GetType(SW21.My.MySettings).GetField("defaultInstance", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Saved)
            SW21.Main.ReadLanguageFromFile()
        End Try
    End Sub

    <Fact>
    Public Sub IniFileReadsGraphSectionsInOrderAndChartValues()
        SW21.IniFile.ReadIniFile()
        Dim Data = SW21.IniFile.StrViewData
        ' All 24 graph sections are read in order; indexes 0, 3 and 23 are checked.
        Assert.Equal(24, Data.ChartData.GraphStyle.Length)
        Assert.Equal(Color.Blue.ToArgb, Data.ChartData.GraphStyle(0).Color.ToArgb)
        Assert.Equal(2, Data.ChartData.GraphStyle(3).Thickness)
        Assert.Equal(Color.Tomato.ToArgb, Data.ChartData.GraphStyle(23).Color.ToArgb)
        Assert.Equal(Drawing2D.DashStyle.Dash, Data.ChartData.RectangleStyle.Style)
        Assert.Equal(83.0F, Data.ActEnergy)
        Assert.Equal(0.5F, Data.ChartData.ScrollFactor)
        Assert.Equal(RoChart.RoChart.eLegend.Rigth, Data.ChartData.ShowLegend)
        Assert.True(Data.ShowToolbar)
    End Sub

    <Fact>
    Public Sub IniFileMissingThrows()
        Dim Ini As String = IO.Path.Combine(Application.StartupPath, "SW21.ini")
        ' The ini file is moved aside so ReadIniFile must throw; Finally moves it back for the
        ' other tests.
        IO.File.Move(Ini, Ini & ".away")
        Try
            Assert.Throws(Of ApplicationException)(Sub() SW21.IniFile.ReadIniFile())
        Finally
            IO.File.Move(Ini & ".away", Ini)
        End Try
    End Sub

    <Fact>
    Public Sub ReadLanguageFileRules()
        Dim Data As FieldInfo = GetType(SW21.Main).GetField("LanguageData", BindingFlags.NonPublic Or BindingFlags.Static)
        ' The cached language data is cleared, so a lookup returns "?" and any message box it
        ' opens is answered by Dialogs.
        Data.SetValue(Nothing, Nothing)
        Using Boxes As New Dialogs()
            Assert.Equal("?", SW21.Main.ReadLanguageFile("[form.AzDevice]", "000300"))
        End Using
        SW21.Main.ReadLanguageFromFile()
        Assert.Equal("File", SW21.Main.ReadLanguageFile("[form.AzDevice]", "000300"))
        Assert.Equal("Chart", SW21.Main.ReadLanguageFile("[form.frmViewData]", "000600"))
        Assert.Equal("CO2 = PPM", SW21.Main.ReadLanguageFile("[form.AzDevice]", "000212"))
        ' An unknown key returns three spaces.
        Assert.Equal("   ", SW21.Main.ReadLanguageFile("[form.AzDevice]", "999999"))
    End Sub

    <Fact>
    Public Sub RoValReadsCommaAndLeadingNumber()
        ' A comma is read as the decimal sign, a number followed by text yields the leading
        ' number, and Nothing yields 0.
        Assert.Equal(1.5F, SW21.var.RoVal("1,5"))
        Assert.Equal(12.5F, SW21.var.RoVal("12.5 mm"))
        Assert.Equal(0F, SW21.var.RoVal(Nothing))
    End Sub

End Class
