''' <summary>
''' Starts the device stand-in in the test folder for the whole collection: CP11 on COM13, CL11 on
''' COM14, HF1 on COM15, serving 45 records from 1 March 2026 08:00, one every 15 minutes.
''' </summary>
Public Class DevicesFixture
    Implements IDisposable

    Public Shared ReadOnly First As Date = #3/1/2026 8:00:00 AM#
    Private ReadOnly Proc As Process

    Public Sub New()
        Dim Records = IO.Path.Combine(IO.Path.GetTempPath(), "records.txt")
        IO.File.WriteAllLines(Records, Enumerable.Range(0, 45).Select(Function(i) First.AddMinutes(15 * i).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) &
            vbTab & If(i = 3, "-", (40 + i * 0.5).ToString(Globalization.CultureInfo.InvariantCulture)) & vbTab & "77.0" & vbTab & (600 + i) & vbTab & "68.0"))
        Proc = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" CP11=13 CL11=14 HF1=15 ""{2}""", IO.Path.Combine(Application.StartupPath, "Devices.exe"), Application.StartupPath, Records)) With
            {.UseShellExecute = False, .RedirectStandardOutput = True})
        Do Until Proc.StandardOutput.ReadLine() = "ready"
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Proc.Kill()
        For Each Link In {"COM13", "COM14", "COM15"}
            IO.File.Delete(IO.Path.Combine(Application.StartupPath, Link))
        Next
    End Sub

End Class

<CollectionDefinition("SW21")>
Public Class SW21Collection
    Implements ICollectionFixture(Of DevicesFixture)
End Class
