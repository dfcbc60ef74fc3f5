''' <summary>
''' Class provides global  functions and subs. 
''' </summary>
Module var

    ''' <summary>
    ''' Show error message.
    ''' </summary>
    ''' <param name="es">       Error text.</param>
    ''' <param name="msg">      Error message.</param>
    Public Sub Event_Logg(ByVal es As String, ByVal msg As String)
        ' Only es reaches the message box.
        MsgBox(es)
    End Sub

    ''' <summary>
    ''' Convert string with "." to Single value.
    ''' </summary>
    ''' <param name="StringData">       String to converte.</param>
    Public Function RoVal(ByVal StringData As String) As Single
        ' Commas become points so "1,5" gives 1.5; Val then reads the leading number, e.g. "12.5
        ' mm" gives 12.5. Nothing returns 0.
        Dim result As Single
        Dim tmpString As String
        Try
            tmpString = StringData.Replace(",", ".")
            tmpString = tmpString.Replace("%", "?")
            Return CSng(Val(tmpString))
        Catch
            result = 0
        End Try
        Return result
    End Function


End Module
