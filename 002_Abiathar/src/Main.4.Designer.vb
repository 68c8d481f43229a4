Partial Class Main
    Inherits System.Windows.Forms.Form

    Friend WithEvents ExportImageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ReconfigToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents InfoplaneOverrideToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColorMappingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AudioFilesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SongMappingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResourcesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PatchesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelVeriMaps As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents VeriMapsSignatureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimerTip As System.Windows.Forms.Timer
    Friend WithEvents ContextualToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelContextHelp As System.Windows.Forms.Panel
    Friend WithEvents LabelContextHelp As System.Windows.Forms.Label
    Friend WithEvents LabelContextTool As System.Windows.Forms.Label
    Friend WithEvents OSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CommandPromptToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DOSBoxToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShutDownToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InstallToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ConfigurationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindHighlightToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusFindTool As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TimerFind As System.Windows.Forms.Timer
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EnterIDBack As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EnterIDFore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EnterIDInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelBackground As System.Windows.Forms.Label
    Friend WithEvents LabelForeground As System.Windows.Forms.Label
    Friend WithEvents LabelInfoplane As System.Windows.Forms.Label
    Friend WithEvents InitializeNetworkToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimeMachineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CrashNowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TileinfoOverlayControl As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ZipToToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TourToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TableHelp As System.Windows.Forms.TableLayoutPanel

End Class
