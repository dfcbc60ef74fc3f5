Imports System.Reflection

''' <summary>
''' Answers the program's message boxes during a test, as a user would: a WinForms timer that also
''' runs inside their modal loops closes each with the next answer given (else OK) and keeps its text.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Private WithEvents Tmr As New Timer With {.Interval = 100}
    Private ReadOnly Answers As Queue(Of DialogResult)
    Public ReadOnly Texts As New List(Of String)
    ''' <summary>Called for every other open form; answers it when it returns True.</summary>
    Public Answer As Func(Of Form, Boolean)

    Public Sub New(ParamArray Answers() As DialogResult)
        Me.Answers = New Queue(Of DialogResult)(Answers)
        Tmr.Start()
    End Sub

    Private Sub Tmr_Tick(sender As Object, e As EventArgs) Handles Tmr.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f.GetType().Name = "MessageBoxForm" Then
                Texts.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
            ElseIf Answer IsNot Nothing AndAlso f.Modal AndAlso Answer(f) Then
                Answer = Nothing
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Tmr.Stop()
    End Sub

End Class
