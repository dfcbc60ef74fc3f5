' Sets out what every port driver offers: open with a result code, close, write, timed read, text
' configuration, port type, address, handle, open state and timeout offset.
Namespace IxlaVia

Public Interface IPortDriver

    Function Open(ByVal WaitTime As Integer) As Communication.eOpenResult
    Sub Close()

    Sub Write(ByRef Data() As Byte)
    Function Read(ByVal Length As Integer, ByRef Data() As Byte, ByVal Timeout As Integer) As Integer

    Sub SetConfig(ByVal ConfigString As String)

    ReadOnly Property Port() As Communication.ePortType
    ReadOnly Property Address() As String

    Property Handle() As Integer
    ReadOnly Property IsOpen() As Boolean

    Property TimeoutOffset() As Integer


End Interface

End Namespace
