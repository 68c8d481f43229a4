<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetTileID
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.OptionDec = New System.Windows.Forms.RadioButton()
        Me.OptionHexadecimal = New System.Windows.Forms.RadioButton()
        Me.ButtonOk = New System.Windows.Forms.Button()
        Me.NumValue = New System.Windows.Forms.NumericUpDown()
        CType(Me.NumValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OptionDec
        '
        Me.OptionDec.AutoSize = True
        Me.OptionDec.Checked = True
        Me.OptionDec.Location = New System.Drawing.Point(104, 12)
        Me.OptionDec.Name = "OptionDec"
        Me.OptionDec.Size = New System.Drawing.Size(63, 17)
        Me.OptionDec.TabIndex = 0
        Me.OptionDec.TabStop = True
        Me.OptionDec.Text = "Decimal"
        Me.OptionDec.UseVisualStyleBackColor = True
        '
        'OptionHexadecimal
        '
        Me.OptionHexadecimal.AutoSize = True
        Me.OptionHexadecimal.Location = New System.Drawing.Point(12, 12)
        Me.OptionHexadecimal.Name = "OptionHexadecimal"
        Me.OptionHexadecimal.Size = New System.Drawing.Size(86, 17)
        Me.OptionHexadecimal.TabIndex = 0
        Me.OptionHexadecimal.Text = "Hexadecimal"
        Me.OptionHexadecimal.UseVisualStyleBackColor = True
        '
        'ButtonOk
        '
        Me.ButtonOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOk.Location = New System.Drawing.Point(92, 69)
        Me.ButtonOk.Name = "ButtonOk"
        Me.ButtonOk.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOk.TabIndex = 2
        Me.ButtonOk.Text = "OK"
        Me.ButtonOk.UseVisualStyleBackColor = True
        '
        'NumValue
        '
        Me.NumValue.Location = New System.Drawing.Point(12, 35)
        Me.NumValue.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.NumValue.Name = "NumValue"
        Me.NumValue.Size = New System.Drawing.Size(155, 20)
        Me.NumValue.TabIndex = 1
        '
        'SetTileID
        '
        Me.AcceptButton = Me.ButtonOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(179, 104)
        Me.Controls.Add(Me.NumValue)
        Me.Controls.Add(Me.ButtonOk)
        Me.Controls.Add(Me.OptionHexadecimal)
        Me.Controls.Add(Me.OptionDec)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SetTileID"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ID Entry"
        CType(Me.NumValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OptionDec As System.Windows.Forms.RadioButton
    Friend WithEvents OptionHexadecimal As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonOk As System.Windows.Forms.Button
    Friend WithEvents NumValue As System.Windows.Forms.NumericUpDown
End Class
