<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DidYouKnow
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
        Me.components = New System.ComponentModel.Container()
        Me.LabelTip = New System.Windows.Forms.Label()
        Me.TimerFadeTips = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'LabelTip
        '
        Me.LabelTip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelTip.Name = "LabelTip"
        Me.LabelTip.Padding = New System.Windows.Forms.Padding(6)
        Me.LabelTip.TabIndex = 0
        '
        'TimerFadeTips
        '
        Me.TimerFadeTips.Interval = 100
        '
        'DidYouKnow
        '
        Me.BackColor = System.Drawing.SystemColors.Info
        Me.ClientSize = New System.Drawing.Size(200, 80)
        Me.Controls.Add(Me.LabelTip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "DidYouKnow"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Did you know?"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LabelTip As System.Windows.Forms.Label
    Friend WithEvents TimerFadeTips As System.Windows.Forms.Timer
End Class
