' Talks to serial devices using frames made of a command byte, its parameters and a trailing LRC
' byte. A reply counts as valid when its first byte echoes the command. Subclasses set Comport and
' _Baudrate and build frames with CalcLrc. Tranceive then opens the port, sends the frame, checks
' the reply and closes the port again.
Namespace IxlaVia
Public Class AzDeviceBase
    Property Comport As Integer
    Protected _Baudrate As String

#Region "Common commands"
    ''' <summary>
    ''' The reference value is sent in tenths as two bytes, high byte first: 45.5 becomes 455 =
    ''' 0x01C7, sent as 0x01 then 0xC7. A delay outside 0 to 255 makes the Byte conversion raise
    ''' OverflowException, which returns False.
    ''' </summary>
    Public Function AdjustHumi(ByVal refValue As Single, ByVal delayTime As Integer) As Boolean
        Dim cmd(0 To 4) As Byte
        Try
            Dim ival As Int32 = CType(refValue * 10, Int32)
            Dim der() As Byte = BitConverter.GetBytes(ival)
            cmd(0) = &H4C       'L
            cmd(1) = der(1)
            cmd(2) = der(0)
            cmd(3) = CType(delayTime, Byte)
            cmd(4) = CalcLrc(cmd, 4)
            Dim resp() As Byte = Tranceive(cmd, 5)
            If resp IsNot Nothing AndAlso (resp.Length > 0) AndAlso (resp(0) = cmd(0)) Then
                Return True
            Else
                Return False
            End If
        Catch ex As OverflowException
            Return False
        End Try
    End Function
#End Region

#Region "Helper methods"
    ''' <summary>
    ''' The reply is returned only when exactly responseLength bytes arrive and the last one equals
    ''' the LRC of the others. On a short read, a bad LRC, responseLength 0 or any exception, it
    ''' returns Nothing.
    ''' </summary>
    Protected Function Tranceive(ByVal transmitData As Byte(), ByVal responseLength As Integer) As Byte()
        Dim ret() As Byte
        Dim handle As Integer
        Try
            handle = Communication.Open(Communication.ePortType.COM, CStr(Comport), 0)
            If handle > 0 Then
                Communication.Config(handle, _Baudrate & ",n,8,1")
                Communication.Write(handle, transmitData)
                If responseLength > 0 Then
                    Dim dataRead As Integer
                    Dim readBuffer(0 To responseLength - 1) As Byte
                    dataRead = Communication.Read(handle, readBuffer, 1000)
                    If dataRead = responseLength Then
                        If Me.CalcLrc(readBuffer, dataRead - 1) = readBuffer(dataRead - 1) Then
                            ret = readBuffer
                        End If
                    End If
                End If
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

    Protected Function CalcLrc(ByVal data() As Byte, length As Integer) As Byte
        Return CalcLrc(0, data, length)
    End Function

    ''' <summary>
    ''' The offset argument seeds the sum; it does not index data. The result makes all summed bytes
    ''' total zero modulo 256: a lone 0x69 sums to 105 and gives 151 (0x97).
    ''' </summary>
    Protected Function CalcLrc(ByVal offset As Integer, ByVal data() As Byte, length As Integer) As Byte
        Dim sum As Integer = offset
        ' Add up values
        For i As Integer = 0 To length - 1
            sum += data(i)
        Next
        sum = (sum And &HFF)
        Return ((256 - sum) And &HFF)
    End Function
#End Region

End Class
End Namespace
