Imports SW21.IxlaVia

''' <summary>IxlaVia's device classes through Communication and RS232 against the stand-in devices.</summary>
<Collection("SW21")>
Public Class DeviceTests

    <Fact>
    Public Sub Cp11IdentifierClockIntervalAndDownload()
        Dim Dev As New CP11 With {.Comport = 13}
        Assert.Equal("V1.10", Dev.ReadVersion())
        Assert.Equal("Room 7", Dev.WriteIdentifier("Room 7").Trim())
        Assert.Equal("Room 7", Dev.ReadIdentifier())
        Dim Clock = #6/1/2026 12:00:00 PM#
        Assert.Equal(Clock, Dev.WriteClock(Clock))
        Assert.InRange(Dev.ReadClock(), Clock, Clock.AddSeconds(5))
        Assert.Equal(TimeSpan.FromMinutes(15), Dev.WriteInterval(TimeSpan.FromMinutes(15)))
        Dim Settings = Dev.ReadLoggSettings()
        Assert.Equal({900, 45, AscW("C"c)}, {CInt(Settings.Interval.TotalSeconds), Settings.RecordCount, Settings.Unit})
        Dim Progress As New List(Of Integer)
        AddHandler Dev.DownloadProgress, Sub(s, e) Progress.Add(e.Progress)
        Dim Records = Dev.ReadLoggData(Settings.RecordCount)
        Assert.Equal({20, 40, 60, 45}, Progress)
        Assert.Equal(45, Records.Count)
        Assert.Equal(DevicesFixture.First.AddMinutes(15 * 44), Records(44).TimeStamp)
        Assert.Equal({41.0F, 77.0F, 602.0F}, {Records(2).Humi, Records(2).Temp, Records(2).CO2})
        Assert.True(Single.IsNaN(Records(3).Humi))
        Assert.True(Dev.AdjustHumi(35, 1))
    End Sub

    <Fact>
    Public Sub Cl11StartStopAndAbortedDownload()
        Dim Dev As New CL11 With {.Comport = 14}
        Assert.Equal("Lab CL11", Dev.ReadIdentifier())
        Assert.True(Dev.WriteInterval(TimeSpan.FromMinutes(1), CL11.TempUnit.Farenheit, CL11.StartMode.NoStart))
        Assert.Equal(CL11.TempUnit.Farenheit, Dev.ReadLoggSettings().Unit)
        Assert.True(Dev.StopLogging())
        Dim Packages As Integer
        AddHandler Dev.DownloadProgress, Sub(s, e)
                                             Packages += 1
                                             Dev.AbortDownload()
                                         End Sub
        Dim Records = Dev.ReadLoggData(45)
        Assert.Equal(20, Records.Count)
        Assert.Equal(68.0F, Records(0).Tex)
        Assert.True(Dev.WriteInterval(TimeSpan.FromMinutes(1), CL11.TempUnit.Celcius, CL11.StartMode.Start))
        Assert.Equal(45, Dev.ReadLoggSettings().RecordCount)
        Assert.True(Dev.WriteInterval(TimeSpan.FromMinutes(1), CL11.TempUnit.Celcius, CL11.StartMode.StartAndClear))
        Assert.Equal(0, Dev.ReadLoggSettings().RecordCount)
    End Sub

    <Fact>
    Public Sub Hf1SettingsRoundTripMeasureAndAdjust()
        Dim Dev As New HF1 With {.Comport = 15}
        Dim Settings = Dev.ReadOutputSettings()
        Assert.Equal({HF1.OutputSettings.OutputRange.Voltage0_10, HF1.OutputSettings.OutputType.Voltage}, {Settings.Range, CType(Settings.Type, Integer)})
        Settings.Range = HF1.OutputSettings.OutputRange.Current4_20
        Settings.Backlight = HF1.OutputSettings.BacklightStatus.Off
        Settings.TempHigh = 80.5F
        Dim Written = Dev.WriteOutputSettings(Settings)
        Dim Read = Dev.ReadOutputSettings()
        Assert.Equal({HF1.OutputSettings.OutputRange.Current4_20, HF1.OutputSettings.OutputType.Current}, {Read.Range, CType(Read.Type, Integer)})
        Assert.Equal(HF1.OutputSettings.BacklightStatus.Off, Read.Backlight)
        Assert.Equal(80.5F, Read.TempHigh)
        Assert.True(Dev.AdjustHumi(35, 0))
        Threading.Thread.Sleep(1600)
        Dim Measured = Dev.ReadMeasureData()
        Assert.Equal(22.5F, Measured.Temp)
        Assert.InRange(Measured.Humi, 34.5F, 35.5F)
    End Sub

    <Fact>
    Public Sub BadLrcGetsNoAnswer()
        Dim Dev As New CP11 With {.Comport = 13}
        Assert.Null(Invoke(Dev, "Tranceive", New Byte() {&H69, &H0}, 12))
        Assert.NotNull(Invoke(Dev, "Tranceive", New Byte() {&H69, &H97}, 12))
    End Sub

    <Fact>
    Public Sub CommunicationHandleRules()
        Assert.Equal(-2, Communication.Read(9999, New Byte(0) {}, 10))
        Communication.Close(9999)
        Dim Handle = Communication.Open(Communication.ePortType.COM, "13", 0)
        Assert.True(Handle > 0)
        Assert.Equal(-2, Communication.Open(Communication.ePortType.COM, "13", 0))
        Communication.Close(Handle)
        Assert.True(Communication.Open(Communication.ePortType.COM, "99", 0) < 0)
    End Sub

End Class
