<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Infoplane
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.OptionHexadecimal = New System.Windows.Forms.RadioButton
        Me.OptionDec = New System.Windows.Forms.RadioButton
        Me.GroupNumber = New System.Windows.Forms.GroupBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.OptionNormal = New System.Windows.Forms.RadioButton
        Me.OptionWorldmap = New System.Windows.Forms.RadioButton
        Me.GroupAny = New System.Windows.Forms.GroupBox
        Me.NumericAny = New System.Windows.Forms.NumericUpDown
        Me.GroupWorldmap = New System.Windows.Forms.GroupBox
        Me.ComboWorldmapType = New System.Windows.Forms.ComboBox
        Me.NumWorldmap = New System.Windows.Forms.NumericUpDown
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.GroupNumber.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupAny.SuspendLayout()
        CType(Me.NumericAny, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupWorldmap.SuspendLayout()
        CType(Me.NumWorldmap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OptionHexadecimal
        '
        Me.OptionHexadecimal.AutoSize = True
        Me.OptionHexadecimal.Location = New System.Drawing.Point(6, 19)
        Me.OptionHexadecimal.Name = "OptionHexadecimal"
        Me.OptionHexadecimal.Size = New System.Drawing.Size(86, 17)
        Me.OptionHexadecimal.TabIndex = 1
        Me.OptionHexadecimal.Text = "Hexadecimal"
        Me.OptionHexadecimal.UseVisualStyleBackColor = True
        '
        'OptionDec
        '
        Me.OptionDec.AutoSize = True
        Me.OptionDec.Checked = True
        Me.OptionDec.Location = New System.Drawing.Point(6, 42)
        Me.OptionDec.Name = "OptionDec"
        Me.OptionDec.Size = New System.Drawing.Size(63, 17)
        Me.OptionDec.TabIndex = 2
        Me.OptionDec.TabStop = True
        Me.OptionDec.Text = "Decimal"
        Me.OptionDec.UseVisualStyleBackColor = True
        '
        'GroupNumber
        '
        Me.GroupNumber.Controls.Add(Me.OptionHexadecimal)
        Me.GroupNumber.Controls.Add(Me.OptionDec)
        Me.GroupNumber.Location = New System.Drawing.Point(12, 12)
        Me.GroupNumber.Name = "GroupNumber"
        Me.GroupNumber.Size = New System.Drawing.Size(102, 68)
        Me.GroupNumber.TabIndex = 3
        Me.GroupNumber.TabStop = False
        Me.GroupNumber.Text = "Numbers"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.OptionNormal)
        Me.GroupBox1.Controls.Add(Me.OptionWorldmap)
        Me.GroupBox1.Location = New System.Drawing.Point(125, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(102, 68)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "ID Type"
        '
        'OptionNormal
        '
        Me.OptionNormal.AutoSize = True
        Me.OptionNormal.Checked = True
        Me.OptionNormal.Location = New System.Drawing.Point(6, 42)
        Me.OptionNormal.Name = "OptionNormal"
        Me.OptionNormal.Size = New System.Drawing.Size(62, 17)
        Me.OptionNormal.TabIndex = 4
        Me.OptionNormal.TabStop = True
        Me.OptionNormal.Text = "General"
        Me.OptionNormal.UseVisualStyleBackColor = True
        '
        'OptionWorldmap
        '
        Me.OptionWorldmap.AutoSize = True
        Me.OptionWorldmap.Location = New System.Drawing.Point(6, 19)
        Me.OptionWorldmap.Name = "OptionWorldmap"
        Me.OptionWorldmap.Size = New System.Drawing.Size(73, 17)
        Me.OptionWorldmap.TabIndex = 3
        Me.OptionWorldmap.Text = "Worldmap"
        Me.OptionWorldmap.UseVisualStyleBackColor = True
        '
        'GroupAny
        '
        Me.GroupAny.Controls.Add(Me.NumericAny)
        Me.GroupAny.Location = New System.Drawing.Point(12, 140)
        Me.GroupAny.Name = "GroupAny"
        Me.GroupAny.Size = New System.Drawing.Size(102, 50)
        Me.GroupAny.TabIndex = 4
        Me.GroupAny.TabStop = False
        Me.GroupAny.Text = "General"
        '
        'NumericAny
        '
        Me.NumericAny.Location = New System.Drawing.Point(6, 19)
        Me.NumericAny.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.NumericAny.Name = "NumericAny"
        Me.NumericAny.Size = New System.Drawing.Size(86, 20)
        Me.NumericAny.TabIndex = 7
        '
        'GroupWorldmap
        '
        Me.GroupWorldmap.Controls.Add(Me.ComboWorldmapType)
        Me.GroupWorldmap.Controls.Add(Me.NumWorldmap)
        Me.GroupWorldmap.Location = New System.Drawing.Point(12, 86)
        Me.GroupWorldmap.Name = "GroupWorldmap"
        Me.GroupWorldmap.Size = New System.Drawing.Size(215, 48)
        Me.GroupWorldmap.TabIndex = 4
        Me.GroupWorldmap.TabStop = False
        Me.GroupWorldmap.Text = "Worldmap"
        '
        'ComboWorldmapType
        '
        Me.ComboWorldmapType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboWorldmapType.FormattingEnabled = True
        Me.ComboWorldmapType.Items.AddRange(New Object() {"Enter level", "Blocker for level", "Receive flag for level"})
        Me.ComboWorldmapType.Location = New System.Drawing.Point(6, 17)
        Me.ComboWorldmapType.Name = "ComboWorldmapType"
        Me.ComboWorldmapType.Size = New System.Drawing.Size(135, 21)
        Me.ComboWorldmapType.TabIndex = 5
        '
        'NumWorldmap
        '
        Me.NumWorldmap.Location = New System.Drawing.Point(147, 18)
        Me.NumWorldmap.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumWorldmap.Name = "NumWorldmap"
        Me.NumWorldmap.Size = New System.Drawing.Size(62, 20)
        Me.NumWorldmap.TabIndex = 6
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(152, 167)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 8
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(152, 140)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 9
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'Infoplane
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(239, 202)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.GroupWorldmap)
        Me.Controls.Add(Me.GroupAny)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupNumber)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Infoplane"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Infoplane Helper"
        Me.GroupNumber.ResumeLayout(False)
        Me.GroupNumber.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupAny.ResumeLayout(False)
        CType(Me.NumericAny, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupWorldmap.ResumeLayout(False)
        CType(Me.NumWorldmap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OptionHexadecimal As System.Windows.Forms.RadioButton
    Friend WithEvents OptionDec As System.Windows.Forms.RadioButton
    Friend WithEvents GroupNumber As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents OptionNormal As System.Windows.Forms.RadioButton
    Friend WithEvents OptionWorldmap As System.Windows.Forms.RadioButton
    Friend WithEvents GroupAny As System.Windows.Forms.GroupBox
    Friend WithEvents NumericAny As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupWorldmap As System.Windows.Forms.GroupBox
    Friend WithEvents ComboWorldmapType As System.Windows.Forms.ComboBox
    Friend WithEvents NumWorldmap As System.Windows.Forms.NumericUpDown
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
End Class
