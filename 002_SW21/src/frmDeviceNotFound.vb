''' <summary>
''' Offers help when a device is not found. On load, InitLanguage walks the form's control tree and
''' translates any control whose Tag holds a positive number, reading the "[form.AzDevice]" section
''' of the language file. Menu items and tree nodes are not in Controls, so InitMenu and
''' InitTreeNode walk them separately with the same Tag rule. The link shows a translated notice
''' through LNG, starts the bundled USB driver installer if it exists, and closes the form.
''' </summary>
Public Class frmDeviceNotFound

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        MsgBox(LNG("$401"), MsgBoxStyle.Information)
        InstallDriver()
        Me.Close()
    End Sub

    Private Sub InstallDriver()
        ' The path is relative to the application's folder; if the file is absent nothing is
        ' started and no message is shown.
        Dim strDriver As String = Application.StartupPath & "\USB Driver\CP210x_VCP_Win_XP_S2K3_Vista_7.exe"
        If IO.File.Exists(strDriver) Then
            Process.Start(strDriver)
        End If
    End Sub

    Private Sub frmDeviceNotFound_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitLanguage(Me)
    End Sub

    Private Sub InitLanguage(ByVal Contr As Control)
        Dim strTranslated As String
        Try
            ' A missing or non-numeric Tag gives Val 0, so that control keeps its designer text.
            ' Tag "42" becomes key "000042".
            If Val(Contr.Tag) > 0 Then
                strTranslated = ReadLanguageFile("[form.AzDevice]", Format(Val(Contr.Tag), "000000"))
                ' An empty lookup result leaves the current text unchanged.
                If strTranslated > "" Then Contr.Text = strTranslated
            End If
            If Contr.Controls.Count > 0 Then
                For Each ContrChild As Control In Contr.Controls
                    InitLanguage(ContrChild)
                Next
            End If
            ' The type must match exactly, so classes derived from MenuStrip or TreeView are not
            ' walked here.
            If Contr.GetType Is GetType(MenuStrip) Then
                Dim Menu As MenuStrip = DirectCast(Contr, MenuStrip)
                For Each MenuItm As ToolStripMenuItem In Menu.Items
                    InitMenu(MenuItm)
                Next
            End If
            If Contr.GetType Is GetType(TreeView) Then
                Dim Tree As TreeView = DirectCast(Contr, TreeView)
                For Each Node As TreeNode In Tree.Nodes
                    InitTreeNode(Node)
                Next
            End If
        Catch ex As Exception
            ' An exception stops translation of the rest of this control's subtree, but the error
            ' is only logged.
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub InitTreeNode(ByVal Node As TreeNode)
        Dim strTranslated As String
        Try
            If Val(Node.Tag) > 0 Then
                strTranslated = ReadLanguageFile("[form.AzDevice]", Format(Val(Node.Tag), "000000"))
                If strTranslated > "" Then Node.Text = strTranslated
            End If
            For Each SubNode As TreeNode In Node.Nodes
                InitTreeNode(SubNode)
            Next
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub InitMenu(ByVal Menu As ToolStripMenuItem)
        Dim strTranslated As String
        Try
            If Val(Menu.Tag) > 0 Then
                strTranslated = ReadLanguageFile("[form.AzDevice]", Format(Val(Menu.Tag), "000000"))
                If strTranslated > "" Then Menu.Text = strTranslated
            End If
            For Each SubItm As ToolStripItem In Menu.DropDownItems
                ' Separators and other non-menu items are skipped, since only ToolStripMenuItem
                ' has DropDownItems to recurse into.
                If SubItm.GetType Is GetType(ToolStripMenuItem) Then
                    InitMenu(DirectCast(SubItm, ToolStripMenuItem))
                End If
            Next
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Shared Function LNG(ByVal TextConst As String) As String
        Dim LangID As Integer, strText As String
        Try
            ' Characters 1 to 3 after the prefix hold the id. "$401" gives key "000401"; if that
            ' text is empty, the fallback removes those digits and returns "$".
            LangID = CInt(Val(TextConst.Substring(1, 3)))
            If LangID > 0 Then strText = ReadLanguageFile("[form.AzDevice]", Format(LangID, "000000"))
            If strText = "" Then strText = TextConst.Remove(1, 3)
            Return strText
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
            Return "???"
        End Try
    End Function
End Class
