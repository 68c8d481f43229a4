<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Oobe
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
        Dim Resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Oobe))
        Me.CheckUseEm = New System.Windows.Forms.CheckBox()
        Me.CheckExProps = New System.Windows.Forms.CheckBox()
        Me.CheckTed5Planes = New System.Windows.Forms.CheckBox()
        Me.CheckFreeScroll = New System.Windows.Forms.CheckBox()
        Me.CheckOpaquePreview = New System.Windows.Forms.CheckBox()
        Me.CheckHighlightCursor = New System.Windows.Forms.CheckBox()
        Me.CheckSingleTileBrush = New System.Windows.Forms.CheckBox()
        Me.CheckDrag = New System.Windows.Forms.CheckBox()
        Me.Check32Ppt = New System.Windows.Forms.CheckBox()
        Me.CheckLoneEdit = New System.Windows.Forms.CheckBox()
        Me.CheckTileProps = New System.Windows.Forms.CheckBox()
        Me.CheckLinks = New System.Windows.Forms.CheckBox()
        Me.CheckGrid = New System.Windows.Forms.CheckBox()
        Me.CheckContextHelp = New System.Windows.Forms.CheckBox()
        Me.CheckSimultaneousTls = New System.Windows.Forms.CheckBox()
        Me.CheckCombineFI = New System.Windows.Forms.CheckBox()
        Me.LabelWelcome = New System.Windows.Forms.Label()
        Me.LabelInstructions = New System.Windows.Forms.Label()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.LabelConfLater = New System.Windows.Forms.Label()
        Dim GroupBox1 As System.Windows.Forms.GroupBox
        Dim GroupBox2 As System.Windows.Forms.GroupBox
        GroupBox1 = New System.Windows.Forms.GroupBox()
        GroupBox2 = New System.Windows.Forms.GroupBox()
        GroupBox1.SuspendLayout()
        GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        GroupBox1.Controls.Add(Me.CheckUseEm)
        GroupBox1.Controls.Add(Me.CheckExProps)
        GroupBox1.Controls.Add(Me.CheckTed5Planes)
        GroupBox1.Controls.Add(Me.CheckFreeScroll)
        GroupBox1.Controls.Add(Me.CheckOpaquePreview)
        GroupBox1.Controls.Add(Me.CheckHighlightCursor)
        GroupBox1.Controls.Add(Me.CheckSingleTileBrush)
        GroupBox1.Controls.Add(Me.CheckDrag)
        GroupBox1.Location = New System.Drawing.Point(195, 44)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New System.Drawing.Size(232, 203)
        GroupBox1.TabIndex = 2
        GroupBox1.TabStop = False
        GroupBox1.Text = "Editor Settings"
        '
        'CheckUseEm
        '
        Me.CheckUseEm.AutoSize = True
        Me.CheckUseEm.Location = New System.Drawing.Point(6, 180)
        Me.CheckUseEm.Name = "CheckUseEm"
        Me.CheckUseEm.Size = New System.Drawing.Size(202, 17)
        Me.CheckUseEm.TabIndex = 7
        Me.CheckUseEm.Text = "Set tool defaults to emulate Keengine"
        Me.CheckUseEm.UseVisualStyleBackColor = True
        '
        'CheckExProps
        '
        Me.CheckExProps.AutoSize = True
        Me.CheckExProps.Location = New System.Drawing.Point(6, 157)
        Me.CheckExProps.Name = "CheckExProps"
        Me.CheckExProps.Size = New System.Drawing.Size(197, 17)
        Me.CheckExProps.TabIndex = 6
        Me.CheckExProps.Text = "Draw extended tile property overlays"
        Me.CheckExProps.UseVisualStyleBackColor = True
        '
        'CheckTed5Planes
        '
        Me.CheckTed5Planes.AutoSize = True
        Me.CheckTed5Planes.Location = New System.Drawing.Point(6, 134)
        Me.CheckTed5Planes.Name = "CheckTed5Planes"
        Me.CheckTed5Planes.Size = New System.Drawing.Size(169, 17)
        Me.CheckTed5Planes.TabIndex = 5
        Me.CheckTed5Planes.Text = "Use TED5-style plane controls"
        Me.CheckTed5Planes.UseVisualStyleBackColor = True
        '
        'CheckFreeScroll
        '
        Me.CheckFreeScroll.AutoSize = True
        Me.CheckFreeScroll.Location = New System.Drawing.Point(6, 111)
        Me.CheckFreeScroll.Name = "CheckFreeScroll"
        Me.CheckFreeScroll.Size = New System.Drawing.Size(192, 17)
        Me.CheckFreeScroll.TabIndex = 4
        Me.CheckFreeScroll.Text = "Allow scrolling outside level borders"
        Me.CheckFreeScroll.UseVisualStyleBackColor = True
        '
        'CheckOpaquePreview
        '
        Me.CheckOpaquePreview.AutoSize = True
        Me.CheckOpaquePreview.Location = New System.Drawing.Point(6, 88)
        Me.CheckOpaquePreview.Name = "CheckOpaquePreview"
        Me.CheckOpaquePreview.Size = New System.Drawing.Size(224, 17)
        Me.CheckOpaquePreview.TabIndex = 3
        Me.CheckOpaquePreview.Text = "Draw tile placement previews fully opaque"
        Me.CheckOpaquePreview.UseVisualStyleBackColor = True
        '
        'CheckHighlightCursor
        '
        Me.CheckHighlightCursor.AutoSize = True
        Me.CheckHighlightCursor.Location = New System.Drawing.Point(6, 65)
        Me.CheckHighlightCursor.Name = "CheckHighlightCursor"
        Me.CheckHighlightCursor.Size = New System.Drawing.Size(181, 17)
        Me.CheckHighlightCursor.TabIndex = 2
        Me.CheckHighlightCursor.Text = "Highlight the tile under the cursor"
        Me.CheckHighlightCursor.UseVisualStyleBackColor = True
        '
        'CheckSingleTileBrush
        '
        Me.CheckSingleTileBrush.AutoSize = True
        Me.CheckSingleTileBrush.Location = New System.Drawing.Point(6, 42)
        Me.CheckSingleTileBrush.Name = "CheckSingleTileBrush"
        Me.CheckSingleTileBrush.Size = New System.Drawing.Size(210, 17)
        Me.CheckSingleTileBrush.TabIndex = 1
        Me.CheckSingleTileBrush.Text = "Show the selected tile under the cursor"
        Me.CheckSingleTileBrush.UseVisualStyleBackColor = True
        '
        'CheckDrag
        '
        Me.CheckDrag.AutoSize = True
        Me.CheckDrag.Location = New System.Drawing.Point(6, 19)
        Me.CheckDrag.Name = "CheckDrag"
        Me.CheckDrag.Size = New System.Drawing.Size(187, 17)
        Me.CheckDrag.TabIndex = 0
        Me.CheckDrag.Text = "Allow drag motions to define areas"
        Me.CheckDrag.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.Check32Ppt)
        GroupBox2.Controls.Add(Me.CheckLoneEdit)
        GroupBox2.Controls.Add(Me.CheckTileProps)
        GroupBox2.Controls.Add(Me.CheckLinks)
        GroupBox2.Controls.Add(Me.CheckGrid)
        GroupBox2.Controls.Add(Me.CheckContextHelp)
        GroupBox2.Controls.Add(Me.CheckSimultaneousTls)
        GroupBox2.Controls.Add(Me.CheckCombineFI)
        GroupBox2.Location = New System.Drawing.Point(433, 44)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(214, 203)
        GroupBox2.TabIndex = 4
        GroupBox2.TabStop = False
        GroupBox2.Text = "Startup View Settings"
        '
        'Check32Ppt
        '
        Me.Check32Ppt.AutoSize = True
        Me.Check32Ppt.Location = New System.Drawing.Point(6, 180)
        Me.Check32Ppt.Name = "Check32Ppt"
        Me.Check32Ppt.Size = New System.Drawing.Size(143, 17)
        Me.Check32Ppt.TabIndex = 7
        Me.Check32Ppt.Text = "Zoom to 32 pixels per tile"
        Me.Check32Ppt.UseVisualStyleBackColor = True
        '
        'CheckLoneEdit
        '
        Me.CheckLoneEdit.AutoSize = True
        Me.CheckLoneEdit.Location = New System.Drawing.Point(6, 157)
        Me.CheckLoneEdit.Name = "CheckLoneEdit"
        Me.CheckLoneEdit.Size = New System.Drawing.Size(159, 17)
        Me.CheckLoneEdit.TabIndex = 6
        Me.CheckLoneEdit.Text = "Edit only one plane at a time"
        Me.CheckLoneEdit.UseVisualStyleBackColor = True
        '
        'CheckTileProps
        '
        Me.CheckTileProps.AutoSize = True
        Me.CheckTileProps.Location = New System.Drawing.Point(6, 134)
        Me.CheckTileProps.Name = "CheckTileProps"
        Me.CheckTileProps.Size = New System.Drawing.Size(152, 17)
        Me.CheckTileProps.TabIndex = 5
        Me.CheckTileProps.Text = "Show tile property overlays"
        Me.CheckTileProps.UseVisualStyleBackColor = True
        '
        'CheckLinks
        '
        Me.CheckLinks.AutoSize = True
        Me.CheckLinks.Location = New System.Drawing.Point(6, 111)
        Me.CheckLinks.Name = "CheckLinks"
        Me.CheckLinks.Size = New System.Drawing.Size(121, 17)
        Me.CheckLinks.TabIndex = 4
        Me.CheckLinks.Text = "Draw infoplane links"
        Me.CheckLinks.UseVisualStyleBackColor = True
        '
        'CheckGrid
        '
        Me.CheckGrid.AutoSize = True
        Me.CheckGrid.Location = New System.Drawing.Point(6, 88)
        Me.CheckGrid.Name = "CheckGrid"
        Me.CheckGrid.Size = New System.Drawing.Size(91, 17)
        Me.CheckGrid.TabIndex = 3
        Me.CheckGrid.Text = "Show the grid"
        Me.CheckGrid.UseVisualStyleBackColor = True
        '
        'CheckContextHelp
        '
        Me.CheckContextHelp.AutoSize = True
        Me.CheckContextHelp.Location = New System.Drawing.Point(6, 65)
        Me.CheckContextHelp.Name = "CheckContextHelp"
        Me.CheckContextHelp.Size = New System.Drawing.Size(173, 17)
        Me.CheckContextHelp.TabIndex = 2
        Me.CheckContextHelp.Text = "Show the contextual help pane"
        Me.CheckContextHelp.UseVisualStyleBackColor = True
        '
        'CheckSimultaneousTls
        '
        Me.CheckSimultaneousTls.AutoSize = True
        Me.CheckSimultaneousTls.Location = New System.Drawing.Point(6, 42)
        Me.CheckSimultaneousTls.Name = "CheckSimultaneousTls"
        Me.CheckSimultaneousTls.Size = New System.Drawing.Size(200, 17)
        Me.CheckSimultaneousTls.TabIndex = 1
        Me.CheckSimultaneousTls.Text = "Show tileset and level simultaneously"
        Me.CheckSimultaneousTls.UseVisualStyleBackColor = True
        '
        'CheckCombineFI
        '
        Me.CheckCombineFI.AutoSize = True
        Me.CheckCombineFI.Location = New System.Drawing.Point(6, 19)
        Me.CheckCombineFI.Name = "CheckCombineFI"
        Me.CheckCombineFI.Size = New System.Drawing.Size(200, 17)
        Me.CheckCombineFI.TabIndex = 0
        Me.CheckCombineFI.Text = "Combine foreground and icon tilesets"
        Me.CheckCombineFI.UseVisualStyleBackColor = True
        '
        'LabelWelcome
        '
        Me.LabelWelcome.AutoSize = True
        Me.LabelWelcome.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelWelcome.Location = New System.Drawing.Point(12, 9)
        Me.LabelWelcome.Name = "LabelWelcome"
        Me.LabelWelcome.Size = New System.Drawing.Size(247, 32)
        Me.LabelWelcome.TabIndex = 0
        Me.LabelWelcome.Text = "Welcome to Abiathar!"
        '
        'LabelInstructions
        '
        Me.LabelInstructions.Location = New System.Drawing.Point(15, 41)
        Me.LabelInstructions.Name = "LabelInstructions"
        Me.LabelInstructions.Size = New System.Drawing.Size(174, 238)
        Me.LabelInstructions.TabIndex = 1
        Me.LabelInstructions.Text = Resources.GetString("LabelInstructions.Text")
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(572, 253)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 3
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'LabelConfLater
        '
        Me.LabelConfLater.AutoSize = True
        Me.LabelConfLater.Location = New System.Drawing.Point(283, 258)
        Me.LabelConfLater.Name = "LabelConfLater"
        Me.LabelConfLater.Size = New System.Drawing.Size(283, 13)
        Me.LabelConfLater.TabIndex = 5
        Me.LabelConfLater.Text = "These settings can be changed later in File | Configuration."
        Me.LabelConfLater.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Oobe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(659, 288)
        Me.Controls.Add(Me.LabelConfLater)
        Me.Controls.Add(GroupBox2)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(GroupBox1)
        Me.Controls.Add(Me.LabelInstructions)
        Me.Controls.Add(Me.LabelWelcome)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Oobe"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Abiathar Setup"
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        GroupBox2.ResumeLayout(False)
        GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckOpaquePreview As System.Windows.Forms.CheckBox
    Friend WithEvents CheckHighlightCursor As System.Windows.Forms.CheckBox
    Friend WithEvents CheckSingleTileBrush As System.Windows.Forms.CheckBox
    Friend WithEvents CheckDrag As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents CheckFreeScroll As System.Windows.Forms.CheckBox
    Friend WithEvents CheckTed5Planes As System.Windows.Forms.CheckBox
    Friend WithEvents CheckExProps As System.Windows.Forms.CheckBox
    Friend WithEvents CheckUseEm As System.Windows.Forms.CheckBox
    Friend WithEvents CheckSimultaneousTls As System.Windows.Forms.CheckBox
    Friend WithEvents CheckCombineFI As System.Windows.Forms.CheckBox
    Friend WithEvents CheckContextHelp As System.Windows.Forms.CheckBox
    Friend WithEvents CheckGrid As System.Windows.Forms.CheckBox
    Friend WithEvents CheckTileProps As System.Windows.Forms.CheckBox
    Friend WithEvents CheckLinks As System.Windows.Forms.CheckBox
    Friend WithEvents CheckLoneEdit As System.Windows.Forms.CheckBox
    Friend WithEvents Check32Ppt As System.Windows.Forms.CheckBox
    Friend WithEvents LabelInstructions As System.Windows.Forms.Label
    Friend WithEvents LabelWelcome As System.Windows.Forms.Label
    Friend WithEvents LabelConfLater As System.Windows.Forms.Label
End Class
