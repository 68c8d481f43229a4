<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReplaceInfo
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
        Me.GroupChance = New System.Windows.Forms.GroupBox()
        Me.CheckIndep = New System.Windows.Forms.CheckBox()
        Me.LabelIn = New System.Windows.Forms.Label()
        Me.NumRange = New System.Windows.Forms.NumericUpDown()
        Me.NumProb = New System.Windows.Forms.NumericUpDown()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.GroupSelect = New System.Windows.Forms.GroupBox()
        Me.OptIndep = New System.Windows.Forms.RadioButton()
        Me.OptOr = New System.Windows.Forms.RadioButton()
        Me.OptAnd = New System.Windows.Forms.RadioButton()
        Me.GroupChance.SuspendLayout()
        CType(Me.NumRange, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumProb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupSelect.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupChance
        '
        Me.GroupChance.Controls.Add(Me.CheckIndep)
        Me.GroupChance.Controls.Add(Me.LabelIn)
        Me.GroupChance.Controls.Add(Me.NumRange)
        Me.GroupChance.Controls.Add(Me.NumProb)
        Me.GroupChance.Location = New System.Drawing.Point(12, 12)
        Me.GroupChance.Name = "GroupChance"
        Me.GroupChance.Size = New System.Drawing.Size(202, 78)
        Me.GroupChance.TabIndex = 0
        Me.GroupChance.TabStop = False
        Me.GroupChance.Text = "Chance"
        '
        'CheckIndep
        '
        Me.CheckIndep.AutoSize = True
        Me.CheckIndep.Location = New System.Drawing.Point(110, 55)
        Me.CheckIndep.Name = "CheckIndep"
        Me.CheckIndep.Size = New System.Drawing.Size(86, 17)
        Me.CheckIndep.TabIndex = 2
        Me.CheckIndep.Text = "Independent"
        Me.CheckIndep.UseVisualStyleBackColor = True
        '
        'LabelIn
        '
        Me.LabelIn.AutoSize = True
        Me.LabelIn.Location = New System.Drawing.Point(88, 21)
        Me.LabelIn.Name = "LabelIn"
        Me.LabelIn.Size = New System.Drawing.Size(15, 13)
        Me.LabelIn.TabIndex = 1
        Me.LabelIn.Text = "in"
        '
        'NumRange
        '
        Me.NumRange.Location = New System.Drawing.Point(109, 19)
        Me.NumRange.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.NumRange.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumRange.Name = "NumRange"
        Me.NumRange.Size = New System.Drawing.Size(87, 20)
        Me.NumRange.TabIndex = 1
        Me.NumRange.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumProb
        '
        Me.NumProb.Location = New System.Drawing.Point(6, 19)
        Me.NumProb.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.NumProb.Name = "NumProb"
        Me.NumProb.Size = New System.Drawing.Size(76, 20)
        Me.NumProb.TabIndex = 0
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(139, 148)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 6
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'GroupSelect
        '
        Me.GroupSelect.Controls.Add(Me.OptIndep)
        Me.GroupSelect.Controls.Add(Me.OptOr)
        Me.GroupSelect.Controls.Add(Me.OptAnd)
        Me.GroupSelect.Location = New System.Drawing.Point(12, 96)
        Me.GroupSelect.Name = "GroupSelect"
        Me.GroupSelect.Size = New System.Drawing.Size(202, 46)
        Me.GroupSelect.TabIndex = 2
        Me.GroupSelect.TabStop = False
        Me.GroupSelect.Text = "Selection"
        '
        'OptIndep
        '
        Me.OptIndep.AutoSize = True
        Me.OptIndep.Location = New System.Drawing.Point(98, 19)
        Me.OptIndep.Name = "OptIndep"
        Me.OptIndep.Size = New System.Drawing.Size(85, 17)
        Me.OptIndep.TabIndex = 5
        Me.OptIndep.TabStop = True
        Me.OptIndep.Text = "Independent"
        Me.OptIndep.UseVisualStyleBackColor = True
        '
        'OptOr
        '
        Me.OptOr.AutoSize = True
        Me.OptOr.Location = New System.Drawing.Point(56, 19)
        Me.OptOr.Name = "OptOr"
        Me.OptOr.Size = New System.Drawing.Size(36, 17)
        Me.OptOr.TabIndex = 4
        Me.OptOr.TabStop = True
        Me.OptOr.Text = "Or"
        Me.OptOr.UseVisualStyleBackColor = True
        '
        'OptAnd
        '
        Me.OptAnd.AutoSize = True
        Me.OptAnd.Location = New System.Drawing.Point(6, 19)
        Me.OptAnd.Name = "OptAnd"
        Me.OptAnd.Size = New System.Drawing.Size(44, 17)
        Me.OptAnd.TabIndex = 3
        Me.OptAnd.TabStop = True
        Me.OptAnd.Text = "And"
        Me.OptAnd.UseVisualStyleBackColor = True
        '
        'ReplaceInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(226, 183)
        Me.Controls.Add(Me.GroupSelect)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.GroupChance)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ReplaceInfo"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Remapper Properties"
        Me.GroupChance.ResumeLayout(False)
        Me.GroupChance.PerformLayout()
        CType(Me.NumRange, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumProb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupSelect.ResumeLayout(False)
        Me.GroupSelect.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupChance As System.Windows.Forms.GroupBox
    Friend WithEvents CheckIndep As System.Windows.Forms.CheckBox
    Friend WithEvents LabelIn As System.Windows.Forms.Label
    Friend WithEvents NumRange As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumProb As System.Windows.Forms.NumericUpDown
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents GroupSelect As System.Windows.Forms.GroupBox
    Friend WithEvents OptIndep As System.Windows.Forms.RadioButton
    Friend WithEvents OptOr As System.Windows.Forms.RadioButton
    Friend WithEvents OptAnd As System.Windows.Forms.RadioButton
End Class
