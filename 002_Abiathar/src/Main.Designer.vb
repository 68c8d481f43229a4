Partial Class Main
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim LabelHelpTitle As System.Windows.Forms.Label
        Dim Label1 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.MenuMain = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GatherToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WritePatchesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.FileEmitterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TemplatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UnLZEXEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ConfigurationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RedoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimeMachineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ReconfigToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InfoplaneOverrideToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ColorMappingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AudioFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResourcesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SongMappingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PatchesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VeriMapsSignatureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.AutoToolCancelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HighSpeedModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomInToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomOutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.GridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LinksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TilePropertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindHighlightToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CurrentTileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ZipToToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportImageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlaneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BackgroundToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisibleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HiddenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.EnterIDBack = New System.Windows.Forms.ToolStripMenuItem()
        Me.ForegroundToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditingToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisibleToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.HiddenToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.EnterIDFore = New System.Windows.Forms.ToolStripMenuItem()
        Me.InfoplaneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditingToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisibleToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.HiddenToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.EnterIDInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.AToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.LoneEditingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ReadonlyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FullEditingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HideLockedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TilesetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BackgroundToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ForegroundToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.InfoplaneToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LevelViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.AssimilateInfoplaneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DetachToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CacheAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LevelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PropertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenderAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BToolStripMenuItem = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsTilesetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsCombinedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExtensionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TourToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CrashNowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.DocumentationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PCKFThreadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KMThreadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.HaveBetaKeyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CommandPromptToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DOSBoxToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.InstallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.InitializeNetworkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShutDownToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.LabelVersion = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LabelLevelName = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LabelVeriMaps = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TileinfoOverlayControl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusFindTool = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LabelTileBackground = New System.Windows.Forms.Label()
        Me.LabelTileForeground = New System.Windows.Forms.Label()
        Me.LabelTileInfoplane = New System.Windows.Forms.Label()
        Me.LabelBackgroundStatus = New System.Windows.Forms.Label()
        Me.LabelForegroundStatus = New System.Windows.Forms.Label()
        Me.LabelInfoplaneStatus = New System.Windows.Forms.Label()
        Me.LabelCurTool = New System.Windows.Forms.Label()
        Me.LabelToolData = New System.Windows.Forms.Label()
        Me.LabelCoords = New System.Windows.Forms.Label()
        Me.TimerTip = New System.Windows.Forms.Timer(Me.components)
        Me.PanelContextHelp = New System.Windows.Forms.Panel()
        Me.LabelContextTool = New System.Windows.Forms.Label()
        Me.LabelContextHelp = New System.Windows.Forms.Label()
        Me.TimerFind = New System.Windows.Forms.Timer(Me.components)
        Me.TileInfoplane = New System.Windows.Forms.PictureBox()
        Me.TileForeground = New System.Windows.Forms.PictureBox()
        Me.TileBackground = New System.Windows.Forms.PictureBox()
        Me.LabelBackground = New System.Windows.Forms.Label()
        Me.LabelForeground = New System.Windows.Forms.Label()
        Me.LabelInfoplane = New System.Windows.Forms.Label()
        Me.TableHelp = New System.Windows.Forms.TableLayoutPanel()
        Me.PanelTour = New System.Windows.Forms.Panel()
        Me.FlowTour = New System.Windows.Forms.FlowLayoutPanel()
        Me.LabelTourGuidance = New System.Windows.Forms.Label()
        Me.ButtonContinueTour = New System.Windows.Forms.Button()
        Me.LinkEndTour = New System.Windows.Forms.LinkLabel()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.ClipboardsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StdViewer = New Abiathar.BufferedPanel()
        Me.PictAuthor = New System.Windows.Forms.PictureBox()
        Me.PanelLevelView = New Abiathar.BufferedPanel()
        Me.PanelTiles = New Abiathar.BufferedPanel()
        Me.RetrieveClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        LabelHelpTitle = New System.Windows.Forms.Label()
        Label1 = New System.Windows.Forms.Label()
        Me.MenuMain.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.PanelContextHelp.SuspendLayout()
        CType(Me.TileInfoplane, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TileForeground, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TileBackground, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableHelp.SuspendLayout()
        Me.PanelTour.SuspendLayout()
        Me.FlowTour.SuspendLayout()
        Me.StdViewer.SuspendLayout()
        CType(Me.PictAuthor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelHelpTitle
        '
        LabelHelpTitle.AutoSize = True
        LabelHelpTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        LabelHelpTitle.Location = New System.Drawing.Point(3, 1)
        LabelHelpTitle.Name = "LabelHelpTitle"
        LabelHelpTitle.Size = New System.Drawing.Size(127, 18)
        LabelHelpTitle.TabIndex = 0
        LabelHelpTitle.Text = "Contextual Help"
        '
        'Label1
        '
        Label1.AutoSize = True
        Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label1.Location = New System.Drawing.Point(3, 0)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(43, 18)
        Label1.TabIndex = 1
        Label1.Text = "Tour"
        '
        'MenuMain
        '
        Me.MenuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.ViewToolStripMenuItem, Me.PlaneToolStripMenuItem, Me.TilesetToolStripMenuItem, Me.LevelToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.ToolsTilesetToolStripMenuItem, Me.ToolsCombinedToolStripMenuItem, Me.ExtensionsToolStripMenuItem, Me.HelpToolStripMenuItem, Me.OSToolStripMenuItem})
        Me.MenuMain.Location = New System.Drawing.Point(0, 0)
        Me.MenuMain.Name = "MenuMain"
        Me.MenuMain.Size = New System.Drawing.Size(866, 24)
        Me.MenuMain.TabIndex = 0
        Me.MenuMain.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GatherToolStripMenuItem, Me.OpenToolStripMenuItem, Me.SaveToolStripMenuItem, Me.WritePatchesToolStripMenuItem, Me.CloseToolStripMenuItem, Me.ToolStripSeparator4, Me.FileEmitterToolStripMenuItem, Me.TemplatesToolStripMenuItem, Me.UnLZEXEToolStripMenuItem, Me.ToolStripSeparator5, Me.ConfigurationToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'GatherToolStripMenuItem
        '
        Me.GatherToolStripMenuItem.Image = CType(resources.GetObject("GatherToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GatherToolStripMenuItem.Name = "GatherToolStripMenuItem"
        Me.GatherToolStripMenuItem.ShortcutKeyDisplayString = "N"
        Me.GatherToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.GatherToolStripMenuItem.Text = "New Project"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Image = CType(resources.GetObject("OpenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.ShortcutKeyDisplayString = "O"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.OpenToolStripMenuItem.Text = "Open Project"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Image = CType(resources.GetObject("SaveToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeyDisplayString = "S"
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'WritePatchesToolStripMenuItem
        '
        Me.WritePatchesToolStripMenuItem.Image = CType(resources.GetObject("WritePatchesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.WritePatchesToolStripMenuItem.Name = "WritePatchesToolStripMenuItem"
        Me.WritePatchesToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.WritePatchesToolStripMenuItem.Text = "Generate Patches"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Image = CType(resources.GetObject("CloseToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+X"
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(170, 6)
        '
        'FileEmitterToolStripMenuItem
        '
        Me.FileEmitterToolStripMenuItem.Image = CType(resources.GetObject("FileEmitterToolStripMenuItem.Image"), System.Drawing.Image)
        Me.FileEmitterToolStripMenuItem.Name = "FileEmitterToolStripMenuItem"
        Me.FileEmitterToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.FileEmitterToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.FileEmitterToolStripMenuItem.Text = "File Emitter"
        '
        'TemplatesToolStripMenuItem
        '
        Me.TemplatesToolStripMenuItem.Image = CType(resources.GetObject("TemplatesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.TemplatesToolStripMenuItem.Name = "TemplatesToolStripMenuItem"
        Me.TemplatesToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.TemplatesToolStripMenuItem.Text = "Templates"
        '
        'UnLZEXEToolStripMenuItem
        '
        Me.UnLZEXEToolStripMenuItem.Image = CType(resources.GetObject("UnLZEXEToolStripMenuItem.Image"), System.Drawing.Image)
        Me.UnLZEXEToolStripMenuItem.Name = "UnLZEXEToolStripMenuItem"
        Me.UnLZEXEToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.UnLZEXEToolStripMenuItem.Text = "Un-LZ EXE"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(170, 6)
        '
        'ConfigurationToolStripMenuItem
        '
        Me.ConfigurationToolStripMenuItem.Image = CType(resources.GetObject("ConfigurationToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ConfigurationToolStripMenuItem.Name = "ConfigurationToolStripMenuItem"
        Me.ConfigurationToolStripMenuItem.ShortcutKeyDisplayString = "F12"
        Me.ConfigurationToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.ConfigurationToolStripMenuItem.Text = "Configuration"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Image = CType(resources.GetObject("ExitToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.ShortcutKeyDisplayString = "Alt+F4"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.RedoToolStripMenuItem, Me.TimeMachineToolStripMenuItem, Me.ToolStripSeparator6, Me.ReconfigToolStripMenuItem, Me.InfoplaneOverrideToolStripMenuItem, Me.ColorMappingsToolStripMenuItem, Me.AudioFilesToolStripMenuItem, Me.SongMappingsToolStripMenuItem, Me.PatchesToolStripMenuItem, Me.VeriMapsSignatureToolStripMenuItem, Me.ToolStripSeparator7, Me.AutoToolCancelToolStripMenuItem, Me.HighSpeedModeToolStripMenuItem, Me.ToolStripSeparator14, Me.ClipboardsToolStripMenuItem, Me.RetrieveClipboardToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'UndoToolStripMenuItem
        '
        Me.UndoToolStripMenuItem.Image = CType(resources.GetObject("UndoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        Me.UndoToolStripMenuItem.ShortcutKeyDisplayString = "Z"
        Me.UndoToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.UndoToolStripMenuItem.Text = "Undo"
        '
        'RedoToolStripMenuItem
        '
        Me.RedoToolStripMenuItem.Image = CType(resources.GetObject("RedoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RedoToolStripMenuItem.Name = "RedoToolStripMenuItem"
        Me.RedoToolStripMenuItem.ShortcutKeyDisplayString = "Shift+Z"
        Me.RedoToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.RedoToolStripMenuItem.Text = "Redo"
        '
        'TimeMachineToolStripMenuItem
        '
        Me.TimeMachineToolStripMenuItem.Image = CType(resources.GetObject("TimeMachineToolStripMenuItem.Image"), System.Drawing.Image)
        Me.TimeMachineToolStripMenuItem.Name = "TimeMachineToolStripMenuItem"
        Me.TimeMachineToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.TimeMachineToolStripMenuItem.Text = "Time Machine"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(256, 6)
        '
        'ReconfigToolStripMenuItem
        '
        Me.ReconfigToolStripMenuItem.Image = CType(resources.GetObject("ReconfigToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ReconfigToolStripMenuItem.Name = "ReconfigToolStripMenuItem"
        Me.ReconfigToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.ReconfigToolStripMenuItem.Text = "Project Settings"
        '
        'InfoplaneOverrideToolStripMenuItem
        '
        Me.InfoplaneOverrideToolStripMenuItem.Image = CType(resources.GetObject("InfoplaneOverrideToolStripMenuItem.Image"), System.Drawing.Image)
        Me.InfoplaneOverrideToolStripMenuItem.Name = "InfoplaneOverrideToolStripMenuItem"
        Me.InfoplaneOverrideToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.InfoplaneOverrideToolStripMenuItem.Text = "Infoplane Override"
        '
        'ColorMappingsToolStripMenuItem
        '
        Me.ColorMappingsToolStripMenuItem.Image = CType(resources.GetObject("ColorMappingsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ColorMappingsToolStripMenuItem.Name = "ColorMappingsToolStripMenuItem"
        Me.ColorMappingsToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.ColorMappingsToolStripMenuItem.Text = "Color Mappings"
        '
        'AudioFilesToolStripMenuItem
        '
        Me.AudioFilesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ResourcesToolStripMenuItem, Me.ExportToolStripMenuItem1, Me.ImportToolStripMenuItem1})
        Me.AudioFilesToolStripMenuItem.Image = CType(resources.GetObject("AudioFilesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AudioFilesToolStripMenuItem.Name = "AudioFilesToolStripMenuItem"
        Me.AudioFilesToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.AudioFilesToolStripMenuItem.Text = "Audio"
        '
        'ResourcesToolStripMenuItem
        '
        Me.ResourcesToolStripMenuItem.Image = CType(resources.GetObject("ResourcesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ResourcesToolStripMenuItem.Name = "ResourcesToolStripMenuItem"
        Me.ResourcesToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.ResourcesToolStripMenuItem.Text = "Resources"
        '
        'ExportToolStripMenuItem1
        '
        Me.ExportToolStripMenuItem1.Image = CType(resources.GetObject("ExportToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.ExportToolStripMenuItem1.Name = "ExportToolStripMenuItem1"
        Me.ExportToolStripMenuItem1.Size = New System.Drawing.Size(127, 22)
        Me.ExportToolStripMenuItem1.Text = "Export"
        '
        'ImportToolStripMenuItem1
        '
        Me.ImportToolStripMenuItem1.Image = CType(resources.GetObject("ImportToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.ImportToolStripMenuItem1.Name = "ImportToolStripMenuItem1"
        Me.ImportToolStripMenuItem1.Size = New System.Drawing.Size(127, 22)
        Me.ImportToolStripMenuItem1.Text = "Import"
        '
        'SongMappingsToolStripMenuItem
        '
        Me.SongMappingsToolStripMenuItem.Image = CType(resources.GetObject("SongMappingsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SongMappingsToolStripMenuItem.Name = "SongMappingsToolStripMenuItem"
        Me.SongMappingsToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.SongMappingsToolStripMenuItem.Text = "Song Mappings"
        '
        'PatchesToolStripMenuItem
        '
        Me.PatchesToolStripMenuItem.Image = CType(resources.GetObject("PatchesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PatchesToolStripMenuItem.Name = "PatchesToolStripMenuItem"
        Me.PatchesToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.PatchesToolStripMenuItem.Text = "Patches"
        '
        'VeriMapsSignatureToolStripMenuItem
        '
        Me.VeriMapsSignatureToolStripMenuItem.Image = CType(resources.GetObject("VeriMapsSignatureToolStripMenuItem.Image"), System.Drawing.Image)
        Me.VeriMapsSignatureToolStripMenuItem.Name = "VeriMapsSignatureToolStripMenuItem"
        Me.VeriMapsSignatureToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.VeriMapsSignatureToolStripMenuItem.Text = "VeriMaps Signature"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(256, 6)
        '
        'AutoToolCancelToolStripMenuItem
        '
        Me.AutoToolCancelToolStripMenuItem.Image = CType(resources.GetObject("AutoToolCancelToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AutoToolCancelToolStripMenuItem.Name = "AutoToolCancelToolStripMenuItem"
        Me.AutoToolCancelToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.AutoToolCancelToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.AutoToolCancelToolStripMenuItem.Text = "Auto Tool Cancel"
        '
        'HighSpeedModeToolStripMenuItem
        '
        Me.HighSpeedModeToolStripMenuItem.Image = CType(resources.GetObject("HighSpeedModeToolStripMenuItem.Image"), System.Drawing.Image)
        Me.HighSpeedModeToolStripMenuItem.Name = "HighSpeedModeToolStripMenuItem"
        Me.HighSpeedModeToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.HighSpeedModeToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.HighSpeedModeToolStripMenuItem.Text = "High Speed Mode"
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ZoomInToolStripMenuItem, Me.ZoomOutToolStripMenuItem, Me.DToolStripMenuItem, Me.GridToolStripMenuItem, Me.LinksToolStripMenuItem, Me.TilePropertiesToolStripMenuItem, Me.FindHighlightToolStripMenuItem, Me.CurrentTileToolStripMenuItem, Me.ToolStripSeparator1, Me.ZipToToolStripMenuItem, Me.ExportImageToolStripMenuItem, Me.ReloadToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        Me.ViewToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ViewToolStripMenuItem.Text = "View"
        '
        'ZoomInToolStripMenuItem
        '
        Me.ZoomInToolStripMenuItem.Image = CType(resources.GetObject("ZoomInToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ZoomInToolStripMenuItem.Name = "ZoomInToolStripMenuItem"
        Me.ZoomInToolStripMenuItem.ShortcutKeyDisplayString = "+"
        Me.ZoomInToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
        Me.ZoomInToolStripMenuItem.Text = "Zoom In"
        '
        'ZoomOutToolStripMenuItem
        '
        Me.ZoomOutToolStripMenuItem.Image = CType(resources.GetObject("ZoomOutToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ZoomOutToolStripMenuItem.Name = "ZoomOutToolStripMenuItem"
        Me.ZoomOutToolStripMenuItem.ShortcutKeyDisplayString = "-"
        Me.ZoomOutToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
        Me.ZoomOutToolStripMenuItem.Text = "Zoom Out"
        '
        'DToolStripMenuItem
        '
        Me.DToolStripMenuItem.Name = "DToolStripMenuItem"
        Me.DToolStripMenuItem.Size = New System.Drawing.Size(222, 6)
        '
        'GridToolStripMenuItem
        '
        Me.GridToolStripMenuItem.Image = CType(resources.GetObject("GridToolStripMenuItem.Image"), System.Drawing.Image)
        Me.GridToolStripMenuItem.Name = "GridToolStripMenuItem"
        Me.GridToolStripMenuItem.ShortcutKeyDisplayString = "Y"
        Me.GridToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
        Me.GridToolStripMenuItem.Text = "Grid"
        '
        'LinksToolStripMenuItem
        '
        Me.LinksToolStripMenuItem.Image = CType(resources.GetObject("LinksToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LinksToolStripMenuItem.Name = "LinksToolStripMenuItem"
        Me.LinksToolStripMenuItem.ShortcutKeyDisplayString = "L"
        Me.LinksToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
        Me.LinksToolStripMenuItem.Text = "Links"
        '
        'TilePropertiesToolStripMenuItem
        '
        Me.TilePropertiesToolStripMenuItem.Image = CType(resources.GetObject("TilePropertiesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.TilePropertiesToolStripMenuItem.Name = "TilePropertiesToolStripMenuItem"
        Me.TilePropertiesToolStripMenuItem.ShortcutKeyDisplayString = "B"
        Me.TilePropertiesToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
        Me.TilePropertiesToolStripMenuItem.Text = "Tile Properties"
        '
        'FindHighlightToolStripMenuItem
        '
        Me.FindHighlightToolStripMenuItem.Image = My.Resources.Resources.ToolFind
        Me.FindHighlightToolStripMenuItem.Name = "FindHighlightToolStripMenuItem"
        Me.FindHighlightToolStripMenuItem.ShortcutKeyDisplayString = "H"
        Me.FindHighlightToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
        Me.FindHighlightToolStripMenuItem.Text = "Find Highlight"
        '
        'CurrentTileToolStripMenuItem
        '
        Me.CurrentTileToolStripMenuItem.Checked = True
        Me.CurrentTileToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CurrentTileToolStripMenuItem.Image = CType(resources.GetObject("CurrentTileToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CurrentTileToolStripMenuItem.Name = "CurrentTileToolStripMenuItem"
        Me.CurrentTileToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.CurrentTileToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
        Me.CurrentTileToolStripMenuItem.Text = "Current Tile"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(222, 6)
        '
        'ZipToToolStripMenuItem
        '
        Me.ZipToToolStripMenuItem.Image = CType(resources.GetObject("ZipToToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ZipToToolStripMenuItem.Name = "ZipToToolStripMenuItem"
        Me.ZipToToolStripMenuItem.ShortcutKeyDisplayString = "\"
        Me.ZipToToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
        Me.ZipToToolStripMenuItem.Text = "Zip To"
        '
        'ExportImageToolStripMenuItem
        '
        Me.ExportImageToolStripMenuItem.Image = CType(resources.GetObject("ExportImageToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ExportImageToolStripMenuItem.Name = "ExportImageToolStripMenuItem"
        Me.ExportImageToolStripMenuItem.ShortcutKeyDisplayString = "]"
        Me.ExportImageToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
        Me.ExportImageToolStripMenuItem.Text = "Export Image"
        '
        'ReloadToolStripMenuItem
        '
        Me.ReloadToolStripMenuItem.Image = CType(resources.GetObject("ReloadToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ReloadToolStripMenuItem.Name = "ReloadToolStripMenuItem"
        Me.ReloadToolStripMenuItem.ShortcutKeyDisplayString = "Shift+Enter"
        Me.ReloadToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
        Me.ReloadToolStripMenuItem.Text = "Reload Graphics"
        '
        'PlaneToolStripMenuItem
        '
        Me.PlaneToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BackgroundToolStripMenuItem, Me.ForegroundToolStripMenuItem, Me.InfoplaneToolStripMenuItem, Me.AToolStripMenuItem, Me.LoneEditingToolStripMenuItem, Me.ToolStripSeparator2, Me.ReadonlyToolStripMenuItem, Me.FullEditingToolStripMenuItem, Me.HideLockedToolStripMenuItem})
        Me.PlaneToolStripMenuItem.Name = "PlaneToolStripMenuItem"
        Me.PlaneToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.PlaneToolStripMenuItem.Text = "Plane"
        '
        'BackgroundToolStripMenuItem
        '
        Me.BackgroundToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditingToolStripMenuItem, Me.VisibleToolStripMenuItem, Me.HiddenToolStripMenuItem, Me.ToolStripSeparator11, Me.EnterIDBack})
        Me.BackgroundToolStripMenuItem.Image = CType(resources.GetObject("BackgroundToolStripMenuItem.Image"), System.Drawing.Image)
        Me.BackgroundToolStripMenuItem.Name = "BackgroundToolStripMenuItem"
        Me.BackgroundToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.BackgroundToolStripMenuItem.Text = "Background"
        '
        'EditingToolStripMenuItem
        '
        Me.EditingToolStripMenuItem.Image = CType(resources.GetObject("EditingToolStripMenuItem.Image"), System.Drawing.Image)
        Me.EditingToolStripMenuItem.Name = "EditingToolStripMenuItem"
        Me.EditingToolStripMenuItem.ShortcutKeyDisplayString = "F1"
        Me.EditingToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.EditingToolStripMenuItem.Text = "Active"
        '
        'VisibleToolStripMenuItem
        '
        Me.VisibleToolStripMenuItem.Image = CType(resources.GetObject("VisibleToolStripMenuItem.Image"), System.Drawing.Image)
        Me.VisibleToolStripMenuItem.Name = "VisibleToolStripMenuItem"
        Me.VisibleToolStripMenuItem.ShortcutKeyDisplayString = "F2"
        Me.VisibleToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.VisibleToolStripMenuItem.Text = "Locked"
        '
        'HiddenToolStripMenuItem
        '
        Me.HiddenToolStripMenuItem.Image = CType(resources.GetObject("HiddenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.HiddenToolStripMenuItem.Name = "HiddenToolStripMenuItem"
        Me.HiddenToolStripMenuItem.ShortcutKeyDisplayString = "F3"
        Me.HiddenToolStripMenuItem.Size = New System.Drawing.Size(151, 22)
        Me.HiddenToolStripMenuItem.Text = "Hidden"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(148, 6)
        '
        'EnterIDBack
        '
        Me.EnterIDBack.Image = CType(resources.GetObject("EnterIDBack.Image"), System.Drawing.Image)
        Me.EnterIDBack.Name = "EnterIDBack"
        Me.EnterIDBack.ShortcutKeyDisplayString = "Alt+1"
        Me.EnterIDBack.Size = New System.Drawing.Size(151, 22)
        Me.EnterIDBack.Text = "Enter ID"
        '
        'ForegroundToolStripMenuItem
        '
        Me.ForegroundToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditingToolStripMenuItem1, Me.VisibleToolStripMenuItem1, Me.HiddenToolStripMenuItem1, Me.ToolStripSeparator12, Me.EnterIDFore})
        Me.ForegroundToolStripMenuItem.Image = CType(resources.GetObject("ForegroundToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ForegroundToolStripMenuItem.Name = "ForegroundToolStripMenuItem"
        Me.ForegroundToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.ForegroundToolStripMenuItem.Text = "Foreground"
        '
        'EditingToolStripMenuItem1
        '
        Me.EditingToolStripMenuItem1.Image = CType(resources.GetObject("EditingToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.EditingToolStripMenuItem1.Name = "EditingToolStripMenuItem1"
        Me.EditingToolStripMenuItem1.ShortcutKeyDisplayString = "F5"
        Me.EditingToolStripMenuItem1.Size = New System.Drawing.Size(151, 22)
        Me.EditingToolStripMenuItem1.Text = "Active"
        '
        'VisibleToolStripMenuItem1
        '
        Me.VisibleToolStripMenuItem1.Image = CType(resources.GetObject("VisibleToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.VisibleToolStripMenuItem1.Name = "VisibleToolStripMenuItem1"
        Me.VisibleToolStripMenuItem1.ShortcutKeyDisplayString = "F6"
        Me.VisibleToolStripMenuItem1.Size = New System.Drawing.Size(151, 22)
        Me.VisibleToolStripMenuItem1.Text = "Locked"
        '
        'HiddenToolStripMenuItem1
        '
        Me.HiddenToolStripMenuItem1.Image = CType(resources.GetObject("HiddenToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.HiddenToolStripMenuItem1.Name = "HiddenToolStripMenuItem1"
        Me.HiddenToolStripMenuItem1.ShortcutKeyDisplayString = "F7"
        Me.HiddenToolStripMenuItem1.Size = New System.Drawing.Size(151, 22)
        Me.HiddenToolStripMenuItem1.Text = "Hidden"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(148, 6)
        '
        'EnterIDFore
        '
        Me.EnterIDFore.Image = CType(resources.GetObject("EnterIDFore.Image"), System.Drawing.Image)
        Me.EnterIDFore.Name = "EnterIDFore"
        Me.EnterIDFore.ShortcutKeyDisplayString = "Alt+2"
        Me.EnterIDFore.Size = New System.Drawing.Size(151, 22)
        Me.EnterIDFore.Text = "Enter ID"
        '
        'InfoplaneToolStripMenuItem
        '
        Me.InfoplaneToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditingToolStripMenuItem2, Me.VisibleToolStripMenuItem2, Me.HiddenToolStripMenuItem2, Me.ToolStripSeparator13, Me.EnterIDInfo})
        Me.InfoplaneToolStripMenuItem.Image = CType(resources.GetObject("InfoplaneToolStripMenuItem.Image"), System.Drawing.Image)
        Me.InfoplaneToolStripMenuItem.Name = "InfoplaneToolStripMenuItem"
        Me.InfoplaneToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.InfoplaneToolStripMenuItem.Text = "Infoplane"
        '
        'EditingToolStripMenuItem2
        '
        Me.EditingToolStripMenuItem2.Image = CType(resources.GetObject("EditingToolStripMenuItem2.Image"), System.Drawing.Image)
        Me.EditingToolStripMenuItem2.Name = "EditingToolStripMenuItem2"
        Me.EditingToolStripMenuItem2.ShortcutKeyDisplayString = "F9"
        Me.EditingToolStripMenuItem2.Size = New System.Drawing.Size(151, 22)
        Me.EditingToolStripMenuItem2.Text = "Active"
        '
        'VisibleToolStripMenuItem2
        '
        Me.VisibleToolStripMenuItem2.Image = CType(resources.GetObject("VisibleToolStripMenuItem2.Image"), System.Drawing.Image)
        Me.VisibleToolStripMenuItem2.Name = "VisibleToolStripMenuItem2"
        Me.VisibleToolStripMenuItem2.ShortcutKeyDisplayString = "F10"
        Me.VisibleToolStripMenuItem2.Size = New System.Drawing.Size(151, 22)
        Me.VisibleToolStripMenuItem2.Text = "Locked"
        '
        'HiddenToolStripMenuItem2
        '
        Me.HiddenToolStripMenuItem2.Image = CType(resources.GetObject("HiddenToolStripMenuItem2.Image"), System.Drawing.Image)
        Me.HiddenToolStripMenuItem2.Name = "HiddenToolStripMenuItem2"
        Me.HiddenToolStripMenuItem2.ShortcutKeyDisplayString = "F11"
        Me.HiddenToolStripMenuItem2.Size = New System.Drawing.Size(151, 22)
        Me.HiddenToolStripMenuItem2.Text = "Hidden"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(148, 6)
        '
        'EnterIDInfo
        '
        Me.EnterIDInfo.Image = CType(resources.GetObject("EnterIDInfo.Image"), System.Drawing.Image)
        Me.EnterIDInfo.Name = "EnterIDInfo"
        Me.EnterIDInfo.ShortcutKeyDisplayString = "Alt+3"
        Me.EnterIDInfo.Size = New System.Drawing.Size(151, 22)
        Me.EnterIDInfo.Text = "Enter ID"
        '
        'AToolStripMenuItem
        '
        Me.AToolStripMenuItem.Name = "AToolStripMenuItem"
        Me.AToolStripMenuItem.Size = New System.Drawing.Size(155, 6)
        '
        'LoneEditingToolStripMenuItem
        '
        Me.LoneEditingToolStripMenuItem.Image = CType(resources.GetObject("LoneEditingToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LoneEditingToolStripMenuItem.Name = "LoneEditingToolStripMenuItem"
        Me.LoneEditingToolStripMenuItem.ShortcutKeyDisplayString = "M"
        Me.LoneEditingToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.LoneEditingToolStripMenuItem.Text = "Lone Editing"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(155, 6)
        '
        'ReadonlyToolStripMenuItem
        '
        Me.ReadonlyToolStripMenuItem.Image = CType(resources.GetObject("ReadonlyToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ReadonlyToolStripMenuItem.Name = "ReadonlyToolStripMenuItem"
        Me.ReadonlyToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.ReadonlyToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.ReadonlyToolStripMenuItem.Text = "View Only"
        '
        'FullEditingToolStripMenuItem
        '
        Me.FullEditingToolStripMenuItem.Image = CType(resources.GetObject("FullEditingToolStripMenuItem.Image"), System.Drawing.Image)
        Me.FullEditingToolStripMenuItem.Name = "FullEditingToolStripMenuItem"
        Me.FullEditingToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.FullEditingToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.FullEditingToolStripMenuItem.Text = "Full Editing"
        '
        'HideLockedToolStripMenuItem
        '
        Me.HideLockedToolStripMenuItem.Image = CType(resources.GetObject("HideLockedToolStripMenuItem.Image"), System.Drawing.Image)
        Me.HideLockedToolStripMenuItem.Name = "HideLockedToolStripMenuItem"
        Me.HideLockedToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.HideLockedToolStripMenuItem.Size = New System.Drawing.Size(158, 22)
        Me.HideLockedToolStripMenuItem.Text = "Hide Locked"
        '
        'TilesetToolStripMenuItem
        '
        Me.TilesetToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BackgroundToolStripMenuItem1, Me.ForegroundToolStripMenuItem1, Me.InfoplaneToolStripMenuItem1, Me.LevelViewToolStripMenuItem, Me.CToolStripMenuItem, Me.AssimilateInfoplaneToolStripMenuItem, Me.DetachToolStripMenuItem, Me.CacheAllToolStripMenuItem})
        Me.TilesetToolStripMenuItem.Name = "TilesetToolStripMenuItem"
        Me.TilesetToolStripMenuItem.Size = New System.Drawing.Size(53, 20)
        Me.TilesetToolStripMenuItem.Text = "Tileset"
        '
        'BackgroundToolStripMenuItem1
        '
        Me.BackgroundToolStripMenuItem1.Image = CType(resources.GetObject("BackgroundToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.BackgroundToolStripMenuItem1.Name = "BackgroundToolStripMenuItem1"
        Me.BackgroundToolStripMenuItem1.ShortcutKeyDisplayString = "7"
        Me.BackgroundToolStripMenuItem1.Size = New System.Drawing.Size(191, 22)
        Me.BackgroundToolStripMenuItem1.Text = "Background"
        '
        'ForegroundToolStripMenuItem1
        '
        Me.ForegroundToolStripMenuItem1.Image = CType(resources.GetObject("ForegroundToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.ForegroundToolStripMenuItem1.Name = "ForegroundToolStripMenuItem1"
        Me.ForegroundToolStripMenuItem1.ShortcutKeyDisplayString = "8"
        Me.ForegroundToolStripMenuItem1.Size = New System.Drawing.Size(191, 22)
        Me.ForegroundToolStripMenuItem1.Text = "Foreground"
        '
        'InfoplaneToolStripMenuItem1
        '
        Me.InfoplaneToolStripMenuItem1.Image = CType(resources.GetObject("InfoplaneToolStripMenuItem1.Image"), System.Drawing.Image)
        Me.InfoplaneToolStripMenuItem1.Name = "InfoplaneToolStripMenuItem1"
        Me.InfoplaneToolStripMenuItem1.ShortcutKeyDisplayString = "9"
        Me.InfoplaneToolStripMenuItem1.Size = New System.Drawing.Size(191, 22)
        Me.InfoplaneToolStripMenuItem1.Text = "Infoplane"
        '
        'LevelViewToolStripMenuItem
        '
        Me.LevelViewToolStripMenuItem.Checked = True
        Me.LevelViewToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LevelViewToolStripMenuItem.Image = CType(resources.GetObject("LevelViewToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LevelViewToolStripMenuItem.Name = "LevelViewToolStripMenuItem"
        Me.LevelViewToolStripMenuItem.ShortcutKeyDisplayString = "Space"
        Me.LevelViewToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.LevelViewToolStripMenuItem.Text = "Level"
        '
        'CToolStripMenuItem
        '
        Me.CToolStripMenuItem.Name = "CToolStripMenuItem"
        Me.CToolStripMenuItem.Size = New System.Drawing.Size(188, 6)
        '
        'AssimilateInfoplaneToolStripMenuItem
        '
        Me.AssimilateInfoplaneToolStripMenuItem.Image = CType(resources.GetObject("AssimilateInfoplaneToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AssimilateInfoplaneToolStripMenuItem.Name = "AssimilateInfoplaneToolStripMenuItem"
        Me.AssimilateInfoplaneToolStripMenuItem.ShortcutKeyDisplayString = "I"
        Me.AssimilateInfoplaneToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.AssimilateInfoplaneToolStripMenuItem.Text = "Assimilate Infoplane"
        '
        'DetachToolStripMenuItem
        '
        Me.DetachToolStripMenuItem.Image = CType(resources.GetObject("DetachToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DetachToolStripMenuItem.Name = "DetachToolStripMenuItem"
        Me.DetachToolStripMenuItem.ShortcutKeyDisplayString = "T"
        Me.DetachToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.DetachToolStripMenuItem.Text = "Simultaneous"
        '
        'CacheAllToolStripMenuItem
        '
        Me.CacheAllToolStripMenuItem.Image = CType(resources.GetObject("CacheAllToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CacheAllToolStripMenuItem.Name = "CacheAllToolStripMenuItem"
        Me.CacheAllToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.CacheAllToolStripMenuItem.Size = New System.Drawing.Size(191, 22)
        Me.CacheAllToolStripMenuItem.Text = "Cache All"
        '
        'LevelToolStripMenuItem
        '
        Me.LevelToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem, Me.ImportToolStripMenuItem, Me.ExportToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PropertiesToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.RenderAllToolStripMenuItem, Me.BToolStripMenuItem})
        Me.LevelToolStripMenuItem.Name = "LevelToolStripMenuItem"
        Me.LevelToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.LevelToolStripMenuItem.Text = "Level"
        '
        'AddToolStripMenuItem
        '
        Me.AddToolStripMenuItem.Image = CType(resources.GetObject("AddToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
        Me.AddToolStripMenuItem.ShortcutKeyDisplayString = "Ins"
        Me.AddToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.AddToolStripMenuItem.Text = "Add"
        '
        'ImportToolStripMenuItem
        '
        Me.ImportToolStripMenuItem.Image = CType(resources.GetObject("ImportToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ImportToolStripMenuItem.Name = "ImportToolStripMenuItem"
        Me.ImportToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+Ins"
        Me.ImportToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.ImportToolStripMenuItem.Text = "Import"
        '
        'ExportToolStripMenuItem
        '
        Me.ExportToolStripMenuItem.Image = CType(resources.GetObject("ExportToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ExportToolStripMenuItem.Name = "ExportToolStripMenuItem"
        Me.ExportToolStripMenuItem.ShortcutKeyDisplayString = "Alt+Ins"
        Me.ExportToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.ExportToolStripMenuItem.Text = "Export"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Image = CType(resources.GetObject("CopyToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.ShortcutKeyDisplayString = "Shift+Ins"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'PropertiesToolStripMenuItem
        '
        Me.PropertiesToolStripMenuItem.Image = CType(resources.GetObject("PropertiesToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PropertiesToolStripMenuItem.Name = "PropertiesToolStripMenuItem"
        Me.PropertiesToolStripMenuItem.ShortcutKeyDisplayString = "Shift+P"
        Me.PropertiesToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.PropertiesToolStripMenuItem.Text = "Properties"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Image = CType(resources.GetObject("DeleteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.ShortcutKeyDisplayString = "Del"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'RenderAllToolStripMenuItem
        '
        Me.RenderAllToolStripMenuItem.Image = CType(resources.GetObject("RenderAllToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RenderAllToolStripMenuItem.Name = "RenderAllToolStripMenuItem"
        Me.RenderAllToolStripMenuItem.ShortcutKeyDisplayString = ""
        Me.RenderAllToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.RenderAllToolStripMenuItem.Text = "Render All"
        '
        'BToolStripMenuItem
        '
        Me.BToolStripMenuItem.Name = "BToolStripMenuItem"
        Me.BToolStripMenuItem.Size = New System.Drawing.Size(170, 6)
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(47, 20)
        Me.ToolsToolStripMenuItem.Text = "Tools"
        '
        'ToolsTilesetToolStripMenuItem
        '
        Me.ToolsTilesetToolStripMenuItem.Name = "ToolsTilesetToolStripMenuItem"
        Me.ToolsTilesetToolStripMenuItem.Size = New System.Drawing.Size(47, 20)
        Me.ToolsTilesetToolStripMenuItem.Text = "Tools"
        Me.ToolsTilesetToolStripMenuItem.Visible = False
        '
        'ToolsCombinedToolStripMenuItem
        '
        Me.ToolsCombinedToolStripMenuItem.Name = "ToolsCombinedToolStripMenuItem"
        Me.ToolsCombinedToolStripMenuItem.Size = New System.Drawing.Size(47, 20)
        Me.ToolsCombinedToolStripMenuItem.Text = "Tools"
        Me.ToolsCombinedToolStripMenuItem.Visible = False
        '
        'ExtensionsToolStripMenuItem
        '
        Me.ExtensionsToolStripMenuItem.Name = "ExtensionsToolStripMenuItem"
        Me.ExtensionsToolStripMenuItem.Size = New System.Drawing.Size(74, 20)
        Me.ExtensionsToolStripMenuItem.Text = "Extensions"
        Me.ExtensionsToolStripMenuItem.Visible = False
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContextualToolStripMenuItem, Me.TourToolStripMenuItem, Me.AboutToolStripMenuItem, Me.CrashNowToolStripMenuItem, Me.ToolStripSeparator8, Me.DocumentationToolStripMenuItem, Me.PCKFThreadToolStripMenuItem, Me.KMThreadToolStripMenuItem, Me.ToolStripSeparator3, Me.HaveBetaKeyToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'ContextualToolStripMenuItem
        '
        Me.ContextualToolStripMenuItem.Image = CType(resources.GetObject("ContextualToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ContextualToolStripMenuItem.Name = "ContextualToolStripMenuItem"
        Me.ContextualToolStripMenuItem.ShortcutKeyDisplayString = "?"
        Me.ContextualToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ContextualToolStripMenuItem.Text = "Contextual"
        '
        'TourToolStripMenuItem
        '
        Me.TourToolStripMenuItem.Image = CType(resources.GetObject("TourToolStripMenuItem.Image"), System.Drawing.Image)
        Me.TourToolStripMenuItem.Name = "TourToolStripMenuItem"
        Me.TourToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.TourToolStripMenuItem.Text = "Tour"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Image = CType(resources.GetObject("AboutToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'CrashNowToolStripMenuItem
        '
        Me.CrashNowToolStripMenuItem.Image = CType(resources.GetObject("CrashNowToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CrashNowToolStripMenuItem.Name = "CrashNowToolStripMenuItem"
        Me.CrashNowToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.CrashNowToolStripMenuItem.Text = "Crash Now"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(149, 6)
        '
        'DocumentationToolStripMenuItem
        '
        Me.DocumentationToolStripMenuItem.Image = CType(resources.GetObject("DocumentationToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DocumentationToolStripMenuItem.Name = "DocumentationToolStripMenuItem"
        Me.DocumentationToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.DocumentationToolStripMenuItem.Text = "KeenWiki Page"
        '
        'PCKFThreadToolStripMenuItem
        '
        Me.PCKFThreadToolStripMenuItem.Image = CType(resources.GetObject("PCKFThreadToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PCKFThreadToolStripMenuItem.Name = "PCKFThreadToolStripMenuItem"
        Me.PCKFThreadToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.PCKFThreadToolStripMenuItem.Text = "PCKF Thread"
        '
        'KMThreadToolStripMenuItem
        '
        Me.KMThreadToolStripMenuItem.Image = CType(resources.GetObject("KMThreadToolStripMenuItem.Image"), System.Drawing.Image)
        Me.KMThreadToolStripMenuItem.Name = "KMThreadToolStripMenuItem"
        Me.KMThreadToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.KMThreadToolStripMenuItem.Text = "K:M Thread"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(149, 6)
        '
        'HaveBetaKeyToolStripMenuItem
        '
        Me.HaveBetaKeyToolStripMenuItem.Image = CType(resources.GetObject("HaveBetaKeyToolStripMenuItem.Image"), System.Drawing.Image)
        Me.HaveBetaKeyToolStripMenuItem.Name = "HaveBetaKeyToolStripMenuItem"
        Me.HaveBetaKeyToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.HaveBetaKeyToolStripMenuItem.Text = "Have Beta Key"
        '
        'OSToolStripMenuItem
        '
        Me.OSToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CommandPromptToolStripMenuItem, Me.DOSBoxToolStripMenuItem, Me.ToolStripSeparator9, Me.InstallToolStripMenuItem, Me.ToolStripSeparator10, Me.InitializeNetworkToolStripMenuItem, Me.ShutDownToolStripMenuItem})
        Me.OSToolStripMenuItem.Name = "OSToolStripMenuItem"
        Me.OSToolStripMenuItem.Size = New System.Drawing.Size(34, 20)
        Me.OSToolStripMenuItem.Text = "OS"
        Me.OSToolStripMenuItem.Visible = False
        '
        'CommandPromptToolStripMenuItem
        '
        Me.CommandPromptToolStripMenuItem.Image = CType(resources.GetObject("CommandPromptToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CommandPromptToolStripMenuItem.Name = "CommandPromptToolStripMenuItem"
        Me.CommandPromptToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.CommandPromptToolStripMenuItem.Text = "Command Prompt"
        '
        'DOSBoxToolStripMenuItem
        '
        Me.DOSBoxToolStripMenuItem.Image = CType(resources.GetObject("DOSBoxToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DOSBoxToolStripMenuItem.Name = "DOSBoxToolStripMenuItem"
        Me.DOSBoxToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.DOSBoxToolStripMenuItem.Text = "DOSBox"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(171, 6)
        '
        'InstallToolStripMenuItem
        '
        Me.InstallToolStripMenuItem.Image = CType(resources.GetObject("InstallToolStripMenuItem.Image"), System.Drawing.Image)
        Me.InstallToolStripMenuItem.Name = "InstallToolStripMenuItem"
        Me.InstallToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.InstallToolStripMenuItem.Text = "Install"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(171, 6)
        '
        'InitializeNetworkToolStripMenuItem
        '
        Me.InitializeNetworkToolStripMenuItem.Image = CType(resources.GetObject("InitializeNetworkToolStripMenuItem.Image"), System.Drawing.Image)
        Me.InitializeNetworkToolStripMenuItem.Name = "InitializeNetworkToolStripMenuItem"
        Me.InitializeNetworkToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.InitializeNetworkToolStripMenuItem.Text = "Initialize Network"
        '
        'ShutDownToolStripMenuItem
        '
        Me.ShutDownToolStripMenuItem.Image = CType(resources.GetObject("ShutDownToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ShutDownToolStripMenuItem.Name = "ShutDownToolStripMenuItem"
        Me.ShutDownToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.ShutDownToolStripMenuItem.Text = "Shut Down"
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LabelVersion, Me.LabelLevelName, Me.LabelVeriMaps, Me.TileinfoOverlayControl, Me.StatusFindTool})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 451)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(866, 22)
        Me.StatusStrip.TabIndex = 1
        Me.StatusStrip.Text = "Fudge v1.0"
        '
        'LabelVersion
        '
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(75, 17)
        Me.LabelVersion.Text = "Abiathar VER"
        '
        'LabelLevelName
        '
        Me.LabelLevelName.Margin = New System.Windows.Forms.Padding(5, 3, 0, 2)
        Me.LabelLevelName.Name = "LabelLevelName"
        Me.LabelLevelName.Size = New System.Drawing.Size(53, 17)
        Me.LabelLevelName.Text = "No Level"
        '
        'LabelVeriMaps
        '
        Me.LabelVeriMaps.Image = CType(resources.GetObject("LabelVeriMaps.Image"), System.Drawing.Image)
        Me.LabelVeriMaps.Margin = New System.Windows.Forms.Padding(5, 3, 0, 2)
        Me.LabelVeriMaps.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.LabelVeriMaps.Name = "LabelVeriMaps"
        Me.LabelVeriMaps.Size = New System.Drawing.Size(142, 17)
        Me.LabelVeriMaps.Text = "No VeriMaps signature"
        Me.LabelVeriMaps.Visible = False
        '
        'TileinfoOverlayControl
        '
        Me.TileinfoOverlayControl.IsLink = True
        Me.TileinfoOverlayControl.Name = "TileinfoOverlayControl"
        Me.TileinfoOverlayControl.Size = New System.Drawing.Size(132, 17)
        Me.TileinfoOverlayControl.Text = "Tileinfo overlay settings"
        Me.TileinfoOverlayControl.Visible = False
        Me.TileinfoOverlayControl.VisitedLinkColor = System.Drawing.Color.Blue
        '
        'StatusFindTool
        '
        Me.StatusFindTool.Name = "StatusFindTool"
        Me.StatusFindTool.Size = New System.Drawing.Size(54, 17)
        Me.StatusFindTool.Text = "Find tool"
        Me.StatusFindTool.Visible = False
        '
        'LabelTileBackground
        '
        Me.LabelTileBackground.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelTileBackground.AutoSize = True
        Me.LabelTileBackground.Location = New System.Drawing.Point(50, 433)
        Me.LabelTileBackground.Name = "LabelTileBackground"
        Me.LabelTileBackground.Size = New System.Drawing.Size(41, 13)
        Me.LabelTileBackground.TabIndex = 4
        Me.LabelTileBackground.Text = "No Tile"
        '
        'LabelTileForeground
        '
        Me.LabelTileForeground.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelTileForeground.AutoSize = True
        Me.LabelTileForeground.Location = New System.Drawing.Point(142, 433)
        Me.LabelTileForeground.Name = "LabelTileForeground"
        Me.LabelTileForeground.Size = New System.Drawing.Size(41, 13)
        Me.LabelTileForeground.TabIndex = 4
        Me.LabelTileForeground.Text = "No Tile"
        '
        'LabelTileInfoplane
        '
        Me.LabelTileInfoplane.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelTileInfoplane.AutoSize = True
        Me.LabelTileInfoplane.Location = New System.Drawing.Point(234, 433)
        Me.LabelTileInfoplane.Name = "LabelTileInfoplane"
        Me.LabelTileInfoplane.Size = New System.Drawing.Size(41, 13)
        Me.LabelTileInfoplane.TabIndex = 4
        Me.LabelTileInfoplane.Text = "No Tile"
        '
        'LabelBackgroundStatus
        '
        Me.LabelBackgroundStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelBackgroundStatus.AutoSize = True
        Me.LabelBackgroundStatus.Location = New System.Drawing.Point(50, 420)
        Me.LabelBackgroundStatus.Name = "LabelBackgroundStatus"
        Me.LabelBackgroundStatus.Size = New System.Drawing.Size(41, 13)
        Me.LabelBackgroundStatus.TabIndex = 7
        Me.LabelBackgroundStatus.Text = "Hidden"
        '
        'LabelForegroundStatus
        '
        Me.LabelForegroundStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelForegroundStatus.AutoSize = True
        Me.LabelForegroundStatus.Location = New System.Drawing.Point(142, 420)
        Me.LabelForegroundStatus.Name = "LabelForegroundStatus"
        Me.LabelForegroundStatus.Size = New System.Drawing.Size(41, 13)
        Me.LabelForegroundStatus.TabIndex = 7
        Me.LabelForegroundStatus.Text = "Hidden"
        '
        'LabelInfoplaneStatus
        '
        Me.LabelInfoplaneStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelInfoplaneStatus.AutoSize = True
        Me.LabelInfoplaneStatus.Location = New System.Drawing.Point(234, 420)
        Me.LabelInfoplaneStatus.Name = "LabelInfoplaneStatus"
        Me.LabelInfoplaneStatus.Size = New System.Drawing.Size(41, 13)
        Me.LabelInfoplaneStatus.TabIndex = 7
        Me.LabelInfoplaneStatus.Text = "Hidden"
        '
        'LabelCurTool
        '
        Me.LabelCurTool.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelCurTool.Location = New System.Drawing.Point(565, 433)
        Me.LabelCurTool.Name = "LabelCurTool"
        Me.LabelCurTool.Size = New System.Drawing.Size(301, 13)
        Me.LabelCurTool.TabIndex = 8
        Me.LabelCurTool.Text = "No Tool"
        Me.LabelCurTool.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelToolData
        '
        Me.LabelToolData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelToolData.Location = New System.Drawing.Point(314, 420)
        Me.LabelToolData.Name = "LabelToolData"
        Me.LabelToolData.Size = New System.Drawing.Size(552, 13)
        Me.LabelToolData.TabIndex = 8
        Me.LabelToolData.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelCoords
        '
        Me.LabelCoords.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelCoords.Location = New System.Drawing.Point(291, 433)
        Me.LabelCoords.Name = "LabelCoords"
        Me.LabelCoords.Size = New System.Drawing.Size(278, 18)
        Me.LabelCoords.TabIndex = 12
        Me.LabelCoords.Visible = False
        '
        'TimerTip
        '
        Me.TimerTip.Interval = 1000
        '
        'PanelContextHelp
        '
        Me.PanelContextHelp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PanelContextHelp.Controls.Add(Me.LabelContextTool)
        Me.PanelContextHelp.Controls.Add(Me.LabelContextHelp)
        Me.PanelContextHelp.Controls.Add(LabelHelpTitle)
        Me.PanelContextHelp.Enabled = False
        Me.PanelContextHelp.Location = New System.Drawing.Point(0, 0)
        Me.PanelContextHelp.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelContextHelp.Name = "PanelContextHelp"
        Me.PanelContextHelp.Size = New System.Drawing.Size(138, 184)
        Me.PanelContextHelp.TabIndex = 13
        Me.PanelContextHelp.Visible = False
        '
        'LabelContextTool
        '
        Me.LabelContextTool.AutoEllipsis = True
        Me.LabelContextTool.AutoSize = True
        Me.LabelContextTool.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelContextTool.Location = New System.Drawing.Point(3, 19)
        Me.LabelContextTool.MaximumSize = New System.Drawing.Size(132, 15)
        Me.LabelContextTool.Name = "LabelContextTool"
        Me.LabelContextTool.Size = New System.Drawing.Size(73, 15)
        Me.LabelContextTool.TabIndex = 2
        Me.LabelContextTool.Text = "Helpful Tool"
        '
        'LabelContextHelp
        '
        Me.LabelContextHelp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelContextHelp.AutoEllipsis = True
        Me.LabelContextHelp.Location = New System.Drawing.Point(3, 34)
        Me.LabelContextHelp.Name = "LabelContextHelp"
        Me.LabelContextHelp.Size = New System.Drawing.Size(132, 141)
        Me.LabelContextHelp.TabIndex = 1
        Me.LabelContextHelp.Text = "Welcome to Abiathar!"
        '
        'TimerFind
        '
        Me.TimerFind.Interval = 500
        '
        'TileInfoplane
        '
        Me.TileInfoplane.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TileInfoplane.Location = New System.Drawing.Point(196, 414)
        Me.TileInfoplane.Name = "TileInfoplane"
        Me.TileInfoplane.Size = New System.Drawing.Size(32, 32)
        Me.TileInfoplane.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.TileInfoplane.TabIndex = 5
        Me.TileInfoplane.TabStop = False
        Me.TileInfoplane.WaitOnLoad = True
        '
        'TileForeground
        '
        Me.TileForeground.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TileForeground.Location = New System.Drawing.Point(104, 414)
        Me.TileForeground.Name = "TileForeground"
        Me.TileForeground.Size = New System.Drawing.Size(32, 32)
        Me.TileForeground.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.TileForeground.TabIndex = 5
        Me.TileForeground.TabStop = False
        Me.TileForeground.WaitOnLoad = True
        '
        'TileBackground
        '
        Me.TileBackground.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TileBackground.Location = New System.Drawing.Point(12, 414)
        Me.TileBackground.Name = "TileBackground"
        Me.TileBackground.Size = New System.Drawing.Size(32, 32)
        Me.TileBackground.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.TileBackground.TabIndex = 5
        Me.TileBackground.TabStop = False
        Me.TileBackground.WaitOnLoad = True
        '
        'LabelBackground
        '
        Me.LabelBackground.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelBackground.Location = New System.Drawing.Point(12, 398)
        Me.LabelBackground.Name = "LabelBackground"
        Me.LabelBackground.Size = New System.Drawing.Size(86, 13)
        Me.LabelBackground.TabIndex = 14
        Me.LabelBackground.Text = "Background"
        '
        'LabelForeground
        '
        Me.LabelForeground.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelForeground.Location = New System.Drawing.Point(104, 398)
        Me.LabelForeground.Name = "LabelForeground"
        Me.LabelForeground.Size = New System.Drawing.Size(86, 13)
        Me.LabelForeground.TabIndex = 14
        Me.LabelForeground.Text = "Foreground"
        '
        'LabelInfoplane
        '
        Me.LabelInfoplane.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelInfoplane.Location = New System.Drawing.Point(196, 398)
        Me.LabelInfoplane.Name = "LabelInfoplane"
        Me.LabelInfoplane.Size = New System.Drawing.Size(86, 13)
        Me.LabelInfoplane.TabIndex = 14
        Me.LabelInfoplane.Text = "Infoplane"
        '
        'TableHelp
        '
        Me.TableHelp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TableHelp.ColumnCount = 1
        Me.TableHelp.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableHelp.Controls.Add(Me.PanelTour, 0, 1)
        Me.TableHelp.Controls.Add(Me.PanelContextHelp, 0, 0)
        Me.TableHelp.Location = New System.Drawing.Point(12, 27)
        Me.TableHelp.Margin = New System.Windows.Forms.Padding(0)
        Me.TableHelp.Name = "TableHelp"
        Me.TableHelp.RowCount = 2
        Me.TableHelp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableHelp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableHelp.Size = New System.Drawing.Size(138, 368)
        Me.TableHelp.TabIndex = 15
        Me.TableHelp.Visible = False
        '
        'PanelTour
        '
        Me.PanelTour.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PanelTour.Controls.Add(Me.FlowTour)
        Me.PanelTour.Controls.Add(Me.LinkEndTour)
        Me.PanelTour.Controls.Add(Label1)
        Me.PanelTour.Enabled = False
        Me.PanelTour.Location = New System.Drawing.Point(0, 187)
        Me.PanelTour.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.PanelTour.Name = "PanelTour"
        Me.PanelTour.Size = New System.Drawing.Size(138, 181)
        Me.PanelTour.TabIndex = 14
        Me.PanelTour.Visible = False
        '
        'FlowTour
        '
        Me.FlowTour.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FlowTour.Controls.Add(Me.LabelTourGuidance)
        Me.FlowTour.Controls.Add(Me.ButtonContinueTour)
        Me.FlowTour.Location = New System.Drawing.Point(0, 21)
        Me.FlowTour.Name = "FlowTour"
        Me.FlowTour.Size = New System.Drawing.Size(138, 160)
        Me.FlowTour.TabIndex = 3
        '
        'LabelTourGuidance
        '
        Me.LabelTourGuidance.AutoSize = True
        Me.LabelTourGuidance.Location = New System.Drawing.Point(3, 0)
        Me.LabelTourGuidance.Name = "LabelTourGuidance"
        Me.LabelTourGuidance.Size = New System.Drawing.Size(124, 26)
        Me.LabelTourGuidance.TabIndex = 0
        Me.LabelTourGuidance.Text = "This is some sample text for the tour."
        '
        'ButtonContinueTour
        '
        Me.ButtonContinueTour.Location = New System.Drawing.Point(3, 29)
        Me.ButtonContinueTour.Name = "ButtonContinueTour"
        Me.ButtonContinueTour.Size = New System.Drawing.Size(75, 23)
        Me.ButtonContinueTour.TabIndex = 1
        Me.ButtonContinueTour.TabStop = False
        Me.ButtonContinueTour.Text = "Proceed"
        Me.ButtonContinueTour.UseVisualStyleBackColor = True
        Me.ButtonContinueTour.Visible = False
        '
        'LinkEndTour
        '
        Me.LinkEndTour.AutoSize = True
        Me.LinkEndTour.Location = New System.Drawing.Point(93, 4)
        Me.LinkEndTour.Name = "LinkEndTour"
        Me.LinkEndTour.Size = New System.Drawing.Size(45, 13)
        Me.LinkEndTour.TabIndex = 2
        Me.LinkEndTour.TabStop = True
        Me.LinkEndTour.Text = "Exit tour"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(256, 6)
        '
        'ClipboardsToolStripMenuItem
        '
        Me.ClipboardsToolStripMenuItem.Image = CType(resources.GetObject("ClipboardsToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ClipboardsToolStripMenuItem.Name = "ClipboardsToolStripMenuItem"
        Me.ClipboardsToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+Alt+Up"
        Me.ClipboardsToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.ClipboardsToolStripMenuItem.Text = "Store Clipboard"
        '
        'StdViewer
        '
        Me.StdViewer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StdViewer.Controls.Add(Me.PictAuthor)
        Me.StdViewer.Location = New System.Drawing.Point(12, 27)
        Me.StdViewer.Name = "StdViewer"
        Me.StdViewer.Size = New System.Drawing.Size(842, 368)
        Me.StdViewer.TabIndex = 11
        Me.StdViewer.UseDoubleBuffering = True
        '
        'PictAuthor
        '
        Me.PictAuthor.BackColor = System.Drawing.Color.Black
        Me.PictAuthor.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictAuthor.Image = CType(resources.GetObject("PictAuthor.Image"), System.Drawing.Image)
        Me.PictAuthor.Location = New System.Drawing.Point(0, 0)
        Me.PictAuthor.Name = "PictAuthor"
        Me.PictAuthor.Size = New System.Drawing.Size(842, 368)
        Me.PictAuthor.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictAuthor.TabIndex = 13
        Me.PictAuthor.TabStop = False
        '
        'PanelLevelView
        '
        Me.PanelLevelView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelLevelView.Location = New System.Drawing.Point(12, 27)
        Me.PanelLevelView.Name = "PanelLevelView"
        Me.PanelLevelView.Size = New System.Drawing.Size(548, 368)
        Me.PanelLevelView.TabIndex = 10
        Me.PanelLevelView.UseDoubleBuffering = True
        Me.PanelLevelView.Visible = False
        '
        'PanelTiles
        '
        Me.PanelTiles.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelTiles.Location = New System.Drawing.Point(566, 27)
        Me.PanelTiles.Name = "PanelTiles"
        Me.PanelTiles.Size = New System.Drawing.Size(288, 368)
        Me.PanelTiles.TabIndex = 9
        Me.PanelTiles.UseDoubleBuffering = True
        Me.PanelTiles.Visible = False
        '
        'RetrieveClipboardToolStripMenuItem
        '
        Me.RetrieveClipboardToolStripMenuItem.Image = CType(resources.GetObject("RetrieveClipboardToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RetrieveClipboardToolStripMenuItem.Name = "RetrieveClipboardToolStripMenuItem"
        Me.RetrieveClipboardToolStripMenuItem.ShortcutKeyDisplayString = "Ctrl+Alt+Down"
        Me.RetrieveClipboardToolStripMenuItem.Size = New System.Drawing.Size(259, 22)
        Me.RetrieveClipboardToolStripMenuItem.Text = "Retrieve Clipboard"
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(866, 473)
        Me.Controls.Add(Me.TableHelp)
        Me.Controls.Add(Me.LabelInfoplane)
        Me.Controls.Add(Me.LabelForeground)
        Me.Controls.Add(Me.LabelBackground)
        Me.Controls.Add(Me.LabelCoords)
        Me.Controls.Add(Me.LabelToolData)
        Me.Controls.Add(Me.LabelCurTool)
        Me.Controls.Add(Me.LabelInfoplaneStatus)
        Me.Controls.Add(Me.LabelForegroundStatus)
        Me.Controls.Add(Me.LabelBackgroundStatus)
        Me.Controls.Add(Me.TileInfoplane)
        Me.Controls.Add(Me.TileForeground)
        Me.Controls.Add(Me.TileBackground)
        Me.Controls.Add(Me.LabelTileInfoplane)
        Me.Controls.Add(Me.LabelTileForeground)
        Me.Controls.Add(Me.LabelTileBackground)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.MenuMain)
        Me.Controls.Add(Me.StdViewer)
        Me.Controls.Add(Me.PanelLevelView)
        Me.Controls.Add(Me.PanelTiles)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuMain
        Me.MinimumSize = New System.Drawing.Size(640, 500)
        Me.Name = "Main"
        Me.Text = "Abiathar"
        Me.MenuMain.ResumeLayout(False)
        Me.MenuMain.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.PanelContextHelp.ResumeLayout(False)
        Me.PanelContextHelp.PerformLayout()
        CType(Me.TileInfoplane, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TileForeground, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TileBackground, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableHelp.ResumeLayout(False)
        Me.PanelTour.ResumeLayout(False)
        Me.PanelTour.PerformLayout()
        Me.FlowTour.ResumeLayout(False)
        Me.FlowTour.PerformLayout()
        Me.StdViewer.ResumeLayout(False)
        CType(Me.PictAuthor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
