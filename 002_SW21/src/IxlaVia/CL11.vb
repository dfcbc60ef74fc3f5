' Drives a data logger over the serial protocol of AzDeviceBase at 19200 baud. Each public command
' builds a one-letter command frame plus LRC, sends it through Tranceive and accepts only a reply
' that echoes the command letter. Times travel as big-endian seconds since a fixed epoch literal,
' and readings as big-endian tenths. ReadLoggData calls DownloadData, which keeps its own port
' open across many 242-byte packets, raises DownloadProgress and stops early when AbortDownload
' sets the shared _AbortDownload flag. The collected bytes are then cut into 12-byte LoggEntry
' records.
Namespace IxlaVia
Public Class CL11
    Inherits AzDeviceBase


#Region "Enums and classes"
    ''' <summary>
    ''' These values are the ASCII letters 'C' and 'F', and WriteInterval sends them directly as a
    ''' command byte; Unit casts the byte read back into this enum.
    ''' </summary>
    Public Enum TempUnit
        Celcius = &H43
        Farenheit = &H46
    End Enum

    ''' <summary>
    ''' WriteInterval sends this value directly as the mode byte of the 'S' command.
    ''' </summary>
    Public Enum StartMode
        NoStart = 0
        Start = 1
        StartAndClear = 2
    End Enum

    ''' <summary>
    ''' Wraps one 12-byte record: bytes 0-3 hold the timestamp, 4-5 temperature, 6-7 humidity, 8-9
    ''' Tex and 10-11 CO2, each stored high byte first.
    ''' </summary>
    Public Class LoggEntry
        Private data As Byte()

        Public ReadOnly Property TimeStamp() As DateTime
            Get
                ' A first byte of 0x80 or more would overflow the signed Integer product, so that
                ' case returns the bare epoch instead. For example, 00 00 0E 10 gives 3600
                ' seconds, which is one hour after the epoch.
                If data(0) < &H80 Then
                    Dim isec As Integer = CInt(data(0) * 65536 * 256 + data(1) * 65536 + data(2) * 256 + data(3))
                    Return #1/1/2000#.AddSeconds(isec)
                Else
                    Return #1/1/2000#
                End If
            End Get
        End Property

        Public ReadOnly Property Temp() As Single
            Get
                ' The value is in tenths: 0x00E7 = 231 gives 23.1. Raw values above 2000 are
                ' treated as no reading and return NaN.
                Dim htemp As UShort = CType(256 * data(4) + data(5), UShort)
                If htemp > 2000 Then
                    Return Single.NaN
                Else
                    Return CType(htemp / 10, Single)
                End If
            End Get
        End Property

        Public ReadOnly Property Humi() As Single
            Get
                Dim hHumi As UShort = CType(256 * data(6) + data(7), UShort)
                If hHumi > 2000 Then
                    Return Single.NaN
                Else
                    Return CType(hHumi / 10, Single)
                End If
            End Get
        End Property

        Public ReadOnly Property Tex() As Single
            Get
                Dim hTex As UShort = CType(256 * data(8) + data(9), UShort)
                ' Unlike the other readings, only the exact value 0x7FFF means no reading here.
                If hTex = &H7FFF Then
                    Return Single.NaN
                Else
                    Return CType(hTex / 10, Single)
                End If
            End Get
        End Property

        Public ReadOnly Property CO2() As Single
            Get
                Dim hval As UShort = CType(256 * data(10) + data(11), UShort)
                ' CO2 is returned unscaled; raw values above 32000 mean no reading.
                If hval > 32000 Then
                    Return Single.NaN
                Else
                    Return CType(hval, Single)
                End If
            End Get
        End Property

        Public Sub New(data As Byte())
            Me.data = data
        End Sub
    End Class

    ''' <summary>
    ''' Parses the 11-byte reply to 's'. Byte 0 is the echoed command, bytes 1-4 the start time, 5-6
    ''' the interval in seconds, 7-8 the record count and 9 the unit letter.
    ''' </summary>
    Public Class LoggSettings
        Private data() As Byte
        Public ReadOnly Property StartTime() As DateTime
            Get
                Dim si As Int32 = CType(data(1) * 65536 * 256 + data(2) * 65536 + data(3) * 256 + data(4), Int32)
                Return #1/1/2000#.AddSeconds(si)
            End Get
        End Property

        Public ReadOnly Property Interval() As TimeSpan
            Get
                Dim hval As UInt16 = CType(data(5) * 256 + data(6), UInt16)
                Return TimeSpan.FromSeconds(hval)
            End Get
        End Property

        Public ReadOnly Property RecordCount() As Integer
            Get
                Return data(7) * 256 + data(8)
            End Get
        End Property

        Public ReadOnly Property Unit() As TempUnit
            Get
                Return CType(data(9), TempUnit)
            End Get
        End Property

        Public Sub New(data() As Byte)
            Me.data = data
        End Sub
    End Class

    ''' <summary>
    ''' Progress carries the entry count so far while packets arrive, -1 when the read fails before
    ''' any packet, and the final entry count together with Result once ReadLoggData finishes.
    ''' </summary>
    Class DownloadEventArgs
        Inherits EventArgs

        Public Property Progress As Integer
        Public Property Result As List(Of LoggEntry)

        Public Sub New(ByVal progress As Integer)
            Me.Progress = progress
        End Sub

        Public Sub New(ByVal progress As Integer, ByVal result As List(Of LoggEntry))
            Me.Progress = progress
            Me.Result = result
        End Sub
    End Class
#End Region

#Region "Fields, Properties and events"
    ''' <summary>
    ''' DownloadData clears this flag when it starts and checks it after every read; AbortDownload
    ''' sets it.
    ''' </summary>
    Dim _AbortDownload As Boolean

    Public Event DownloadProgress As EventHandler(Of DownloadEventArgs)
#End Region

#Region "Function Methods"
    Sub New()
        _Baudrate = "19200"
    End Sub

    ''' <summary>
    ''' The 12-byte reply is the echo, ten character bytes and the LRC. Zero bytes are skipped, and
    ''' the text is trimmed only when something was read; on failure the result is an empty string.
    ''' </summary>
    Public Function ReadIdentifier() As String
        Dim ret As String = ""
        Dim command(0 To 1) As Byte
        Dim resp() As Byte
        Dim lrc As Integer

        command(0) = &H69       'i
        lrc = CalcLrc(command, 1)
        command(1) = CType(lrc, Byte)

        resp = Tranceive(command, 12)
        If (resp IsNot Nothing) AndAlso (resp.Length > 0) AndAlso (resp(0) = command(0)) Then
            ret = ""
            For i As Integer = 1 To 10
                If (resp(i) > 0) Then
                    ret &= Chr(resp(i))
                End If
            Next
        End If
        If ret > "" Then ret = ret.Trim
        Return ret
    End Function

    Public Function WriteIdentifier(ByVal serial As String) As String
        Dim ret As String = ""
        Dim command(0 To 11) As Byte
        ' Left-padding with spaces makes short serials fill all ten slots; a longer serial
        ' contributes only its first ten characters.
        serial = serial.PadLeft(10)
        command(0) = &H49       'I
        For i As Integer = 1 To 10
            command(i) = CType(Asc(serial(i - 1)), Byte)
        Next
        Dim lrc As Integer = CalcLrc(command, 11)
        command(11) = CType(lrc, Byte)

        Dim resp() As Byte = Tranceive(command, 12)
        If (resp IsNot Nothing) AndAlso (resp.Length > 0) AndAlso (resp(0) = command(0)) Then
            ret = ""
            For i As Integer = 1 To 10
                If (resp(i) > 0) Then
                    ret &= Chr(resp(i))
                End If
            Next
        End If
        ' The device's echoed identifier is returned untrimmed, so it includes the padding spaces.
        Return ret
    End Function

    Public Function ReadVersion() As String
        Dim ret As String = ""
        Dim command(0 To 1) As Byte
        Dim lrc As Integer

        command(0) = &H76       'v
        lrc = CalcLrc(command, 1)
        command(1) = CType(lrc, Byte)

        Dim resp() As Byte = Tranceive(command, 12)
        If (resp IsNot Nothing) AndAlso (resp.Length > 0) AndAlso (resp(0) = command(0)) Then
            ret = ""
            For i As Integer = 1 To 10
                If (resp(i) > 0) Then
                    ret &= Chr(resp(i))
                End If
            Next
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Bytes 1-4 of the reply are the device time in big-endian seconds. A missing reply, or an
    ''' OverflowException from a first byte of 0x80 or more, gives back the epoch itself.
    ''' </summary>
    Public Function ReadClock() As DateTime
        Dim ret As DateTime = #1/1/2000#
        Dim command(0 To 1) As Byte
        Try
            Dim lrc As Integer

            command(0) = &H63       'c
            lrc = CalcLrc(command, 1)
            command(1) = CType(lrc, Byte)

            Dim resp() As Byte = Tranceive(command, 6)
            If (resp IsNot Nothing) AndAlso (resp.Length > 0) AndAlso (resp(0) = command(0)) Then
                Dim isec As Integer = CInt(resp(1) * 65536 * 256 + resp(2) * 65536 + resp(3) * 256 + resp(4))
                ret = #1/1/2000#.AddSeconds(isec)
            End If
        Catch ex As OverflowException
            ret = #1/1/2000#
        End Try
        Return ret
    End Function

    Public Function WriteClock(ByVal clock As DateTime) As DateTime
        Dim ret As DateTime = #1/1/2000#
        Dim command(0 To 5) As Byte
        Dim lrc As Integer
        Dim iSeconds As Integer
        Try
            ' BitConverter yields the bytes low first here, so they are sent in reverse order to
            ' put the high byte first: 3600 seconds goes out as 00 00 0E 10.
            iSeconds = CInt(DateDiff(DateInterval.Second, #1/1/2000#, clock))

            Dim der() As Byte = BitConverter.GetBytes(iSeconds)

            command(0) = &H43       'C
            command(1) = der(3)
            command(2) = der(2)
            command(3) = der(1)
            command(4) = der(0)
            lrc = CalcLrc(command, 5)
            command(5) = CType(lrc, Byte)

            Dim resp() As Byte = Tranceive(command, 6)
            ' The return value is the clock the device echoes back, not the value that was passed
            ' in.
            If (resp IsNot Nothing) AndAlso (resp.Length > 0) AndAlso (resp(0) = command(0)) Then
                Dim isec As Integer = CInt(resp(1) * 65536 * 256 + resp(2) * 65536 + resp(3) * 256 + resp(4))
                ret = #1/1/2000#.AddSeconds(isec)
            End If
        Catch ex As OverflowException
            ret = #1/1/2000#
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' The reply is two bytes, the echoed 'Q' and its LRC. The same 'Q' frame is what DownloadData
    ''' sends to abort a transfer.
    ''' </summary>
    Public Function StopLogging() As Boolean
        Dim command(0 To 1) As Byte
        Try
            command(0) = &H51       'Q
            command(1) = CalcLrc(command, 1)

            Dim resp() As Byte = Tranceive(command, 2)
            If (resp IsNot Nothing) AndAlso (resp.Length > 0) AndAlso (resp(0) = command(0)) Then
                Return True
            Else
                Return False
            End If
        Catch ex As OverflowException
            Return False
        End Try
    End Function

    Public Function ReadLoggSettings() As LoggSettings
        Dim command(0 To 1) As Byte
        command(0) = &H73       's
        Dim lrc As Integer = CalcLrc(command, 1)
        command(1) = CType(lrc, Byte)

        Dim ret As LoggSettings
        Dim resp() As Byte = Tranceive(command, 11)
        If (resp IsNot Nothing) AndAlso (resp.Length > 0) AndAlso (resp(0) = command(0)) Then
            ret = New LoggSettings(resp)
        End If
        ' Returns Nothing when the device does not answer with a valid 's' reply.
        Return ret
    End Function

    Public Function WriteInterval(ByVal Interval As TimeSpan, ByVal unit As TempUnit, ByVal mode As StartMode) As Boolean
        Const INT_COMMAND As Byte = &H53
        Dim command(0 To 5) As Byte
        Try
            ' Only the low two bytes of the seconds value are sent, high first: ten minutes is 600
            ' = 0x0258, which goes out as 02 58. An interval too large for Integer raises
            ' OverflowException, which returns False.
            Dim ival As Integer = CType(Interval.TotalSeconds, Integer)

            Dim der() As Byte = BitConverter.GetBytes(ival)
            command(0) = INT_COMMAND
            command(1) = der(1)
            command(2) = der(0)
            command(3) = CType(unit, Byte)
            command(4) = CType(mode, Byte)
            Dim lrc As Integer = CalcLrc(command, 5)
            command(5) = CType(lrc, Byte)

            Dim resp() As Byte = Tranceive(command, 6)
            If (resp IsNot Nothing) AndAlso (resp.Length > 0) AndAlso (resp(0) = INT_COMMAND) Then
                Return True
            Else
                Return False
            End If
        Catch ex As OverflowException
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Records are taken in 12-byte steps from the start of the downloaded bytes and stop after
    ''' count entries or when fewer than 12 bytes remain. Because the check follows each Add, a
    ''' count of 0 or less never matches and every full record is read. An empty list is returned
    ''' when the download gives 13 bytes or fewer.
    ''' </summary>
    Public Function ReadLoggData(ByVal count As Integer) As List(Of LoggEntry)
        Dim data() As Byte = DownloadData()

        Dim entries As New List(Of LoggEntry)

        If (data IsNot Nothing) AndAlso (data.Length > 13) Then
            Dim offset As Integer
            Dim entry() As Byte
            Do
                ReDim entry(0 To 11)
                Array.Copy(data, offset, entry, 0, 12)      'EntryData
                entries.Add(New LoggEntry(entry))
                offset += 12
            Loop Until (entries.Count = count) OrElse (offset + 12 > data.Length)
            ' This final event carries the finished list, unlike the progress-only events raised
            ' during the download.
            RaiseEvent DownloadProgress(Me, New DownloadEventArgs(entries.Count, entries))
        End If

        Return entries
    End Function

    Function AbortDownload() As Boolean
        _AbortDownload = True
    End Function

    Private Function DownloadData() As Byte()
        Dim ret() As Byte
        Dim handle As Integer
        Dim command(0 To 1) As Byte
        ' Each packet is 242 bytes, and only bytes 1 to 240 are kept. Those 240 bytes are 20
        ' entries of 12 bytes, so packagesRead * 20 reports the entries received so far.
        Dim readBuffer(0 To 241) As Byte
        Dim data As New List(Of Byte)

        Try
            Dim lrc As Integer
            Dim dataRead As Integer
            Dim packagesRead As Integer
            _AbortDownload = False
            command(0) = &H64       'd
            lrc = CalcLrc(command, 1)
            command(1) = CType(lrc, Byte)

            handle = Communication.Open(Communication.ePortType.COM, CStr(Comport), 0)
            If handle > 0 Then
                Communication.Config(handle, _Baudrate & ",n,8,1")
                Communication.Write(handle, command)
                Do
                    ' A read of any other positive length is dropped, but the loop keeps going.
                    ' The loop ends on a read of 0 or less, or on an abort.
                    dataRead = Communication.Read(handle, readBuffer, 2000)
                    If (dataRead = 242) Then
                        For i As Integer = 1 To 240
                            data.Add(readBuffer(i))
                        Next
                        packagesRead += 1
                        RaiseEvent DownloadProgress(Me, New DownloadEventArgs(packagesRead * 20))
                    End If
                    ' Aborting sends the 'Q' frame, rebuilt with the LRC of only its first byte,
                    ' so the device stops sending before the port is closed.
                    If _AbortDownload = True Then
                        command(0) = &H51       'Q
                        command(1) = CalcLrc(command, 1)
                        Communication.Write(handle, command)
                        Exit Do
                    End If
                Loop While dataRead > 0
                ' A negative read count before any packet arrived is reported as progress -1.
                ' Otherwise the bytes collected so far are returned, possibly none; an exception
                ' returns Nothing.
                If (dataRead < 0) And (packagesRead = 0) Then
                    RaiseEvent DownloadProgress(Me, New DownloadEventArgs(-1))
                End If

                ret = data.ToArray
            End If
        Catch ex As Exception
            ret = Nothing
        Finally
            If (handle > 0) Then
                Communication.Close(handle)
            End If
        End Try
        Return ret
    End Function

#End Region

End Class
End Namespace
