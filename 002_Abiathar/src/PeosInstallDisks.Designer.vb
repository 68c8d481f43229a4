<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PeosInstallDisks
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
        Me.TextCD = New System.Windows.Forms.TextBox()
        Me.TextDisk = New System.Windows.Forms.TextBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Dim Label1 As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Dim Label2 As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Dim Label3 As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.Location = New System.Drawing.Point(12, 9)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(194, 55)
        Label1.TabIndex = 0
        Label1.Text = "Supply the drive letter of the boot CD (not RAM drive) and the destination hard d" & _
    "isk to which AbiatharOS will be installed."
        '
        'Label2
        '
        Label2.AutoSize = True
        Label2.Location = New System.Drawing.Point(12, 70)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(48, 13)
        Label2.TabIndex = 2
        Label2.Text = "CD drive"
        '
        'Label3
        '
        Label3.AutoSize = True
        Label3.Location = New System.Drawing.Point(12, 96)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(52, 13)
        Label3.TabIndex = 2
        Label3.Text = "Hard disk"
        '
        'TextCD
        '
        Me.TextCD.Location = New System.Drawing.Point(70, 67)
        Me.TextCD.MaxLength = 1
        Me.TextCD.Name = "TextCD"
        Me.TextCD.Size = New System.Drawing.Size(29, 20)
        Me.TextCD.TabIndex = 1
        Me.TextCD.Text = "D"
        '
        'TextDisk
        '
        Me.TextDisk.Location = New System.Drawing.Point(70, 93)
        Me.TextDisk.MaxLength = 1
        Me.TextDisk.Name = "TextDisk"
        Me.TextDisk.Size = New System.Drawing.Size(29, 20)
        Me.TextDisk.TabIndex = 2
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(131, 90)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 3
        Me.ButtonOK.Text = "Install"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'PeosInstallDisks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(218, 126)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Label3)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Me.TextDisk)
        Me.Controls.Add(Me.TextCD)
        Me.Controls.Add(Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PeosInstallDisks"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Install AbiatharOS"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextCD As System.Windows.Forms.TextBox
    Friend WithEvents TextDisk As System.Windows.Forms.TextBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
End Class
