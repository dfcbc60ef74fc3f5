' A Windows Forms view that finds an HF1 device on a serial port, reads its output settings into
' the controls, writes edited settings back and starts a humidity adjustment. The device object is
' created once at run time, and choosing a port copies its number into the device's Comport. The
' read link scans every listed port through SearchHf1 when the "Auto" entry is chosen, or
' otherwise calls ReadHf1 directly. ReadHf1 fills cbRange and sets its Tag to match the device's
' output type, and the write handler relies on that Tag when it picks the range.
Imports SW21.IxlaVia

Public Class HF1View

    Public Sub New()
        InitializeComponent()
        If Not DesignMode Then _HF1Device = New HF1
    End Sub

    Private _HF1Device As HF1

    Private Sub HF1View_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not DesignMode Then
            Me.cbBacklight.Items.Add(LNG("$031On"))
            Me.cbBacklight.Items.Add(LNG("$032Off"))

            cbUnit.Items.Add("°C")
            cbUnit.Items.Add("°F")

            cbRange.Items.Add("0...1V")
            cbRange.Items.Add("0...5V")
            cbRange.Items.Add("0...10V")
            cbRange.Items.Add("4...20mA")

            Me.FillComPortsComboBox()
            ' On first fill iOld is -1, so nothing is selected yet; index 0 is the Auto entry,
            ' which also sets Comport to 0 through SelectedIndexChanged.
            If cbPortsHf1.Items.Count > 0 Then cbPortsHf1.SelectedIndex = 0
            ' Index 0 means the 35 reference in llAdjust; any other index means 80.
            cbRefValue.SelectedIndex = 0
        End If
    End Sub

    Private Sub cbBacklight_DropDown(sender As Object, e As System.EventArgs) Handles cbBacklight.DropDown
        ' The texts are re-added so they follow the current language; the index is saved because
        ' Clear resets the selection to -1.
        Dim tmp = cbBacklight.SelectedIndex
        cbBacklight.Items.Clear()
        Me.cbBacklight.Items.Add(LNG("$031On"))
        Me.cbBacklight.Items.Add(LNG("$032Off"))
        cbBacklight.SelectedIndex = tmp
    End Sub

    Private Sub cbPortsHf1_DropDown(sender As Object, e As System.EventArgs) Handles cbPortsHf1.DropDown
        Me.FillComPortsComboBox()
    End Sub

    Private Sub FillComPortsComboBox()
        ' The old index is restored after the rebuild and clamped: with index 3 chosen and only
        ' two ports left, the list holds three items and Min(2, 3) selects index 2.
        Dim iOld As Integer = Me.cbPortsHf1.SelectedIndex

        Me.cbPortsHf1.Items.Clear()

        Dim sortedList As New List(Of String)
        For Each s As String In IxlaVia.RS232.GetPortAdressses()
            sortedList.Add(s)
        Next

        ' This sorts as text, so "COM10" lands before "COM2".
        sortedList.Sort()

        ' Index 0 is always "Auto" with value 0; LinkLabel2 and SearchHf1 both rely on this
        ' position.
        Me.cbPortsHf1.Items.Add(New NameValue(LNG("$014Auto"), 0))

        For Each s As String In sortedList
            ' The port number comes from stripping "COM", e.g. "COM7" gives 7.
            Me.cbPortsHf1.Items.Add(New NameValue(s, CInt(s.Replace("COM", ""))))
        Next

        Me.cbPortsHf1.SelectedIndex = Math.Min(Me.cbPortsHf1.Items.Count - 1, iOld)

    End Sub

    Private Sub cbPortsHf1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPortsHf1.SelectedIndexChanged
        ' The late-bound .value resolves to NameValue.Value.
        _HF1Device.Comport = Me.cbPortsHf1.SelectedItem.value
    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Try
            If Me.cbPortsHf1.SelectedIndex = 0 Then
                Me.SearchHf1()
            Else
                Me.ReadHf1()
            End If

        Catch ex As Exception
            SW21.Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub llWriteSettings_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llWriteSettings.LinkClicked
        Try
            Dim s As New IxlaVia.HF1.OutputSettings

            ' Tag "V" is set by ReadHf1 for voltage devices, and the index 0 to 2 maps onto the
            ' range enum; any other tag forces 4-20 mA.
            If cbRange.Tag = "V" Then
                s.Range = CType(cbRange.SelectedIndex, IxlaVia.HF1.OutputSettings.OutputRange)
            Else
                s.Range = IxlaVia.HF1.OutputSettings.OutputRange.Current4_20
            End If
            s.Backlight = CType(cbBacklight.SelectedIndex, IxlaVia.HF1.OutputSettings.BacklightStatus)
            s.TempUnit = CType(cbUnit.SelectedIndex, IxlaVia.HF1.OutputSettings.Unit)
            ' CSng parses by the current culture; non-numeric text throws, and the Catch block
            ' logs it.
            s.HumiLow = CSng(txtHumiLow.Text)
            s.HumiHigh = CSng(txtHumiHi.Text)
            s.TempLow = CSng(txtTempLow.Text)
            s.TempHigh = CSng(txtTempHi.Text)

            ' A failed write returns Nothing and is retried once after 300 ms before the error box
            ' appears.
            Dim s2 As HF1.OutputSettings = _HF1Device.WriteOutputSettings(s)
            If s2 Is Nothing Then
                System.Threading.Thread.Sleep(300)
                s2 = _HF1Device.WriteOutputSettings(s)
            End If
            If s2 Is Nothing Then
                MsgBox(LNG("$100Kommunikationsfehler"))
            End If

        Catch ex As Exception
            SW21.Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub llAdjust_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llAdjust.LinkClicked
        Try
            ' For example, index 1 gives a reference of 80.
            Dim RefHumid As Single = CSng(IIf(cbRefValue.SelectedIndex = 0, 35, 80))
            Dim b As Boolean = _HF1Device.AdjustHumi(RefHumid, 0)

            If b = False Then
                MsgBox(LNG("$1004Fehler beim justieren"))
            End If

        Catch ex As Exception
            SW21.Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub


    Private Sub SearchHf1()
        FillComPortsComboBox()
        ' The loop starts at 1 to skip Auto, and the first port that answers ReadOutputSettings
        ' wins; if none answers, Comport stays at the last port tried and the not-found dialog is
        ' shown.
        For i As Integer = 1 To Me.cbPortsHf1.Items.Count - 1
            Dim ComPort As Integer = Me.cbPortsHf1.Items(i).value
            Me._HF1Device.Comport = ComPort
            Dim v As IxlaVia.HF1.OutputSettings
            v = _HF1Device.ReadOutputSettings
            If v IsNot Nothing Then
                ' Selecting the port also raises SelectedIndexChanged, which writes the same
                ' number to Comport again.
                cbPortsHf1.SelectedIndex = i
                ReadHf1()
                Exit Sub
            End If
        Next

        Dim f As New frmDeviceNotFound
        f.ShowDialog()
        f.Dispose()
    End Sub

    Private Sub ReadHf1()
        Try
            Dim r As IxlaVia.HF1.OutputSettings

            r = _HF1Device.ReadOutputSettings
            If r Is Nothing Then
                System.Threading.Thread.Sleep(300)
                r = _HF1Device.ReadOutputSettings
            End If

            If r IsNot Nothing Then
                cbRange.Items.Clear()
                If r.Type = IxlaVia.HF1.OutputSettings.OutputType.Voltage Then
                    cbRange.Items.Add("0..1V")
                    cbRange.Items.Add("0..5V")
                    cbRange.Items.Add("0..10V")
                    cbRange.Tag = "V"
                    ' A stored range above 2 is clamped to the last voltage entry.
                    cbRange.SelectedIndex = Math.Min(r.Range, 2)
                Else
                    cbRange.Items.Add("4..20mA")
                    cbRange.Tag = "A"
                    cbRange.SelectedIndex = 0
                End If
                cbBacklight.SelectedIndex = r.Backlight
                Me.cbUnit.SelectedIndex = r.TempUnit
                txtHumiLow.Text = r.HumiLow
                txtHumiHi.Text = r.HumiHigh
                txtTempLow.Text = r.TempLow
                txtTempHi.Text = r.TempHigh

                ' The adjust and write links are turned on only after a successful read.
                llAdjust.Enabled = True
                llWriteSettings.Enabled = True


            Else
                MsgBox(LNG("$100Kommunikationsfehler"))
            End If
        Catch ex As Exception
            SW21.Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Combo box item that shows Name, through ToString, and carries the port number in Value.
    ''' </summary>
    Private Class NameValue

        Public Sub New(ByVal name As String, ByVal value As Integer)
            Me.Name = name
            Me.Value = value
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function

        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(value As String)
                _Name = value
            End Set
        End Property
        Private _Name As String
        Public Property Value() As Integer
            Get
                Return _Value
            End Get
            Set(value As Integer)
                _Value = value
            End Set
        End Property
        Private _Value As Integer
    End Class

    Private Function LNG(ByVal TextConst As String) As String

        ' Text lookup is delegated to frmAzDevices.LNG.
        Return frmAzDevices.LNG(TextConst)

    End Function
End Class
