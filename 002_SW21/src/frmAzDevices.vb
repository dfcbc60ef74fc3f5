' A main window that reads the ini file and language text when it is built, restores its saved
' screen position and relabels its controls from the "[form.AzDevice]" language section. Each
' control, menu item or tree node whose Tag is a positive number is looked up under that number
' formatted to six digits. InitLanguage walks the control tree and hands menus and tree views to
' InitMenu and InitTreeNode, because their items are not child controls. The menu opens .xls files
' in a viewer, switches languages and opens a PDF manual.
Imports System.Windows.Forms
Imports System.IO
Imports C1.C1Excel
Imports System.Drawing.Color

Public Class frmAzDevices
    Shared _InstallationDenied As Boolean

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        Try
            InitializeComponent()
            ' Unhandled exceptions on the UI thread go to Main.ThreadExceptionHandler from here
            ' on.
            AddHandler Application.ThreadException, AddressOf Main.ThreadExceptionHandler
            Call IniFile.ReadIniFile()
            Call Main.ReadLanguageFromFile()
        Catch ex As Exception
            ' Any failure while building the form is logged, and End then stops the whole program.
            Call Event_Logg(ex.Message, ex.StackTrace)
            End
        End Try
    End Sub

    Private Sub InitLanguage(ByVal Contr As Control)
        Dim txt As String

        Try
            ' Val turns a missing or non-numeric Tag into 0, so the control keeps its designer
            ' text. A Tag of "12" is looked up as "000012", and an empty result also leaves the
            ' text as it is.
            If Val(Contr.Tag) > 0 Then
                txt = ReadLanguageFile("[form.AzDevice]", Format(Val(Contr.Tag), "000000"))
                If txt > "" Then
                    Contr.Text = txt
                End If
            End If

            If Contr.Controls.Count > 0 Then
                For Each ItemControl As Control In Contr.Controls
                    Call InitLanguage(ItemControl)
                Next
            End If

            ' The type test is exact, so a class derived from MenuStrip or TreeView is not
            ' relabelled here.
            If Contr.GetType Is GetType(MenuStrip) Then
                Dim item As MenuStrip = CType(Contr, MenuStrip)
                For Each menu As ToolStripMenuItem In item.Items
                    Call InitMenu(menu)
                Next
            End If

            If Contr.GetType Is GetType(TreeView) Then
                Dim pItem As TreeView = CType(Contr, TreeView)
                For Each node As TreeNode In pItem.Nodes
                    Call InitTreeNode(node)
                Next
            End If

        Catch ex As Exception
            Call Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub InitTreeNode(ByVal Node As TreeNode)
        Dim txt As String

        Try
            If Val(Node.Tag) > 0 Then
                txt = ReadLanguageFile("[form.AzDevice]", Format(Val(Node.Tag), "000000"))
                If txt > "" Then
                    Node.Text = txt
                End If
            End If

            For Each pnode As TreeNode In Node.Nodes
                Call InitTreeNode(pnode)
            Next
        Catch ex As Exception
            Call Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub InitMenu(ByVal Menu As ToolStripMenuItem)
        Dim txt As String

        Try
            If Val(Menu.Tag) > 0 Then
                txt = ReadLanguageFile("[form.AzDevice]", Format(Val(Menu.Tag), "000000"))
                If txt > "" Then
                    Menu.Text = txt
                End If
            End If

            For Each menu1 As ToolStripItem In Menu.DropDownItems
                ' Separators and other item types fail this exact type check, so only real menu
                ' items are relabelled and searched for sub-items.
                If menu1.GetType() Is GetType(ToolStripMenuItem) Then
                    Call InitMenu(CType(menu1, ToolStripMenuItem))
                End If
            Next
        Catch ex As Exception
            Call Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Friend Shared Function LNG(ByVal TextConst As String) As String
        Dim textNr As Integer
        Dim Text As String
        Try
            ' Characters 1 to 3 hold the text number. For "#012Save" the key is "000012". If that
            ' entry is empty, Remove(1,3) returns "#Save", which keeps the first character. A
            ' string shorter than four characters throws and yields "???".
            textNr = CInt(Val(TextConst.Substring(1, 3)))
            If textNr > 0 Then
                Text = ReadLanguageFile("[form.AzDevice]", Format(textNr, "000000"))
            End If
            ' When textNr is 0, Text is still Nothing, which VB compares as equal to "", so the
            ' fallback applies.
            If Text = "" Then
                Text = TextConst.Remove(1, 3)
            End If
            Return Text
        Catch ex As Exception
            Call Event_Logg(ex.Message, ex.StackTrace)
            Return "???"
        End Try
    End Function

    Private Sub frmAzDevices_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try 
            ' A saved position is used only if it is at least 0 and more than 50 pixels inside the
            ' screen edge. Otherwise 50 is used, so a Y of 2000 on a 1080-pixel-high screen
            ' becomes 50.
            Me.Top = IIf(My.Settings.FormYPos >= 0 And My.Settings.FormYPos < My.Computer.Screen.Bounds.Height - 50, My.Settings.FormYPos, 50)
            Me.Left = IIf(My.Settings.FormXPos >= 0 And My.Settings.FormXPos < My.Computer.Screen.Bounds.Width - 50, My.Settings.FormXPos, 50)
            Call InitLanguage(Me)

        Catch ex As Exception
            Call Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub frmAzDevices_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        CP11View1.AbortDownload()
        CL11View1.AbortDownload()

        ' Only the settings in memory are changed here. The one explicit Save in this class is in
        ' SelectLanguage_Click.
        My.Settings.FormYPos = Me.Top
        My.Settings.FormXPos = Me.Left
    End Sub
#Region "MenuItem"

    Private Sub ÖffnenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ÖffnenToolStripMenuItem.Click
        Try
            Dim openFileDialog1 As New OpenFileDialog()
            ' Mono matches the pattern case-sensitively, and the downloads are saved as .XLS.
            openFileDialog1.Filter = "*.xls|*.xls;*.XLS"
            If openFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim frmData As frmViewData = New frmViewData(openFileDialog1.FileName)
                frmData.Show()
            End If
        Catch ex As Exception
            Call Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub BeendenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeendenToolStripMenuItem.Click
        Me.Close()
    End Sub


#Region "Language PopUp"
    Private Sub LanguageToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles LanguageToolStripMenuItem.DropDownOpening
        ' The list is rebuilt each time it opens, so new .txt files appear. Old items and their
        ' handlers are dropped rather than doubled.
        LanguageToolStripMenuItem.DropDownItems.Clear()
        Dim lang() As String = Directory.GetFiles(Application.StartupPath, "*.txt")

        For Each item As String In lang
            Dim pText As String = Path.GetFileNameWithoutExtension(item)

            Dim btn As New ToolStripMenuItem(pText, Nothing)
            If pText = My.Settings.Language Then btn.Checked = True

            LanguageToolStripMenuItem.DropDownItems.Add(btn)
            AddHandler btn.Click, AddressOf SelectLanguage_Click
        Next

    End Sub

    Private Sub SelectLanguage_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The setting must change before the language text is reloaded, and the reload must finish
        ' before the controls are relabelled.
        My.Settings.Language = sender.Text
        Call Main.ReadLanguageFromFile()
        My.Settings.Save()
        Call InitLanguage(Me)
    End Sub
#End Region
    Private Sub HelpToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click
        Try
            ' Only the first matching manual is opened.
            Dim Manuals() As String = Directory.GetFiles(Application.StartupPath + "\Manual", "IN-E-SW21V*.pdf")
            If Manuals.Length > 0 Then
                ' Mono starts no viewer for a document itself; on Linux the desktop's opener does.
                If Environment.OSVersion.Platform = PlatformID.Unix Then Process.Start("xdg-open", """" & Manuals(0).Replace("\", "/") & """") Else Process.Start(Manuals(0))
            End If

        Catch ex As Exception
            ' Errors here are shown to the user in a message box, not written to the event log.
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        ' The about dialog is shown without blocking the main window.
        Dim dlg As New SplashScreen1
        dlg.Show()
    End Sub
#End Region


End Class
