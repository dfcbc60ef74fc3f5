<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
 Partial Class frmScaleXAxis
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.DateMin = New System.Windows.Forms.DateTimePicker
        Me.Label1 = New System.Windows.Forms.Label
        Me.btOK = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.DateMax = New System.Windows.Forms.DateTimePicker
        Me.TimeMin = New System.Windows.Forms.DateTimePicker
        Me.TimeMax = New System.Windows.Forms.DateTimePicker
        Me.SuspendLayout()
        '
        'DateMin
        '
        Me.DateMin.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateMin.Location = New System.Drawing.Point(152, 12)
        Me.DateMin.Name = "DateMin"
        Me.DateMin.Size = New System.Drawing.Size(105, 20)
        Me.DateMin.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "$Minimum"
        '
        'btOK
        '
        Me.btOK.Location = New System.Drawing.Point(149, 86)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(75, 23)
        Me.btOK.TabIndex = 2
        Me.btOK.Text = "$OK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "$Maximum"
        '
        'DateMax
        '
        Me.DateMax.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DateMax.Location = New System.Drawing.Point(152, 38)
        Me.DateMax.Name = "DateMax"
        Me.DateMax.Size = New System.Drawing.Size(105, 20)
        Me.DateMax.TabIndex = 3
        '
        'TimeMin
        '
        Me.TimeMin.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.TimeMin.Location = New System.Drawing.Point(263, 12)
        Me.TimeMin.Name = "TimeMin"
        Me.TimeMin.ShowUpDown = True
        Me.TimeMin.Size = New System.Drawing.Size(100, 20)
        Me.TimeMin.TabIndex = 5
        '
        'TimeMax
        '
        Me.TimeMax.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.TimeMax.Location = New System.Drawing.Point(263, 38)
        Me.TimeMax.Name = "TimeMax"
        Me.TimeMax.ShowUpDown = True
        Me.TimeMax.Size = New System.Drawing.Size(100, 20)
        Me.TimeMax.TabIndex = 6
        '
        'frmScaleXAxis
        '
        Me.AcceptButton = Me.btOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(375, 121)
        Me.Controls.Add(Me.TimeMax)
        Me.Controls.Add(Me.TimeMin)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.DateMax)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DateMin)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmScaleXAxis"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "frmScaleXAxis"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DateMin As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DateMax As System.Windows.Forms.DateTimePicker
    Friend WithEvents TimeMin As System.Windows.Forms.DateTimePicker
    Friend WithEvents TimeMax As System.Windows.Forms.DateTimePicker
End Class
