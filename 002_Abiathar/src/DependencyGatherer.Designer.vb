<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DependencyGatherer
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
        Me.TextFolder = New System.Windows.Forms.TextBox()
        Me.LabelFolder = New System.Windows.Forms.Label()
        Me.ButtonDirectory = New System.Windows.Forms.Button()
        Me.GroupGraphics = New System.Windows.Forms.GroupBox()
        Me.CheckDumpGraphics = New System.Windows.Forms.CheckBox()
        Me.ComboEgadict = New System.Windows.Forms.ComboBox()
        Me.ComboEgahead = New System.Windows.Forms.ComboBox()
        Me.ComboEgagraph = New System.Windows.Forms.ComboBox()
        Me.GroupMaps = New System.Windows.Forms.GroupBox()
        Me.CheckDumpMaps = New System.Windows.Forms.CheckBox()
        Me.ComboGamemaps = New System.Windows.Forms.ComboBox()
        Me.ComboMapdict = New System.Windows.Forms.ComboBox()
        Me.ComboMaphead = New System.Windows.Forms.ComboBox()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ComboEpisode = New System.Windows.Forms.ComboBox()
        Me.GroupTileinfo = New System.Windows.Forms.GroupBox()
        Me.ComboMetamap = New System.Windows.Forms.ComboBox()
        Me.ComboTileinfo = New System.Windows.Forms.ComboBox()
        Me.ButtonFind = New System.Windows.Forms.Button()
        Me.ButtonStep = New System.Windows.Forms.Button()
        Me.GroupGraphics.SuspendLayout()
        Me.GroupMaps.SuspendLayout()
        Me.GroupTileinfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextFolder
        '
        Me.TextFolder.Location = New System.Drawing.Point(12, 25)
        Me.TextFolder.Name = "TextFolder"
        Me.TextFolder.Size = New System.Drawing.Size(236, 20)
        Me.TextFolder.TabIndex = 0
        Me.TextFolder.Text = "."
        '
        'LabelFolder
        '
        Me.LabelFolder.AutoSize = True
        Me.LabelFolder.Location = New System.Drawing.Point(12, 9)
        Me.LabelFolder.Name = "LabelFolder"
        Me.LabelFolder.Size = New System.Drawing.Size(49, 13)
        Me.LabelFolder.TabIndex = 1
        Me.LabelFolder.Text = "Directory"
        '
        'ButtonDirectory
        '
        Me.ButtonDirectory.Location = New System.Drawing.Point(254, 24)
        Me.ButtonDirectory.Name = "ButtonDirectory"
        Me.ButtonDirectory.Size = New System.Drawing.Size(33, 21)
        Me.ButtonDirectory.TabIndex = 1
        Me.ButtonDirectory.Text = "..."
        Me.ButtonDirectory.UseVisualStyleBackColor = True
        '
        'GroupGraphics
        '
        Me.GroupGraphics.Controls.Add(Me.CheckDumpGraphics)
        Me.GroupGraphics.Controls.Add(Me.ComboEgadict)
        Me.GroupGraphics.Controls.Add(Me.ComboEgahead)
        Me.GroupGraphics.Controls.Add(Me.ComboEgagraph)
        Me.GroupGraphics.Location = New System.Drawing.Point(12, 51)
        Me.GroupGraphics.Name = "GroupGraphics"
        Me.GroupGraphics.Size = New System.Drawing.Size(182, 134)
        Me.GroupGraphics.TabIndex = 3
        Me.GroupGraphics.TabStop = False
        Me.GroupGraphics.Text = "Graphics"
        '
        'CheckDumpGraphics
        '
        Me.CheckDumpGraphics.AutoSize = True
        Me.CheckDumpGraphics.Location = New System.Drawing.Point(6, 111)
        Me.CheckDumpGraphics.Name = "CheckDumpGraphics"
        Me.CheckDumpGraphics.Size = New System.Drawing.Size(88, 17)
        Me.CheckDumpGraphics.TabIndex = 3
        Me.CheckDumpGraphics.Text = "From memory"
        Me.CheckDumpGraphics.UseVisualStyleBackColor = True
        '
        'ComboEgadict
        '
        Me.ComboEgadict.FormattingEnabled = True
        Me.ComboEgadict.Items.AddRange(New Object() {"EGADICT.KDR", "EGADCT.KDR", "EGADICT.DRE"})
        Me.ComboEgadict.Location = New System.Drawing.Point(6, 73)
        Me.ComboEgadict.Name = "ComboEgadict"
        Me.ComboEgadict.Size = New System.Drawing.Size(170, 21)
        Me.ComboEgadict.TabIndex = 6
        Me.ComboEgadict.Text = "EGADICT.KDR"
        '
        'ComboEgahead
        '
        Me.ComboEgahead.FormattingEnabled = True
        Me.ComboEgahead.Items.AddRange(New Object() {"EGAHEAD.KDR", "EGAHEAD.DRE", "EGAHEAD.DRE.KDR"})
        Me.ComboEgahead.Location = New System.Drawing.Point(6, 46)
        Me.ComboEgahead.Name = "ComboEgahead"
        Me.ComboEgahead.Size = New System.Drawing.Size(170, 21)
        Me.ComboEgahead.TabIndex = 5
        Me.ComboEgahead.Text = "EGAHEAD.KDR"
        '
        'ComboEgagraph
        '
        Me.ComboEgagraph.FormattingEnabled = True
        Me.ComboEgagraph.Items.AddRange(New Object() {"KDREAMS.EGA", "EGAGRAPH.KDR", "EGAGRAPH.DRE", "GRAPHICS.KDR"})
        Me.ComboEgagraph.Location = New System.Drawing.Point(6, 19)
        Me.ComboEgagraph.Name = "ComboEgagraph"
        Me.ComboEgagraph.Size = New System.Drawing.Size(170, 21)
        Me.ComboEgagraph.TabIndex = 4
        Me.ComboEgagraph.Text = "KDREAMS.EGA"
        '
        'GroupMaps
        '
        Me.GroupMaps.Controls.Add(Me.CheckDumpMaps)
        Me.GroupMaps.Controls.Add(Me.ComboGamemaps)
        Me.GroupMaps.Controls.Add(Me.ComboMapdict)
        Me.GroupMaps.Controls.Add(Me.ComboMaphead)
        Me.GroupMaps.Location = New System.Drawing.Point(200, 51)
        Me.GroupMaps.Name = "GroupMaps"
        Me.GroupMaps.Size = New System.Drawing.Size(180, 134)
        Me.GroupMaps.TabIndex = 3
        Me.GroupMaps.TabStop = False
        Me.GroupMaps.Text = "Maps"
        '
        'CheckDumpMaps
        '
        Me.CheckDumpMaps.AutoSize = True
        Me.CheckDumpMaps.Location = New System.Drawing.Point(6, 111)
        Me.CheckDumpMaps.Name = "CheckDumpMaps"
        Me.CheckDumpMaps.Size = New System.Drawing.Size(54, 17)
        Me.CheckDumpMaps.TabIndex = 7
        Me.CheckDumpMaps.Text = "Dump"
        Me.CheckDumpMaps.UseVisualStyleBackColor = True
        '
        'ComboGamemaps
        '
        Me.ComboGamemaps.FormattingEnabled = True
        Me.ComboGamemaps.Items.AddRange(New Object() {"KDREAMS.MAP", "GAMEMAPS.KDR", "GAMEMAPS.DRE", "CUSTMAPS.KDR"})
        Me.ComboGamemaps.Location = New System.Drawing.Point(6, 19)
        Me.ComboGamemaps.Name = "ComboGamemaps"
        Me.ComboGamemaps.Size = New System.Drawing.Size(168, 21)
        Me.ComboGamemaps.TabIndex = 8
        Me.ComboGamemaps.Text = "KDREAMS.MAP"
        '
        'ComboMapdict
        '
        Me.ComboMapdict.FormattingEnabled = True
        Me.ComboMapdict.Items.AddRange(New Object() {"MAPDICT.KDR", "MAPDCT.KDR", "MAPDICT.DRE"})
        Me.ComboMapdict.Location = New System.Drawing.Point(6, 73)
        Me.ComboMapdict.Name = "ComboMapdict"
        Me.ComboMapdict.Size = New System.Drawing.Size(168, 21)
        Me.ComboMapdict.TabIndex = 10
        Me.ComboMapdict.Text = "MAPDICT.KDR"
        '
        'ComboMaphead
        '
        Me.ComboMaphead.FormattingEnabled = True
        Me.ComboMaphead.Items.AddRange(New Object() {"MAPHEAD.KDR", "MAPHEAD.DRE"})
        Me.ComboMaphead.Location = New System.Drawing.Point(6, 46)
        Me.ComboMaphead.Name = "ComboMaphead"
        Me.ComboMaphead.Size = New System.Drawing.Size(168, 21)
        Me.ComboMaphead.TabIndex = 9
        Me.ComboMaphead.Text = "MAPHEAD.KDR"
        '
        'ButtonOK
        '
        Me.ButtonOK.Location = New System.Drawing.Point(281, 244)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(99, 24)
        Me.ButtonOK.TabIndex = 15
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(200, 244)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 24)
        Me.ButtonCancel.TabIndex = 16
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ComboEpisode
        '
        Me.ComboEpisode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboEpisode.FormattingEnabled = True
        Me.ComboEpisode.Location = New System.Drawing.Point(293, 24)
        Me.ComboEpisode.Name = "ComboEpisode"
        Me.ComboEpisode.Size = New System.Drawing.Size(87, 21)
        Me.ComboEpisode.TabIndex = 2
        '
        'GroupTileinfo
        '
        Me.GroupTileinfo.Controls.Add(Me.ComboMetamap)
        Me.GroupTileinfo.Controls.Add(Me.ComboTileinfo)
        Me.GroupTileinfo.Location = New System.Drawing.Point(12, 191)
        Me.GroupTileinfo.Name = "GroupTileinfo"
        Me.GroupTileinfo.Size = New System.Drawing.Size(182, 77)
        Me.GroupTileinfo.TabIndex = 6
        Me.GroupTileinfo.TabStop = False
        Me.GroupTileinfo.Text = "Tileinfo"
        '
        'ComboMetamap
        '
        Me.ComboMetamap.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboMetamap.FormattingEnabled = True
        Me.ComboMetamap.Location = New System.Drawing.Point(6, 46)
        Me.ComboMetamap.Name = "ComboMetamap"
        Me.ComboMetamap.Size = New System.Drawing.Size(170, 21)
        Me.ComboMetamap.TabIndex = 11
        '
        'ComboTileinfo
        '
        Me.ComboTileinfo.FormattingEnabled = True
        Me.ComboTileinfo.Items.AddRange(New Object() {"KDREAMS.EGA", "EGAGRAPH.KDR", "EGAGRAPH.DRE", "GRAPHICS.KDR"})
        Me.ComboTileinfo.Location = New System.Drawing.Point(6, 19)
        Me.ComboTileinfo.Name = "ComboTileinfo"
        Me.ComboTileinfo.Size = New System.Drawing.Size(170, 21)
        Me.ComboTileinfo.TabIndex = 12
        Me.ComboTileinfo.Text = "KDREAMS.EGA"
        '
        'ButtonFind
        '
        Me.ButtonFind.Location = New System.Drawing.Point(254, 214)
        Me.ButtonFind.Name = "ButtonFind"
        Me.ButtonFind.Size = New System.Drawing.Size(126, 24)
        Me.ButtonFind.TabIndex = 14
        Me.ButtonFind.Text = "Auto Detect"
        Me.ButtonFind.UseVisualStyleBackColor = True
        '
        'ButtonStep
        '
        Me.ButtonStep.Location = New System.Drawing.Point(200, 214)
        Me.ButtonStep.Name = "ButtonStep"
        Me.ButtonStep.Size = New System.Drawing.Size(48, 24)
        Me.ButtonStep.TabIndex = 13
        Me.ButtonStep.Text = "Step"
        Me.ButtonStep.UseVisualStyleBackColor = True
        '
        'DependencyGatherer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(392, 280)
        Me.Controls.Add(Me.GroupTileinfo)
        Me.Controls.Add(Me.ComboEpisode)
        Me.Controls.Add(Me.ButtonStep)
        Me.Controls.Add(Me.ButtonFind)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.GroupMaps)
        Me.Controls.Add(Me.GroupGraphics)
        Me.Controls.Add(Me.ButtonDirectory)
        Me.Controls.Add(Me.LabelFolder)
        Me.Controls.Add(Me.TextFolder)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DependencyGatherer"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dependency Collector"
        Me.GroupGraphics.ResumeLayout(False)
        Me.GroupGraphics.PerformLayout()
        Me.GroupMaps.ResumeLayout(False)
        Me.GroupMaps.PerformLayout()
        Me.GroupTileinfo.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextFolder As System.Windows.Forms.TextBox
    Friend WithEvents LabelFolder As System.Windows.Forms.Label
    Friend WithEvents ButtonDirectory As System.Windows.Forms.Button
    Friend WithEvents GroupGraphics As System.Windows.Forms.GroupBox
    Friend WithEvents ComboEgahead As System.Windows.Forms.ComboBox
    Friend WithEvents ComboEgagraph As System.Windows.Forms.ComboBox
    Friend WithEvents GroupMaps As System.Windows.Forms.GroupBox
    Friend WithEvents ComboEgadict As System.Windows.Forms.ComboBox
    Friend WithEvents CheckDumpGraphics As System.Windows.Forms.CheckBox
    Friend WithEvents CheckDumpMaps As System.Windows.Forms.CheckBox
    Friend WithEvents ComboGamemaps As System.Windows.Forms.ComboBox
    Friend WithEvents ComboMapdict As System.Windows.Forms.ComboBox
    Friend WithEvents ComboMaphead As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ComboEpisode As System.Windows.Forms.ComboBox
    Friend WithEvents GroupTileinfo As System.Windows.Forms.GroupBox
    Friend WithEvents ComboTileinfo As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonFind As System.Windows.Forms.Button
    Friend WithEvents ButtonStep As System.Windows.Forms.Button
    Friend WithEvents ComboMetamap As System.Windows.Forms.ComboBox
End Class
