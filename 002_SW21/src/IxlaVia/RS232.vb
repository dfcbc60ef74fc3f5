' Drives a serial port through System.IO.Ports.SerialPort behind the IPortDriver interface. The
' constructor only prepares COMn at 57600 baud, 8 data bits, no parity and one stop bit, and
' SetConfig may change these before Open. Open and Close switch the m_PortOpen flag under a lock,
' and Write and Read do nothing unless that flag is set. Write clears pending input before
' sending. Read then polls until the full reply length is buffered or the timeout runs out. Most
' errors go to Communication.ExceptionHandling instead of being thrown.
Imports System.IO.Ports

Namespace IxlaVia

Public Class RS232
    Implements IPortDriver

    Private ComPort As SerialPort
    ''' <summary>
    ''' Set only when Open succeeds and cleared by Close even when closing fails. Write and Read
    ''' check this flag rather than ComPort.IsOpen.
    ''' </summary>
    Private m_PortOpen As Boolean
    Dim PortNumber As Integer
    Private m_Handle As Integer
    Private m_TimeoutOffset As Integer

    Public Property TimeoutOffset() As Integer Implements IPortDriver.TimeoutOffset
        Get
            Return m_TimeoutOffset
        End Get
        Set(ByVal value As Integer)
            m_TimeoutOffset = value
        End Set
    End Property

    Public Property Handle() As Integer Implements IPortDriver.Handle
        Get
            Return m_Handle
        End Get
        Set(ByVal value As Integer)
            m_Handle = value
        End Set
    End Property

    Public ReadOnly Property Port() As Communication.ePortType Implements IPortDriver.Port
        Get
            Return Communication.ePortType.COM
        End Get
    End Property

    Public ReadOnly Property Address() As String Implements IPortDriver.Address
        Get
            Return PortNumber.ToString
        End Get
    End Property

    Public ReadOnly Property IsOpen() As Boolean Implements IPortDriver.IsOpen
        Get
            Return m_PortOpen
        End Get
    End Property


    ''' <summary>
    ''' DeviceNumber 3 selects COM3. The port is not opened here, and a failure is reported through
    ''' Communication.ExceptionHandling rather than thrown.
    ''' </summary>
    Sub New(ByVal DeviceNumber As Byte, ByVal Timeout As Integer)
        Try
            PortNumber = DeviceNumber
            m_TimeoutOffset = Timeout
            ComPort = New SerialPort()
            ComPort.BaudRate = 57600
            ComPort.DataBits = 8
            ComPort.Parity = Parity.None
            ComPort.StopBits = StopBits.One
            ComPort.PortName = "COM" & PortNumber.ToString
            ComPort.WriteTimeout = 1000
        Catch Ex As Exception
            Communication.ExceptionHandling(Ex.Message, Ex.StackTrace)
        End Try
    End Sub 'New

    ''' <summary>
    ''' Returns False when no port name equals COM followed by the number, or when listing the ports
    ''' fails.
    ''' </summary>
    Public Shared Function PortExists(ByVal PortNumber As Integer) As Boolean
        Dim i As Integer
        Dim ExistingCOMPorts As String()
        Dim result As Boolean
        Try
            ExistingCOMPorts = SerialPort.GetPortNames()
            If Not ExistingCOMPorts Is Nothing Then
                For i = 0 To ExistingCOMPorts.Length - 1
                    If (ExistingCOMPorts(i) = ("COM" & PortNumber.ToString())) Then
                        result = True
                        Exit For
                    End If
                Next
            End If
        Catch Ex As Exception
            Communication.ExceptionHandling(Ex.Message, Ex.StackTrace)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns Nothing when listing fails, since result is then never assigned.
    ''' </summary>
    Public Shared Function GetPortAdressses() As String()
        Dim result As String()
        Dim Ports As New List(Of String)
        Dim Name As String
        Try
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                ' Mono opens "COM3" relative to the working folder: the ports are the COMn links there.
                For Each Entry As String In IO.Directory.GetFileSystemEntries(Application.StartupPath, "COM*")
                    Name = IO.Path.GetFileName(Entry)
                    ' Keeps names made of COM followed only by digits, so COM3 is listed while
                    ' COMX or a bare COM is skipped.
                    If IsNumeric(Name.Substring(3)) Then Ports.Add(Name)
                Next
                result = Ports.ToArray()
            Else
                result = SerialPort.GetPortNames()
            End If
        Catch Ex As Exception
            Communication.ExceptionHandling(Ex.Message, Ex.StackTrace)
        End Try
        Return result
    End Function

    Public Function Open(ByVal WaitTime As Integer) As Communication.eOpenResult Implements IPortDriver.Open
        Dim Result As Communication.eOpenResult

        SyncLock Me
            Try
                ' A second Open on an open driver returns Busy without touching the port.
                If (Not m_PortOpen) Then
                    ComPort.Open()
                    If (ComPort.IsOpen) Then
                        m_PortOpen = True
                        Result = Communication.eOpenResult.Success
                    Else
                        Result = Communication.eOpenResult.PortError
                    End If
                Else
                    Result = Communication.eOpenResult.Busy
                End If
            Catch exIO As IO.IOException
                ' I/O and access errors, such as a port already held by another process, return
                ' PortError without being reported.
                Result = Communication.eOpenResult.PortError
            Catch exUnAu As UnauthorizedAccessException
                Result = Communication.eOpenResult.PortError
            Catch ex As Exception
                Communication.ExceptionHandling(ex.Message, ex.StackTrace)
                Result = Communication.eOpenResult.PortError
            End Try
        End SyncLock

        Return Result
    End Function

    Public Sub Close() Implements IPortDriver.Close

        SyncLock Me
            Try

                If (m_PortOpen) Then
                    ComPort.Close()
                    m_PortOpen = False
                End If

            Catch exInv As InvalidOperationException
                ' The flag is cleared even when closing throws, so a later Open can try again.
                m_PortOpen = False
            Catch ex As Exception
                Communication.ExceptionHandling(ex.Message, ex.StackTrace)
                m_PortOpen = False
            End Try
        End SyncLock
    End Sub

    Public Sub Write(ByRef Data() As Byte) Implements IPortDriver.Write
        Try
            ' Nothing is sent when the port is not open or Data is Nothing, and write timeouts are
            ' swallowed.
            If (m_PortOpen) Then
                If (Data Is Nothing) Then Exit Sub
                ' Unread input is discarded first, so the next Read sees only bytes that arrive
                ' after this message.
                ComPort.DiscardInBuffer()
                ComPort.Write(Data, 0, Data.Length)
                System.Threading.Thread.Sleep(50)
            End If
        Catch exInv As InvalidOperationException

        Catch exTO As TimeoutException

        Catch ex As Exception
            Communication.ExceptionHandling(ex.Message, ex.StackTrace)
        End Try


    End Sub

    Public Sub SetConfig(ByVal ConfigString As String) Implements IPortDriver.SetConfig
        Dim rawConfiguration As String()
        Dim Config As String

        Try
            'Interpret configurationstring <Baudrate, Parity, Databits, Stopbits, Handshake>
            rawConfiguration = ConfigString.Split(","c)
            ' Val reads the baud rate from the leading number of the whole string. The remaining
            ' tokens are matched exactly and case-sensitively, so 9600,e,7,2,RTS gives 9600 baud,
            ' even parity, 7 data bits, two stop bits and RTS handshake. Unknown tokens, and the
            ' baud token itself, change nothing.
            ComPort.BaudRate = CInt(Val(ConfigString))
            ' Handshake is reset first, so it is on only when RTS appears. DtrEnable is only ever
            ' switched on here.
            ComPort.Handshake = Handshake.None

            For Each Config In rawConfiguration
                If Config = "n" Then ComPort.Parity = Parity.None
                If Config = "e" Then ComPort.Parity = Parity.Even
                If Config = "7" Then ComPort.DataBits = 7
                If Config = "8" Then ComPort.DataBits = 8
                If Config = "1" Then ComPort.StopBits = StopBits.One
                If Config = "2" Then ComPort.StopBits = StopBits.Two
                If Config = "RTS" Then ComPort.Handshake = Handshake.RequestToSend
                If Config = "DTR" Then ComPort.DtrEnable = True
            Next

        Catch Ex As Exception
            Communication.ExceptionHandling(Ex.Message, Ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Returns Length when all bytes arrived, and -1 when the port is closed, the time runs out or
    ''' an error occurs.
    ''' </summary>
    Public Function Read(ByVal Length As Integer, ByRef Data() As Byte, ByVal Timeout As Integer) As Integer Implements IPortDriver.Read
        Dim BytesRead As Integer
        Dim BytesCount As Integer
        Dim StartTime As Integer

        Try
            Read = -1

            If (m_PortOpen) Then

                StartTime = System.Environment.TickCount
                'Loop bis genügend Zeichen da sind
                While True

                    'Abbruch bei Timeout
                    If ((System.Environment.TickCount - StartTime) > (Timeout + m_TimeoutOffset)) Then
                        Read = -1
                        Exit While

                        'Auswerten wenn genügend Zeichen da sind
                    ElseIf (ComPort.BytesToRead >= Length) Then

                        'Daten lesen und an Aufrufer übergeben
                        BytesCount = ComPort.Read(Data, 0, Length)

                        'Kontrolle ob alle Daten übergeben wurden
                        While BytesCount < Length
                            ' SerialPort.Read may return fewer bytes than asked, so reads repeat
                            ' into the rest of Data until Length bytes are collected.
                            BytesRead = ComPort.Read(Data, BytesCount, Length - BytesCount)
                            BytesCount += BytesRead
                        End While
                        Read = BytesCount
                        Exit While

                    End If
                End While

            End If

        Catch Ex As Exception
            Communication.ExceptionHandling(Ex.Message, Ex.StackTrace)
            Read = -1
        End Try
    End Function


End Class 'RS232
End Namespace
