' A Windows Forms control that drives a handheld logging device over a serial port. It fills a
' port list whose first entry, "Auto", scans every port with ReadVersion. ReadCP11 then loads the
' identifier, version, clock and logging settings into the form. The user can write the
' identifier, clock and interval, adjust humidity, and download the logged records. The download
' runs ReadLoggData on a worker thread, and DownloadProgress moves its events back to the UI
' thread. When the result arrives, GenerateHeader and then GenerateData write the chosen file,
' using the settings that StartDownload read just before.
Imports SW21.IxlaVia

Public Class CP11View
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' A combo box item that shows Name through ToString and carries the port number in Value;
    ''' Value 0 marks the "Auto" entry that starts a port search.
    ''' </summary>
    Private Class NameValue

        Public Sub New(ByVal name As String, ByVal value As Integer)
            Me.Name = name
            Me.Value = value
        End Sub

        Public Overrides Function ToString() As String
            Return Me.Name
        End Function

        Private _Name As String
        Public Property Name() As String
            Get
                Return Me._Name
            End Get
            Set(ByVal value As String)
                Me._Name = value
            End Set
        End Property

        Private _Value As Integer
        Public Property Value() As Integer
            Get
                Return Me._Value
            End Get
            Set(ByVal value As Integer)
                Me._Value = value
            End Set
        End Property

    End Class

    Dim _HandheldDevice As IxlaVia.CP11
    Dim _Cp11_Description As String
    Dim _CP11_Version As String
    Dim _CP11_Settings As IxlaVia.CP11.LoggSettings
    ''' <summary>
    ''' Local copy of the device clock, read or written once and then advanced by Timer1, so the
    ''' label runs without asking the device again.
    ''' </summary>
    Dim _CP11Time As DateTime
    Dim _DownloadFileName As String
    ''' <summary>
    ''' Set by btnAbort and reset by llDownload; once set, DownloadProgress hides the panel and
    ''' drops every later event, including the final result.
    ''' </summary>
    Dim _AbortDownload As Boolean
    Dim _DownloadThread As Threading.Thread

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The device object and its progress handler are only created outside design mode.
        If Not Me.DesignMode Then
            _HandheldDevice = New IxlaVia.CP11
            ' The download thread raises this event, which is why DownloadProgress has to marshal
            ' itself onto the UI thread.
            AddHandler _HandheldDevice.DownloadProgress, AddressOf DownloadProgress
        End If

    End Sub

    Private Sub CP11View_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If Not Me.DesignMode Then
            FillComPortsComboBox()
            ' The first item is "Auto", so a fresh control starts in search mode.
            If cbPortsCP11.Items.Count > 0 Then cbPortsCP11.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' Füllt die ComboBox mit der Liste der Namen der Schnittstellen.
    ''' </summary>
    Private Sub FillComPortsComboBox()

        ' The old selection is kept and clamped at the end: with index 3 selected and a new list
        ' of only Auto and COM1, index 1 is selected; -1 stays -1.
        Dim OldIndex As Integer = cbPortsCP11.SelectedIndex

        cbPortsCP11.Items.Clear()

        Dim Ports As List(Of String) = New List(Of String)()

        For Each S In IxlaVia.RS232.GetPortAdressses()

            Ports.Add(S)
        Next
        ' This is a plain string sort, so "COM10" comes before "COM2".
        Ports.Sort()

        cbPortsCP11.Items.Add(New NameValue(LNG("$014Auto"), 0))

        For Each S In Ports
            ' The port number is the name without "COM", so "COM3" gives 3; a name that is not
            ' "COM" plus digits makes CInt throw.
            cbPortsCP11.Items.Add(New NameValue(S, CInt(S.Replace("COM", ""))))
        Next S
        cbPortsCP11.SelectedIndex = Math.Min(cbPortsCP11.Items.Count - 1, OldIndex)
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Each tick adds one second to the local copy; the device is not queried.
        _CP11Time = _CP11Time.AddSeconds(1)
        lblTime.Text = _CP11Time.ToString
    End Sub

    Private Sub cbPortsCP11_DropDown(sender As Object, e As EventArgs) Handles cbPortsCP11.DropDown
        FillComPortsComboBox()
    End Sub

    Private Sub cbPortsCP11_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPortsCP11.SelectedIndexChanged
        ' Selecting "Auto" sets Comport to 0; the search later sets each real port itself.
        _HandheldDevice.Comport = CInt(cbPortsCP11.SelectedItem.value)
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try


            ' Index 0 is the "Auto" entry, so it searches; any other index reads the chosen port
            ' directly.
            If cbPortsCP11.SelectedIndex = 0 Then
                SearchCp11()
            Else
                ReadCP11()
            End If

        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub llSetDescription_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llSetDescription.LinkClicked
        Dim Ret As String = _HandheldDevice.WriteIdentifier(txtDescription.Text)
        ' An empty reply from WriteIdentifier is treated as a communication failure.
        If Ret = "" Then MsgBox(LNG("$100Kommunikationsfehler"))

    End Sub

    Private Sub llUpdateTime_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llUpdateTime.LinkClicked
        Dim R As MsgBoxResult = MsgBox(LNG("$106Zeit aktualisieren?"), MsgBoxStyle.YesNoCancel)
        If R = MsgBoxResult.Yes Then
            ' The time returned by WriteClock becomes the new local copy that Timer1 keeps
            ' advancing.
            _CP11Time = _HandheldDevice.WriteClock(Now)
            lblTime.Text = _CP11Time.ToString
        End If
    End Sub

    Private Sub llSetInterval_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llSetInterval.LinkClicked
        ' The picker holds a duration as a time of day on the fixed date 2000-01-01, so 00:15:00
        ' is shown as 2000-01-01 00:15:00. The interval the device returns replaces what was
        ' entered.
        Me.dtpInterval.Value = New DateTime(2000, 1, 1).Add(_HandheldDevice.WriteInterval(Me.dtpInterval.Value.TimeOfDay))
    End Sub

    Private Sub llDownload_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llDownload.LinkClicked
        ProgressBar1.Value = 0
        _AbortDownload = False
        StartDownload()

    End Sub

    Private Sub btnAbort_Click(sender As Object, e As EventArgs) Handles btnAbort.Click
        _HandheldDevice.AbortDownload()

        ' The device is told to stop, and the flag makes DownloadProgress ignore anything still
        ' arriving.
        _AbortDownload = True
    End Sub

    ''' <summary>
    ''' Unlike btnAbort, this only stops the device and does not set _AbortDownload.
    ''' </summary>
    Public Sub AbortDownload()
        _HandheldDevice.AbortDownload()

    End Sub
    ''' <summary>
    ''' Startet eine Suche nach CP11 an einem der vorhandenen Comports.
    ''' </summary>

    Private Sub SearchCp11()
        Try
            FillComPortsComboBox()
            ' The loop starts at 1 to skip "Auto". The first port whose ReadVersion returns a
            ' non-empty string is selected and read, which ends the search.
            For i As Integer = 1 To cbPortsCP11.Items.Count - 1
                Dim port As Integer = CInt(cbPortsCP11.Items(i).value)
                _HandheldDevice.Comport = port
                Dim s As String = _HandheldDevice.ReadVersion
                ' Comparing with "" is true for any non-empty reply; VB treats Nothing as "", so
                ' no reply fails too.
                If s > "" Then
                    cbPortsCP11.SelectedIndex = i
                    ReadCP11()
                    Exit Sub
                End If
            Next
            ' Not found Dialog
            Dim f As New frmDeviceNotFound
            f.ShowDialog()
            f.Dispose()

        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Liest die Werte des angeschlossenen CP11.
    ''' </summary>
    Private Sub ReadCP11()

        ' The fields are reset first so that a failed read leaves placeholders instead of the
        ' values of an earlier device.
        txtDescription.Text = ""
        lblVersion.Text = "-"
        lblTime.Text = "-"
        lblLoggCount.Text = "-"
        Timer1.Stop()
        _CP11_Version = _HandheldDevice.ReadVersion()

        ' A single retry, since the first exchange after a port change may come back empty.
        If _CP11_Version = "" Then _CP11_Version = _HandheldDevice.ReadVersion()

        If _CP11_Version = "" Then
            MsgBox(LNG("$100Kommunikationsfehler"))
            Exit Sub
        End If

        _Cp11_Description = _HandheldDevice.ReadIdentifier()
        _CP11_Settings = _HandheldDevice.ReadLoggSettings
        txtDescription.Text = _Cp11_Description
        lblVersion.Text = _CP11_Version
        Me._CP11Time = _HandheldDevice.ReadClock

        ' A clock at or before 2000-01-01 is shown but not advanced.
        If _CP11Time > New DateTime(2000, 1, 1) Then Timer1.Start()
        lblTime.Text = _CP11Time.ToString

        If _CP11_Settings IsNot Nothing Then
            dtpInterval.Value = New DateTime(2000, 1, 1).Add(_CP11_Settings.Interval)
            lblLoggCount.Text = CStr(_CP11_Settings.RecordCount)
            ' The link labels are only enabled when settings could be read; otherwise they keep
            ' their previous state.
            SetLinkLabelsEnabled(True)
        End If
    End Sub

    ''' <summary>
    ''' Download der Loggs Starten.
    ''' </summary>
    Private Sub StartDownload()
        Try
            Dim FileDialog As New SaveFileDialog
            FileDialog.AddExtension = True
            FileDialog.DefaultExt = "XLS"
            FileDialog.Filter = LNG("$101LoggDatei") & " (*.XLS)|*.XLS"
            Dim res As DialogResult = FileDialog.ShowDialog()

            If res = Windows.Forms.DialogResult.OK Then
                _DownloadFileName = FileDialog.FileName
                _Cp11_Description = _HandheldDevice.ReadIdentifier()
                _CP11_Version = _HandheldDevice.ReadVersion()
                _CP11_Settings = _HandheldDevice.ReadLoggSettings()
                ' Or evaluates all three tests. Any empty reply or missing settings stops the
                ' download before the panel appears or a thread starts.
                If _Cp11_Description = "" Or _CP11_Version = "" Or _CP11_Settings Is Nothing Then
                    MsgBox(LNG("$100Kommunikationsfehler"))
                    Exit Sub
                End If
                Panel1.Visible = True
                SetLinkLabelStatus(False)

                ' ReadLoggData receives RecordCount as the thread parameter; it reports back only
                ' through DownloadProgress events.
                _DownloadThread = New Threading.Thread(AddressOf _HandheldDevice.ReadLoggData)
                _DownloadThread.Start(_CP11_Settings.RecordCount)
            End If
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Event Methode für die Daten Download und Fortschritts Anzeige.
    ''' </summary>
    ''' <param name="sender">IxlaVia.CP11</param>
    ''' <param name="e">IxlaVia.CP11.DownloadEventArgs</param>
    Public Delegate Sub DownloadDelagat(sender As Object, e As IxlaVia.CP11.DownloadEventArgs)
    Private Sub DownloadProgress(sender As Object, e As IxlaVia.CP11.DownloadEventArgs)
        ' Invoke blocks the worker until the handler has run on the UI thread, so events are
        ' handled one at a time and in order.
        If Me.InvokeRequired Then
            Dim d As New DownloadDelagat(AddressOf DownloadProgress)
            Me.Invoke(d, {sender, e})
        Else
            ' A progress of -1 is the device's error signal and ends the download with a message.
            If e.Progress = -1 Then
                Panel1.Visible = False
                SetLinkLabelStatus(True)
                MsgBox(LNG("$105Download fehler"), MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            If _AbortDownload Then
                Panel1.Visible = False
                SetLinkLabelStatus(True)
                Return

            End If
            ' The maximum comes from the record count read in StartDownload, and the value is
            ' clamped, so progress 1005 of 1000 shows 1000.
            ProgressBar1.Maximum = _CP11_Settings.RecordCount
            ProgressBar1.Value = Math.Min(ProgressBar1.Maximum, e.Progress)

            ' A non-null Result marks the finished download and carries all the records.
            If e.Result IsNot Nothing Then
                Panel1.Visible = False
                SetLinkLabelStatus(True)
                ' The header creates or truncates the file and the data is then appended, so this
                ' order must stay. A header that cannot be written ends the download with its
                ' error message, and nothing is appended or shown.
                Try
                    GenerateHeader(_DownloadFileName)
                    GenerateData(_DownloadFileName, e.Result)

                    Dim f As New frmViewData(_DownloadFileName)
                    If f IsNot Nothing Then f.Show()
                Catch ex As Exception
                    MsgBox(LNG("$105Download fehler"), MsgBoxStyle.Exclamation)
                End Try
            End If

        End If
    End Sub

    Private Sub btnAdjustCP11_Click(sender As Object, e As EventArgs) Handles btnAdjustCP11.Click
        ' Gerät auf den eingegebenen wert Justieren.
        Try
            ' The text is parsed before the empty check. Values from 0 to 100 inclusive are
            ' accepted.
            Dim RefHumi As Single = RoVal(Me.txtRefCP11.Text)
            If txtRefCP11.Text = "" Then
                MsgBox(LNG("$102Wert eingeben"), MsgBoxStyle.Information)
                Exit Sub
            End If

            If RefHumi < 0 Or RefHumi > 100 Then
                MsgBox(LNG("$103Wert ungültig"), MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Dim Success As Boolean
            Success = _HandheldDevice.AdjustHumi(RefHumi, 1)
            If Not Success Then
                MsgBox(LNG("$1004Fehler beim justieren"), MsgBoxStyle.Critical)
                Exit Sub
            End If

            ' A reference of 45 or below is reported as the first point, 33 for example; a higher
            ' one, such as 75, gets the plain ok.
            If RefHumi <= 45 Then
                MsgBox(LNG("$107erster Punkt ok"), MsgBoxStyle.Information)

            Else
                MsgBox(LNG("$108ok"))

            End If
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)

        End Try
    End Sub
    ''' <summary>
    ''' Erstellt einen Datei Kopfteil.
    ''' </summary>
    ''' <param name="FileName">Datei dessem der Kopf angefügt werden soll</param>
    Public Sub GenerateHeader(ByVal FileName As String)
        Dim sw As IO.StreamWriter = Nothing
        Try
            ' The file name is the part after the last backslash, so "D:\data\run1.XLS" gives
            ' "run1.XLS" for the info section.
            Dim FileOnly As String = FileName.Split("\"c)(FileName.Split("\"c).Length - 1)
            Dim FileInfo As New IO.FileInfo(FileName)
            ' Normal attributes clear read-only, so an existing file can be overwritten.
            If FileInfo.Exists Then FileInfo.Attributes = IO.FileAttributes.Normal
            ' False overwrites any existing content; GenerateData later appends to this file.
            sw = New IO.StreamWriter(FileName, False, System.Text.Encoding.Default)
            ' Device Identifier
            sw.WriteLine("[#I]" & LNG("$200Gerätebeschreibung"))
            sw.WriteLine(_Cp11_Description)
            sw.WriteLine()
            ' Info
            sw.WriteLine("[#S]" & LNG("$201Geräte Info"))
            sw.WriteLine(LNG("$202Version") & " = " & _CP11_Version)
            sw.WriteLine(LNG("$203Serienummmer") & " = CP11")
            sw.WriteLine(LNG("$204Dateiname") & " = " & FileOnly)
            sw.WriteLine(LNG("$205Intervall") & " = " & _CP11_Settings.Interval.ToString)
            sw.WriteLine()

            ' Sections [#1] to [#3] describe the humidity, temperature and CO2 channels. [#H]
            ' holds the column header, and [#D] marks where the data rows follow.
            sw.WriteLine("[#1]")
            sw.WriteLine(LNG("$206Feuchte") & " = %rh")
            sw.WriteLine(LNG("$207Alarm unten") & " = -.-")
            sw.WriteLine(LNG("$208Alarn oben") & " = -.-")
            sw.WriteLine()
            sw.WriteLine("[#2]")
            ' Unit is compared with the character code of "C" to pick the unit shown.
            sw.WriteLine(LNG("$209Temperatur") & " = " & IIf(_CP11_Settings.Unit = AscW("C"c), "°C", "°F"))
            sw.WriteLine(LNG("$207Alarm unten") & " = -.-")
            sw.WriteLine(LNG("$208Alarn oben") & " = -.-")
            sw.WriteLine()
            sw.WriteLine("[#3]")
            sw.WriteLine(LNG("$212CO2 = PPM"))
            sw.WriteLine(LNG("$207Alarm unten") & " = -.-")
            sw.WriteLine(LNG("$208Alarn oben") & " = -.-")
            sw.WriteLine()
            sw.WriteLine("[#H]")
            ' Five tab-separated columns, in the same order as the fields that GenerateData writes
            ' for each row.
            Dim Header As String = LNG("$210Datum") & vbTab & LNG("$211Zeit") & vbTab

            Header &= LNG("$206Feuchte") & vbTab
            Header &= LNG("$209Temperatur") & vbTab
            Header &= LNG("$213CO2")
            sw.WriteLine(Header)
            sw.WriteLine()
            sw.WriteLine("[#D]")
            sw.Close()

        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
            ' The file is released, and the caller learns that the header is missing.
            If Not sw Is Nothing Then sw.Close()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' An die Datei wird die Datensätze angehängt.
    ''' </summary>
    ''' <param name="FileName">Datei Name an den die Daten angehängt werden.</param>
    ''' <param name="logData">Daten</param>
    Public Sub GenerateData(ByVal FileName As String, ByVal logData As List(Of IxlaVia.CP11.LoggEntry))
        Dim RecCnt As Integer = 1
        Dim file As IO.StreamWriter = Nothing
        Try
            Dim Line As String
            ' AppendText adds after the [#D] line written by GenerateHeader.
            file = IO.File.AppendText(FileName)
            For Each LogR As IxlaVia.CP11.LoggEntry In logData
                ' Entries stamped 2050-01-01 or later are skipped and produce no row.
                If LogR.TimeStamp >= New DateTime(2050, 1, 1) Then Continue For
                ' Both formats follow the current culture, so the date and time layout depends on
                ' the machine.
                Line = Format(LogR.TimeStamp, "Short Date")
                Line &= vbTab
                Line &= Format(LogR.TimeStamp, "Long Time")
                Line &= vbTab

                ' Missing values are written as "--.-", here and in the next two columns.
                If Single.IsNaN(LogR.Humi) Then
                    Line &= "--.-"
                Else
                    Line &= Format(LogR.Humi, "0.00")

                End If
                Line &= vbTab
                ' With Unit "C" the value goes through (T - 32) / 1.8, so 68 becomes 20.00; any
                ' other unit is written unchanged.
                Dim Temper As Single = CSng(IIf(_CP11_Settings.Unit = AscW("C"c), (LogR.Temp - 32) / 1.8, LogR.Temp))
                ' If Celsius Convert.

                If Single.IsNaN(Temper) Then
                    Line &= "--.-"
                Else
                    Line &= Format(Temper, "0.00")

                End If
                Line &= vbTab
                If Single.IsNaN(LogR.CO2) Then
                    Line &= "--.-"
                Else
                    ' CO2 is written with no decimals.
                    Line &= Format(LogR.CO2, "0")

                End If

                file.WriteLine(Line)
            Next
            file.Flush()
            file.Close()

        Catch ex As Exception
            ' Unlike GenerateHeader, errors are only logged here and not rethrown, so the viewer
            ' still opens after a failed data write.
            Event_Logg(ex.Message, ex.StackTrace)
            ' Closed here too, so a failed write does not keep the file locked.
            If Not file Is Nothing Then file.Close()
        End Try
    End Sub
    Private Function LNG(ByVal TextConst As String) As String
        ' Every text the user sees goes through this lookup, keyed by the whole constant, prefix
        ' included.
        Return frmAzDevices.LNG(TextConst)
    End Function

    Private Sub SetLinkLabelStatus(ByVal value As Boolean)
        ' Only link labels directly in Controls are reached here. The named ones are then set
        ' explicitly, so they change wherever they sit.
        For Each Ctrl As Control In Controls
            If TypeOf Ctrl Is LinkLabel Then Ctrl.Enabled = value
        Next

        SetLinkLabelsEnabled(value)
    End Sub

    Private Sub SetLinkLabelsEnabled(ByVal enable As Boolean)
        Me.llSetDescription.Enabled = enable
        Me.llUpdateTime.Enabled = enable
        Me.llSetInterval.Enabled = enable

        Me.llDownload.Enabled = enable
    End Sub

    Private Sub dtpInterval_ValueChanged(sender As Object, e As EventArgs) Handles dtpInterval.ValueChanged
        ' The interval is capped below five hours. Any value of 18000 s or more becomes 4*3600 +
        ' 59*60 + 59 = 17999 s (04:59:59). The ValueChanged event this raises stays under the
        ' limit, so it does not repeat.
        If dtpInterval.Value.TimeOfDay.TotalSeconds >= 5 * 60 * 60 Then
            dtpInterval.Value = New DateTime(2000, 1, 1).AddSeconds(4 * 60 * 60 + 59 * 60 + 60 - 1)
        End If
    End Sub

End Class
