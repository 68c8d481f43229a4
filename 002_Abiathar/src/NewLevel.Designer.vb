<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewLevel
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
        Me.LabelID = New System.Windows.Forms.Label()
        Me.NumID = New System.Windows.Forms.NumericUpDown()
        Me.LabelName = New System.Windows.Forms.Label()
        Me.TextName = New System.Windows.Forms.TextBox()
        Me.NumWidth = New System.Windows.Forms.NumericUpDown()
        Me.LabelWidth = New System.Windows.Forms.Label()
        Me.LabelHeight = New System.Windows.Forms.Label()
        Me.NumHeight = New System.Windows.Forms.NumericUpDown()
        Me.CheckEdge = New System.Windows.Forms.CheckBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.LabelSig = New System.Windows.Forms.Label()
        Me.TextSig = New System.Windows.Forms.TextBox()
        CType(Me.NumID, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelID
        '
        Me.LabelID.AutoSize = True
        Me.LabelID.Location = New System.Drawing.Point(12, 14)
        Me.LabelID.Name = "LabelID"
        Me.LabelID.Size = New System.Drawing.Size(18, 13)
        Me.LabelID.TabIndex = 0
        Me.LabelID.Text = "ID"
        '
        'NumID
        '
        Me.NumID.Location = New System.Drawing.Point(36, 12)
        Me.NumID.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.NumID.Name = "NumID"
        Me.NumID.Size = New System.Drawing.Size(46, 20)
        Me.NumID.TabIndex = 1
        '
        'LabelName
        '
        Me.LabelName.AutoSize = True
        Me.LabelName.Location = New System.Drawing.Point(88, 14)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.Size = New System.Drawing.Size(35, 13)
        Me.LabelName.TabIndex = 0
        Me.LabelName.Text = "Name"
        '
        'TextName
        '
        Me.TextName.Location = New System.Drawing.Point(129, 12)
        Me.TextName.MaxLength = 16
        Me.TextName.Name = "TextName"
        Me.TextName.Size = New System.Drawing.Size(170, 20)
        Me.TextName.TabIndex = 2
        '
        'NumWidth
        '
        Me.NumWidth.Location = New System.Drawing.Point(53, 38)
        Me.NumWidth.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumWidth.Minimum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.NumWidth.Name = "NumWidth"
        Me.NumWidth.Size = New System.Drawing.Size(46, 20)
        Me.NumWidth.TabIndex = 3
        Me.NumWidth.Value = New Decimal(New Integer() {40, 0, 0, 0})
        '
        'LabelWidth
        '
        Me.LabelWidth.AutoSize = True
        Me.LabelWidth.Location = New System.Drawing.Point(12, 40)
        Me.LabelWidth.Name = "LabelWidth"
        Me.LabelWidth.Size = New System.Drawing.Size(35, 13)
        Me.LabelWidth.TabIndex = 0
        Me.LabelWidth.Text = "Width"
        '
        'LabelHeight
        '
        Me.LabelHeight.AutoSize = True
        Me.LabelHeight.Location = New System.Drawing.Point(105, 40)
        Me.LabelHeight.Name = "LabelHeight"
        Me.LabelHeight.Size = New System.Drawing.Size(38, 13)
        Me.LabelHeight.TabIndex = 0
        Me.LabelHeight.Text = "Height"
        '
        'NumHeight
        '
        Me.NumHeight.Location = New System.Drawing.Point(149, 38)
        Me.NumHeight.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumHeight.Minimum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.NumHeight.Name = "NumHeight"
        Me.NumHeight.Size = New System.Drawing.Size(46, 20)
        Me.NumHeight.TabIndex = 4
        Me.NumHeight.Value = New Decimal(New Integer() {40, 0, 0, 0})
        '
        'CheckEdge
        '
        Me.CheckEdge.AutoSize = True
        Me.CheckEdge.Location = New System.Drawing.Point(201, 39)
        Me.CheckEdge.Name = "CheckEdge"
        Me.CheckEdge.Size = New System.Drawing.Size(100, 17)
        Me.CheckEdge.TabIndex = 5
        Me.CheckEdge.Text = "Automatic edge"
        Me.CheckEdge.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(224, 64)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 7
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'LabelSig
        '
        Me.LabelSig.AutoSize = True
        Me.LabelSig.Location = New System.Drawing.Point(12, 67)
        Me.LabelSig.Name = "LabelSig"
        Me.LabelSig.Size = New System.Drawing.Size(52, 13)
        Me.LabelSig.TabIndex = 0
        Me.LabelSig.Text = "Signature"
        '
        'TextSig
        '
        Me.TextSig.Location = New System.Drawing.Point(70, 64)
        Me.TextSig.MaxLength = 4
        Me.TextSig.Name = "TextSig"
        Me.TextSig.Size = New System.Drawing.Size(46, 20)
        Me.TextSig.TabIndex = 6
        Me.TextSig.Text = "FMod"
        '
        'NewLevel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(311, 96)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.CheckEdge)
        Me.Controls.Add(Me.NumHeight)
        Me.Controls.Add(Me.NumWidth)
        Me.Controls.Add(Me.TextSig)
        Me.Controls.Add(Me.TextName)
        Me.Controls.Add(Me.NumID)
        Me.Controls.Add(Me.LabelSig)
        Me.Controls.Add(Me.LabelName)
        Me.Controls.Add(Me.LabelHeight)
        Me.Controls.Add(Me.LabelWidth)
        Me.Controls.Add(Me.LabelID)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewLevel"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Level Properties"
        CType(Me.NumID, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumHeight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelID As System.Windows.Forms.Label
    Friend WithEvents NumID As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents TextName As System.Windows.Forms.TextBox
    Friend WithEvents NumWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelWidth As System.Windows.Forms.Label
    Friend WithEvents LabelHeight As System.Windows.Forms.Label
    Friend WithEvents NumHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckEdge As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents LabelSig As System.Windows.Forms.Label
    Friend WithEvents TextSig As System.Windows.Forms.TextBox
End Class
