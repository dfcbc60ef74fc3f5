''' <summary>The main window's device tabs against the stand-in devices, as a user clicks them.</summary>
<Collection("SW21")>
Public Class ViewsTests

    Private Shared Function Shown(Of T As {Control, New})() As T
        LoadProgramFiles()
        Dim View As New T()
        Dim Host As New Form With {.Size = New Size(700, 500)}
        Host.Controls.Add(View)
        Host.Show()
        Application.DoEvents()
        Return View
    End Function

    <Fact>
    Public Sub Cp11AutoSearchReadsDeviceAndAdjustRules()
        Dim View = Shown(Of SW21.CP11View)()
        View.cbPortsCP11.SelectedIndex = 0
        Invoke(View, "LinkLabel1_LinkClicked", View, Nothing)
        Assert.Equal({"COM13", "V1.10", "45"}, {View.cbPortsCP11.Text, View.lblVersion.Text, View.lblLoggCount.Text})
        Using Boxes As New Dialogs()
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
        Using Boxes As New Dialogs(DialogResult.No)
            Invoke(View, "llUpdateTime_LinkClicked", View, Nothing)
        End Using
        Assert.True(Dev.ReadClock() < #1/2/2020#)
        Using Boxes As New Dialogs(DialogResult.Yes)
            Invoke(View, "llUpdateTime_LinkClicked", View, Nothing)
        End Using
        Assert.InRange(Dev.ReadClock(), Now.AddSeconds(-5), Now.AddSeconds(5))
        View.dtpInterval.Value = #1/1/2000 6:00:00 AM#
        Assert.Equal(#1/1/2000 4:59:59 AM#, View.dtpInterval.Value)
        Invoke(View, "llSetInterval_LinkClicked", View, Nothing)
        Assert.Equal(17999, CInt(Dev.ReadLoggSettings().Interval.TotalSeconds))
        View.FindForm().Close()
    End Sub

    <Fact>
    Public Sub Cl11StartNoKeepsYesClears()
        Dim View = Shown(Of SW21.CL11View)()
        View.cbPortsCL11.SelectedIndex = View.cbPortsCL11.FindStringExact("COM14")
        Invoke(View, "llSearchCL11_LinkClicked", View, Nothing)
        Dim Dev As New SW21.IxlaVia.CL11 With {.Comport = 14}
        Dim Before = Dev.ReadLoggSettings().RecordCount
        Using Boxes As New Dialogs(DialogResult.No)
            Invoke(View, "llStartCL11_LinkClicked", View, Nothing)
            Assert.Equal({"Clear the memory?"}, Boxes.Texts)
        End Using
        Assert.Equal(Before, Dev.ReadLoggSettings().RecordCount)
        Using Boxes As New Dialogs(DialogResult.Yes)
            Invoke(View, "llStartCL11_LinkClicked", View, Nothing)
        End Using
        Assert.Equal(0, Dev.ReadLoggSettings().RecordCount)
        View.FindForm().Close()
    End Sub

    <Fact>
    Public Sub DeviceNotFoundTranslatedAndDriverLinkCloses()
        LoadProgramFiles()
        Dim frm As New SW21.frmDeviceNotFound()
        frm.Show()
        Application.DoEvents()
        Assert.Equal("Device not found", frm.Text)
        Assert.Contains("Device not found", frm.Controls.Cast(Of Control).Select(Function(c) c.Text))
        Using Boxes As New Dialogs()
            Invoke(frm, "LinkLabel1_LinkClicked", frm, Nothing)
            Assert.Equal({"The USB driver installation starts now."}, Boxes.Texts)
        End Using
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub Hf1ReadAndWriteSettings()
        Dim View = Shown(Of SW21.HF1View)()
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
        View.FindForm().Close()
    End Sub

End Class
