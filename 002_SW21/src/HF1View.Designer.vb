<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HF1View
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
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cbPortsHf1 = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtHumiHi = New System.Windows.Forms.TextBox()
        Me.txtHumiLow = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtTempHi = New System.Windows.Forms.TextBox()
        Me.txtTempLow = New System.Windows.Forms.TextBox()
        Me.cbRange = New System.Windows.Forms.ComboBox()
        Me.cbUnit = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbRefValue = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cbBacklight = New System.Windows.Forms.ComboBox()
        Me.llAdjust = New System.Windows.Forms.LinkLabel()
        Me.llWriteSettings = New System.Windows.Forms.LinkLabel()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Gainsboro
        Me.PictureBox2.Image = My.Resources.Resources.HF1_173x297
        Me.PictureBox2.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(168, 296)
        Me.PictureBox2.TabIndex = 263
        Me.PictureBox2.TabStop = False
        '
        'LinkLabel2
        '
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Location = New System.Drawing.Point(471, 40)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(84, 13)
        Me.LinkLabel2.TabIndex = 261
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Tag = "3"
        Me.LinkLabel2.Text = "$Gerät auslesen"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(184, 38)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(120, 16)
        Me.Label10.TabIndex = 260
        Me.Label10.Tag = "2"
        Me.Label10.Text = "$Com-Port"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbPortsHf1
        '
        Me.cbPortsHf1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPortsHf1.FormattingEnabled = True
        Me.cbPortsHf1.Location = New System.Drawing.Point(309, 35)
        Me.cbPortsHf1.Name = "cbPortsHf1"
        Me.cbPortsHf1.Size = New System.Drawing.Size(138, 21)
        Me.cbPortsHf1.TabIndex = 259
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(184, 276)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(120, 16)
        Me.Label9.TabIndex = 257
        Me.Label9.Tag = "26"
        Me.Label9.Text = "$Ref Value"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(184, 251)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(81, 13)
        Me.Label8.TabIndex = 255
        Me.Label8.Tag = "30"
        Me.Label8.Text = "$Humi Adjust"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.White
        Me.Label7.Location = New System.Drawing.Point(184, 211)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(120, 16)
        Me.Label7.TabIndex = 254
        Me.Label7.Tag = "24"
        Me.Label7.Text = "$Feuchte"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(184, 185)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 16)
        Me.Label6.TabIndex = 253
        Me.Label6.Tag = "23"
        Me.Label6.Text = "$Temperatur"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(184, 156)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 16)
        Me.Label5.TabIndex = 252
        Me.Label5.Tag = "22"
        Me.Label5.Text = "$Endstufe"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(184, 129)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 16)
        Me.Label4.TabIndex = 251
        Me.Label4.Tag = "21"
        Me.Label4.Text = "$Einheit"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(373, 211)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(10, 13)
        Me.Label3.TabIndex = 250
        Me.Label3.Text = "-"
        '
        'txtHumiHi
        '
        Me.txtHumiHi.Location = New System.Drawing.Point(389, 208)
        Me.txtHumiHi.Name = "txtHumiHi"
        Me.txtHumiHi.Size = New System.Drawing.Size(58, 20)
        Me.txtHumiHi.TabIndex = 249
        '
        'txtHumiLow
        '
        Me.txtHumiLow.Location = New System.Drawing.Point(309, 208)
        Me.txtHumiLow.Name = "txtHumiLow"
        Me.txtHumiLow.Size = New System.Drawing.Size(58, 20)
        Me.txtHumiLow.TabIndex = 248
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(373, 185)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(10, 13)
        Me.Label2.TabIndex = 247
        Me.Label2.Text = "-"
        '
        'txtTempHi
        '
        Me.txtTempHi.Location = New System.Drawing.Point(389, 182)
        Me.txtTempHi.Name = "txtTempHi"
        Me.txtTempHi.Size = New System.Drawing.Size(58, 20)
        Me.txtTempHi.TabIndex = 246
        '
        'txtTempLow
        '
        Me.txtTempLow.Location = New System.Drawing.Point(309, 182)
        Me.txtTempLow.Name = "txtTempLow"
        Me.txtTempLow.Size = New System.Drawing.Size(58, 20)
        Me.txtTempLow.TabIndex = 245
        '
        'cbRange
        '
        Me.cbRange.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbRange.FormattingEnabled = True
        Me.cbRange.Location = New System.Drawing.Point(309, 153)
        Me.cbRange.Name = "cbRange"
        Me.cbRange.Size = New System.Drawing.Size(138, 21)
        Me.cbRange.TabIndex = 244
        '
        'cbUnit
        '
        Me.cbUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbUnit.FormattingEnabled = True
        Me.cbUnit.Location = New System.Drawing.Point(309, 126)
        Me.cbUnit.Name = "cbUnit"
        Me.cbUnit.Size = New System.Drawing.Size(138, 21)
        Me.cbUnit.TabIndex = 243
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(184, 77)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 13)
        Me.Label1.TabIndex = 242
        Me.Label1.Tag = "20"
        Me.Label1.Text = "$Analog Output"
        '
        'cbRefValue
        '
        Me.cbRefValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbRefValue.FormattingEnabled = True
        Me.cbRefValue.Items.AddRange(New Object() {"35.0%", "80.0%"})
        Me.cbRefValue.Location = New System.Drawing.Point(309, 274)
        Me.cbRefValue.Name = "cbRefValue"
        Me.cbRefValue.Size = New System.Drawing.Size(74, 21)
        Me.cbRefValue.TabIndex = 266
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(184, 102)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(120, 16)
        Me.Label11.TabIndex = 268
        Me.Label11.Tag = "19"
        Me.Label11.Text = "$Backlight"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbBacklight
        '
        Me.cbBacklight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBacklight.FormattingEnabled = True
        Me.cbBacklight.Location = New System.Drawing.Point(309, 99)
        Me.cbBacklight.Name = "cbBacklight"
        Me.cbBacklight.Size = New System.Drawing.Size(138, 21)
        Me.cbBacklight.TabIndex = 267
        '
        'llAdjust
        '
        Me.llAdjust.AutoSize = True
        Me.llAdjust.Enabled = False
        Me.llAdjust.Location = New System.Drawing.Point(471, 278)
        Me.llAdjust.Name = "llAdjust"
        Me.llAdjust.Size = New System.Drawing.Size(42, 13)
        Me.llAdjust.TabIndex = 270
        Me.llAdjust.TabStop = True
        Me.llAdjust.Tag = "29"
        Me.llAdjust.Text = "$Adjust"
        '
        'llWriteSettings
        '
        Me.llWriteSettings.AutoSize = True
        Me.llWriteSettings.Enabled = False
        Me.llWriteSettings.Location = New System.Drawing.Point(471, 102)
        Me.llWriteSettings.Name = "llWriteSettings"
        Me.llWriteSettings.Size = New System.Drawing.Size(61, 13)
        Me.llWriteSettings.TabIndex = 269
        Me.llWriteSettings.TabStop = True
        Me.llWriteSettings.Tag = "28"
        Me.llWriteSettings.Text = "$Schreiben"
        '
        'HF1View
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.llAdjust)
        Me.Controls.Add(Me.llWriteSettings)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.cbBacklight)
        Me.Controls.Add(Me.cbRefValue)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.LinkLabel2)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.cbPortsHf1)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtHumiHi)
        Me.Controls.Add(Me.txtHumiLow)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtTempHi)
        Me.Controls.Add(Me.txtTempLow)
        Me.Controls.Add(Me.cbRange)
        Me.Controls.Add(Me.cbUnit)
        Me.Controls.Add(Me.Label1)
        Me.Name = "HF1View"
        Me.Size = New System.Drawing.Size(628, 343)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cbPortsHf1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtHumiHi As System.Windows.Forms.TextBox
    Friend WithEvents txtHumiLow As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtTempHi As System.Windows.Forms.TextBox
    Friend WithEvents txtTempLow As System.Windows.Forms.TextBox
    Friend WithEvents cbRange As System.Windows.Forms.ComboBox
    Friend WithEvents cbUnit As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbRefValue As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cbBacklight As System.Windows.Forms.ComboBox
    Friend WithEvents llAdjust As System.Windows.Forms.LinkLabel
    Friend WithEvents llWriteSettings As System.Windows.Forms.LinkLabel

End Class
