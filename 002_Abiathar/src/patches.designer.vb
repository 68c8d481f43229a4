<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Patches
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
        Me.Help = New System.Windows.Forms.Label()
        Me.TextPatches = New System.Windows.Forms.TextBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.CheckPlayBat = New System.Windows.Forms.CheckBox()
        Me.Tabs = New System.Windows.Forms.TabControl()
        Me.PageUserPatches = New System.Windows.Forms.TabPage()
        Me.PageAutoPatches = New System.Windows.Forms.TabPage()
        Me.LabelAutoPatch = New System.Windows.Forms.Label()
        Me.TextAutoPatch = New System.Windows.Forms.TextBox()
        Me.PageUnmanaged = New System.Windows.Forms.TabPage()
        Me.LabelUnmanagedWarning = New System.Windows.Forms.Label()
        Me.ButtonResetUnmanaged = New System.Windows.Forms.Button()
        Me.Tabs.SuspendLayout()
        Me.PageUserPatches.SuspendLayout()
        Me.PageAutoPatches.SuspendLayout()
        Me.PageUnmanaged.SuspendLayout()
        Me.SuspendLayout()
        '
        'Help
        '
        Me.Help.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Help.AutoEllipsis = True
        Me.Help.Location = New System.Drawing.Point(6, 3)
        Me.Help.Name = "Help"
        Me.Help.Size = New System.Drawing.Size(615, 16)
        Me.Help.TabIndex = 0
        Me.Help.Text = "Enter patches here"
        '
        'TextPatches
        '
        Me.TextPatches.AcceptsReturn = True
        Me.TextPatches.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextPatches.Font = New System.Drawing.Font("Lucida Console", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextPatches.Location = New System.Drawing.Point(6, 19)
        Me.TextPatches.MaxLength = 1048576
        Me.TextPatches.Multiline = True
        Me.TextPatches.Name = "TextPatches"
        Me.TextPatches.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextPatches.Size = New System.Drawing.Size(612, 347)
        Me.TextPatches.TabIndex = 1
        Me.TextPatches.WordWrap = False
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.Location = New System.Drawing.Point(569, 416)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 2
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'CheckPlayBat
        '
        Me.CheckPlayBat.AutoSize = True
        Me.CheckPlayBat.Location = New System.Drawing.Point(12, 420)
        Me.CheckPlayBat.Name = "CheckPlayBat"
        Me.CheckPlayBat.Size = New System.Drawing.Size(246, 17)
        Me.CheckPlayBat.TabIndex = 3
        Me.CheckPlayBat.Text = "Write play.bat every time patches are compiled"
        Me.CheckPlayBat.UseVisualStyleBackColor = True
        '
        'Tabs
        '
        Me.Tabs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tabs.Controls.Add(Me.PageUserPatches)
        Me.Tabs.Controls.Add(Me.PageAutoPatches)
        Me.Tabs.Controls.Add(Me.PageUnmanaged)
        Me.Tabs.Location = New System.Drawing.Point(12, 12)
        Me.Tabs.Name = "Tabs"
        Me.Tabs.SelectedIndex = 0
        Me.Tabs.Size = New System.Drawing.Size(632, 398)
        Me.Tabs.TabIndex = 5
        '
        'PageUserPatches
        '
        Me.PageUserPatches.BackColor = System.Drawing.SystemColors.Control
        Me.PageUserPatches.Controls.Add(Me.Help)
        Me.PageUserPatches.Controls.Add(Me.TextPatches)
        Me.PageUserPatches.Location = New System.Drawing.Point(4, 22)
        Me.PageUserPatches.Name = "PageUserPatches"
        Me.PageUserPatches.Padding = New System.Windows.Forms.Padding(3)
        Me.PageUserPatches.Size = New System.Drawing.Size(624, 372)
        Me.PageUserPatches.TabIndex = 0
        Me.PageUserPatches.Text = "Custom Patches"
        '
        'PageAutoPatches
        '
        Me.PageAutoPatches.BackColor = System.Drawing.SystemColors.Control
        Me.PageAutoPatches.Controls.Add(Me.LabelAutoPatch)
        Me.PageAutoPatches.Controls.Add(Me.TextAutoPatch)
        Me.PageAutoPatches.Location = New System.Drawing.Point(4, 22)
        Me.PageAutoPatches.Name = "PageAutoPatches"
        Me.PageAutoPatches.Padding = New System.Windows.Forms.Padding(3)
        Me.PageAutoPatches.Size = New System.Drawing.Size(624, 372)
        Me.PageAutoPatches.TabIndex = 1
        Me.PageAutoPatches.Text = "Auto-Generated Patches"
        '
        'LabelAutoPatch
        '
        Me.LabelAutoPatch.AutoSize = True
        Me.LabelAutoPatch.Location = New System.Drawing.Point(6, 3)
        Me.LabelAutoPatch.Name = "LabelAutoPatch"
        Me.LabelAutoPatch.Size = New System.Drawing.Size(535, 13)
        Me.LabelAutoPatch.TabIndex = 1
        Me.LabelAutoPatch.Text = "The following patches, plus the header and footer, are automatically included in t" & _
            "he output of Generate Patches."
        '
        'TextAutoPatch
        '
        Me.TextAutoPatch.Location = New System.Drawing.Point(6, 19)
        Me.TextAutoPatch.Multiline = True
        Me.TextAutoPatch.Name = "TextAutoPatch"
        Me.TextAutoPatch.ReadOnly = True
        Me.TextAutoPatch.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextAutoPatch.Size = New System.Drawing.Size(612, 347)
        Me.TextAutoPatch.TabIndex = 0
        '
        'PageUnmanaged
        '
        Me.PageUnmanaged.BackColor = System.Drawing.SystemColors.Control
        Me.PageUnmanaged.Controls.Add(Me.ButtonResetUnmanaged)
        Me.PageUnmanaged.Controls.Add(Me.LabelUnmanagedWarning)
        Me.PageUnmanaged.Location = New System.Drawing.Point(4, 22)
        Me.PageUnmanaged.Name = "PageUnmanaged"
        Me.PageUnmanaged.Padding = New System.Windows.Forms.Padding(3)
        Me.PageUnmanaged.Size = New System.Drawing.Size(624, 372)
        Me.PageUnmanaged.TabIndex = 2
        Me.PageUnmanaged.Text = "Unmanaged Patches"
        '
        'LabelUnmanagedWarning
        '
        Me.LabelUnmanagedWarning.Location = New System.Drawing.Point(165, 145)
        Me.LabelUnmanagedWarning.Name = "LabelUnmanagedWarning"
        Me.LabelUnmanagedWarning.Size = New System.Drawing.Size(294, 57)
        Me.LabelUnmanagedWarning.TabIndex = 0
        Me.LabelUnmanagedWarning.Text = "Unmanaged status"
        Me.LabelUnmanagedWarning.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ButtonResetUnmanaged
        '
        Me.ButtonResetUnmanaged.Location = New System.Drawing.Point(226, 205)
        Me.ButtonResetUnmanaged.Name = "ButtonResetUnmanaged"
        Me.ButtonResetUnmanaged.Size = New System.Drawing.Size(172, 23)
        Me.ButtonResetUnmanaged.TabIndex = 1
        Me.ButtonResetUnmanaged.Text = "Notice Unmanaged Patches"
        Me.ButtonResetUnmanaged.UseVisualStyleBackColor = True
        '
        'Patches
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(656, 451)
        Me.Controls.Add(Me.Tabs)
        Me.Controls.Add(Me.CheckPlayBat)
        Me.Controls.Add(Me.ButtonOK)
        Me.MinimizeBox = False
        Me.Name = "Patches"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Patches"
        Me.Tabs.ResumeLayout(False)
        Me.PageUserPatches.ResumeLayout(False)
        Me.PageUserPatches.PerformLayout()
        Me.PageAutoPatches.ResumeLayout(False)
        Me.PageAutoPatches.PerformLayout()
        Me.PageUnmanaged.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Help As System.Windows.Forms.Label
    Friend WithEvents TextPatches As System.Windows.Forms.TextBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents CheckPlayBat As System.Windows.Forms.CheckBox
    Friend WithEvents Tabs As System.Windows.Forms.TabControl
    Friend WithEvents PageUserPatches As System.Windows.Forms.TabPage
    Friend WithEvents PageAutoPatches As System.Windows.Forms.TabPage
    Friend WithEvents LabelAutoPatch As System.Windows.Forms.Label
    Friend WithEvents TextAutoPatch As System.Windows.Forms.TextBox
    Friend WithEvents PageUnmanaged As System.Windows.Forms.TabPage
    Friend WithEvents ButtonResetUnmanaged As System.Windows.Forms.Button
    Friend WithEvents LabelUnmanagedWarning As System.Windows.Forms.Label
End Class
