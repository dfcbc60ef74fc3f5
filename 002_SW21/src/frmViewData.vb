Imports System.Drawing.Printing.PrintDocument
Imports System.Drawing.Drawing2D
Imports system.windows.forms
Imports System.Math
Imports SW21.General.Val21
Imports SW21.General
Imports SW21.General.Unit21


Partial Public Class frmViewData
    Inherits System.Windows.Forms.Form

#Region "Declarations Form"
    Dim CurrentFileName As String
    Dim AskToSaveCurrentFile As Boolean
    Dim TabPages() As TabPage
    Dim lwDataTables() As ListView
    Dim lwVirtualTables() As ListView
    Dim txtDataHeader() As TextBox
    Dim StatisticTab As TabPage
    Dim StatisticText As TextBox
    Dim NotesTab As TabPage
    Dim NotesText As TextBox
    Dim SignatureTab As TabPage
    Dim SignatureText As TextBox
    Dim NotesTextLines() As String
    Dim ChartTitleLine As String
    Dim ChartFooterLines As List(Of String)
    Dim printFont As Font
    ''' <summary>
    ''' Because this is WithEvents, any handler declared with Handles Chart1 moves to whatever chart
    ''' instance is assigned here. Assigning Nothing disconnects those handlers.
    ''' </summary>
    Private WithEvents Chart1 As RoChart.RoChart
    Dim LanguageData As RoChart.RoChart.tsChartText

    Public Sub New()
        InitializeComponent()
        ' Runs after InitializeComponent so that it can use the controls the designer creates.
        FormInit()
    End Sub
    ''' <summary>
    ''' Opens the viewer with a file already loaded. The order matters: the designer controls must
    ''' exist before FormInit runs, and the form must be set up before the file's data is shown.
    ''' </summary>
    Public Sub New(ByVal FileName As String)
        InitializeComponent()
        FormInit()
        ' Runs last so the file loads into a fully initialised form.
        ShowTextFile(FileName)
    End Sub

    ''' <summary>
    ''' The gas constant R in kJ/(mol·K), which is 8.3144 J/(mol·K) divided by 1000.
    ''' </summary>
    Dim GAS_CONST As Double = 0.0083144
    Dim ACT_ENERGY As Double = 83.0


    Public Event CloseFormEvent As CloseFormEventEventHandler
    Friend WithEvents mnuSignature As System.Windows.Forms.MenuItem
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents mnuAddCalc As System.Windows.Forms.MenuItem
    Friend WithEvents mnuScaleX As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem

#End Region

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only on an explicit Dispose call, not during finalisation. Managed
        ' components may be released only in that case.
        If disposing Then
            ' components stays Nothing when the designer added no components, so it is checked
            ' before use.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is always disposed, whichever way this method was reached, so that its
        ' window handle and controls are released.
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenuVD As System.Windows.Forms.MainMenu
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents tbbZoomBack As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbZoomNext As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbPointer As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbLupe As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbShowRoller As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSeparator2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbDefaultView As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSave As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrint As System.Windows.Forms.MenuItem
    Friend WithEvents mnuClose As System.Windows.Forms.MenuItem
    Friend WithEvents mnuStatistik As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpIndex As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInfo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLegendTop As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLegendBottom As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLegendLeft As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLegendHide As System.Windows.Forms.MenuItem
    Friend WithEvents mnuScaleManual As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLegendRight As System.Windows.Forms.MenuItem
    Friend WithEvents tbbShowHeader As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuShowToolbar As System.Windows.Forms.MenuItem
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpChart As System.Windows.Forms.TabPage
    Friend WithEvents mnuYAxis As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuChart As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLegend As System.Windows.Forms.MenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents tbbPrint As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSeparator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSeparator3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuAddTable As System.Windows.Forms.MenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mnuShowHour As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShowDay As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShowWeek As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShowMonth As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShowYear As System.Windows.Forms.MenuItem
    Friend WithEvents tbbSeparator4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbScrollLeft As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbScrollRight As System.Windows.Forms.ToolBarButton
    Friend WithEvents mnuSynchFirst As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSynchHour As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSynchDay As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSynchMonth As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSynchYear As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSynchWeek As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSynch As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSynchReset As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExtras As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCombine As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReduce As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNotes As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDefaultView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPreviousView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNextView As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNextRange As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPreviousRange As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShowRange As System.Windows.Forms.MenuItem
    Friend WithEvents mnuData As System.Windows.Forms.MenuItem
End Class
