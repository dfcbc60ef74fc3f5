Imports System.Globalization
Imports System.Reflection

''' <summary>Rules the viewer's jobs rest on.</summary>
<Collection("SW21")>
Public Class ViewerRulesTests

    Private Shared ReadOnly Start As Date = #3/13/2026 8:00:00 AM#

    <Fact>
    Public Sub ShowChartFallsBackToInvariantDates()
        Dim Path = WriteCp11File("culture.XLS", Start, 5)
        Dim Before = Threading.Thread.CurrentThread.CurrentCulture
        ' Under de-DE the date text differs from the invariant form, yet record 4 must still plot
        ' at exactly Start plus four hours.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            Using frm = OpenViewer(Path)
                Dim Humidity = ChartOf(frm).ChartGroups.Group0.ChartData.SeriesList(0)
                ' Chart X values are OLE Automation dates, turned back into Date for the
                ' comparison.
                Assert.Equal(Start.AddHours(4), Date.FromOADate(Humidity.X(4)))
            End Using
        Finally
            ' Restored in Finally so other tests in the collection keep the original culture.
            Threading.Thread.CurrentThread.CurrentCulture = Before
        End Try
    End Sub

    <Fact>
    Public Sub ClFileShowsFourChannels()
        Using frm = OpenViewer(WriteCl11File("cl11.XLS", Start, 6))
            Dim Chart = ChartOf(frm)
            ' Three series sit in group 0 and the fourth channel in Group1, checked at its last
            ' record, index 5.
            Assert.Equal({"Humidity", "Temperature", "Temperature"}, Chart.ChartGroups.Group0.ChartData.SeriesList.Cast(Of C1.Win.C1Chart.ChartDataSeries).Select(Function(s) s.Label).ToArray())
            Assert.Equal(18.33, Chart.ChartGroups.Group0.ChartData.SeriesList(2).Y(0), 2)
            Assert.Equal(261.0, Chart.ChartGroups.Group1.ChartData.SeriesList(0).Y(5))
            Invoke(frm, "GenerateStatistik")
            Assert.Contains("MKT: 18.330", DirectCast(Field(frm, "StatisticText"), TextBox).Text)
            Dim Stat = MenuOf(frm, "mnuStatistik")
            ' OnPopup is raised by hand to fill the menu: item 0 is the total, item 1 the single
            ' file.
            Invoke(Stat, "OnPopup", EventArgs.Empty)
            Stat.MenuItems(1).PerformClick()
            Dim Lines = DirectCast(Field(frm, "StatisticText"), TextBox).Lines
            ' One Mean line per channel, and the per-file report must carry the MKT line too.
            Assert.Equal(4, Lines.Count(Function(l) l.StartsWith("Mean: ")))
            Assert.Contains("MKT: 18.330", Lines)
        End Using
    End Sub

    <Fact>
    Public Sub AlarmPeriodsPerFile()
        Dim Path = WriteCp11File("alarm.XLS", Start, 10)
        ' Humidity runs 40 to 49; readings at or beyond a limit are 40 and 41 (two, from 08:00)
        ' and 45 to 49 (five, from 13:00), so seven hourly alarms give 07:00:00.
        SetLimits(Path, "[#1]", "41", "45")
        Using frm = OpenViewer(Path)
            Dim Stat = MenuOf(frm, "mnuStatistik")
            Invoke(Stat, "OnPopup", EventArgs.Empty)
            Stat.MenuItems(1).PerformClick()
            Dim Text = DirectCast(Field(frm, "StatisticText"), TextBox).Lines
            Dim Periods = Text.Where(Function(l) l.StartsWith("Readings: ")).ToArray()
            Assert.Equal({"Readings: 2", "Readings: 5"}, Periods)
            Assert.Contains("From: 03/13/2026 13:00:00", Text)
            Assert.Contains("Alarm count: 7", Text)
            Assert.Contains("Alarm time: 07:00:00", Text)
        End Using
    End Sub

    <Fact>
    Public Sub GetHeaderInfoReadsDeviceBlock()
        Using frm = OpenViewer(WriteCp11File("header.XLS", Start, 3))
            ' The string array is wrapped in an Object array so ParamArray passes it as one
            ' argument rather than spreading its elements. The expected values show names trimmed,
            ' the device name taken from the line after [#I], and the interval text parsed to 30
            ' seconds.
            Dim Info = Invoke(frm, "GetHeaderInfo", New Object() {New String() {"[#P]", " Drying ", "[#I]x", "Oven 2", "[#S]", "Version = 1.10", "Serial = 77", "File = a", "Interval = 00:00:30", "Probe = HC2"}})
            ' Reads a field of the returned header object by reflection, public or not.
            Dim Get_ = Function(n As String) Info.GetType().GetField(n, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(Info)
            Assert.Equal({"Drying", "Oven 2", "1.10", "77", "HC2"}, {Get_("ProzessName"), Get_("DeviceName"), Get_("DeviceVersion"), Get_("DeviceSerialNr"), Get_("ProbeInfo")})
            Assert.Equal(TimeSpan.FromSeconds(30), Get_("Interval"))
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesLabelIndexByGroupAndAttachment()
        Dim Path = WriteCp11File("index.XLS", Start, 5)
        Using frm = OpenViewer(Path)
            ' Format with an empty format string gives the general date text of the current
            ' culture.
            Dim At = "XPos=" & Format(Start, "")
            ChartOf(frm).ReadLabels({"Index=-2", "Text=a", At, "YPos=1", "Index=-1", "Text=b", At, "YPos=1", "Index=0", "Text=c", At, "YPos=1", "Index=1", "Text=d", At, "YPos=1"})
            ' Saved while the form is open; the file is read only after Using has disposed the
            ' form, and the four Index values must keep their input order.
            Invoke(frm, "SaveChartToFile", Path)
        End Using
        Dim Indexes = IO.File.ReadAllLines(Path).Where(Function(l) l.StartsWith("Index=")).ToArray()
        Assert.Equal({"Index=-2", "Index=-1", "Index=0", "Index=1"}, Indexes)
    End Sub

End Class
