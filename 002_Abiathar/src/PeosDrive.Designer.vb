<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PeosDrive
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
        Me.LsvDrives = New System.Windows.Forms.ListView()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Dim Label1 As System.Windows.Forms.Label = New System.Windows.Forms.Label()
        Dim ColumnHeader1 As System.Windows.Forms.ColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Dim ColumnHeader2 As System.Windows.Forms.ColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Dim ColumnHeader3 As System.Windows.Forms.ColumnHeader = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.Location = New System.Drawing.Point(12, 9)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(314, 31)
        Label1.TabIndex = 0
        Label1.Text = "Welcome to AbiatharOS! Choose a disk on which to store the configuration files."
        '
        'LsvDrives
        '
        Me.LsvDrives.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {ColumnHeader1, ColumnHeader2, ColumnHeader3})
        Me.LsvDrives.FullRowSelect = True
        Me.LsvDrives.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LsvDrives.Location = New System.Drawing.Point(15, 43)
        Me.LsvDrives.MultiSelect = False
        Me.LsvDrives.Name = "LsvDrives"
        Me.LsvDrives.Size = New System.Drawing.Size(311, 137)
        Me.LsvDrives.TabIndex = 1
        Me.LsvDrives.UseCompatibleStateImageBehavior = False
        Me.LsvDrives.View = System.Windows.Forms.View.Details
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(251, 186)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 2
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ColumnHeader1
        '
        ColumnHeader1.Text = "Letter"
        ColumnHeader1.Width = 45
        '
        'ColumnHeader2
        '
        ColumnHeader2.Text = "Label"
        ColumnHeader2.Width = 179
        '
        'ColumnHeader3
        '
        ColumnHeader3.Text = "Format"
        ColumnHeader3.Width = 82
        '
        'PeosDrive
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(338, 221)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.LsvDrives)
        Me.Controls.Add(Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PeosDrive"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuration Disk"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LsvDrives As System.Windows.Forms.ListView
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
End Class
