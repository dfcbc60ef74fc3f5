' Keeps one shared list of port drivers and hands out integer handles to them. Open finds a driver
' by port type and address, creates an RS232 driver for COM ports and fails for any other type,
' then opens the driver and stamps it with a new handle. Config, Write, Read, ReadString and Close
' later find the driver by that handle. Errors are not thrown to callers; they are reported
' through ExceptionEvent and turned into negative return codes or empty results. Calls to Open are
' serialized by a spin lock on a static counter.
Namespace IxlaVia
Public Class Communication
    ' Public typen

    Enum ePortType
        COM = 0
        USB = 1
        TCP = 2
        COM_API = 3
    End Enum

    Enum eOpenResult
        Unknown = 0
        Success = 1
        Busy = 2
        PortError = 3
    End Enum

    ''' <summary>
    ''' Every catch block in this class routes its exception here, so subscribing is the only way to
    ''' see the message and stack trace of a failure.
    ''' </summary>
    Public Shared Event ExceptionEvent(ByVal Msg As String, ByVal Stack As String)
    Friend Shared Sub ExceptionHandling(ByVal Msg As String, ByVal Stack As String)
        RaiseEvent ExceptionEvent(Msg, Stack)
    End Sub
    ' Membervariablen
    Private Shared Driver As New List(Of IPortDriver)
    ''' <summary>
    ''' Increases by one on each successful open, so handles start at 1 and are not reused. Callers
    ''' treat a value above 0 as success.
    ''' </summary>
    Private Shared HandleCount As Integer = 0
    Private Shared messagesLock As New Object

    Private Shared m_EthernetTimeoutOffset As Integer = 500
    Public Shared Property EthernetTimeoutOffset As Integer
        Get
            Return m_EthernetTimeoutOffset
        End Get
        Set(ByVal value As Integer)
            m_EthernetTimeoutOffset = value
        End Set
    End Property

    Private Shared m_USBTimeoutOffset As Integer
    Public Shared Property USBTimeoutOffset As Integer
        Get
            Return m_USBTimeoutOffset
        End Get
        Set(ByVal value As Integer)
            m_USBTimeoutOffset = value
        End Set
    End Property

    ''' <summary>
    ''' This value is passed to each new RS232 driver when it is created, so changing it later does
    ''' not affect drivers already in the list.
    ''' </summary>
    Private Shared m_RS232TimeoutOffset As Integer
    Public Shared Property RS232TimeoutOffset As Integer
        Get
            Return m_RS232TimeoutOffset
        End Get
        Set(ByVal value As Integer)
            m_RS232TimeoutOffset = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the index of the last driver whose type and address both match, or -1 if none does.
    ''' For USB, an address whose Val is 0 (such as "" or "0") instead picks the last USB driver in
    ''' the list whenever one exists.
    ''' </summary>
    Private Shared Function SearchDriver(ByVal Port As ePortType, ByVal Address As String) As Integer
        Try
            SearchDriver = -1
            If Driver Is Nothing Then Exit Function
            Dim UsbCount As Integer = 0
            For Each LoopDriver As IPortDriver In Driver
                If LoopDriver.Port = ePortType.USB Then
                    UsbCount += 1
                End If
                If LoopDriver.Port = Port And LoopDriver.Address = Address Then SearchDriver = Driver.IndexOf(LoopDriver)
            Next
            If Port = ePortType.USB Then
                If UsbCount >= 1 And Val(Address) = 0 Then
                    For Dd As Integer = 0 To Driver.Count - 1
                        If Driver.Item(Dd).Port = ePortType.USB Then
                            SearchDriver = Dd
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            Call ExceptionHandling(ex.Message, ex.StackTrace)
            SearchDriver = -1
        End Try
    End Function
    ''' <summary>
    ''' Maps a handle back to its driver index, or -1 when no driver holds it. Open overwrites a
    ''' driver's handle on each reopen, so an older handle stops matching.
    ''' </summary>
    Private Shared Function SearchDriver(ByVal Handle As Integer) As Integer

        Try
            SearchDriver = -1
            If Driver Is Nothing Then Exit Function
            For Each LoopDriver As IPortDriver In Driver
                If LoopDriver.Handle = Handle Then SearchDriver = Driver.IndexOf(LoopDriver)
            Next
        Catch ex As Exception
            Call ExceptionHandling(ex.Message, ex.StackTrace)
            SearchDriver = -1
        End Try

    End Function
    Public Shared Function Open(ByVal Port As ePortType, ByVal Address As String, ByVal Wait As Integer) As Integer
        ' The counter is Static, so all calls share it. CompareExchange sets it from 0 to 1
        ' atomically, and other callers wait in 10 ms steps until it returns to 0. Every exit path
        ' below resets it.
        Static counter As Integer
        Try
            While Threading.Interlocked.CompareExchange(counter, 1, 0) = 1
                Threading.Thread.Sleep(10)
            End While
            ' -2 remains the result when the wait runs out while the driver still reports Busy.
            Open = -2
            Dim Index As Integer = SearchDriver(Port, Address)
            ' Wenn kein Treiber vorhanden -> Treiber anlegen
            If Index = -1 Then
                If Port = ePortType.COM Then
                    Driver.Add(New RS232(Address, m_RS232TimeoutOffset))
                    Index = Driver.Count - 1
                Else
                    ' Only COM ports have a driver, so no other port type can be opened.
                    Open = -1
                    counter = 0
                    Exit Function
                End If
            End If
            ' Port öffnen
            Dim Ret As eOpenResult
            ' With Wait 0, which CP11 and HF1 pass, the loop runs only while TickCount has not
            ' moved past the start, which is usually a single attempt.
            Dim Ts As Integer = Environment.TickCount + Wait
            While Environment.TickCount <= Ts
                ' Each attempt also receives Wait. A Busy result retries after 10 ms, and any
                ' other failure returns -1 at once.
                Ret = Driver.Item(Index).Open(Wait)
                If Ret = eOpenResult.Success Then
                    HandleCount += 1
                    Driver.Item(Index).Handle = HandleCount
                    Open = HandleCount
                    Exit While
                ElseIf Ret <> eOpenResult.Busy Then
                    Open = -1
                    Exit While
                End If
                Threading.Thread.Sleep(10)
            End While
            counter = 0
        Catch ex As Exception
            Call ExceptionHandling(ex.Message, ex.StackTrace)
            Open = -1
            counter = 0
        End Try
    End Function

    Public Shared Sub Close(ByVal Handle As Integer)
        Try
            ' Treiber suchen
            Dim Index As Integer = SearchDriver(Handle)
            If Index >= 0 Then
                Driver.Item(Index).Close()
            End If
        Catch ex As Exception
            Call ExceptionHandling(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Public Shared Sub Config(ByVal Handle As Integer, ByVal ConfigString As String)
        Try
            Dim Index As Integer = SearchDriver(Handle)
            ' Unknown handles are ignored without any report. The string, such as "19200,n,8,1"
            ' from CP11, is passed to the driver unparsed.
            If Index >= 0 Then Driver.Item(Index).SetConfig(ConfigString)
        Catch ex As Exception
            Call ExceptionHandling(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' When the handle is unknown, nothing is written and no error is reported.
    ''' </summary>
    Public Shared Sub Write(ByVal Handle As Integer, ByRef Data As Byte())
        Try
            Dim Index As Integer = SearchDriver(Handle)
            If Index >= 0 Then
                Driver.Item(Index).Write(Data)
            Else
                Index = -2
            End If
        Catch ex As Exception
            Call ExceptionHandling(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Asks the driver for exactly Data.Length bytes and returns its count. -1 means a Nothing
    ''' buffer, -2 an unknown handle and -3 an exception.
    ''' </summary>
    Public Shared Function Read(ByVal Handle As Integer, ByRef Data As Byte(), ByVal Timeout As Integer) As Integer
        Try
            If Data Is Nothing Then
                Read = -1
                Exit Function
            End If
            Dim Index As Integer = SearchDriver(Handle)
            If Index >= 0 Then
                Dim Ret As Integer = Driver.Item(Index).Read(Data.Length, Data, Timeout)
                Read = Ret
            Else
                Read = -2
            End If
        Catch ex As Exception
            Call ExceptionHandling(ex.Message, ex.StackTrace)
            Read = -3
        End Try
    End Function
    ''' <summary>
    ''' Reads one byte at a time until EndChar arrives, which is kept in the result, or until a read
    ''' returns 0 or less.
    ''' </summary>
    Public Shared Function ReadString(ByVal Handle As Integer, ByVal EndChar As Char, ByVal Timeout As Integer) As String
        Dim eingabe(0) As Byte
        Dim resultstring As String = ""
        Try

            Dim Index As Integer = SearchDriver(Handle)
            If Index >= 0 Then
                Dim Ret As Integer
                Do
                    Ret = Driver.Item(Index).Read(1, eingabe, Timeout)
                    If Ret = 1 Then
                        resultstring += Chr(eingabe(0))
                        ' After the first byte, only 50 ms are allowed between bytes, so the
                        ' caller's Timeout covers only the wait for the reply to start.
                        Timeout = 50
                    End If
                Loop Until (Ret <= 0 Or eingabe(0) = Asc(EndChar))
                ReadString = resultstring
            Else
                ReadString = ""
            End If
        Catch ex As Exception
            Call ExceptionHandling(ex.Message, ex.StackTrace)
            ReadString = ""
        End Try

    End Function
End Class
End Namespace
