<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MiniPalette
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
        Me.Tile7 = New System.Windows.Forms.PictureBox()
        Me.Tile8 = New System.Windows.Forms.PictureBox()
        Me.Tile9 = New System.Windows.Forms.PictureBox()
        Me.Tile4 = New System.Windows.Forms.PictureBox()
        Me.Tile5 = New System.Windows.Forms.PictureBox()
        Me.Tile6 = New System.Windows.Forms.PictureBox()
        Me.Tile1 = New System.Windows.Forms.PictureBox()
        Me.Tile2 = New System.Windows.Forms.PictureBox()
        Me.Tile3 = New System.Windows.Forms.PictureBox()
        Me.Tile0 = New System.Windows.Forms.PictureBox()
        Me.LabelOperation = New System.Windows.Forms.Label()
        CType(Me.Tile7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tile8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tile9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tile4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tile5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tile6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tile1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tile2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tile3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tile0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Tile7
        '
        Me.Tile7.Location = New System.Drawing.Point(12, 12)
        Me.Tile7.Name = "Tile7"
        Me.Tile7.Size = New System.Drawing.Size(32, 32)
        Me.Tile7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Tile7.TabIndex = 6
        Me.Tile7.TabStop = False
        Me.Tile7.WaitOnLoad = True
        '
        'Tile8
        '
        Me.Tile8.Location = New System.Drawing.Point(50, 12)
        Me.Tile8.Name = "Tile8"
        Me.Tile8.Size = New System.Drawing.Size(32, 32)
        Me.Tile8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Tile8.TabIndex = 7
        Me.Tile8.TabStop = False
        Me.Tile8.WaitOnLoad = True
        '
        'Tile9
        '
        Me.Tile9.Location = New System.Drawing.Point(88, 12)
        Me.Tile9.Name = "Tile9"
        Me.Tile9.Size = New System.Drawing.Size(32, 32)
        Me.Tile9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Tile9.TabIndex = 8
        Me.Tile9.TabStop = False
        Me.Tile9.WaitOnLoad = True
        '
        'Tile4
        '
        Me.Tile4.Location = New System.Drawing.Point(12, 50)
        Me.Tile4.Name = "Tile4"
        Me.Tile4.Size = New System.Drawing.Size(32, 32)
        Me.Tile4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Tile4.TabIndex = 9
        Me.Tile4.TabStop = False
        Me.Tile4.WaitOnLoad = True
        '
        'Tile5
        '
        Me.Tile5.Location = New System.Drawing.Point(50, 50)
        Me.Tile5.Name = "Tile5"
        Me.Tile5.Size = New System.Drawing.Size(32, 32)
        Me.Tile5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Tile5.TabIndex = 10
        Me.Tile5.TabStop = False
        Me.Tile5.WaitOnLoad = True
        '
        'Tile6
        '
        Me.Tile6.Location = New System.Drawing.Point(88, 50)
        Me.Tile6.Name = "Tile6"
        Me.Tile6.Size = New System.Drawing.Size(32, 32)
        Me.Tile6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Tile6.TabIndex = 11
        Me.Tile6.TabStop = False
        Me.Tile6.WaitOnLoad = True
        '
        'Tile1
        '
        Me.Tile1.Location = New System.Drawing.Point(12, 88)
        Me.Tile1.Name = "Tile1"
        Me.Tile1.Size = New System.Drawing.Size(32, 32)
        Me.Tile1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Tile1.TabIndex = 12
        Me.Tile1.TabStop = False
        Me.Tile1.WaitOnLoad = True
        '
        'Tile2
        '
        Me.Tile2.Location = New System.Drawing.Point(50, 88)
        Me.Tile2.Name = "Tile2"
        Me.Tile2.Size = New System.Drawing.Size(32, 32)
        Me.Tile2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Tile2.TabIndex = 13
        Me.Tile2.TabStop = False
        Me.Tile2.WaitOnLoad = True
        '
        'Tile3
        '
        Me.Tile3.Location = New System.Drawing.Point(88, 88)
        Me.Tile3.Name = "Tile3"
        Me.Tile3.Size = New System.Drawing.Size(32, 32)
        Me.Tile3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Tile3.TabIndex = 14
        Me.Tile3.TabStop = False
        Me.Tile3.WaitOnLoad = True
        '
        'Tile0
        '
        Me.Tile0.Location = New System.Drawing.Point(12, 126)
        Me.Tile0.Name = "Tile0"
        Me.Tile0.Size = New System.Drawing.Size(32, 32)
        Me.Tile0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Tile0.TabIndex = 15
        Me.Tile0.TabStop = False
        Me.Tile0.WaitOnLoad = True
        '
        'LabelOperation
        '
        Me.LabelOperation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelOperation.Location = New System.Drawing.Point(50, 135)
        Me.LabelOperation.Name = "LabelOperation"
        Me.LabelOperation.Size = New System.Drawing.Size(70, 23)
        Me.LabelOperation.TabIndex = 16
        Me.LabelOperation.Text = "Retrieving"
        Me.LabelOperation.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'MiniPalette
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(132, 170)
        Me.ControlBox = False
        Me.Controls.Add(Me.LabelOperation)
        Me.Controls.Add(Me.Tile0)
        Me.Controls.Add(Me.Tile3)
        Me.Controls.Add(Me.Tile2)
        Me.Controls.Add(Me.Tile1)
        Me.Controls.Add(Me.Tile6)
        Me.Controls.Add(Me.Tile5)
        Me.Controls.Add(Me.Tile4)
        Me.Controls.Add(Me.Tile9)
        Me.Controls.Add(Me.Tile8)
        Me.Controls.Add(Me.Tile7)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MiniPalette"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        CType(Me.Tile7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tile8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tile9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tile4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tile5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tile6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tile1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tile2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tile3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tile0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Tile7 As System.Windows.Forms.PictureBox
    Friend WithEvents Tile8 As System.Windows.Forms.PictureBox
    Friend WithEvents Tile9 As System.Windows.Forms.PictureBox
    Friend WithEvents Tile4 As System.Windows.Forms.PictureBox
    Friend WithEvents Tile5 As System.Windows.Forms.PictureBox
    Friend WithEvents Tile6 As System.Windows.Forms.PictureBox
    Friend WithEvents Tile1 As System.Windows.Forms.PictureBox
    Friend WithEvents Tile2 As System.Windows.Forms.PictureBox
    Friend WithEvents Tile3 As System.Windows.Forms.PictureBox
    Friend WithEvents Tile0 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelOperation As System.Windows.Forms.Label
End Class
