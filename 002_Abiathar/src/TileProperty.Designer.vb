<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TileProperty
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
        Me.BoxProps = New System.Windows.Forms.GroupBox()
        Me.BoxRightSide = New System.Windows.Forms.ComboBox()
        Me.BoxLeftSide = New System.Windows.Forms.ComboBox()
        Me.CheckFore = New System.Windows.Forms.CheckBox()
        Me.CheckSolidRight = New System.Windows.Forms.CheckBox()
        Me.CheckSolidLeft = New System.Windows.Forms.CheckBox()
        Me.BoxSpecial = New System.Windows.Forms.ComboBox()
        Me.BoxTopProps = New System.Windows.Forms.ComboBox()
        Me.BoxBottomProps = New System.Windows.Forms.ComboBox()
        Me.BoxAnimate = New System.Windows.Forms.GroupBox()
        Me.NumDelay = New System.Windows.Forms.NumericUpDown()
        Me.NumOffset = New System.Windows.Forms.NumericUpDown()
        Me.LabelDelay = New System.Windows.Forms.Label()
        Me.LabelOffset = New System.Windows.Forms.Label()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.LabelSelVeto = New System.Windows.Forms.Label()
        Me.BoxProps.SuspendLayout()
        Me.BoxAnimate.SuspendLayout()
        CType(Me.NumDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumOffset, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BoxProps
        '
        Me.BoxProps.Controls.Add(Me.BoxRightSide)
        Me.BoxProps.Controls.Add(Me.BoxLeftSide)
        Me.BoxProps.Controls.Add(Me.CheckFore)
        Me.BoxProps.Controls.Add(Me.CheckSolidRight)
        Me.BoxProps.Controls.Add(Me.CheckSolidLeft)
        Me.BoxProps.Controls.Add(Me.BoxSpecial)
        Me.BoxProps.Controls.Add(Me.BoxTopProps)
        Me.BoxProps.Controls.Add(Me.BoxBottomProps)
        Me.BoxProps.Location = New System.Drawing.Point(12, 12)
        Me.BoxProps.Name = "BoxProps"
        Me.BoxProps.Size = New System.Drawing.Size(326, 100)
        Me.BoxProps.TabIndex = 0
        Me.BoxProps.TabStop = False
        Me.BoxProps.Text = "Properties"
        '
        'BoxRightSide
        '
        Me.BoxRightSide.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BoxRightSide.FormattingEnabled = True
        Me.BoxRightSide.Location = New System.Drawing.Point(256, 46)
        Me.BoxRightSide.Name = "BoxRightSide"
        Me.BoxRightSide.Size = New System.Drawing.Size(64, 21)
        Me.BoxRightSide.TabIndex = 5
        Me.BoxRightSide.Visible = False
        '
        'BoxLeftSide
        '
        Me.BoxLeftSide.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BoxLeftSide.FormattingEnabled = True
        Me.BoxLeftSide.Location = New System.Drawing.Point(6, 46)
        Me.BoxLeftSide.Name = "BoxLeftSide"
        Me.BoxLeftSide.Size = New System.Drawing.Size(64, 21)
        Me.BoxLeftSide.TabIndex = 3
        Me.BoxLeftSide.Visible = False
        '
        'CheckFore
        '
        Me.CheckFore.AutoSize = True
        Me.CheckFore.Location = New System.Drawing.Point(6, 21)
        Me.CheckFore.Name = "CheckFore"
        Me.CheckFore.Size = New System.Drawing.Size(50, 17)
        Me.CheckFore.TabIndex = 1
        Me.CheckFore.Text = "Front"
        Me.CheckFore.UseVisualStyleBackColor = True
        '
        'CheckSolidRight
        '
        Me.CheckSolidRight.AutoSize = True
        Me.CheckSolidRight.Location = New System.Drawing.Point(271, 48)
        Me.CheckSolidRight.Name = "CheckSolidRight"
        Me.CheckSolidRight.Size = New System.Drawing.Size(49, 17)
        Me.CheckSolidRight.TabIndex = 5
        Me.CheckSolidRight.Text = "Solid"
        Me.CheckSolidRight.UseVisualStyleBackColor = True
        '
        'CheckSolidLeft
        '
        Me.CheckSolidLeft.AutoSize = True
        Me.CheckSolidLeft.Location = New System.Drawing.Point(6, 48)
        Me.CheckSolidLeft.Name = "CheckSolidLeft"
        Me.CheckSolidLeft.Size = New System.Drawing.Size(49, 17)
        Me.CheckSolidLeft.TabIndex = 3
        Me.CheckSolidLeft.Text = "Solid"
        Me.CheckSolidLeft.UseVisualStyleBackColor = True
        '
        'BoxSpecial
        '
        Me.BoxSpecial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BoxSpecial.FormattingEnabled = True
        Me.BoxSpecial.Location = New System.Drawing.Point(76, 46)
        Me.BoxSpecial.Name = "BoxSpecial"
        Me.BoxSpecial.Size = New System.Drawing.Size(174, 21)
        Me.BoxSpecial.TabIndex = 4
        '
        'BoxTopProps
        '
        Me.BoxTopProps.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BoxTopProps.FormattingEnabled = True
        Me.BoxTopProps.Location = New System.Drawing.Point(76, 19)
        Me.BoxTopProps.Name = "BoxTopProps"
        Me.BoxTopProps.Size = New System.Drawing.Size(174, 21)
        Me.BoxTopProps.TabIndex = 2
        '
        'BoxBottomProps
        '
        Me.BoxBottomProps.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BoxBottomProps.FormattingEnabled = True
        Me.BoxBottomProps.Location = New System.Drawing.Point(76, 73)
        Me.BoxBottomProps.Name = "BoxBottomProps"
        Me.BoxBottomProps.Size = New System.Drawing.Size(174, 21)
        Me.BoxBottomProps.TabIndex = 6
        '
        'BoxAnimate
        '
        Me.BoxAnimate.Controls.Add(Me.NumDelay)
        Me.BoxAnimate.Controls.Add(Me.NumOffset)
        Me.BoxAnimate.Controls.Add(Me.LabelDelay)
        Me.BoxAnimate.Controls.Add(Me.LabelOffset)
        Me.BoxAnimate.Location = New System.Drawing.Point(12, 118)
        Me.BoxAnimate.Name = "BoxAnimate"
        Me.BoxAnimate.Size = New System.Drawing.Size(164, 65)
        Me.BoxAnimate.TabIndex = 1
        Me.BoxAnimate.TabStop = False
        Me.BoxAnimate.Text = "Animation"
        '
        'NumDelay
        '
        Me.NumDelay.Location = New System.Drawing.Point(82, 32)
        Me.NumDelay.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumDelay.Name = "NumDelay"
        Me.NumDelay.Size = New System.Drawing.Size(76, 20)
        Me.NumDelay.TabIndex = 8
        '
        'NumOffset
        '
        Me.NumOffset.Location = New System.Drawing.Point(6, 32)
        Me.NumOffset.Maximum = New Decimal(New Integer() {128, 0, 0, 0})
        Me.NumOffset.Minimum = New Decimal(New Integer() {127, 0, 0, -2147483648})
        Me.NumOffset.Name = "NumOffset"
        Me.NumOffset.Size = New System.Drawing.Size(70, 20)
        Me.NumOffset.TabIndex = 7
        '
        'LabelDelay
        '
        Me.LabelDelay.AutoSize = True
        Me.LabelDelay.Location = New System.Drawing.Point(81, 16)
        Me.LabelDelay.Name = "LabelDelay"
        Me.LabelDelay.Size = New System.Drawing.Size(34, 13)
        Me.LabelDelay.TabIndex = 0
        Me.LabelDelay.Text = "Delay"
        '
        'LabelOffset
        '
        Me.LabelOffset.AutoSize = True
        Me.LabelOffset.Location = New System.Drawing.Point(6, 16)
        Me.LabelOffset.Name = "LabelOffset"
        Me.LabelOffset.Size = New System.Drawing.Size(35, 13)
        Me.LabelOffset.TabIndex = 0
        Me.LabelOffset.Text = "Offset"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Location = New System.Drawing.Point(260, 160)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(78, 23)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "Revert"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'LabelSelVeto
        '
        Me.LabelSelVeto.Location = New System.Drawing.Point(182, 118)
        Me.LabelSelVeto.Name = "LabelSelVeto"
        Me.LabelSelVeto.Size = New System.Drawing.Size(156, 39)
        Me.LabelSelVeto.TabIndex = 3
        Me.LabelSelVeto.Text = "Tiles outside the visible range cannot be selected while using the Tile Property " & _
    "Modifier."
        Me.LabelSelVeto.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'TileProperty
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(350, 195)
        Me.Controls.Add(Me.LabelSelVeto)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.BoxAnimate)
        Me.Controls.Add(Me.BoxProps)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TileProperty"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Tile Property Modifier"
        Me.TopMost = True
        Me.BoxProps.ResumeLayout(False)
        Me.BoxProps.PerformLayout()
        Me.BoxAnimate.ResumeLayout(False)
        Me.BoxAnimate.PerformLayout()
        CType(Me.NumDelay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumOffset, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BoxProps As System.Windows.Forms.GroupBox
    Friend WithEvents BoxSpecial As System.Windows.Forms.ComboBox
    Friend WithEvents BoxTopProps As System.Windows.Forms.ComboBox
    Friend WithEvents BoxBottomProps As System.Windows.Forms.ComboBox
    Friend WithEvents CheckSolidRight As System.Windows.Forms.CheckBox
    Friend WithEvents CheckSolidLeft As System.Windows.Forms.CheckBox
    Friend WithEvents BoxAnimate As System.Windows.Forms.GroupBox
    Friend WithEvents NumDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumOffset As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelDelay As System.Windows.Forms.Label
    Friend WithEvents LabelOffset As System.Windows.Forms.Label
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents CheckFore As System.Windows.Forms.CheckBox
    Friend WithEvents LabelSelVeto As System.Windows.Forms.Label
    Friend WithEvents BoxLeftSide As System.Windows.Forms.ComboBox
    Friend WithEvents BoxRightSide As System.Windows.Forms.ComboBox
End Class
