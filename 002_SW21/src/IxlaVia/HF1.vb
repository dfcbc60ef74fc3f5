' Talks to a serial transmitter in two ways. The settings commands go through the inherited
' Tranceive with a trailing CalcLrc byte and an echo check, while ReadMeasureData opens the port
' through Communication and waits for a measurement that starts with ':'. HF1MeasureData decodes
' that 7-byte frame. OutputSettings holds an 11-byte settings block: the echoed command at index
' 0, a flag byte, the output range and four big-endian signed limits in tenths. A settings object
' read from the device can be changed through its properties and passed to WriteOutputSettings,
' which sends the bytes from GetBytes and returns the reply as a new object.
Namespace IxlaVia
Public Class HF1
    Inherits AzDeviceBase

    ''' <summary>
    ''' Holds the 7-byte frame from the private ReadMeasureData: bytes 0 to 5 carry values, and byte
    ''' 6 is the check byte already compared there.
    ''' </summary>
    Public Class HF1MeasureData
        Private data As Byte()

        Public ReadOnly Property Temp As Single
            Get
                Dim value As UInt16 = 256 * data(0) + data(1)
                ' Values are in tenths: &H00,&HE6 is 230 and reads as 23.0. Values of 32667 and
                ' above give NaN.
                If value < 32667 Then Return value / 10
                Return Single.NaN
            End Get
        End Property

        Public ReadOnly Property Humi As Single
            Get
                Dim value As UInt16 = 256 * data(2) + data(3)
                If value < 32667 Then Return value / 10
                Return Single.NaN
            End Get
        End Property

        Public Enum OutputRange As Integer
            Voltage0_1 = 0
            Voltage0_5 = 1
            Voltage0_10 = 2
            Current4_20 = 3
        End Enum
        Public ReadOnly Property Range As OutputRange
            Get
                ' The raw byte is cast to the enum, so values above 3 come back without a named
                ' member.
                Return data(4)
            End Get
        End Property

        Public ReadOnly Property Fage As Single
            Get
                Return data(5)
            End Get
        End Property

        Public Sub New(ByVal data As Byte())
            Me.data = data
        End Sub
    End Class

    ''' <summary>
    ''' Data(0) holds the echoed command byte and is not used. Data(1) is a flag byte (bit 0 unit,
    ''' bit 1 output type, bit 2 backlight), Data(2) is the range, and bytes 3 to 10 hold four
    ''' big-endian Int16 limits in tenths.
    ''' </summary>
    Public Class OutputSettings
        Private Data As Byte()

        Public Enum Unit
            Celsius
            Farenheit
        End Enum

        Public Enum OutputType
            Voltage
            Current
        End Enum

        Public Enum BacklightStatus
            [On]
            Off
        End Enum

        Public Enum OutputRange
            Voltage0_1
            Voltage0_5
            Voltage0_10
            Current4_20
        End Enum

        Public Property TempUnit As Unit
            Get
                ' A clear bit 0 means Celsius and a set bit means Fahrenheit; the setter changes
                ' only that bit.
                Return Data(1) And 1
            End Get
            Set(ByVal value As Unit)
                If value = Unit.Celsius Then
                    Data(1) = Data(1) And &HFE
                Else
                    Data(1) = Data(1) Or 1
                End If
            End Set
        End Property

        Public ReadOnly Property Type As OutputType
            Get
                ' Bit 1 gives the output type. There is no setter, so it can only be read.
                Return (Data(1) \ 2) And 1
            End Get
        End Property

        Public Property Backlight As BacklightStatus
            Get
                ' A clear bit 2 means On and a set bit means Off; the setter changes only that
                ' bit.
                Return (Data(1) \ 4) And 1
            End Get
            Set(ByVal value As BacklightStatus)
                If value = BacklightStatus.On Then
                    Data(1) = Data(1) And &HFB
                Else
                    Data(1) = Data(1) Or 4
                End If
            End Set
        End Property

        Public Property Range As OutputRange
            Get
                Return Data(2)
            End Get
            Set(ByVal value As OutputRange)
                Data(2) = value
            End Set
        End Property

        Public Property TempLow As Single
            Get
                ' The bytes are swapped into low-byte-first order for ToInt16, which matches
                ' little-endian hosts, and the result is divided by 10. For example, &HFF,&HC9 is
                ' -55, which reads as -5.5.
                Dim enc(1) As Byte
                enc(0) = Data(4)
                enc(1) = Data(3)
                Return BitConverter.ToInt16(enc, 0) / 10
            End Get
            Set(ByVal value As Single)
                ' The value is scaled to tenths, rounded by CShort and stored high byte first.
                ' Values beyond ±3276.7 make CShort throw OverflowException.
                Data(3) = BitConverter.GetBytes(CShort(value * 10))(1)
                Data(4) = BitConverter.GetBytes(CShort(value * 10))(0)
            End Set
        End Property


        Public Property TempHigh As Single
            Get
                Dim enc(1) As Byte
                enc(0) = Data(6)
                enc(1) = Data(5)
                Return BitConverter.ToInt16(enc, 0) / 10
            End Get
            Set(ByVal value As Single)
                Data(5) = BitConverter.GetBytes(CShort(value * 10))(1)
                Data(6) = BitConverter.GetBytes(CShort(value * 10))(0)
            End Set
        End Property

        Public Property HumiLow As Single
            Get
                Dim enc(1) As Byte
                enc(0) = Data(8)
                enc(1) = Data(7)
                Return BitConverter.ToInt16(enc, 0) / 10
            End Get
            Set(ByVal value As Single)
                Data(7) = BitConverter.GetBytes(CShort(value * 10))(1)
                Data(8) = BitConverter.GetBytes(CShort(value * 10))(0)
            End Set
        End Property

        Public Property HumiHigh As Single
            Get
                Dim enc(1) As Byte
                enc(0) = Data(10)
                enc(1) = Data(9)
                Return BitConverter.ToInt16(enc, 0) / 10
            End Get
            Set(ByVal value As Single)
                Data(9) = BitConverter.GetBytes(CShort(value * 10))(1)
                Data(10) = BitConverter.GetBytes(CShort(value * 10))(0)
            End Set
        End Property

        Public Sub New()
            ' Creates eleven zeroed bytes in the same layout as a reply, so the object starts as
            ' Celsius, voltage output, backlight On, range Voltage0_1 and all limits 0.
            ReDim Data(10)
        End Sub

        Public Sub New(ByVal data As Byte())
            Me.Data = data
        End Sub

        Public Function GetBytes() As Byte()
            Dim ret(9) As Byte
            ' Drops the echo byte and returns payload bytes 1 to 10, which WriteOutputSettings
            ' places after its command byte.
            Array.Copy(Data, 1, ret, 0, 10)
            Return ret
        End Function
    End Class

    Sub New()
        ' ReadMeasureData uses this in its serial configuration string.
        _Baudrate = "9600"
    End Sub

    Public Function ReadMeasureData() As HF1MeasureData
        ' Opens the port directly instead of using Tranceive. Close is called even when the open
        ' failed.
        Dim handle As Integer = Communication.Open(Communication.ePortType.COM, Comport, 0)
        Dim ret As HF1MeasureData = Nothing
        If handle > 0 Then
            Communication.Config(handle, _Baudrate & ",n,8,1")
            ' Seven bytes are read: six value bytes plus the check byte.
            Dim buff() As Byte = ReadMeasureData(handle, 7)
            If buff IsNot Nothing Then
                ret = New HF1MeasureData(buff)
            End If
        End If
        Communication.Close(handle)
        Return ret
    End Function

    Public Function ReadOutputSettings() As OutputSettings
        Dim msg(1) As Byte
        Try
            msg(0) = &H73
            msg(1) = CalcLrc(msg, 1)

            ' The reply keeps its echo byte at index 0, which is the layout OutputSettings
            ' expects. A mismatched reply or an exception gives Nothing.
            Dim buff() As Byte = Tranceive(msg, 12)
            If Not buff Is Nothing AndAlso buff.Length > 0 AndAlso buff(0) = &H73 Then
                Return New OutputSettings(buff)
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function WriteOutputSettings(ByVal settings As OutputSettings) As OutputSettings
        Dim msg(11) As Byte
        msg(0) = &H53
        ' settings must not be Nothing. Its 10 payload bytes fill positions 1 to 10, between the
        ' command byte and the check byte.
        Call Array.Copy(settings.GetBytes, 0, msg, 1, 10)
        msg(11) = CalcLrc(msg, 11)

        Dim buff() As Byte = Tranceive(msg, 12)
        If Not buff Is Nothing AndAlso buff.Length > 0 AndAlso buff(0) = &H53 Then
            ' The returned object is built from the reply, not from the argument. Without a
            ' matching echo, the function returns Nothing.
            Return New OutputSettings(buff)
        End If
    End Function

    ''' <summary>
    ''' Returns the receiveCount bytes that follow a ':' when their check byte matches; otherwise it
    ''' returns Nothing.
    ''' </summary>
    Private Function ReadMeasureData(ByVal handle As Integer, ByVal receiveCount As Integer) As Byte()
        Dim es(0) As Byte
        Dim length As Integer
        Dim buffer(0) As Byte
        Dim counter As Integer = 100

        Do
            length = Communication.Read(handle, es, 1000)
            counter -= 1
        Loop While counter <> 0 AndAlso (length = 1 And es(0) <> Asc(":"))
        If (length = 1 And es(0) = Asc(":")) Then
            ReDim buffer(receiveCount - 1)
            length = Communication.Read(handle, buffer, 200)
            ' The frame is accepted only when all receiveCount bytes arrived and this CalcLrc
            ' overload, given the ':' code, the buffer and receiveCount - 1, returns a value equal
            ' to the last byte.
            If length = receiveCount And CalcLrc(Asc(":"), buffer, receiveCount - 1) = buffer(buffer.Length - 1) Then
                Return buffer
            End If
        End If
    End Function
End Class
End Namespace
