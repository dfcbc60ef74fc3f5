' Provides a Windows Forms panel for a CL11 data logger on a serial port. It finds or selects the
' port, reads the device's version, identifier, clock and logging settings, writes the name, clock
' and interval, and starts, stops or downloads recordings. The IxlaVia.CL11 object made in the
' constructor is the only link to the device. ReadCL11 and StartDownloadCl11 fill the cached
' description, version and settings fields that the link handlers, the file writers and the
' progress handler read later. A download runs ReadLoggData on a worker thread, and its
' DownloadProgress events are passed back to the UI thread; when it finishes, the header file is
' written, the records are appended and the file is shown.
Imports System.IO

Public Class CL11View
    Inherits System.Windows.Forms.UserControl

#Region "Vars"
    ''' <summary>
    ''' Created only at runtime, so in the designer it stays Nothing and every handler that uses it
    ''' assumes a running form.
    ''' </summary>
    Private _DesktopDevice As IxlaVia.CL11
    Private _CL11_Description As String
    Private _CL11_Version As String
    ''' <summary>
    ''' Filled by ReadCL11 or StartDownloadCl11 and read by the interval links, the progress handler
    ''' and both file writers; it stays Nothing until a read succeeds.
    ''' </summary>
    Private _CL11_Settings As IxlaVia.CL11.LoggSettings
    ''' <summary>
    ''' Local copy of the device clock; Timer1_Tick moves it forward itself instead of asking the
    ''' device again.
    ''' </summary>
    Private _CL11Time As DateTime
    Private _DownloadFileName As String
    ''' <summary>
    ''' Set by the Abort button and checked by the progress handler on the UI thread; the Download
    ''' link clears it before each new download.
    ''' </summary>
    Private _AbortDownload As Boolean
    Private _DownloadThread As System.Threading.Thread
#End Region

#Region "Properties and ComboBox Data Types"

    ''' <summary>
    ''' Combo box item that pairs a shown text with a port number; ToString returns Name, so the
    ''' combo box shows only the text.
    ''' </summary>
    Private Class NameValue

        Private _Name As String, _Value As Integer


        Public Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)

                _Name = value
            End Set
        End Property

        Public Property Value() As Integer
            Get
                Return _Value
            End Get
            Set(ByVal value As Integer)

                _Value = value
            End Set
        End Property

        Public Sub New(ByVal name As String, ByVal value As Integer)

            Me.Name = name
            Me.Value = value
        End Sub

        Public Overrides Function ToString() As String

            Return Name
        End Function
    End Class

#End Region

    ''' <summary>
    ''' In design mode no device object is made and no event is hooked, so the designer never opens
    ''' a serial port.
    ''' </summary>
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        If Not Me.DesignMode Then
            _DesktopDevice = New IxlaVia.CL11
            AddHandler _DesktopDevice.DownloadProgress, AddressOf DownloadProgressCL11
        End If
    End Sub

    Private Sub CL11View_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Me.DesignMode Then
            ' Index 0 is always the Auto entry, so a fresh panel starts in search mode.
            FillComPortsComboBox()
            If cbPortsCL11.Items.Count > 0 Then
                cbPortsCL11.SelectedIndex = 0
            End If
        End If
    End Sub

    '************************************************************************
    'Com-Port
    '************************************************************************
#Region "Com-Ports"
    Private Sub cbPortsCL11_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPortsCL11.DropDown
        FillComPortsComboBox()
    End Sub

    Private Sub FillComPortsComboBox()
        Dim PortNummer, FormalPort As String

        ' Kept before Clear so the user's choice lasts over a refill.
        Dim selected As Integer = cbPortsCL11.SelectedIndex

        cbPortsCL11.Items.Clear()
        Dim ComPorts As New List(Of String)

        For Each PortNummer In IxlaVia.RS232.GetPortAdressses()
            ComPorts.Add(PortNummer)
        Next
        ' This is a plain string sort, so "COM10" comes before "COM2".
        ComPorts.Sort()

        ' Entry 0 has the value 0 and means "search all ports"; the click handler and SearchCl11
        ' both rely on it being first.
        cbPortsCL11.Items.Add(New NameValue(frmAzDevices.LNG("$014Auto"), 0))
        For Each FormalPort In ComPorts
            ' The value is the number after "COM", e.g. "COM3" gives 3, which is what the device's
            ' Comport property takes.
            cbPortsCL11.Items.Add(New NameValue(FormalPort, CInt(FormalPort.Replace("COM", ""))))
        Next
        ' The clamp keeps the old index valid when fewer ports exist now: an old index of 5 with 3
        ' items gives 2. An old index of -1 stays -1, which leaves nothing selected.
        cbPortsCL11.SelectedIndex = Math.Min(cbPortsCL11.Items.Count - 1, selected)
    End Sub
#End Region

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Adds one second per tick, so the shown time only stays right while the timer fires once
        ' a second.
        _CL11Time = _CL11Time.AddSeconds(1)
        lblTimeCL11.Text = _CL11Time.ToString
    End Sub

    Private Sub SearchCl11()
        Try
            FillComPortsComboBox()

            Dim i As Integer, com As Integer, Value As String
            ' Starts at 1 to skip the Auto entry. Each port is tried in the sorted order, and the
            ' first one that gives a non-empty version wins.
            For i = 1 To cbPortsCL11.Items.Count - 1
                com = cbPortsCL11.Items(i).value
                _DesktopDevice.Comport = com
                Value = _DesktopDevice.ReadVersion
                ' An empty or Nothing reply compares as not greater than "", so a silent port is
                ' passed over.
                If Value > "" Then
                    cbPortsCL11.SelectedIndex = i
                    ReadCL11()
                    Return
                End If
            Next

            ' Reached only when no port answered.
            Dim frmNoDevice As New frmDeviceNotFound
            frmNoDevice.ShowDialog()
            frmNoDevice.Dispose()
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub ReadCL11()
        ' Placeholders are shown first, so a failed read leaves "-" rather than data from an
        ' earlier device.
        txtDescriptionCl11.Text = ""
        lblVersionCL11.Text = "-"
        lblTimeCL11.Text = "-"
        lblLoggCountCl11.Text = "-"

        ' Stopped so the clock does not tick on a stale value while the new one is read; it
        ' restarts only if a valid clock comes back.
        Timer1.Stop()

        _CL11_Version = _DesktopDevice.ReadVersion()
        If _CL11_Version = "" Then
            ' One retry; a version that is still empty counts as a communication error, and the
            ' rest of the read is skipped.
            _CL11_Version = _DesktopDevice.ReadVersion()
        End If


        If _CL11_Version = "" Then
            MsgBox(frmAzDevices.LNG("$100Kommunikationsfehler"))
            Exit Sub
        End If
        _CL11_Description = _DesktopDevice.ReadIdentifier()
        _CL11_Settings = _DesktopDevice.ReadLoggSettings()

        txtDescriptionCl11.Text = _CL11_Description
        lblVersionCL11.Text = _CL11_Version

        _CL11Time = _DesktopDevice.ReadClock()

        ' A clock at or before 1 January 2000 is taken as not set; it is shown but not advanced.
        If _CL11Time > New Date(2000, 1, 1) Then Timer1.Start()

        lblTimeCL11.Text = _CL11Time.ToString

        ' Without settings, the device links stay disabled. Those handlers read
        ' _CL11_Settings.Unit, so they depend on this step.
        If Not _CL11_Settings Is Nothing Then
            ' The picker holds a time of day, so the interval is added to a fixed date. For
            ' example, an interval of 00:10:00 shows as 00:10:00 on that day.
            Me.dtpIntervalCl11.Value = New DateTime(2000, 1, 1).Add(_CL11_Settings.Interval)
            lblLoggCountCl11.Text = _CL11_Settings.RecordCount
            SetLinkLabelsEnabled(True)
        End If

    End Sub

    Private Sub StartDownloadCl11()
        Try
            Dim FileDialog As New SaveFileDialog()
            FileDialog.AddExtension = True
            FileDialog.DefaultExt = "XLS"
            FileDialog.Filter = frmAzDevices.LNG("$101LoggDatei") + " (*.XLS)|*.XLS"

            If FileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                _DownloadFileName = FileDialog.FileName

                ' Read again here because GenerateHeader writes these cached values, and the
                ' device may have changed since the last ReadCL11.
                _CL11_Description = _DesktopDevice.ReadIdentifier()
                _CL11_Version = _DesktopDevice.ReadVersion()
                _CL11_Settings = _DesktopDevice.ReadLoggSettings()
                If _CL11_Description = "" Or _CL11_Version = "" Or _CL11_Settings Is Nothing Then
                    MsgBox(frmAzDevices.LNG("$100Kommunikationsfehler"))
                Else
                    Panel1.Visible = True
                    SetLinkLabelStatus(False)
                    ' ReadLoggData runs on a new thread and reports through DownloadProgress; the
                    ' record count passed in also becomes the progress bar maximum later.
                    _DownloadThread = New Threading.Thread(AddressOf _DesktopDevice.ReadLoggData)
                    _DownloadThread.Start(_CL11_Settings.RecordCount)

                End If

            Else
                'cancel clicked

            End If
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try

    End Sub

#Region "ProgressButtons"
    Private Sub llSearchCL11_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llSearchCL11.LinkClicked
        Try
            ' Index 0 is the Auto entry and starts a scan; any other entry gives its port number
            ' to the device directly.
            If cbPortsCL11.SelectedIndex = 0 Then
                SearchCl11()
                Exit Sub
            End If

            _DesktopDevice.Comport = cbPortsCL11.SelectedItem.Value
            ReadCL11()
        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub llChangeSerialCl11_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llChangeSerialCl11.LinkClicked
        Dim value As String
        ' An empty reply from the write is the only failure signal checked here.
        value = _DesktopDevice.WriteIdentifier(txtDescriptionCl11.Text)
        If value = "" Then
            MsgBox(frmAzDevices.LNG("$100Kommunikationsfehler"))
        End If
    End Sub

    Private Sub llUptateTimeCl11_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llUptateTimeCl11.LinkClicked
        If MsgBox(frmAzDevices.LNG("$106Zeit aktualisieren?"), MsgBoxStyle.YesNoCancel) = MsgBoxResult.Yes Then
            ' Shows the time the device gives back, not the PC time that was sent; a running
            ' Timer1 keeps ticking from this new value.
            _CL11Time = _DesktopDevice.WriteClock(Now)
            lblTimeCL11.Text = _CL11Time.ToString
        End If
    End Sub

    Private Sub llChangeIntervallCl11_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llChangeIntervallCl11.LinkClicked
        ' NoStart writes the interval and unit without starting a recording; the unit is taken
        ' from the last settings read.
        _DesktopDevice.WriteInterval(Me.dtpIntervalCl11.Value.TimeOfDay, _CL11_Settings.Unit, IxlaVia.CL11.StartMode.NoStart)
    End Sub

    Private Sub llStartCL11_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llStartCL11.LinkClicked
        Dim ask As MsgBoxResult
        ' Yes clears the memory and starts, No starts and keeps the stored records, and Cancel
        ' sends nothing.
        ask = MsgBox(frmAzDevices.LNG("$408Memory Löschen?"), MsgBoxStyle.YesNoCancel)

        If ask = MsgBoxResult.Yes Then
            _DesktopDevice.WriteInterval(Me.dtpIntervalCl11.Value.TimeOfDay, _CL11_Settings.Unit, IxlaVia.CL11.StartMode.StartAndClear)
        ElseIf ask = MsgBoxResult.No Then
            _DesktopDevice.WriteInterval(Me.dtpIntervalCl11.Value.TimeOfDay, _CL11_Settings.Unit, IxlaVia.CL11.StartMode.Start)
        End If
    End Sub

    Private Sub llStopCL11_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llStopCL11.LinkClicked
        _DesktopDevice.StopLogging()
    End Sub

    Private Sub llDownloadCl11_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llDownloadCl11.LinkClicked
        ProgressBar1.Value = 0
        ' Reset before the download starts, or an earlier abort would end the new download at its
        ' first progress event.
        _AbortDownload = False
        StartDownloadCl11()
    End Sub

    Private Sub btnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        ' The flag is set as well as telling the device to stop, so the next progress event hides
        ' the panel and turns the links back on.
        _DesktopDevice.AbortDownload()
        _AbortDownload = True
    End Sub

    ''' <summary>
    ''' For callers outside the control; it does not set the flag, so the panel is restored only by
    ''' the device's own events.
    ''' </summary>
    Public Sub AbortDownload()
        _DesktopDevice.AbortDownload()
    End Sub
#End Region

    '**********************************************
    'Download Data
    '**********************************************
#Region "Download"
    Public Delegate Sub DownloadDelagatCl11(ByVal sender As Object, ByVal e As IxlaVia.CL11.DownloadEventArgs)

    Private Sub DownloadProgressCL11(ByVal sender As Object, ByVal e As IxlaVia.CL11.DownloadEventArgs)
        ' Events come from the download thread. Invoke calls this method again on the UI thread
        ' and waits for it, so the worker is blocked while the UI updates.
        If Me.InvokeRequired Then
            Dim d As New DownloadDelagatCl11(AddressOf DownloadProgressCL11)
            Me.Invoke(d, New Object() {sender, e})
        Else
            ' A progress of -1 means the download failed; the panel closes and no file is written.
            If e.Progress = -1 Then
                Panel1.Visible = False
                SetLinkLabelStatus(True)
                MsgBox(LNG("$105Download fehler"), MsgBoxStyle.Exclamation)
                Return
            End If

            If _AbortDownload Then
                Panel1.Visible = False
                SetLinkLabelStatus(True)
                Return
            End If

            ProgressBar1.Maximum = _CL11_Settings.RecordCount
            ' Clamped so a count above the stored record count cannot push past Maximum. With 100
            ' records and progress 105, the value is 100.
            ProgressBar1.Value = Math.Min(ProgressBar1.Maximum, e.Progress)

            ' A non-Nothing Result marks the last event, which carries all entries.
            If Not e.Result Is Nothing Then
                Panel1.Visible = False
                SetLinkLabelStatus(True)
                ' The order matters. GenerateHeader overwrites the file and ends with the [#D]
                ' marker, then GenerateDataCL11 appends the records after it. A header that
                ' cannot be written ends the download with its error message, and nothing is
                ' appended or shown.
                Try
                    GenerateHeader(_DownloadFileName)
                    GenerateDataCL11(_DownloadFileName, e.Result)
                    Dim frmViewData As New frmViewData(_DownloadFileName)
                    If Not frmViewData Is Nothing Then
                        frmViewData.Show()
                    End If
                Catch ex As Exception
                    MsgBox(LNG("$105Download fehler"), MsgBoxStyle.Exclamation)
                End Try

                Return
            End If
        End If
    End Sub

    Public Sub GenerateHeader(ByVal FileName As String)
        Dim swr As StreamWriter = Nothing
        Try
            Dim ShortName As String
            Dim lFile As FileInfo
            Dim textdata As String

            Dim FileParts As String() = FileName.Split("\"c)
            ' Only the part after the last backslash goes into the file; for example,
            ' "C:\Data\run.xls" gives "run.xls".
            ShortName = FileParts(FileParts.Length - 1)

            lFile = New FileInfo(FileName)
            If lFile.Exists Then
                ' Clears attributes such as read-only so the StreamWriter below can overwrite an
                ' existing file.
                lFile.Attributes = FileAttributes.Normal
            End If

            ' False truncates the file; the system's default ANSI code page is used for the text.
            swr = New StreamWriter(FileName, False, System.Text.Encoding.Default)

            swr.WriteLine("[#I]" & LNG("$200Gerätebeschreibung"))
            swr.WriteLine(_CL11_Description)
            swr.WriteLine()

            swr.WriteLine("[#S]" & LNG("$201Geräte Info"))
            swr.WriteLine(LNG("$202Version") & " = " & _CL11_Version)
            ' The serial number field always holds the fixed text "CL11", not a value read from
            ' the device.
            swr.WriteLine(LNG("$203Serienummmer") & " = " & "CL11")
            swr.WriteLine(LNG("$204Dateiname") & " = " & ShortName)
            swr.WriteLine(LNG("$205Intervall") & " = " & _CL11_Settings.Interval.ToString)
            swr.WriteLine()

            swr.WriteLine("[#1]")
            swr.WriteLine(LNG("$206Feuchte") & " = %rh")
            swr.WriteLine(LNG("$207Alarm unten") & " = -.-")
            swr.WriteLine(LNG("$208Alarn oben") & " = -.-")
            swr.WriteLine()

            swr.WriteLine("[#2]")
            ' The unit sign follows the device setting; GenerateDataCL11 uses the same setting to
            ' decide whether values are converted.
            swr.WriteLine(LNG("$209Temperatur") & " = " & IIf(_CL11_Settings.Unit = IxlaVia.CL11.TempUnit.Celcius, "°C", "°F"))
            swr.WriteLine(LNG("$207Alarm unten") & " = -.-")
            swr.WriteLine(LNG("$208Alarn oben") & " = -.-")
            swr.WriteLine()

            swr.WriteLine("[#3]")
            swr.WriteLine(LNG("$212CO2 = PPM"))
            swr.WriteLine(LNG("$207Alarm unten") & " = -.-")
            swr.WriteLine(LNG("$208Alarn oben") & " = -.-")
            swr.WriteLine()

            swr.WriteLine("[#4]")
            swr.WriteLine(LNG("$411Temperatur") & " = " & IIf(_CL11_Settings.Unit = IxlaVia.CL11.TempUnit.Celcius, "°C", "°F"))
            swr.WriteLine(LNG("$207Alarm unten") & " = -.-")
            swr.WriteLine(LNG("$208Alarn oben") & " = -.-")
            swr.WriteLine()

            swr.WriteLine("[#H]")

            ' The column order is date, time, humidity, temperature, CO2 and the second
            ' temperature, and it must match the field order that GenerateDataCL11 writes on each
            ' line.
            textdata = LNG("$210Datum") & vbTab & LNG("$211Zeit") & vbTab
            textdata = textdata & LNG("$206Feuchte") & vbTab
            textdata = textdata & LNG("$209Temperatur") & vbTab
            textdata = textdata & LNG("$213CO2") & vbTab
            textdata = textdata & LNG("$411Temperatur")
            swr.WriteLine(textdata)
            swr.WriteLine()

            '***************************************************
            'Write Data
            '***************************************************


            swr.WriteLine("[#D]")
            swr.Close()


        Catch ex As Exception
            Event_Logg(ex.Message, ex.StackTrace)
            ' The file is released, and the caller learns that the header is missing.
            If Not swr Is Nothing Then swr.Close()
            Throw
        End Try

    End Sub

    Private Sub SetLinkLabelStatus(ByVal value As Boolean)
        ' Me.Controls holds only direct children, so links inside containers are missed here; the
        ' six device links are therefore also set by name below.
        For Each ct As Control In Me.Controls
            If TypeOf ct Is LinkLabel Then ct.Enabled = value
        Next

        'Special Cases
        SetLinkLabelsEnabled(value)
    End Sub

    ''' <summary>
    ''' Also called by ReadCL11, so the device links are only turned on once settings have been
    ''' read.
    ''' </summary>
    Private Sub SetLinkLabelsEnabled(ByVal enable As Boolean)
        llChangeSerialCl11.Enabled = enable
        llUptateTimeCl11.Enabled = enable
        llStopCL11.Enabled = enable
        llStartCL11.Enabled = enable
        llChangeIntervallCl11.Enabled = enable
        llDownloadCl11.Enabled = enable
    End Sub

    Public Sub GenerateDataCL11(ByVal FileName As String, ByVal logData As List(Of IxlaVia.CL11.LoggEntry))
        Dim lineCounter As Integer = 1
        Dim swr As StreamWriter = Nothing

        Try
            Dim textdata As String
            Dim LineEntry As IxlaVia.CL11.LoggEntry
            Dim tempValue As Single, tempTex As Single

            ' Appends after the [#D] marker that GenerateHeader wrote; calling this without the
            ' header first gives a file with no sections.
            swr = File.AppendText(FileName)

            For Each LineEntry In logData
                ' Entries stamped 1 January 2050 or later are skipped and do not make a line.
                If LineEntry.TimeStamp >= #1/1/2050# Then GoTo Weitermachen2
                ' Both date and time use the current culture's formats, so the file's text depends
                ' on the PC's regional settings.
                textdata = Format(LineEntry.TimeStamp, "Short Date")
                textdata = textdata & vbTab
                textdata = textdata & Format(LineEntry.TimeStamp, "Long Time")
                textdata = textdata & vbTab

                'Humi
                If Single.IsNaN(LineEntry.Humi) Then
                    textdata = textdata & "--.-"
                Else
                    textdata = textdata & Format(LineEntry.Humi, "0.00")
                End If
                textdata = textdata & vbTab

                'Temp
                tempValue = IIf(_CL11_Settings.Unit = IxlaVia.CL11.TempUnit.Celcius, (LineEntry.Temp - 32) / 1.8, LineEntry.Temp)

                If Single.IsNaN(tempValue) Then
                    textdata = textdata & "--.-"
                Else
                    textdata = textdata & Format(tempValue, "0.00")
                End If
                textdata = textdata & vbTab

                'CO2
                If Single.IsNaN(LineEntry.CO2) Then
                    textdata = textdata & "--.-"
                Else
                    ' CO2 is written without decimals, e.g. 612.4 becomes "612".
                    textdata = textdata & Format(LineEntry.CO2, "0")
                End If
                textdata = textdata & vbTab

                'Tex
                tempTex = IIf(_CL11_Settings.Unit = IxlaVia.CL11.TempUnit.Celcius, (LineEntry.Tex - 32) / 1.8, LineEntry.Tex)
                If Single.IsNaN(tempTex) Then
                    textdata = textdata & "--.-"
                Else
                    textdata = textdata & Format(tempTex, "0.00")
                End If

                swr.WriteLine(textdata)
Weitermachen2:
            Next

            swr.Flush()
            swr.Close()
        Catch ex As Exception
            ' Errors are logged and not rethrown, so the caller goes on and opens the viewer on
            ' whatever part of the file was written.
            Event_Logg(ex.Message, ex.StackTrace)
            ' Closed here too, so a failed write does not keep the file locked.
            If Not swr Is Nothing Then swr.Close()
        End Try


    End Sub
#End Region

    ''' <summary>
    ''' Passes text keys on to the shared translation routine on frmAzDevices.
    ''' </summary>
    Private Function LNG(ByVal TextConst As String) As String
        Return frmAzDevices.LNG(TextConst)
    End Function

    Private Sub dtpIntervalCl11_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpIntervalCl11.ValueChanged
        Dim Value As DateTime = dtpIntervalCl11.Value

        ' The interval is capped below five hours. Setting Value raises this event again, but
        ' 04:59:59 (17999 s) is under the limit, so it does not loop; for example, 05:30:00
        ' becomes 04:59:59.
        If Value.TimeOfDay.TotalSeconds >= 5 * 60 * 60 Then
            dtpIntervalCl11.Value = New DateTime(2000, 1, 1).AddSeconds((5 * 60 * 60) - 1)
        End If
    End Sub
End Class
