' Stand-in for the CP11 and CL11 loggers and the HF1 transmitter, which this machine does not have.
' Each device gets a pseudo-terminal linked as COMn in the given folder (where Mono's SerialPort
' opens "COMn") and answers the commands of SW21's IxlaVia classes with their reply lengths, LRC
' checked and added. State is kept: identifier, clock, interval, unit, logging, the records served
' from the records file, HF1's output settings and humidity adjustment.
'
' Use: mono Devices.exe <folder> CP11=3 CL11=4 HF1=5 [records.txt]
' Records file: one record a line, tab or space separated: yyyy-MM-dd HH:mm:ss humidity temperature
' CO2 [second temperature], values as the device stores them; "-" for a missing value.
Module Program

    <DllImport("libc", SetLastError:=True)> Private Function posix_openpt(flags As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function grantpt(fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function unlockpt(fd As Integer) As Integer
    End Function
    <DllImport("libc")> Private Function ptsname(fd As Integer) As IntPtr
    End Function
    <DllImport("libc", SetLastError:=True)> Private Function open(path As String, flags As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)> Friend Function read(fd As Integer, buf As Byte(), count As IntPtr) As IntPtr
    End Function
    <DllImport("libc", SetLastError:=True)> Friend Function write(fd As Integer, buf As Byte(), count As IntPtr) As IntPtr
    End Function
    <DllImport("libc")> Private Function tcgetattr(fd As Integer, termios As Byte()) As Integer
    End Function
    <DllImport("libc")> Private Function tcsetattr(fd As Integer, action As Integer, termios As Byte()) As Integer
    End Function
    <DllImport("libc")> Private Sub cfmakeraw(termios As Byte())
    End Sub
    <DllImport("libc")> Friend Function tcflush(fd As Integer, queue As Integer) As Integer
    End Function
    <DllImport("libc", SetLastError:=True)> Private Function symlink(target As String, linkpath As String) As Integer
    End Function

    Private Const O_RDWR As Integer = 2
    Private Const O_NOCTTY As Integer = &H100

    Sub Main(args() As String)
        Dim Folder As String = args(0)
        Dim Records As New List(Of Record)
        If args.Length > 1 AndAlso Not args.Last.Contains("=") Then Records = Record.Load(args.Last)
        For Each Arg In args.Skip(1).Where(Function(a) a.Contains("="))
            Dim Parts = Arg.Split("="c)
            Dim Master = posix_openpt(O_RDWR Or O_NOCTTY)
            grantpt(Master)
            unlockpt(Master)
            Dim SlavePath = Marshal.PtrToStringAnsi(ptsname(Master))
            ' The stand-in keeps the slave open too, so the master reads no EOF between sessions.
            Dim Slave = open(SlavePath, O_RDWR Or O_NOCTTY)
            Dim Termios(255) As Byte
            tcgetattr(Slave, Termios)
            cfmakeraw(Termios)
            tcsetattr(Slave, 0, Termios)
            Dim Link = IO.Path.Combine(Folder, "COM" & Parts(1))
            If IO.File.Exists(Link) OrElse IO.Directory.Exists(Link) Then IO.File.Delete(Link)
            symlink(SlavePath, Link)
            Dim Dev As New Device(Parts(0).ToUpper(), Master, Slave, New List(Of Record)(Records))
            Dev.Start()
            Console.WriteLine(Parts(0) & " on " & Link & " -> " & SlavePath)
        Next
        Console.WriteLine("ready")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

End Module

''' <summary>One logged record: time and the raw values (tenths; CO2 whole), -1 when missing.</summary>
Public Class Record
    Public Time As Date
    Public Humi, Temp, CO2, Temp2 As Integer

    Public Shared Function Load(Path As String) As List(Of Record)
        Dim List As New List(Of Record)
        For Each Line In IO.File.ReadAllLines(Path)
            Dim f = Line.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If f.Length < 5 Then Continue For
            List.Add(New Record With {.Time = Date.Parse(f(0) & " " & f(1), Globalization.CultureInfo.InvariantCulture),
                .Humi = Raw(f(2), 10), .Temp = Raw(f(3), 10), .CO2 = Raw(f(4), 1), .Temp2 = If(f.Length > 5, Raw(f(5), 10), -1)})
        Next
        Return List
    End Function

    Private Shared Function Raw(Text As String, Scale As Integer) As Integer
        If Text = "-" Then Return -1
        Return CInt(Double.Parse(Text, Globalization.CultureInfo.InvariantCulture) * Scale)
    End Function
End Class

''' <summary>One instrument on its pseudo-terminal.</summary>
Public Class Device
    Private ReadOnly Kind As String
    Private ReadOnly Master, Slave As Integer
    Private ReadOnly Records As List(Of Record)
    Private ReadOnly Incoming As New Concurrent.BlockingCollection(Of Byte)
    Private ReadOnly WriteLock As New Object
    Private Identifier As String
    Private ReadOnly Version As String = "V1.10"
    Private ClockOffset As TimeSpan
    Private Interval As Integer = 60
    Private Unit As Byte = AscW("C"c)
    Private Logging As Boolean = True
    Private StartTime As Date
    ' HF1: output settings as sent by S (flags, range, temp low/high, humi low/high), measured values.
    Private ReadOnly Settings() As Byte = {0, 2, &HFE, &H70, 2, &H58, 0, 0, 3, &HE8}
    Private HumiOffset As Double
    Private LastCommand As Date

    Public Sub New(Kind As String, Master As Integer, Slave As Integer, Records As List(Of Record))
        Me.Kind = Kind
        Me.Master = Master
        Me.Slave = Slave
        Me.Records = Records
        Identifier = "Lab " & Kind
        StartTime = If(Records.Count > 0, Records(0).Time, Now)
    End Sub

    Public Sub Start()
        Dim Reader As New Threading.Thread(Sub()
                                               Dim Buffer(255) As Byte
                                               Do
                                                   Dim n = CInt(Program.read(Master, Buffer, New IntPtr(256)))
                                                   If n <= 0 Then Threading.Thread.Sleep(50) : Continue Do
                                                   For i = 0 To n - 1
                                                       Incoming.Add(Buffer(i))
                                                   Next
                                               Loop
                                           End Sub) With {.IsBackground = True}
        Reader.Start()
        Dim Worker As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        Worker.Start()
        If Kind = "HF1" Then
            Dim Frames As New Threading.Thread(AddressOf SendFrames) With {.IsBackground = True}
            Frames.Start()
        End If
    End Sub

    ''' <summary>Bytes of a command, by its first byte, or 0 for an unknown command.</summary>
    Private Function CommandLength(First As Byte) As Integer
        Select Case ChrW(First)
            Case "s"c : Return 2
            Case "L"c : Return 5
            Case "S"c : Return If(Kind = "HF1", 12, If(Kind = "CP11", 4, 6))
        End Select
        If Kind = "HF1" Then Return 0
        Select Case ChrW(First)
            Case "i"c, "v"c, "c"c, "Q"c, "d"c : Return 2
            Case "I"c : Return 12
            Case "C"c : Return 6
        End Select
        Return 0
    End Function

    Private Sub Serve()
        Dim Cmd As New List(Of Byte)
        Do
            Dim b As Byte = Incoming.Take()
            If Cmd.Count = 0 AndAlso CommandLength(b) = 0 Then Continue Do
            Cmd.Add(b)
            If Cmd.Count < CommandLength(Cmd(0)) Then Continue Do
            LastCommand = Now
            ' A command whose bytes and LRC do not add up to zero gets no answer.
            If (Cmd.Sum(Function(x) CInt(x)) And 255) = 0 Then Answer(Cmd.ToArray())
            Cmd.Clear()
        Loop
    End Sub

    Private Shared Function Lrc(Data As IEnumerable(Of Byte), Optional Seed As Integer = 0) As Byte
        Return CByte((256 - ((Data.Sum(Function(x) CInt(x)) + Seed) And 255)) And 255)
    End Function

    Private Sub Send(Data As List(Of Byte), Optional Seed As Integer = 0)
        Data.Add(Lrc(Data, Seed))
        SyncLock WriteLock
            Program.write(Master, Data.ToArray(), New IntPtr(Data.Count))
        End SyncLock
    End Sub

    Private Shared Function Bytes(Value As Long, Count As Integer) As IEnumerable(Of Byte)
        Return Enumerable.Range(0, Count).Select(Function(i) CByte((Value >> (8 * (Count - 1 - i))) And 255))
    End Function

    Private Function Seconds(Time As Date) As Long
        Return CLng((Time - #1/1/2000#).TotalSeconds)
    End Function

    Private Function Text10(Value As String) As IEnumerable(Of Byte)
        Return Value.PadRight(10).Substring(0, 10).Select(Function(c) CByte(AscW(c)))
    End Function

    Private Sub Answer(Cmd() As Byte)
        Dim Reply As New List(Of Byte) From {Cmd(0)}
        Select Case ChrW(Cmd(0))
            Case "i"c : Reply.AddRange(Text10(Identifier))
            Case "I"c
                Identifier = Text.Encoding.ASCII.GetString(Cmd, 1, 10)
                Reply.AddRange(Text10(Identifier))
            Case "v"c : Reply.AddRange(Text10(Version).Select(Function(c) If(c = 32, CByte(0), c)))
            Case "c"c : Reply.AddRange(Bytes(Seconds(Now + ClockOffset), 4))
            Case "C"c
                ClockOffset = #1/1/2000#.AddSeconds((CLng(Cmd(1)) << 24) Or (CLng(Cmd(2)) << 16) Or (CLng(Cmd(3)) << 8) Or Cmd(4)) - Now
                Reply.AddRange(Bytes(Seconds(Now + ClockOffset), 4))
            Case "s"c
                If Kind = "HF1" Then
                    Reply.AddRange(Settings)
                Else
                    Reply.AddRange(Bytes(Seconds(StartTime), 4))
                    Reply.AddRange(Bytes(Interval, 2))
                    Reply.AddRange(Bytes(Records.Count, 2))
                    Reply.Add(Unit)
                End If
            Case "S"c
                If Kind = "HF1" Then
                    Array.Copy(Cmd, 1, Settings, 0, 10)
                    ' The output type follows the range: 4...20 mA is a current output.
                    Settings(0) = CByte(If(Settings(1) = 3, Settings(0) Or 2, Settings(0) And &HFD))
                    Reply.AddRange(Settings)
                Else
                    Interval = (CInt(Cmd(1)) << 8) Or Cmd(2)
                    Reply.AddRange(Cmd.Skip(1).Take(Cmd.Length - 2))
                    If Kind = "CP11" Then
                        Reply(1) = CByte(Interval >> 8) : Reply(2) = CByte(Interval And 255)
                    ElseIf Cmd(4) > 0 Then
                        ' CL11 start mode: 1 starts, 2 clears the memory and starts.
                        Unit = Cmd(3)
                        If Cmd(4) = 2 Then Records.Clear()
                        Logging = True
                        StartTime = Now + ClockOffset
                    Else
                        Unit = Cmd(3)
                    End If
                End If
            Case "Q"c : Logging = False
            Case "L"c
                Reply.AddRange(Cmd.Skip(1).Take(3))
                If Kind = "HF1" Then HumiOffset = ((CInt(Cmd(1)) << 8) Or Cmd(2)) / 10.0 - MeasuredHumi()
            Case "d"c
                Download()
                Return
        End Select
        Send(Reply)
    End Sub

    ''' <summary>Sends the records in packages of 20 ('d', 200 or 240 bytes, LRC); 'Q' aborts.</summary>
    Private Sub Download()
        Dim Size = If(Kind = "CP11", 10, 12)
        For First = 0 To Records.Count - 1 Step 20
            Dim Package As New List(Of Byte) From {AscW("d"c)}
            For i = First To First + 19
                If i >= Records.Count Then
                    Package.AddRange(Enumerable.Repeat(CByte(255), Size))
                    Continue For
                End If
                Dim r = Records(i)
                Package.AddRange(Bytes(Seconds(r.Time), 4))
                Package.AddRange(Bytes(If(r.Temp < 0, &HFFFF, r.Temp), 2))
                Package.AddRange(Bytes(If(r.Humi < 0, &HFFFF, r.Humi), 2))
                If Size = 12 Then Package.AddRange(Bytes(If(r.Temp2 < 0, &H7FFF, r.Temp2), 2))
                Package.AddRange(Bytes(If(r.CO2 < 0, &HFFFF, r.CO2), 2))
            Next
            Send(Package)
            Dim b As Byte
            If Incoming.TryTake(b, 100) AndAlso b = AscW("Q"c) Then
                Incoming.TryTake(b, 100)
                Return
            End If
        Next
    End Sub

    Private Function MeasuredHumi() As Double
        ' Humidity is made up as 45 plus 5 times the sine of the day's minutes over ten, so it
        ' swings between 40 and 50, whereas a real transmitter gives what its sensor reads.
        Return 45 + 5 * Math.Sin(Now.TimeOfDay.TotalMinutes / 10)
    End Function

    ''' <summary>HF1 sends ':' frames (temperature, humidity, range, age, LRC seeded with ':') while no command is being answered.</summary>
    Private Sub SendFrames()
        Do
            Threading.Thread.Sleep(500)
            If (Now - LastCommand).TotalSeconds < 1 Then Continue Do
            ' Temperature is fixed at 22.5 here, whereas the real HF1 sends what it measures;
            ' setting bit 0 of the flags only converts this fixed value to Fahrenheit, giving
            ' 72.5.
            Dim Temp = 22.5
            If (Settings(0) And 1) = 1 Then Temp = Temp * 1.8 + 32
            Dim Frame As New List(Of Byte)
            Frame.AddRange(Bytes(CInt(Temp * 10), 2))
            Frame.AddRange(Bytes(CInt((MeasuredHumi() + HumiOffset) * 10), 2))
            Frame.Add(Settings(1))
            Frame.Add(0)
            ' Frames nobody reads are dropped, so the pty's queue never fills.
            Program.tcflush(Slave, 0)
            SyncLock WriteLock
                Program.write(Master, {CByte(AscW(":"c))}, New IntPtr(1))
            End SyncLock
            Send(Frame, AscW(":"c))
        Loop
    End Sub
End Class
