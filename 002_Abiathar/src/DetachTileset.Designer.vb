<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DetachTileset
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
        Me.TilesMenu = New System.Windows.Forms.MenuStrip()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LabelTool = New System.Windows.Forms.Label()
        Me.LabelToolData = New System.Windows.Forms.Label()
        Me.PanelTiles = New Abiathar.BufferedPanel()
        Me.TilesMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'TilesMenu
        '
        Me.TilesMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolsToolStripMenuItem})
        Me.TilesMenu.Location = New System.Drawing.Point(0, 0)
        Me.TilesMenu.Name = "TilesMenu"
        Me.TilesMenu.Size = New System.Drawing.Size(630, 24)
        Me.TilesMenu.TabIndex = 1
        Me.TilesMenu.Text = "MenuStrip1"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        '
        'LabelTool
        '
        Me.LabelTool.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelTool.Location = New System.Drawing.Point(98, 565)
        Me.LabelTool.Name = "LabelTool"
        Me.LabelTool.Size = New System.Drawing.Size(520, 17)
        Me.LabelTool.TabIndex = 2
        Me.LabelTool.Text = "No Tool"
        Me.LabelTool.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelToolData
        '
        Me.LabelToolData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelToolData.Location = New System.Drawing.Point(98, 548)
        Me.LabelToolData.Name = "LabelToolData"
        Me.LabelToolData.Size = New System.Drawing.Size(520, 17)
        Me.LabelToolData.TabIndex = 2
        Me.LabelToolData.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelTiles
        '
        Me.PanelTiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelTiles.Location = New System.Drawing.Point(12, 27)
        Me.PanelTiles.Name = "PanelTiles"
        Me.PanelTiles.Size = New System.Drawing.Size(606, 518)
        Me.PanelTiles.TabIndex = 0
        Me.PanelTiles.UseDoubleBuffering = True
        '
        'DetachTileset
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(630, 591)
        Me.Controls.Add(Me.LabelToolData)
        Me.Controls.Add(Me.LabelTool)
        Me.Controls.Add(Me.PanelTiles)
        Me.Controls.Add(Me.TilesMenu)
        Me.MainMenuStrip = Me.TilesMenu
        Me.Name = "DetachTileset"
        Me.ShowIcon = False
        Me.Text = "Abiathar Detached Tileset"
        Me.TopMost = True
        Me.TilesMenu.ResumeLayout(False)
        Me.TilesMenu.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelTiles As Abiathar.BufferedPanel
    Friend WithEvents TilesMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelTool As System.Windows.Forms.Label
    Friend WithEvents LabelToolData As System.Windows.Forms.Label
End Class
