Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CP11View
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.btnAdjustCP11 = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtRefCP11 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.dtpInterval = New System.Windows.Forms.DateTimePicker()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.lblLoggCount = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cbPortsCP11 = New System.Windows.Forms.ComboBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnAbort = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.llSetDescription = New System.Windows.Forms.LinkLabel()
        Me.llUpdateTime = New System.Windows.Forms.LinkLabel()
        Me.llSetInterval = New System.Windows.Forms.LinkLabel()
        Me.llDownload = New System.Windows.Forms.LinkLabel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(471, 40)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(84, 13)
        Me.LinkLabel1.TabIndex = 262
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Tag = "3"
        Me.LinkLabel1.Text = "$Gerät auslesen"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Gainsboro
        Me.PictureBox1.Image = My.Resources.Resources.CP11_167x355
        Me.PictureBox1.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(166, 344)
        Me.PictureBox1.TabIndex = 261
        Me.PictureBox1.TabStop = False
        '
        'txtDescription
        '
        Me.txtDescription.Location = New System.Drawing.Point(309, 105)
        Me.txtDescription.MaxLength = 12
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(138, 20)
        Me.txtDescription.TabIndex = 259
        '
        'btnAdjustCP11
        '
        Me.btnAdjustCP11.Location = New System.Drawing.Point(474, 310)
        Me.btnAdjustCP11.Name = "btnAdjustCP11"
        Me.btnAdjustCP11.Size = New System.Drawing.Size(144, 23)
        Me.btnAdjustCP11.TabIndex = 258
        Me.btnAdjustCP11.Tag = "29"
        Me.btnAdjustCP11.Text = "$Adjust"
        Me.btnAdjustCP11.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.White
        Me.Label14.Location = New System.Drawing.Point(184, 315)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(120, 16)
        Me.Label14.TabIndex = 257
        Me.Label14.Tag = "26"
        Me.Label14.Text = "$Ref Value"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtRefCP11
        '
        Me.txtRefCP11.Location = New System.Drawing.Point(309, 312)
        Me.txtRefCP11.Name = "txtRefCP11"
        Me.txtRefCP11.Size = New System.Drawing.Size(58, 20)
        Me.txtRefCP11.TabIndex = 256
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(184, 290)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(81, 13)
        Me.Label15.TabIndex = 255
        Me.Label15.Tag = "25"
        Me.Label15.Text = "$Humi Adjust"
        '
        'dtpInterval
        '
        Me.dtpInterval.CustomFormat = "HH:mm:ss"
        Me.dtpInterval.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpInterval.Location = New System.Drawing.Point(310, 215)
        Me.dtpInterval.Name = "dtpInterval"
        Me.dtpInterval.ShowUpDown = True
        Me.dtpInterval.Size = New System.Drawing.Size(137, 20)
        Me.dtpInterval.TabIndex = 251
        Me.dtpInterval.Value = New Date(2000, 1, 1, 0, 0, 0, 0)
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(184, 196)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(56, 13)
        Me.Label23.TabIndex = 250
        Me.Label23.Tag = "8"
        Me.Label23.Text = "$Loggen"
        '
        'lblLoggCount
        '
        Me.lblLoggCount.BackColor = System.Drawing.Color.White
        Me.lblLoggCount.Location = New System.Drawing.Point(310, 241)
        Me.lblLoggCount.Name = "lblLoggCount"
        Me.lblLoggCount.Size = New System.Drawing.Size(137, 16)
        Me.lblLoggCount.TabIndex = 249
        Me.lblLoggCount.Text = "-"
        Me.lblLoggCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.Color.White
        Me.Label22.Location = New System.Drawing.Point(184, 241)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(120, 16)
        Me.Label22.TabIndex = 248
        Me.Label22.Tag = "10"
        Me.Label22.Text = "$Anzahl Werte"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.White
        Me.Label19.Location = New System.Drawing.Point(184, 217)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(120, 16)
        Me.Label19.TabIndex = 247
        Me.Label19.Tag = "9"
        Me.Label19.Text = "$Interval"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTime
        '
        Me.lblTime.BackColor = System.Drawing.Color.White
        Me.lblTime.Location = New System.Drawing.Point(310, 154)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(137, 16)
        Me.lblTime.TabIndex = 246
        Me.lblTime.Text = "-"
        Me.lblTime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.White
        Me.Label18.Location = New System.Drawing.Point(184, 154)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(120, 16)
        Me.Label18.TabIndex = 245
        Me.Label18.Tag = "7"
        Me.Label18.Text = "$RTC"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblVersion
        '
        Me.lblVersion.BackColor = System.Drawing.Color.White
        Me.lblVersion.Location = New System.Drawing.Point(310, 130)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(137, 16)
        Me.lblVersion.TabIndex = 244
        Me.lblVersion.Text = "-"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.White
        Me.Label16.Location = New System.Drawing.Point(184, 130)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(120, 16)
        Me.Label16.TabIndex = 243
        Me.Label16.Tag = "6"
        Me.Label16.Text = "$Version"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(184, 83)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(45, 13)
        Me.Label13.TabIndex = 242
        Me.Label13.Tag = "4"
        Me.Label13.Text = "$Gerät"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.White
        Me.Label12.Location = New System.Drawing.Point(184, 106)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(120, 16)
        Me.Label12.TabIndex = 241
        Me.Label12.Tag = "5"
        Me.Label12.Text = "$Serienummer"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(184, 38)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(120, 16)
        Me.Label11.TabIndex = 240
        Me.Label11.Tag = "2"
        Me.Label11.Text = "$Com-Port"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbPortsCP11
        '
        Me.cbPortsCP11.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPortsCP11.FormattingEnabled = True
        Me.cbPortsCP11.Location = New System.Drawing.Point(309, 35)
        Me.cbPortsCP11.Name = "cbPortsCP11"
        Me.cbPortsCP11.Size = New System.Drawing.Size(138, 21)
        Me.cbPortsCP11.TabIndex = 239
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
        Me.Panel1.TabIndex = 263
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
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'llSetDescription
        '
        Me.llSetDescription.AutoSize = True
        Me.llSetDescription.Enabled = False
        Me.llSetDescription.Location = New System.Drawing.Point(471, 108)
        Me.llSetDescription.Name = "llSetDescription"
        Me.llSetDescription.Size = New System.Drawing.Size(47, 13)
        Me.llSetDescription.TabIndex = 267
        Me.llSetDescription.TabStop = True
        Me.llSetDescription.Tag = "12"
        Me.llSetDescription.Text = "$Ändern"
        '
        'llUpdateTime
        '
        Me.llUpdateTime.AutoSize = True
        Me.llUpdateTime.Enabled = False
        Me.llUpdateTime.Location = New System.Drawing.Point(471, 156)
        Me.llUpdateTime.Name = "llUpdateTime"
        Me.llUpdateTime.Size = New System.Drawing.Size(73, 13)
        Me.llUpdateTime.TabIndex = 264
        Me.llUpdateTime.TabStop = True
        Me.llUpdateTime.Tag = "11"
        Me.llUpdateTime.Text = "$Aktualisieren"
        '
        'llSetInterval
        '
        Me.llSetInterval.AutoSize = True
        Me.llSetInterval.Enabled = False
        Me.llSetInterval.Location = New System.Drawing.Point(471, 219)
        Me.llSetInterval.Name = "llSetInterval"
        Me.llSetInterval.Size = New System.Drawing.Size(47, 13)
        Me.llSetInterval.TabIndex = 265
        Me.llSetInterval.TabStop = True
        Me.llSetInterval.Tag = "12"
        Me.llSetInterval.Text = "$Ändern"
        '
        'llDownload
        '
        Me.llDownload.AutoSize = True
        Me.llDownload.Enabled = False
        Me.llDownload.Location = New System.Drawing.Point(471, 243)
        Me.llDownload.Name = "llDownload"
        Me.llDownload.Size = New System.Drawing.Size(61, 13)
        Me.llDownload.TabIndex = 266
        Me.llDownload.TabStop = True
        Me.llDownload.Tag = "13"
        Me.llDownload.Text = "$Download"
        '
        'CP11View
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.llSetDescription)
        Me.Controls.Add(Me.llUpdateTime)
        Me.Controls.Add(Me.llSetInterval)
        Me.Controls.Add(Me.llDownload)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.btnAdjustCP11)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtRefCP11)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.dtpInterval)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.lblLoggCount)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.cbPortsCP11)
        Me.Name = "CP11View"
        Me.Size = New System.Drawing.Size(635, 363)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents btnAdjustCP11 As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtRefCP11 As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents dtpInterval As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents lblLoggCount As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cbPortsCP11 As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnAbort As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents llSetDescription As System.Windows.Forms.LinkLabel
    Friend WithEvents llUpdateTime As System.Windows.Forms.LinkLabel
    Friend WithEvents llSetInterval As System.Windows.Forms.LinkLabel
    Friend WithEvents llDownload As System.Windows.Forms.LinkLabel

End Class
