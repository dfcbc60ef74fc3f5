Option Strict On

Imports System.ComponentModel
Imports System.Text
Imports System.IO

''' <summary>
''' Main class for initialising the SW21 program and provide subs and function for 
''' basic operations.
''' </summary>
Public Class Main

    Private Shared LanguageData() As String

    Friend Shared ReadOnly Property AppVersion() As String
        Get
            Const Prefix As String = "V"

            Return Prefix & Application.ProductVersion
        End Get

    End Property

    ''' <summary>
    ''' Shows message and stack trace in a box; nothing is logged.
    ''' </summary>
    Friend Shared Sub ThreadExceptionHandler(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        MsgBox("Exception!" & ControlChars.NewLine & e.Exception.Message & ControlChars.NewLine & e.Exception.StackTrace, MsgBoxStyle.Exclamation)
    End Sub


    ''' <summary>
    ''' Open language file and read defined language 
    ''' </summary>
    Public Shared Sub ReadLanguageFromFile()
        ' The file name comes from the Language setting, e.g. "English" loads English.txt from the
        ' program folder.
        Dim LanguageFile As String = Application.StartupPath & "\" & My.Settings.Language & ".txt"
        Try
            If System.IO.File.Exists(LanguageFile) Then
                ' Read with the system ANSI code page, so non-ASCII texts must be saved in that
                ' encoding.
                LanguageData = System.IO.File.ReadAllLines(LanguageFile, System.Text.Encoding.Default)
            Else
                Throw New ApplicationException("Language File """ & My.Settings.Language & ".txt"" not found")
            End If
        Catch ex As Exception
            ' End stops the whole program right after the message.
            Event_Logg(ex.Message, ex.StackTrace)
            End
        End Try

    End Sub

    ''' <summary>
    ''' Search for "Title" and the index after and read the string value left from "=" sign.
    ''' </summary>
    ''' <param name="Title">       Title of language chapter.</param>
    ''' <param name="Number">      Index of string value in language file.</param>
    Public Shared Function ReadLanguageFile(ByVal Title As String, ByVal Number As String) As String
        ' Matching is by substring: Title anywhere in a line, Number anywhere in the key, so
        ' Number "1" also matches a key "10" if that comes first. Returns three spaces when
        ' nothing matches and "?" on any error, including when no file has been loaded yet.
        Dim i As Integer
        Dim LanguageBuffer As String
        Dim Values() As String
        Dim ReturnData As String = ""
        Try
            For i = 0 To LanguageData.Length - 1
                If LanguageData(i).IndexOf(Title) >= 0 Then
                    ' The chapter ends at a blank line or at the last line of the file.
                    Do While i < LanguageData.Length - 1
                        i = i + 1
                        LanguageBuffer = LanguageData(i)
                        Values = LanguageBuffer.Split(CChar("="))
                        If Values(0).IndexOf(Number) >= 0 Then
                            If Values.Length >= 3 Then
                                ' Restores one "=" in the text, e.g. "12=a=b" yields "a=b"; parts
                                ' after a third "=" are lost.
                                ReturnData = Values(1) & "=" + Values(2)
                            Else
                                ReturnData = Values(1)
                            End If
                            Exit For
                        End If
                        If LanguageData(i) = "" Then Exit Do
                    Loop
                End If
            Next
            If ReturnData = "" Then ReturnData = "   "
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
            ReturnData = "?"
        End Try
        Return ReturnData
    End Function

End Class
