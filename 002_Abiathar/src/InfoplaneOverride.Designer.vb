<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InfoplaneOverride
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
        Me.OptNoOverride = New System.Windows.Forms.RadioButton()
        Me.OptOverride = New System.Windows.Forms.RadioButton()
        Me.TextBitmap = New System.Windows.Forms.TextBox()
        Me.BtnBrowse = New System.Windows.Forms.Button()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Dim Label1 As System.Windows.Forms.Label
        Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.Location = New System.Drawing.Point(12, 9)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(296, 45)
        Label1.TabIndex = 0
        Label1.Text = "Abiathar can use different icons for the foreground and infoplane. Here, you can" & _
            " select a bitmap to use for the infoplane icons."
        '
        'OptNoOverride
        '
        Me.OptNoOverride.AutoSize = True
        Me.OptNoOverride.Location = New System.Drawing.Point(12, 57)
        Me.OptNoOverride.Name = "OptNoOverride"
        Me.OptNoOverride.Size = New System.Drawing.Size(254, 17)
        Me.OptNoOverride.TabIndex = 1
        Me.OptNoOverride.TabStop = True
        Me.OptNoOverride.Text = "Use the same icons for foreground and infoplane"
        Me.OptNoOverride.UseVisualStyleBackColor = True
        '
        'OptOverride
        '
        Me.OptOverride.AutoSize = True
        Me.OptOverride.Location = New System.Drawing.Point(12, 80)
        Me.OptOverride.Name = "OptOverride"
        Me.OptOverride.Size = New System.Drawing.Size(192, 17)
        Me.OptOverride.TabIndex = 1
        Me.OptOverride.TabStop = True
        Me.OptOverride.Text = "Use different icons for the infoplane"
        Me.OptOverride.UseVisualStyleBackColor = True
        '
        'TextBitmap
        '
        Me.TextBitmap.Location = New System.Drawing.Point(32, 103)
        Me.TextBitmap.Name = "TextBitmap"
        Me.TextBitmap.Size = New System.Drawing.Size(195, 20)
        Me.TextBitmap.TabIndex = 2
        '
        'BtnBrowse
        '
        Me.BtnBrowse.Location = New System.Drawing.Point(233, 101)
        Me.BtnBrowse.Name = "BtnBrowse"
        Me.BtnBrowse.Size = New System.Drawing.Size(75, 23)
        Me.BtnBrowse.TabIndex = 3
        Me.BtnBrowse.Text = "Browse"
        Me.BtnBrowse.UseVisualStyleBackColor = True
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(233, 132)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(75, 23)
        Me.BtnOK.TabIndex = 4
        Me.BtnOK.Text = "OK"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(152, 132)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 23)
        Me.BtnCancel.TabIndex = 5
        Me.BtnCancel.Text = "Cancel"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'InfoplaneOverride
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(320, 167)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.BtnBrowse)
        Me.Controls.Add(Me.TextBitmap)
        Me.Controls.Add(Me.OptOverride)
        Me.Controls.Add(Me.OptNoOverride)
        Me.Controls.Add(Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InfoplaneOverride"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Infoplane Override"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OptNoOverride As System.Windows.Forms.RadioButton
    Friend WithEvents OptOverride As System.Windows.Forms.RadioButton
    Friend WithEvents TextBitmap As System.Windows.Forms.TextBox
    Friend WithEvents BtnBrowse As System.Windows.Forms.Button
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
End Class
