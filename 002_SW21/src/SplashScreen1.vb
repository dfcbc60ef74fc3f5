''' <summary>
''' About box: the program's title and version; a click closes it.
''' </summary>
Public Class SplashScreen1
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblTitle As New Label
    Friend WithEvents lblVersion As New Label

    ''' <summary>
    ''' Laid out in code: a fixed 300 by 110 dialog centred on screen and kept out of the taskbar.
    ''' </summary>
    Public Sub New()
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(300, 110)
        Me.ShowInTaskbar = False
        Me.Text = My.Application.Info.Title
        lblTitle.Font = New Font(Me.Font.FontFamily, 16, FontStyle.Bold)
        lblTitle.SetBounds(20, 20, 260, 30)
        lblTitle.Text = My.Application.Info.Title
        lblVersion.SetBounds(20, 60, 260, 20)
        lblVersion.Text = Main.AppVersion
        Me.Controls.Add(lblTitle)
        Me.Controls.Add(lblVersion)
    End Sub

    ''' <summary>
    ''' Clicks on either label also close the form, because the labels cover most of its area.
    ''' </summary>
    Private Sub SplashScreen1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click, lblTitle.Click, lblVersion.Click
        Me.Close()
    End Sub

End Class
