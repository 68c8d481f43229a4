<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Wait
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
        Me.SpinBar = New System.Windows.Forms.ProgressBar()
        Me.Operation = New System.Windows.Forms.Label()
        Me.Worker = New System.ComponentModel.BackgroundWorker()
        Me.SuspendLayout()
        '
        'SpinBar
        '
        Me.SpinBar.Location = New System.Drawing.Point(12, 21)
        Me.SpinBar.MarqueeAnimationSpeed = 15
        Me.SpinBar.Name = "SpinBar"
        Me.SpinBar.Size = New System.Drawing.Size(306, 25)
        Me.SpinBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.SpinBar.TabIndex = 0
        '
        'Operation
        '
        Me.Operation.AutoSize = True
        Me.Operation.Location = New System.Drawing.Point(12, 5)
        Me.Operation.Name = "Operation"
        Me.Operation.Size = New System.Drawing.Size(70, 13)
        Me.Operation.TabIndex = 1
        Me.Operation.Text = "Please wait..."
        '
        'Worker
        '
        '
        'Wait
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(326, 54)
        Me.ControlBox = False
        Me.Controls.Add(Me.Operation)
        Me.Controls.Add(Me.SpinBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Wait"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "One Moment"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SpinBar As System.Windows.Forms.ProgressBar
    Friend WithEvents Operation As System.Windows.Forms.Label
    Friend WithEvents Worker As System.ComponentModel.BackgroundWorker
End Class
