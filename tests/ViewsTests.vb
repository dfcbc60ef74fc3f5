''' <summary>The main window's device tabs against the stand-in devices, as a user clicks them.</summary>
<Collection("SW21")>
Public Class ViewsTests

    ''' <summary>
    ''' Loads the program files, builds a fresh T, hosts it in a 700 by 500 form and shows it. Each
    ''' test closes that form itself through FindForm().Close().
    ''' </summary>
    Private Shared Function Shown(Of T As {Control, New})() As T
        LoadProgramFiles()
        Dim View As New T()
        Dim Host As New Form With {.Size = New Size(700, 500)}
        Host.Controls.Add(View)
        Host.Show()
        ' Pumps messages once so the view's load and layout handlers have run before the test
        ' reads or sets its controls.
        Application.DoEvents()
        Return View
    End Function

    ''' <summary>
    ''' Clicks a tab's Download and saves as Name in the temp folder; with Abort given, clicks it at
    ''' once. Waits until the progress panel closes and the download has ended. The file's path.
    ''' With Texts given, another writer holds the file open meanwhile, and the boxes shown are kept.
    ''' </summary>
    Private Shared Function Download(View As Control, Handler As String, Name As String, Panel As Control, Optional Abort As Button = Nothing, Optional Texts As List(Of String) = Nothing) As String
        Dim Path = IO.Path.Combine(IO.Path.GetTempPath(), Name)
        ' Removes any file left by an earlier run, so the File.Exists checks after an abort see
        ' only what this download wrote.
        IO.File.Delete(Path)
        Dim Lock As IO.FileStream = Nothing
        Using Boxes As New Dialogs()
            ' The dialog opened by the handler is answered with Path, so the download goes to the
            ' temp file and not to a user-chosen place.
            Boxes.Answer = Dialogs.SaveAs(Path)
            Invoke(View, Handler, View, Nothing)
            ' The download's end is handled on this thread, so the file is held before it.
            If Texts IsNot Nothing Then Lock = New IO.FileStream(Path, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.None)
            ' Abort is clicked right after the handler returns, so the thread is stopped before it
            ' can finish.
            If Abort IsNot Nothing Then Abort.PerformClick()
            Dim Deadline = Now.AddSeconds(30)
            ' The handler must have assigned _DownloadThread before returning, because the loop
            ' reads IsAlive on it.
            Dim Thread = DirectCast(Field(View, "_DownloadThread"), Threading.Thread)
            ' Waits until the panel is hidden and the thread has ended, giving up after 30 seconds
            ' so a hung download cannot stall the test run.
            Do While (Panel.Visible Or Thread.IsAlive) And Now < Deadline
                Application.DoEvents()
            Loop
            If Texts IsNot Nothing Then
                ' One more pass lets the boxes raised when the download ends be shown and recorded
                ' before their texts are copied.
                Application.DoEvents()
                Texts.AddRange(Boxes.Texts)
                ' The lock is released only after the boxes are read, so the end of the download
                ' always met a held file.
                Lock.Dispose()
            End If
        End Using
        ' The path is returned even when nothing was written, so callers can assert the file is
        ' absent.
        Return Path
    End Function

    ''' <summary>The data lines of a downloaded file, after checking that the viewer opened on it.</summary>
    Private Shared Function DownloadedRows(Path As String) As String()
        Dim Lines = IO.File.ReadAllLines(Path, Text.Encoding.Default)
        Assert.EndsWith("[#I]Device description", Lines(0))
        ' Rows start after the "[#D]" marker. If the marker were missing, IndexOf gives -1, and -1
        ' + 1 = 0 would return every line.
        Dim Rows = Lines.Skip(Array.IndexOf(Lines, "[#D]") + 1).ToArray()
        ' The last open viewer is the one this download opened. Disposing it keeps later viewer
        ' counts accurate.
        Using frm = Application.OpenForms.OfType(Of SW21.frmViewData).Last()
            Assert.Equal(Path, frm.TabControl1.TabPages(1).Text)
            ' The first list view of the viewer must hold one item per data row of the file.
            Assert.Equal(Rows.Length, DirectCast(Field(frm, "lwDataTables"), ListView())(0).Items.Count)
        End Using
        Return Rows
    End Function

    <Fact>
    Public Sub Cp11AutoSearchReadsDeviceAndAdjustRules()
        Dim View = Shown(Of SW21.CP11View)()
        Using Boxes As New Dialogs()
            ' COM15 is not a CP11 in these tests, so the search must fail with a single error box.
            View.cbPortsCP11.SelectedIndex = View.cbPortsCP11.FindStringExact("COM15")
            Invoke(View, "LinkLabel1_LinkClicked", View, Nothing)
            Assert.Equal({"Communication error"}, Boxes.Texts)
        End Using
        ' Starting from index 0, the search must land on COM13 and show its version and record
        ' count.
        View.cbPortsCP11.SelectedIndex = 0
        Invoke(View, "LinkLabel1_LinkClicked", View, Nothing)
        Assert.Equal({"COM13", "V1.10", "45"}, {View.cbPortsCP11.Text, View.lblVersion.Text, View.lblLoggCount.Text})
        Using Boxes As New Dialogs()
            ' In order: empty text, an out-of-range value, then two valid points. The second valid
            ' point completes the adjustment.
            For Each Value In {"", "120", "40", "60"}
                View.txtRefCP11.Text = Value
                View.btnAdjustCP11.PerformClick()
            Next
            Assert.Equal({"Enter a value", "Invalid value", "First point ok", "ok"}, Boxes.Texts)
        End Using
        View.FindForm().Close()
    End Sub

    <Fact>
    Public Sub Cp11ClockOnlyOnYesAndIntervalClamped()
        Dim View = Shown(Of SW21.CP11View)()
        View.cbPortsCP11.SelectedIndex = View.cbPortsCP11.FindStringExact("COM13")
        Invoke(View, "LinkLabel1_LinkClicked", View, Nothing)
        Dim Dev As New SW21.IxlaVia.CP11 With {.Comport = 13}
        Dev.WriteClock(#1/1/2020#)
        ' Answering No must leave the 2020 clock untouched. Only Yes writes the current time.
        Using Boxes As New Dialogs(DialogResult.No)
            Invoke(View, "llUpdateTime_LinkClicked", View, Nothing)
        End Using
        Assert.True(Dev.ReadClock() < #1/2/2020#)
        Using Boxes As New Dialogs(DialogResult.Yes)
            Invoke(View, "llUpdateTime_LinkClicked", View, Nothing)
        End Using
        Assert.InRange(Dev.ReadClock(), Now.AddSeconds(-5), Now.AddSeconds(5))
        View.dtpInterval.Value = #1/1/2000 6:00:00 AM#
        ' The picker clamps to its maximum, 4:59:59. That is 4×3600 + 59×60 + 59 = 17999 seconds,
        ' the interval asserted below.
        Assert.Equal(#1/1/2000 4:59:59 AM#, View.dtpInterval.Value)
        Invoke(View, "llSetInterval_LinkClicked", View, Nothing)
        Assert.Equal(17999, CInt(Dev.ReadLoggSettings().Interval.TotalSeconds))
        View.FindForm().Close()
    End Sub

    <Fact>
    Public Sub Cp11DescriptionDownloadAndAbort()
        Dim View = Shown(Of SW21.CP11View)()
        View.cbPortsCP11.SelectedIndex = View.cbPortsCP11.FindStringExact("COM13")
        Invoke(View, "LinkLabel1_LinkClicked", View, Nothing)
        View.txtDescription.Text = "Room 7"
        Invoke(View, "llSetDescription_LinkClicked", View, Nothing)
        Assert.Equal("Room 7", New SW21.IxlaVia.CP11 With {.Comport = 13}.ReadIdentifier())
        Dim Rows = DownloadedRows(Download(View, "llDownload_LinkClicked", "cp11dl.XLS", View.Panel1))
        Assert.Equal(45, Rows.Length)
        ' The first row holds the fixture's first date at 08:00:00, and the fourth row contains
        ' the "--.-" placeholder.
        Assert.StartsWith(DevicesFixture.First.ToString("MM/dd/yyyy") & vbTab & "08:00:00" & vbTab, Rows(0))
        Assert.Contains("--.-", Rows(3))
        Assert.False(IO.File.Exists(Download(View, "llDownload_LinkClicked", "cp11abort.XLS", View.Panel1, View.btnAbort)))
        View.FindForm().Close()
    End Sub

    <Fact>
    Public Sub Cl11SettingsDownloadStartAndStop()
        Dim View = Shown(Of SW21.CL11View)()
        View.cbPortsCL11.SelectedIndex = View.cbPortsCL11.FindStringExact("COM14")
        Invoke(View, "llSearchCL11_LinkClicked", View, Nothing)
        Dim Dev As New SW21.IxlaVia.CL11 With {.Comport = 14}
        View.txtDescriptionCl11.Text = "Store 2"
        Invoke(View, "llChangeSerialCl11_LinkClicked", View, Nothing)
        Assert.Equal("Store 2", Dev.ReadIdentifier())
        Dev.WriteClock(#1/1/2020#)
        Using Boxes As New Dialogs(DialogResult.Yes)
            Invoke(View, "llUptateTimeCl11_LinkClicked", View, Nothing)
        End Using
        Assert.InRange(Dev.ReadClock(), Now.AddSeconds(-5), Now.AddSeconds(5))
        ' A picker time of 00:30 is stored as 30×60 = 1800 seconds.
        View.dtpIntervalCl11.Value = #1/1/2000 12:30:00 AM#
        Invoke(View, "llChangeIntervallCl11_LinkClicked", View, Nothing)
        Assert.Equal(1800, CInt(Dev.ReadLoggSettings().Interval.TotalSeconds))
        Dim Rows = DownloadedRows(Download(View, "llDownloadCl11_LinkClicked", "cl11dl.XLS", View.Panel1))
        Assert.Equal(Dev.ReadLoggSettings().RecordCount, Rows.Length)
        ' Each CL11 data row has six tab-separated fields.
        Assert.Equal(6, Rows(0).Split(CChar(vbTab)).Length)
        Assert.False(IO.File.Exists(Download(View, "llDownloadCl11_LinkClicked", "cl11abort.XLS", View.Panel1, View.btnAbort)))
        Dim Viewers = Application.OpenForms.OfType(Of SW21.frmViewData).Count()
        Dim Texts As New List(Of String)
        ' A held file must end in exactly two boxes, the last being "Download error". The file
        ' must stay empty and no new viewer may open.
        Dim Locked = Download(View, "llDownloadCl11_LinkClicked", "cl11locked.XLS", View.Panel1, Texts:=Texts)
        Assert.Equal(2, Texts.Count)
        Assert.Equal("Download error", Texts.Last())
        Assert.Equal(0, New IO.FileInfo(Locked).Length)
        Assert.Equal(Viewers, Application.OpenForms.OfType(Of SW21.frmViewData).Count())
        Dim Before = Dev.ReadLoggSettings().RecordCount
        Using Boxes As New Dialogs(DialogResult.No)
            ' Answering No to the clear-memory question must keep every record. Yes must empty the
            ' memory.
            Invoke(View, "llStartCL11_LinkClicked", View, Nothing)
            Assert.Equal({"Clear the memory?"}, Boxes.Texts)
        End Using
        Assert.Equal(Before, Dev.ReadLoggSettings().RecordCount)
        Using Boxes As New Dialogs(DialogResult.Yes)
            Invoke(View, "llStartCL11_LinkClicked", View, Nothing)
        End Using
        Assert.Equal(0, Dev.ReadLoggSettings().RecordCount)
        Using Boxes As New Dialogs()
            ' Stopping raises no box at all.
            Invoke(View, "llStopCL11_LinkClicked", View, Nothing)
            Assert.Empty(Boxes.Texts)
        End Using
        View.FindForm().Close()
    End Sub

    <Fact>
    Public Sub DeviceNotFoundTranslatedAndDriverLinkCloses()
        LoadProgramFiles()
        Dim frm As New SW21.frmDeviceNotFound()
        frm.Show()
        Application.DoEvents()
        Assert.Equal("Device not found", frm.Text)
        ' The translated text must appear both as the title and on one of the form's direct child
        ' controls.
        Assert.Contains("Device not found", frm.Controls.Cast(Of Control).Select(Function(c) c.Text))
        Using Boxes As New Dialogs()
            Invoke(frm, "LinkLabel1_LinkClicked", frm, Nothing)
            Assert.Equal({"The USB driver installation starts now."}, Boxes.Texts)
        End Using
        ' After the driver message, the link handler disposes the form.
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub Hf1ReadWriteSettingsAndAdjust()
        Dim View = Shown(Of SW21.HF1View)()
        ' Searching from index 0 must find the HF1 on COM15 and enable writing.
        View.cbPortsHf1.SelectedIndex = 0
        Invoke(View, "LinkLabel2_LinkClicked", View, Nothing)
        Assert.Equal("COM15", View.cbPortsHf1.Text)
        Assert.True(View.llWriteSettings.Enabled)
        View.txtTempHi.Text = "70"
        View.cbUnit.SelectedIndex = 1
        Invoke(View, "llWriteSettings_LinkClicked", View, Nothing)
        Dim Read = New SW21.IxlaVia.HF1 With {.Comport = 15}.ReadOutputSettings()
        Assert.Equal(70.0F, Read.TempHigh)
        Assert.Equal(SW21.IxlaVia.HF1.OutputSettings.Unit.Farenheit, Read.TempUnit)
        View.cbRefValue.SelectedIndex = 1
        Invoke(View, "llAdjust_LinkClicked", View, Nothing)
        ' Waits for the adjustment to settle. Humidity is then expected within 0.5 of 80.
        Threading.Thread.Sleep(1600)
        Assert.InRange(New SW21.IxlaVia.HF1 With {.Comport = 15}.ReadMeasureData().Humi, 79.5F, 80.5F)
        View.FindForm().Close()
    End Sub

    <Fact>
    Public Sub CommunicationHandleRules()
        ' An unknown handle gives -2 on Read, and Close on it does not throw.
        Assert.Equal(-2, SW21.IxlaVia.Communication.Read(9999, New Byte(0) {}, 10))
        SW21.IxlaVia.Communication.Close(9999)
        Dim Handle = SW21.IxlaVia.Communication.Open(SW21.IxlaVia.Communication.ePortType.COM, "13", 0)
        Assert.True(Handle > 0)
        ' USB "1" gives -1. Opening COM13 again while its handle is still open gives -2.
        Assert.Equal(-1, SW21.IxlaVia.Communication.Open(SW21.IxlaVia.Communication.ePortType.USB, "1", 0))
        Assert.Equal(-2, SW21.IxlaVia.Communication.Open(SW21.IxlaVia.Communication.ePortType.COM, "13", 0))
        SW21.IxlaVia.Communication.Close(Handle)
        ' A port with no device behind it must give a negative result.
        Assert.True(SW21.IxlaVia.Communication.Open(SW21.IxlaVia.Communication.ePortType.COM, "99", 0) < 0)
    End Sub

End Class
