<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FloodInfo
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
        Me.LabelBound = New System.Windows.Forms.Label()
        Me.ChecklistBound = New System.Windows.Forms.CheckedListBox()
        Me.LabelFill = New System.Windows.Forms.Label()
        Me.ChecklistFill = New System.Windows.Forms.CheckedListBox()
        Me.CheckSimple = New System.Windows.Forms.CheckBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LabelBound
        '
        Me.LabelBound.AutoSize = True
        Me.LabelBound.Location = New System.Drawing.Point(12, 9)
        Me.LabelBound.Name = "LabelBound"
        Me.LabelBound.Text = "Bounded by planes"
        '
        'ChecklistBound
        '
        Me.ChecklistBound.CheckOnClick = True
        Me.ChecklistBound.Items.AddRange(New Object() {"Background", "Foreground", "Infoplane"})
        Me.ChecklistBound.Location = New System.Drawing.Point(12, 27)
        Me.ChecklistBound.Name = "ChecklistBound"
        Me.ChecklistBound.Size = New System.Drawing.Size(120, 49)
        Me.ChecklistBound.TabIndex = 0
        '
        'LabelFill
        '
        Me.LabelFill.AutoSize = True
        Me.LabelFill.Location = New System.Drawing.Point(145, 9)
        Me.LabelFill.Name = "LabelFill"
        Me.LabelFill.Text = "Fill planes"
        '
        'ChecklistFill
        '
        Me.ChecklistFill.CheckOnClick = True
        Me.ChecklistFill.Items.AddRange(New Object() {"Background", "Foreground", "Infoplane"})
        Me.ChecklistFill.Location = New System.Drawing.Point(145, 27)
        Me.ChecklistFill.Name = "ChecklistFill"
        Me.ChecklistFill.Size = New System.Drawing.Size(120, 49)
        Me.ChecklistFill.TabIndex = 1
        '
        'CheckSimple
        '
        Me.CheckSimple.AutoSize = True
        Me.CheckSimple.Location = New System.Drawing.Point(12, 88)
        Me.CheckSimple.Name = "CheckSimple"
        Me.CheckSimple.TabIndex = 2
        Me.CheckSimple.Text = "Simple flood fill"
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(190, 84)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 3
        Me.ButtonOK.Text = "OK"
        '
        'FloodInfo
        '
        Me.AcceptButton = Me.ButtonOK
        Me.ClientSize = New System.Drawing.Size(277, 119)
        Me.Controls.Add(Me.LabelBound)
        Me.Controls.Add(Me.ChecklistBound)
        Me.Controls.Add(Me.LabelFill)
        Me.Controls.Add(Me.ChecklistFill)
        Me.Controls.Add(Me.CheckSimple)
        Me.Controls.Add(Me.ButtonOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FloodInfo"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Flood Filler Properties"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabelBound As System.Windows.Forms.Label
    Friend WithEvents ChecklistBound As System.Windows.Forms.CheckedListBox
    Friend WithEvents LabelFill As System.Windows.Forms.Label
    Friend WithEvents ChecklistFill As System.Windows.Forms.CheckedListBox
    Friend WithEvents CheckSimple As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
End Class
