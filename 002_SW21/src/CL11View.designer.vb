<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CL11View
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CL11View))
        Me.llSearchCL11 = New System.Windows.Forms.LinkLabel
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.txtDescriptionCl11 = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label17 = New System.Windows.Forms.Label
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.dtpIntervalCl11 = New System.Windows.Forms.DateTimePicker
        Me.Label21 = New System.Windows.Forms.Label
        Me.lblLoggCountCl11 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.lblTimeCL11 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.lblVersionCL11 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.cbPortsCL11 = New System.Windows.Forms.ComboBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnAbort = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.llChangeSerialCl11 = New System.Windows.Forms.LinkLabel
        Me.llUptateTimeCl11 = New System.Windows.Forms.LinkLabel
        Me.llStopCL11 = New System.Windows.Forms.LinkLabel
        Me.llChangeIntervallCl11 = New System.Windows.Forms.LinkLabel
        Me.llStartCL11 = New System.Windows.Forms.LinkLabel
        Me.llDownloadCl11 = New System.Windows.Forms.LinkLabel
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'llSearchCL11
        '
        Me.llSearchCL11.AutoSize = True
        Me.llSearchCL11.Location = New System.Drawing.Point(471, 40)
        Me.llSearchCL11.Name = "llSearchCL11"
        Me.llSearchCL11.Size = New System.Drawing.Size(84, 13)
        Me.llSearchCL11.TabIndex = 264
        Me.llSearchCL11.TabStop = True
        Me.llSearchCL11.Tag = "3"
        Me.llSearchCL11.Text = "$Gerät auslesen"
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.White
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(-1, 3)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(184, 344)
        Me.PictureBox3.TabIndex = 263
        Me.PictureBox3.TabStop = False
        '
        'txtDescriptionCl11
        '
        Me.txtDescriptionCl11.Location = New System.Drawing.Point(309, 105)
        Me.txtDescriptionCl11.MaxLength = 12
        Me.txtDescriptionCl11.Name = "txtDescriptionCl11"
        Me.txtDescriptionCl11.Size = New System.Drawing.Size(138, 20)
        Me.txtDescriptionCl11.TabIndex = 261
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(474, 310)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(144, 23)
        Me.Button1.TabIndex = 260
        Me.Button1.Tag = "29"
        Me.Button1.Text = "$Adjust"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.White
        Me.Label17.Location = New System.Drawing.Point(184, 315)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(120, 16)
        Me.Label17.TabIndex = 259
        Me.Label17.Tag = "26"
        Me.Label17.Text = "$Ref Value"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label17.Visible = False
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(309, 312)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(58, 20)
        Me.TextBox2.TabIndex = 258
        Me.TextBox2.Visible = False
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(184, 290)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(81, 13)
        Me.Label20.TabIndex = 257
        Me.Label20.Tag = "25"
        Me.Label20.Text = "$Humi Adjust"
        Me.Label20.Visible = False
        '
        'dtpIntervalCl11
        '
        Me.dtpIntervalCl11.CustomFormat = "HH:mm:ss"
        Me.dtpIntervalCl11.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpIntervalCl11.Location = New System.Drawing.Point(310, 215)
        Me.dtpIntervalCl11.Name = "dtpIntervalCl11"
        Me.dtpIntervalCl11.ShowUpDown = True
        Me.dtpIntervalCl11.Size = New System.Drawing.Size(137, 20)
        Me.dtpIntervalCl11.TabIndex = 253
        Me.dtpIntervalCl11.Value = New Date(2000, 1, 1, 0, 0, 0, 0)
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(184, 196)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(56, 13)
        Me.Label21.TabIndex = 252
        Me.Label21.Tag = "8"
        Me.Label21.Text = "$Loggen"
        '
        'lblLoggCountCl11
        '
        Me.lblLoggCountCl11.BackColor = System.Drawing.Color.White
        Me.lblLoggCountCl11.Location = New System.Drawing.Point(310, 241)
        Me.lblLoggCountCl11.Name = "lblLoggCountCl11"
        Me.lblLoggCountCl11.Size = New System.Drawing.Size(137, 16)
        Me.lblLoggCountCl11.TabIndex = 251
        Me.lblLoggCountCl11.Text = "-"
        Me.lblLoggCountCl11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.Color.White
        Me.Label25.Location = New System.Drawing.Point(184, 241)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(120, 16)
        Me.Label25.TabIndex = 250
        Me.Label25.Tag = "10"
        Me.Label25.Text = "$Anzahl Werte"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.Color.White
        Me.Label26.Location = New System.Drawing.Point(184, 217)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(120, 16)
        Me.Label26.TabIndex = 249
        Me.Label26.Tag = "9"
        Me.Label26.Text = "$Interval"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTimeCL11
        '
        Me.lblTimeCL11.BackColor = System.Drawing.Color.White
        Me.lblTimeCL11.Location = New System.Drawing.Point(310, 154)
        Me.lblTimeCL11.Name = "lblTimeCL11"
        Me.lblTimeCL11.Size = New System.Drawing.Size(137, 16)
        Me.lblTimeCL11.TabIndex = 248
        Me.lblTimeCL11.Text = "-"
        Me.lblTimeCL11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.Color.White
        Me.Label28.Location = New System.Drawing.Point(184, 154)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(120, 16)
        Me.Label28.TabIndex = 247
        Me.Label28.Tag = "7"
        Me.Label28.Text = "$RTC"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblVersionCL11
        '
        Me.lblVersionCL11.BackColor = System.Drawing.Color.White
        Me.lblVersionCL11.Location = New System.Drawing.Point(310, 130)
        Me.lblVersionCL11.Name = "lblVersionCL11"
        Me.lblVersionCL11.Size = New System.Drawing.Size(137, 16)
        Me.lblVersionCL11.TabIndex = 246
        Me.lblVersionCL11.Text = "-"
        Me.lblVersionCL11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.Color.White
        Me.Label30.Location = New System.Drawing.Point(184, 130)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(120, 16)
        Me.Label30.TabIndex = 245
        Me.Label30.Tag = "6"
        Me.Label30.Text = "$Version"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(184, 83)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(45, 13)
        Me.Label31.TabIndex = 244
        Me.Label31.Tag = "4"
        Me.Label31.Text = "$Gerät"
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.Color.White
        Me.Label32.Location = New System.Drawing.Point(184, 106)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(120, 16)
        Me.Label32.TabIndex = 243
        Me.Label32.Tag = "5"
        Me.Label32.Text = "$Serienummer"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.Color.White
        Me.Label33.Location = New System.Drawing.Point(184, 38)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(120, 16)
        Me.Label33.TabIndex = 242
        Me.Label33.Tag = "2"
        Me.Label33.Text = "$Com-Port"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbPortsCL11
        '
        Me.cbPortsCL11.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPortsCL11.FormattingEnabled = True
        Me.cbPortsCL11.Location = New System.Drawing.Point(309, 35)
        Me.cbPortsCL11.Name = "cbPortsCL11"
        Me.cbPortsCL11.Size = New System.Drawing.Size(138, 21)
        Me.cbPortsCL11.TabIndex = 241
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.btnAbort)
        Me.Panel1.Controls.Add(Me.ProgressBar1)
        Me.Panel1.Location = New System.Drawing.Point(214, 130)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(200, 100)
        Me.Panel1.TabIndex = 267
        Me.Panel1.Visible = False
        '
        'btnAbort
        '
        Me.btnAbort.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAbort.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAbort.Location = New System.Drawing.Point(27, 70)
        Me.btnAbort.Name = "btnAbort"
        Me.btnAbort.Size = New System.Drawing.Size(144, 23)
        Me.btnAbort.TabIndex = 41
        Me.btnAbort.Tag = "41"
        Me.btnAbort.Text = "$Abbrechen"
        Me.btnAbort.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.ForeColor = System.Drawing.Color.DodgerBlue
        Me.ProgressBar1.Location = New System.Drawing.Point(13, 35)
        Me.ProgressBar1.MarqueeAnimationSpeed = 200
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(172, 16)
        Me.ProgressBar1.TabIndex = 0
        Me.ProgressBar1.Value = 50
        '
        'llChangeSerialCl11
        '
        Me.llChangeSerialCl11.AutoSize = True
        Me.llChangeSerialCl11.Enabled = False
        Me.llChangeSerialCl11.Location = New System.Drawing.Point(471, 108)
        Me.llChangeSerialCl11.Name = "llChangeSerialCl11"
        Me.llChangeSerialCl11.Size = New System.Drawing.Size(47, 13)
        Me.llChangeSerialCl11.TabIndex = 271
        Me.llChangeSerialCl11.TabStop = True
        Me.llChangeSerialCl11.Tag = "12"
        Me.llChangeSerialCl11.Text = "$Ändern"
        '
        'llUptateTimeCl11
        '
        Me.llUptateTimeCl11.AutoSize = True
        Me.llUptateTimeCl11.Enabled = False
        Me.llUptateTimeCl11.Location = New System.Drawing.Point(471, 156)
        Me.llUptateTimeCl11.Name = "llUptateTimeCl11"
        Me.llUptateTimeCl11.Size = New System.Drawing.Size(73, 13)
        Me.llUptateTimeCl11.TabIndex = 268
        Me.llUptateTimeCl11.TabStop = True
        Me.llUptateTimeCl11.Tag = "11"
        Me.llUptateTimeCl11.Text = "$Aktualisieren"
        '
        'llStopCL11
        '
        Me.llStopCL11.AutoSize = True
        Me.llStopCL11.Enabled = False
        Me.llStopCL11.Location = New System.Drawing.Point(510, 196)
        Me.llStopCL11.Name = "llStopCL11"
        Me.llStopCL11.Size = New System.Drawing.Size(35, 13)
        Me.llStopCL11.TabIndex = 273
        Me.llStopCL11.TabStop = True
        Me.llStopCL11.Tag = "410"
        Me.llStopCL11.Text = "$Stop"
        '
        'llChangeIntervallCl11
        '
        Me.llChangeIntervallCl11.AutoSize = True
        Me.llChangeIntervallCl11.Enabled = False
        Me.llChangeIntervallCl11.Location = New System.Drawing.Point(471, 219)
        Me.llChangeIntervallCl11.Name = "llChangeIntervallCl11"
        Me.llChangeIntervallCl11.Size = New System.Drawing.Size(47, 13)
        Me.llChangeIntervallCl11.TabIndex = 269
        Me.llChangeIntervallCl11.TabStop = True
        Me.llChangeIntervallCl11.Tag = "12"
        Me.llChangeIntervallCl11.Text = "$Ändern"
        '
        'llStartCL11
        '
        Me.llStartCL11.AutoSize = True
        Me.llStartCL11.Enabled = False
        Me.llStartCL11.Location = New System.Drawing.Point(471, 196)
        Me.llStartCL11.Name = "llStartCL11"
        Me.llStartCL11.Size = New System.Drawing.Size(35, 13)
        Me.llStartCL11.TabIndex = 272
        Me.llStartCL11.TabStop = True
        Me.llStartCL11.Tag = "409"
        Me.llStartCL11.Text = "$Start"
        '
        'llDownloadCl11
        '
        Me.llDownloadCl11.AutoSize = True
        Me.llDownloadCl11.Enabled = False
        Me.llDownloadCl11.Location = New System.Drawing.Point(471, 243)
        Me.llDownloadCl11.Name = "llDownloadCl11"
        Me.llDownloadCl11.Size = New System.Drawing.Size(61, 13)
        Me.llDownloadCl11.TabIndex = 270
        Me.llDownloadCl11.TabStop = True
        Me.llDownloadCl11.Tag = "13"
        Me.llDownloadCl11.Text = "$Download"
        '
        'CL11View
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.llChangeSerialCl11)
        Me.Controls.Add(Me.llUptateTimeCl11)
        Me.Controls.Add(Me.llStopCL11)
        Me.Controls.Add(Me.llChangeIntervallCl11)
        Me.Controls.Add(Me.llStartCL11)
        Me.Controls.Add(Me.llDownloadCl11)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.llSearchCL11)
        Me.Controls.Add(Me.txtDescriptionCl11)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.dtpIntervalCl11)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.lblLoggCountCl11)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.lblTimeCL11)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.lblVersionCL11)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.cbPortsCL11)
        Me.Controls.Add(Me.PictureBox3)
        Me.Name = "CL11View"
        Me.Size = New System.Drawing.Size(629, 361)
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents llSearchCL11 As System.Windows.Forms.LinkLabel
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents txtDescriptionCl11 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents dtpIntervalCl11 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents lblLoggCountCl11 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents lblTimeCL11 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents lblVersionCL11 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents cbPortsCL11 As System.Windows.Forms.ComboBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnAbort As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents llChangeSerialCl11 As System.Windows.Forms.LinkLabel
    Friend WithEvents llUptateTimeCl11 As System.Windows.Forms.LinkLabel
    Friend WithEvents llStopCL11 As System.Windows.Forms.LinkLabel
    Friend WithEvents llChangeIntervallCl11 As System.Windows.Forms.LinkLabel
    Friend WithEvents llStartCL11 As System.Windows.Forms.LinkLabel
    Friend WithEvents llDownloadCl11 As System.Windows.Forms.LinkLabel

End Class
