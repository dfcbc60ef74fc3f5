Imports System.Reflection

''' <summary>
''' Logged files as the program writes them (CP11View's GenerateHeader and GenerateData), and
''' reflection access to the viewer's private parts.
''' </summary>
Public Module TestData

    ''' <summary>
    ''' Reads a non-public instance field declared on the runtime type itself; an unknown name
    ''' leaves GetField returning Nothing, so GetValue throws NullReferenceException.
    ''' </summary>
    Public Function Field(Target As Object, Name As String) As Object
        Return Target.GetType().GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Target)
    End Function

    Public Sub SetField(Target As Object, Name As String, Value As Object)
        Target.GetType().GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Target, Value)
    End Sub

    ''' <summary>
    ''' Matches by name and argument count only, walking BaseType upward from the runtime type; with
    ''' no match the walk reaches Nothing and the next GetMethods call throws
    ''' NullReferenceException.
    ''' </summary>
    Public Function Invoke(Target As Object, Name As String, ParamArray Args() As Object) As Object
        Dim t As Type = Target.GetType()
        Do
            Dim m = t.GetMethods(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly).
                FirstOrDefault(Function(x) x.Name = Name AndAlso x.GetParameters().Length = Args.Length)
            If m IsNot Nothing Then Return m.Invoke(Target, Args)
            t = t.BaseType
        Loop
    End Function

    ''' <summary>Runs Open with a recording xdg-open first on the PATH; the file it was asked to open.</summary>
    Public Function Opened(Open As Action) As String
        ' A script that logs its first argument, placed first on PATH, is found before any real
        ' xdg-open by processes started during Open.
        Dim Dir = IO.Path.Combine(IO.Path.GetTempPath(), "opener")
        Dim Log = IO.Path.Combine(Dir, "opened.txt")
        IO.Directory.CreateDirectory(Dir)
        ' Removes an earlier call's log so the wait below cannot end at once; File.Delete ignores
        ' a missing file.
        IO.File.Delete(Log)
        IO.File.WriteAllText(IO.Path.Combine(Dir, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > " & Log & vbLf)
        Process.Start("chmod", "+x " & IO.Path.Combine(Dir, "xdg-open")).WaitForExit()
        Dim OldPath = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", Dir & ":" & OldPath)
        Try
            Open()
            ' The script runs in another process, so the log is polled for up to ten seconds; if
            ' it never appears, ReadAllText throws.
            Dim Deadline = Now.AddSeconds(10)
            Do Until IO.File.Exists(Log) Or Now > Deadline
                Threading.Thread.Sleep(100)
            Loop
            ' The log may exist before echo has finished writing into it.
            Threading.Thread.Sleep(200)
            Return IO.File.ReadAllText(Log).Trim()
        Finally
            ' Restored even when Open throws, so later tests see the old PATH.
            Environment.SetEnvironmentVariable("PATH", OldPath)
        End Try
    End Function

    Public Sub LoadProgramFiles()
        ' Both file writers call this before they build a view.
        SW21.IniFile.ReadIniFile()
        SW21.Main.ReadLanguageFromFile()
    End Sub

    ''' <summary>
    ''' Writes a CP11 file of Count hourly records from Start: humidity 40 + i %rh (raw 2001, a
    ''' gap, at GapAt), 77.0 °F read as °C = 25.00, CO2 500 + 10 i.
    ''' </summary>
    Public Function WriteCp11File(Name As String, Start As Date, Count As Integer, Optional GapAt As Integer = -1) As String
        LoadProgramFiles()
        ' A repeated Name overwrites the earlier file.
        Dim Path As String = IO.Path.Combine(IO.Path.GetTempPath(), Name)
        Dim View As New SW21.CP11View()
        ' Timestamps count seconds from the epoch literal; record i lies 3600 * i seconds later.
        Dim Secs As Integer = CInt((Start - #1/1/2000#).TotalSeconds)
        SetField(View, "_Cp11_Description", "Test room")
        SetField(View, "_CP11_Version", "1.10")
        ' CByte(Count) throws OverflowException for Count above 255.
        SetField(View, "_CP11_Settings", New SW21.IxlaVia.CP11.LoggSettings(New Byte() {0, 0, 0, 0, 0, &HE, &H10, 0, CByte(Count), AscW("C"c)}))
        View.GenerateHeader(Path)
        Dim Records As New List(Of SW21.IxlaVia.CP11.LoggEntry)
        For i As Integer = 0 To Count - 1
            Dim t As Integer = Secs + 3600 * i
            ' GapAt's default, -1, matches no record.
            Dim Humi As Integer = If(i = GapAt, 2001, 400 + 10 * i)
            Dim Co2 As Integer = 500 + 10 * i
            ' Timestamp big-endian in four bytes, then each reading high byte first: humidity 430
            ' (i = 3) becomes 1, 174, the gap value 2001 becomes 7, 209, and CO2 500 becomes 1,
            ' 244.
            Records.Add(New SW21.IxlaVia.CP11.LoggEntry(New Byte() {CByte(t >> 24), CByte((t >> 16) And 255), CByte((t >> 8) And 255), CByte(t And 255),
                3, 2, CByte(Humi >> 8), CByte(Humi And 255), CByte(Co2 >> 8), CByte(Co2 And 255)}))
        Next
        View.GenerateData(Path, Records)
        Return Path
    End Function

    ''' <summary>Writes a CL11 file (four channels) of Count hourly records with CL11View's writers.</summary>
    Public Function WriteCl11File(Name As String, Start As Date, Count As Integer) As String
        LoadProgramFiles()
        Dim Path As String = IO.Path.Combine(IO.Path.GetTempPath(), Name)
        Dim View As New SW21.CL11View()
        Dim Secs As Integer = CInt((Start - #1/1/2000#).TotalSeconds)
        SetField(View, "_CL11_Description", "Store")
        SetField(View, "_CL11_Version", "2.00")
        SetField(View, "_CL11_Settings", New SW21.IxlaVia.CL11.LoggSettings(New Byte() {0, 0, 0, 0, 0, &HE, &H10, 0, CByte(Count), &H43}))
        View.GenerateHeader(Path)
        Dim Records As New List(Of SW21.IxlaVia.CL11.LoggEntry)
        For i As Integer = 0 To Count - 1
            Dim t As Integer = Secs + 3600 * i
            ' Same timestamp packing as the CP11 writer; CByte(144 + i) overflows once i passes
            ' 111.
            Records.Add(New SW21.IxlaVia.CL11.LoggEntry(New Byte() {CByte(t >> 24), CByte((t >> 16) And 255), CByte((t >> 8) And 255), CByte(t And 255),
                3, 2, 1, CByte(144 + i), 2, &H8A, 1, CByte(i)}))
        Next
        View.GenerateDataCL11(Path, Records)
        Return Path
    End Function

    ''' <summary>The viewer as File ▸ Open creates it, shown, with its chart.</summary>
    Public Function OpenViewer(Path As String) As SW21.frmViewData
        ' DoEvents lets messages queued by Show be handled before the test reads the form.
        Dim frm As New SW21.frmViewData(Path)
        frm.Size = New Size(1000, 700)
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    Public Function MenuOf(frm As SW21.frmViewData, Name As String) As MenuItem
        ' Menus are read through a non-public instance property; an unknown name throws
        ' NullReferenceException.
        Return DirectCast(frm.GetType().GetProperty(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), MenuItem)
    End Function

    ''' <summary>Sets the limits of a channel block ("[#1]" …) in a written file.</summary>
    Public Sub SetLimits(Path As String, Block As String, Low As String, High As String)
        Dim Lines = IO.File.ReadAllLines(Path, Text.Encoding.Default)
        Dim i = Array.IndexOf(Lines, Block)
        Lines(i + 2) = "Alarm low = " & Low
        Lines(i + 3) = "Alarm high = " & High
        IO.File.WriteAllLines(Path, Lines, Text.Encoding.Default)
    End Sub

    Public Function ChartOf(frm As SW21.frmViewData) As RoChart.RoChart
        ' The chart is the form's private _Chart1 field.
        Return DirectCast(Field(frm, "_Chart1"), RoChart.RoChart)
    End Function

End Module
