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

    ''' <summary>Every control inside Parent, at any depth.</summary>
    Public Shared Function Controls(Parent As Control) As IEnumerable(Of Control)
        Return Parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function

    ''' <summary>An Answer for a save dialog: types Path as the file name and clicks Save.</summary>
    Public Shared Function SaveAs(Path As String) As Func(Of Form, Boolean)
        Return Function(f)
                   Controls(f).Where(Function(c) c.GetType() Is GetType(ComboBox)).ElementAt(1).Text = Path
                   Controls(f).OfType(Of Button).Single(Function(b) b.Text = "Save").PerformClick()
                   Return True
               End Function
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Tmr.Stop()
    End Sub

End Class
