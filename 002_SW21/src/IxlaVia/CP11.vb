' Talks to a data logger over a serial port. Most public methods build a short command whose first
' byte selects the operation and whose last byte comes from CalcLrc, send it through the inherited
' Tranceive, and accept the reply only when its first byte echoes the command. Replies hold
' big-endian counts, and times are stored as seconds after 1 January 2000. LoggSettings and
' LoggEntry keep raw reply bytes and decode them on each property read. The record download does
' not use Tranceive: DownloadData opens the port itself through Communication, collects 200-byte
' frames while raising DownloadProgress, and ReadLoggData cuts the bytes into 10-byte LoggEntry
' records.
Namespace IxlaVia
Public Class CP11
    Inherits AzDeviceBase

    ''' <summary>
    ''' Keeps the whole reply to the settings query, so index 0 is the echoed command byte and the
    ''' fields start at index 1; nothing is copied or validated.
    ''' </summary>
    Public Class LoggSettings
        Private data As Byte()

        Public ReadOnly Property StartTime As DateTime
            Get
                ' Bytes 1 to 4 form a big-endian count of seconds. The multipliers are Doubles, so
                ' the sum itself cannot overflow, but CInt raises OverflowException when byte 1 is
                ' &H80 or above because the sum then exceeds Integer.MaxValue.
                Dim secs As Integer = CInt(data(1) * 16777216.0 + data(2) * 65536.0 + data(3) * 256.0 + data(4))
                Return #1/1/2000#.AddSeconds(secs)
            End Get
        End Property

        Public ReadOnly Property Interval As TimeSpan
            Get
                ' Two big-endian bytes of seconds: &H01,&H2C gives 300 s, a five-minute interval.
                ' The largest possible value is 65535 s.
                Dim secs As Integer = CInt(data(5) * 256.0 + data(6))
                Dim span As TimeSpan = TimeSpan.FromSeconds(secs)
                Return span
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                ' Big-endian 16-bit count from bytes 7 and 8, so it is at most 65535.
                Dim count As Integer = CInt(data(7) * 256.0 + data(8))
                Return count
            End Get
        End Property

        Public ReadOnly Property Unit As Integer
            Get
                Return data(9)
            End Get
        End Property

        Public Sub New(ByVal data As Byte())
            Me.data = data
        End Sub
    End Class

    ''' <summary>
    ''' Holds one 10-byte record with no echo byte: bytes 0 to 3 are the time, followed by three
    ''' big-endian 16-bit measurements.
    ''' </summary>
    Public Class LoggEntry
        Private data As Byte()

        Public ReadOnly Property TimeStamp As DateTime
            Get
                ' Only a top byte below &H80 is converted, which keeps the sum within Integer
                ' range. Any other value returns the base date 1 January 2000 instead of a
                ' converted time.
                If data(0) < &H80 Then
                    Dim secs As Integer = CInt(data(0) * 16777216.0 + data(1) * 65536.0 + data(2) * 256.0 + data(3))
                    Return #1/1/2000#.AddSeconds(secs)
                Else
                    Return #1/1/2000#
                End If
            End Get
        End Property

        Public ReadOnly Property Temp As Single
            Get
                Dim value As UInt16 = 256 * data(4) + data(5)
                ' Readings are in tenths, and anything above 2000 (200.0) becomes NaN. For
                ' example, &H00,&HE7 is 231, which is returned as 23.1.
                If value > 2000 Then Return Single.NaN
                Return value / 10
            End Get
        End Property

        Public ReadOnly Property Humi As Single
            Get
                ' Uses the same tenths encoding and the same 2000 limit as Temp.
                Dim value As UInt16 = 256 * data(6) + data(7)
                If value > 2000 Then Return Single.NaN
                Return value / 10
            End Get
        End Property

        Public ReadOnly Property CO2 As Single
            Get
                Dim value As UInt16 = 256 * data(8) + data(9)
                ' CO2 is not scaled: the raw count is returned, and any value above 32000 becomes
                ' NaN.
                If value > 32000 Then Return Single.NaN
                Return value
            End Get
        End Property

        Public Sub New(ByVal data As Byte())
            Me.data = data
        End Sub
    End Class

    ''' <summary>
    ''' Carries either a progress count alone or, in the final event from ReadLoggData, the count
    ''' together with the decoded list.
    ''' </summary>
    Public Class DownloadEventArgs
        Inherits EventArgs
        Private _Progress As Integer
        Private _Result As List(Of LoggEntry)

        Public Property Progress As Integer
            Get
                Return _Progress
            End Get
            Set(ByVal value As Integer)
                _Progress = value
            End Set
        End Property

        Public Property Result As List(Of LoggEntry)
            Get
                Return _Result
            End Get
            Set(ByVal value As List(Of LoggEntry))
                _Result = value
            End Set
        End Property

        Public Sub New(ByVal progress As Integer)
            Me.Progress = progress
        End Sub

        Public Sub New(ByVal progress As Integer, ByVal result As List(Of LoggEntry))
            Me.Progress = progress
            Me.Result = result
        End Sub
    End Class

    ''' <summary>
    ''' DownloadData raises this once per 200-byte frame, and with -1 when a read failed before any
    ''' frame arrived. ReadLoggData raises it once more with the finished list.
    ''' </summary>
    Public Event DownloadProgress As EventHandler(Of DownloadEventArgs)
    ''' <summary>
    ''' AbortDownload sets this flag and DownloadData checks it after every read. DownloadData
    ''' clears it at the start, so an earlier abort does not stop a new download.
    ''' </summary>
    Private _AbortDownload As Boolean

    Sub New()
        ' DownloadData uses this as the speed part of its serial configuration string.
        _Baudrate = "19200"
    End Sub

    ' Lesen der Seriennummer
    Public Function ReadIdentifier() As String
        Dim cmd(1) As Byte
        cmd(0) = &H69
        ' CalcLrc receives the command and the count of bytes before the last slot, and its result
        ' fills that slot. Every command in this class follows this pattern.
        Dim lrc As Integer = CalcLrc(cmd, 1)
        cmd(1) = lrc
        Dim res() As Byte = Tranceive(cmd, 12)
        Dim resultstring As String = ""
        ' The reply is accepted only when its first byte echoes the command; otherwise the result
        ' stays the empty string.
        If (Not res Is Nothing AndAlso res.Length > 0 AndAlso res(0) = &H69) Then
            resultstring = ""
            For i As Integer = 1 To 10
                ' Zero bytes are skipped, so a NUL-padded identifier yields only its remaining
                ' characters.
                If res(i) > 0 Then resultstring += Chr(res(i))
            Next
        End If
        ' This is a string comparison that is true for any non-empty result. Trimming then removes
        ' the leading spaces that WriteIdentifier pads with.
        If resultstring > "" Then
            resultstring = resultstring.Trim
        End If
        Return resultstring
    End Function

    ' Schreiben der Seriennummer
    Public Function WriteIdentifier(ByVal serial As String) As String
        Dim cmd(11) As Byte
        Dim lrc As Integer
        Dim res() As Byte
        Dim resultstring As String = ""

        ' Exactly 10 characters are sent. A shorter serial gets leading spaces ("1234" becomes six
        ' spaces followed by "1234"), and only the first 10 characters of a longer one are copied.
        serial = serial.PadLeft(10)
        cmd(0) = &H49
        For i As Integer = 1 To 10
            cmd(i) = Asc(serial(i - 1))
        Next
        lrc = CalcLrc(cmd, 11)
        cmd(11) = lrc
        res = Tranceive(cmd, 12)
        If (Not res Is Nothing AndAlso res.Length > 0 AndAlso res(0) = &H49) Then
            resultstring = ""
            For i As Integer = 1 To 10
                If res(i) > 0 Then resultstring += Chr(res(i))
            Next
        End If
        ' The echoed identifier is returned untrimmed, with its padding.
        Return resultstring
    End Function


    ' Lesen der Versionsangabe
    Public Function ReadVersion() As String
        Dim cmd(1) As Byte
        cmd(0) = &H76
        Dim lrc As Integer = CalcLrc(cmd, 1)
        cmd(1) = lrc
        Dim res() As Byte = Tranceive(cmd, 12)
        Dim resultstring As String = ""
        If (Not res Is Nothing AndAlso res.Length > 0 AndAlso res(0) = &H76) Then
            resultstring = ""
            For i As Integer = 1 To 10
                If res(i) > 0 Then resultstring += Chr(res(i))
            Next
        End If
        Return resultstring
    End Function

    ' Lesen der geräteinternen Uhr
    Public Function ReadClock() As DateTime
        Dim ret As DateTime = #1/1/2000#
        Dim cmd(1) As Byte
        Try


            cmd(0) = &H63
            Dim lrc As Integer = CalcLrc(cmd, 1)
            cmd(1) = lrc
            Dim res() As Byte = Tranceive(cmd, 6)
            If (Not res Is Nothing AndAlso res.Length > 0 AndAlso res(0) = &H63) Then
                ' Four big-endian bytes of seconds after 2000. A top byte of &H80 or more
                ' overflows CInt, and the Catch turns that into the base date.
                Dim secs As Integer = CInt(res(1) * 16777216.0 + res(2) * 65536.0 + res(3) * 256.0 + res(4))
                ret = #1/1/2000#.AddSeconds(secs)
            End If

        Catch ex As OverflowException
            ret = #1/1/2000#
        End Try
        Return ret
    End Function

    ' Schreiben der geräteinternen Uhr
    Public Function WriteClock(ByVal clock As DateTime) As DateTime
        Dim ret As DateTime = #1/1/2000#
        Dim cmd(5) As Byte

        Try
            ' DateDiff returns a Long. CInt overflows for dates more than about 68 years away from
            ' 2000, and the Catch then returns the base date without sending anything.
            Dim secs As Integer = CInt(DateDiff(DateInterval.Second, #1/1/2000#, clock))
            Dim sectmp() As Byte = BitConverter.GetBytes(secs)

            cmd(0) = &H43
            ' BitConverter returns bytes in host order, so on little-endian hosts index 0 is the
            ' low byte. Copying indexes 3 down to 0 therefore sends big-endian: 100 s goes out as
            ' 00 00 00 64.
            cmd(1) = sectmp(3)
            cmd(2) = sectmp(2)
            cmd(3) = sectmp(1)
            cmd(4) = sectmp(0)

            Dim lrc As Integer = CalcLrc(cmd, 5)
            cmd(5) = lrc

            Dim res() As Byte = Tranceive(cmd, 6)
            If (Not res Is Nothing AndAlso res.Length > 0 AndAlso res(0) = &H43) Then
                ' The returned date is decoded from the reply, not taken from the argument.
                secs = CInt(res(1) * 16777216.0 + res(2) * 65536.0 + res(3) * 256.0 + res(4))
                ret = #1/1/2000#.AddSeconds(secs)
            End If

        Catch ex As OverflowException
            ret = #1/1/2000#
        End Try
        Return ret
    End Function

    ' Lesen der Aufzeichnungseinstellungen
    Public Function ReadLoggSettings() As LoggSettings
        Dim cmd(1) As Byte
        Dim lrc As Integer

        cmd(0) = &H73
        lrc = CalcLrc(cmd, 1)

        cmd(1) = lrc
        Dim settings As LoggSettings = Nothing
        ' The whole reply is passed on, so LoggSettings reads its fields from index 1 onward. A
        ' missing or mismatched reply gives Nothing.
        Dim res() As Byte = Tranceive(cmd, 11)
        If (Not res Is Nothing AndAlso res.Length > 0 AndAlso res(0) = &H73) Then
            settings = New LoggSettings(res)
        End If
        Return settings
    End Function

    ' Schreiben der Aufzeichnungsintervalls
    Public Function WriteInterval(ByVal Interval As TimeSpan) As TimeSpan
        Dim cmd(3) As Byte
        Try
            Dim secs As Integer = CInt(Interval.TotalSeconds)
            Dim sectmp() As Byte = BitConverter.GetBytes(secs)

            cmd(0) = &H53
            ' Only the low 16 bits are sent, high byte first. For example, 600 s goes out as
            ' &H02,&H58, and 70000 s wraps to 4464.
            cmd(1) = sectmp(1)
            cmd(2) = sectmp(0)

            Dim lrc As Integer = CalcLrc(cmd, 3)
            cmd(3) = lrc

            Dim res() As Byte = Tranceive(cmd, 4)
            If (Not res Is Nothing AndAlso res.Length > 0 AndAlso res(0) = &H53) Then
                ' The returned interval is decoded from the device's echo.
                secs = CInt(res(1) * 256.0 + res(2))
                Return TimeSpan.FromSeconds(secs)
            End If

        Catch ex As OverflowException
            Return TimeSpan.FromSeconds(0)
        End Try
    End Function

    ''' <summary>
    ''' The count limits how many records are built. A count of 0 or less never matches, so every
    ''' whole record is read.
    ''' </summary>
    Public Function ReadLoggData(ByVal count As Integer) As List(Of LoggEntry)
        Dim bytes() As Byte = DownloadData()
        Dim i As Integer
        Dim ret As New List(Of LoggEntry)
        ' At least 12 bytes are needed before any slicing. A Nothing download or shorter data
        ' gives an empty list and raises no event.
        If Not bytes Is Nothing AndAlso bytes.Length > 11 Then
            Do
                Dim b(9) As Byte
                Array.Copy(bytes, i, b, 0, 10)

                ret.Add(New LoggEntry(b))
                i += 10
            Loop Until ret.Count = count OrElse i + 10 > bytes.Length
            RaiseEvent DownloadProgress(Me, New DownloadEventArgs(ret.Count, ret))
        End If
        Return ret
    End Function

    Public Function AbortDownload() As Boolean
        _AbortDownload = True
    End Function

    ''' <summary>
    ''' Runs the download command on a port it opens itself. It returns the payload of every full
    ''' frame, an empty array when none arrived, or Nothing after an exception or when the port did
    ''' not open.
    ''' </summary>
    Private Function DownloadData() As Byte()
        Dim connection As Integer
        Dim cmd(1) As Byte
        Dim res(201) As Byte
        Dim result As New List(Of Byte)
        Dim readcount As Integer
        Dim len As Integer

        Try
            _AbortDownload = False
            cmd(0) = &H64
            Dim lrc As Integer = CalcLrc(cmd, 1)
            cmd(1) = lrc
            ' A Wait of 0 usually means a single open attempt. A handle of 0 or less means the
            ' port could not be opened.
            connection = Communication.Open(Communication.ePortType.COM, Comport, 0)
            If connection > 0 Then
                Communication.Config(connection, _Baudrate & ",n,8,1")
                Communication.Write(connection, cmd)
                Do
                    ' Each read waits up to 2000 ms to fill the 202-byte buffer.
                    len = Communication.Read(connection, res, 2000)
                    ' Only full 202-byte frames count: bytes 1 to 200 are kept and the first and
                    ' last bytes are dropped. Shorter positive reads are discarded and the loop
                    ' continues.
                    If len = 202 Then
                        For i As Integer = 1 To 200
                            result.Add(res(i))
                        Next
                        readcount += 1
                        ' Progress is frames times 20, which equals the number of 10-byte records
                        ' received so far; after three frames it reports 60.
                        RaiseEvent DownloadProgress(Me, New DownloadEventArgs(readcount * 20))
                    End If
                    ' On abort, a two-byte stop command is written before leaving the loop, and
                    ' the data gathered so far is still returned.
                    If _AbortDownload Then
                        cmd(0) = &H51
                        cmd(1) = CalcLrc(cmd, 1)
                        Communication.Write(connection, cmd)
                        Exit Do
                    End If
                Loop Until len <= 0
                ' -1 means the last read failed and no frame was ever received. A download that
                ' ends with a read of 0 raises no such event.
                If len < 0 And readcount = 0 Then
                    RaiseEvent DownloadProgress(Me, New DownloadEventArgs(-1))
                End If
                Return result.ToArray
            End If
        Catch ex As Exception
            Return Nothing
        Finally
            ' Once the port was opened, it is closed on every path, including after an exception.
            If connection > 0 Then Communication.Close(connection)
        End Try
    End Function
End Class
End Namespace
