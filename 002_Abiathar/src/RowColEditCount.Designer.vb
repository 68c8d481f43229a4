Option Explicit On
Option Strict On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RowColEditCount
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
        Me.LabelCount = New System.Windows.Forms.Label()
        Me.NumCount = New System.Windows.Forms.NumericUpDown()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ComboLinkUpdate = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.NumCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelCount
        '
        Me.LabelCount.AutoSize = True
        Me.LabelCount.Location = New System.Drawing.Point(12, 10)
        Me.LabelCount.Name = "LabelCount"
        Me.LabelCount.Size = New System.Drawing.Size(120, 13)
        Me.LabelCount.TabIndex = 0
        Me.LabelCount.Text = "Rows/columns to affect"
        '
        'NumCount
        '
        Me.NumCount.Location = New System.Drawing.Point(138, 8)
        Me.NumCount.Maximum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.NumCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumCount.Name = "NumCount"
        Me.NumCount.Size = New System.Drawing.Size(127, 20)
        Me.NumCount.TabIndex = 1
        Me.NumCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(190, 66)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 29)
        Me.ButtonOK.TabIndex = 3
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ComboLinkUpdate
        '
        Me.ComboLinkUpdate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboLinkUpdate.FormattingEnabled = True
        Me.ComboLinkUpdate.Items.AddRange(New Object() {"On unknown icon", "On linkable tileinfo", "Never"})
        Me.ComboLinkUpdate.Location = New System.Drawing.Point(138, 34)
        Me.ComboLinkUpdate.Name = "ComboLinkUpdate"
        Me.ComboLinkUpdate.Size = New System.Drawing.Size(127, 21)
        Me.ComboLinkUpdate.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Update links"
        '
        'RowColEditCount
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(277, 107)
        Me.Controls.Add(Me.ComboLinkUpdate)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.NumCount)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LabelCount)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RowColEditCount"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Row/Column Edit Count"
        CType(Me.NumCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelCount As System.Windows.Forms.Label
    Friend WithEvents NumCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ComboLinkUpdate As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
