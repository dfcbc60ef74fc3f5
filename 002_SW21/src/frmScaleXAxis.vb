''' <summary>
''' A small dialog that takes its caption, two labels and OK button text from keys 003100 to 003103
''' of "[form.frmViewData]" when constructed. Setting DialogResult to OK closes a modally shown
''' form.
''' </summary>
Public Class frmScaleXAxis

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "003100")
        Label1.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "003101")
        Label2.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "003102")
        btOK.Text = INI.ReadLanguageFile(IniFile.Languagefile, "[form.frmViewData]", "003103")
    End Sub

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class
