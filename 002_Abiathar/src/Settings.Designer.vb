<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Settings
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
        Dim Label10 As System.Windows.Forms.Label
        Me.TabsHost = New System.Windows.Forms.TabControl()
        Me.TabGeneral = New System.Windows.Forms.TabPage()
        Me.GnMouseDivisor = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GnArrowMul = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GnSnapSelTiles = New System.Windows.Forms.CheckBox()
        Me.GnPlaneLabels = New System.Windows.Forms.CheckBox()
        Me.GnPaneFocus = New System.Windows.Forms.CheckBox()
        Me.GnFreeScroll = New System.Windows.Forms.CheckBox()
        Me.GnDrag = New System.Windows.Forms.CheckBox()
        Me.TabDefaults = New System.Windows.Forms.TabPage()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.DfZoom = New System.Windows.Forms.ComboBox()
        Me.DfHighSpeed = New System.Windows.Forms.CheckBox()
        Me.DfContextHelp = New System.Windows.Forms.CheckBox()
        Me.DfAssimilateInfo = New System.Windows.Forms.CheckBox()
        Me.DfLoneEditing = New System.Windows.Forms.CheckBox()
        Me.DfSimultaneous = New System.Windows.Forms.CheckBox()
        Me.DfAutoCancel = New System.Windows.Forms.CheckBox()
        Me.DfTileProps = New System.Windows.Forms.CheckBox()
        Me.DfLinks = New System.Windows.Forms.CheckBox()
        Me.DfGrid = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TabVisual = New System.Windows.Forms.TabPage()
        Me.VsSingleTileBrush = New System.Windows.Forms.CheckBox()
        Me.VsHighlightCursor = New System.Windows.Forms.CheckBox()
        Me.VsFindFullTile = New System.Windows.Forms.CheckBox()
        Me.VsSolidPreview = New System.Windows.Forms.CheckBox()
        Me.TabTools = New System.Windows.Forms.TabPage()
        Me.TlResourceAccountantByType = New System.Windows.Forms.CheckBox()
        Me.TlAlwaysShowTlsCrosshairs = New System.Windows.Forms.CheckBox()
        Me.TlKeengine = New System.Windows.Forms.CheckBox()
        Me.TlPathPreview = New System.Windows.Forms.CheckBox()
        Me.TlSimpleFlood = New System.Windows.Forms.CheckBox()
        Me.TlCheckNonzeroDelayZeroOffset = New System.Windows.Forms.CheckBox()
        Me.TabHex = New System.Windows.Forms.TabPage()
        Me.HxMouseoverIds = New System.Windows.Forms.CheckBox()
        Me.HxMouseoverCoords = New System.Windows.Forms.CheckBox()
        Me.HxSelTiles = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TabBitmapExporter = New System.Windows.Forms.TabPage()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.EiFilename = New System.Windows.Forms.TextBox()
        Me.EiSuppressConfirm = New System.Windows.Forms.CheckBox()
        Me.EiKeepZoom = New System.Windows.Forms.CheckBox()
        Me.EiCropBorder = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TabColors = New System.Windows.Forms.TabPage()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.CoHex = New System.Windows.Forms.TextBox()
        Me.CoOpacity = New System.Windows.Forms.TrackBar()
        Me.CoPickColor = New System.Windows.Forms.Button()
        Me.CoDemonstration = New Abiathar.BufferedPanel()
        Me.CoColorsList = New System.Windows.Forms.ListBox()
        Me.TabAdvanced = New System.Windows.Forms.TabPage()
        Me.AdVeriMaps = New System.Windows.Forms.TextBox()
        Me.AdQueryImfType = New System.Windows.Forms.CheckBox()
        Me.AdCrashNow = New System.Windows.Forms.CheckBox()
        Me.AdCacheAll = New System.Windows.Forms.CheckBox()
        Me.AdHideLocked = New System.Windows.Forms.CheckBox()
        Me.AdCurrentTile = New System.Windows.Forms.CheckBox()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.TlAdvancedSideTileinfo = New System.Windows.Forms.CheckBox()
        Label10 = New System.Windows.Forms.Label()
        Me.TabsHost.SuspendLayout()
        Me.TabGeneral.SuspendLayout()
        CType(Me.GnMouseDivisor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GnArrowMul, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabDefaults.SuspendLayout()
        Me.TabVisual.SuspendLayout()
        Me.TabTools.SuspendLayout()
        Me.TabHex.SuspendLayout()
        Me.TabBitmapExporter.SuspendLayout()
        Me.TabColors.SuspendLayout()
        CType(Me.CoOpacity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabAdvanced.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label10
        '
        Label10.AutoSize = True
        Label10.Location = New System.Drawing.Point(6, 124)
        Label10.Name = "Label10"
        Label10.Size = New System.Drawing.Size(140, 13)
        Label10.TabIndex = 6
        Label10.Text = "VeriMaps certificate location"
        '
        'TabsHost
        '
        Me.TabsHost.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabsHost.Controls.Add(Me.TabGeneral)
        Me.TabsHost.Controls.Add(Me.TabDefaults)
        Me.TabsHost.Controls.Add(Me.TabVisual)
        Me.TabsHost.Controls.Add(Me.TabTools)
        Me.TabsHost.Controls.Add(Me.TabHex)
        Me.TabsHost.Controls.Add(Me.TabBitmapExporter)
        Me.TabsHost.Controls.Add(Me.TabColors)
        Me.TabsHost.Controls.Add(Me.TabAdvanced)
        Me.TabsHost.Location = New System.Drawing.Point(12, 12)
        Me.TabsHost.Name = "TabsHost"
        Me.TabsHost.SelectedIndex = 0
        Me.TabsHost.Size = New System.Drawing.Size(336, 199)
        Me.TabsHost.TabIndex = 0
        '
        'TabGeneral
        '
        Me.TabGeneral.BackColor = System.Drawing.SystemColors.Control
        Me.TabGeneral.Controls.Add(Me.GnMouseDivisor)
        Me.TabGeneral.Controls.Add(Me.Label2)
        Me.TabGeneral.Controls.Add(Me.GnArrowMul)
        Me.TabGeneral.Controls.Add(Me.Label1)
        Me.TabGeneral.Controls.Add(Me.GnSnapSelTiles)
        Me.TabGeneral.Controls.Add(Me.GnPlaneLabels)
        Me.TabGeneral.Controls.Add(Me.GnPaneFocus)
        Me.TabGeneral.Controls.Add(Me.GnFreeScroll)
        Me.TabGeneral.Controls.Add(Me.GnDrag)
        Me.TabGeneral.Location = New System.Drawing.Point(4, 22)
        Me.TabGeneral.Name = "TabGeneral"
        Me.TabGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.TabGeneral.Size = New System.Drawing.Size(328, 173)
        Me.TabGeneral.TabIndex = 0
        Me.TabGeneral.Text = "General"
        '
        'GnMouseDivisor
        '
        Me.GnMouseDivisor.Location = New System.Drawing.Point(151, 147)
        Me.GnMouseDivisor.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.GnMouseDivisor.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.GnMouseDivisor.Name = "GnMouseDivisor"
        Me.GnMouseDivisor.Size = New System.Drawing.Size(45, 20)
        Me.GnMouseDivisor.TabIndex = 7
        Me.GnMouseDivisor.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 149)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(142, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Mouse wheel detents per tile"
        '
        'GnArrowMul
        '
        Me.GnArrowMul.Location = New System.Drawing.Point(287, 121)
        Me.GnArrowMul.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.GnArrowMul.Name = "GnArrowMul"
        Me.GnArrowMul.Size = New System.Drawing.Size(35, 20)
        Me.GnArrowMul.TabIndex = 6
        Me.GnArrowMul.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 123)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(278, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Tiles to scroll for every unmodified press of the arrow keys"
        '
        'GnSnapSelTiles
        '
        Me.GnSnapSelTiles.AutoSize = True
        Me.GnSnapSelTiles.Location = New System.Drawing.Point(6, 98)
        Me.GnSnapSelTiles.Name = "GnSnapSelTiles"
        Me.GnSnapSelTiles.Size = New System.Drawing.Size(285, 17)
        Me.GnSnapSelTiles.TabIndex = 4
        Me.GnSnapSelTiles.Text = "Automatically scroll the tileset to show the selected tiles"
        Me.GnSnapSelTiles.UseVisualStyleBackColor = True
        '
        'GnPlaneLabels
        '
        Me.GnPlaneLabels.AutoSize = True
        Me.GnPlaneLabels.Location = New System.Drawing.Point(6, 75)
        Me.GnPlaneLabels.Name = "GnPlaneLabels"
        Me.GnPlaneLabels.Size = New System.Drawing.Size(258, 17)
        Me.GnPlaneLabels.TabIndex = 3
        Me.GnPlaneLabels.Text = "Show plane name labels above selected tile bays"
        Me.GnPlaneLabels.UseVisualStyleBackColor = True
        '
        'GnPaneFocus
        '
        Me.GnPaneFocus.AutoSize = True
        Me.GnPaneFocus.Location = New System.Drawing.Point(6, 52)
        Me.GnPaneFocus.Name = "GnPaneFocus"
        Me.GnPaneFocus.Size = New System.Drawing.Size(289, 17)
        Me.GnPaneFocus.TabIndex = 2
        Me.GnPaneFocus.Text = "Change Simultaneous Tileset pane focus on mouseover"
        Me.GnPaneFocus.UseVisualStyleBackColor = True
        '
        'GnFreeScroll
        '
        Me.GnFreeScroll.AutoSize = True
        Me.GnFreeScroll.Location = New System.Drawing.Point(6, 29)
        Me.GnFreeScroll.Name = "GnFreeScroll"
        Me.GnFreeScroll.Size = New System.Drawing.Size(224, 17)
        Me.GnFreeScroll.TabIndex = 1
        Me.GnFreeScroll.Text = "Allow scrolling outside level/tileset borders"
        Me.GnFreeScroll.UseVisualStyleBackColor = True
        '
        'GnDrag
        '
        Me.GnDrag.AutoSize = True
        Me.GnDrag.Location = New System.Drawing.Point(6, 6)
        Me.GnDrag.Name = "GnDrag"
        Me.GnDrag.Size = New System.Drawing.Size(181, 17)
        Me.GnDrag.TabIndex = 0
        Me.GnDrag.Text = "Use drag motions to define areas"
        Me.GnDrag.UseVisualStyleBackColor = True
        '
        'TabDefaults
        '
        Me.TabDefaults.BackColor = System.Drawing.SystemColors.Control
        Me.TabDefaults.Controls.Add(Me.Label4)
        Me.TabDefaults.Controls.Add(Me.DfZoom)
        Me.TabDefaults.Controls.Add(Me.DfHighSpeed)
        Me.TabDefaults.Controls.Add(Me.DfContextHelp)
        Me.TabDefaults.Controls.Add(Me.DfAssimilateInfo)
        Me.TabDefaults.Controls.Add(Me.DfLoneEditing)
        Me.TabDefaults.Controls.Add(Me.DfSimultaneous)
        Me.TabDefaults.Controls.Add(Me.DfAutoCancel)
        Me.TabDefaults.Controls.Add(Me.DfTileProps)
        Me.TabDefaults.Controls.Add(Me.DfLinks)
        Me.TabDefaults.Controls.Add(Me.DfGrid)
        Me.TabDefaults.Controls.Add(Me.Label3)
        Me.TabDefaults.Location = New System.Drawing.Point(4, 22)
        Me.TabDefaults.Name = "TabDefaults"
        Me.TabDefaults.Padding = New System.Windows.Forms.Padding(3)
        Me.TabDefaults.Size = New System.Drawing.Size(328, 173)
        Me.TabDefaults.TabIndex = 1
        Me.TabDefaults.Text = "Defaults"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(213, 125)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 13)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "pixels per tile"
        '
        'DfZoom
        '
        Me.DfZoom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DfZoom.FormattingEnabled = True
        Me.DfZoom.Location = New System.Drawing.Point(161, 122)
        Me.DfZoom.Name = "DfZoom"
        Me.DfZoom.Size = New System.Drawing.Size(46, 21)
        Me.DfZoom.TabIndex = 10
        '
        'DfHighSpeed
        '
        Me.DfHighSpeed.AutoSize = True
        Me.DfHighSpeed.Location = New System.Drawing.Point(161, 101)
        Me.DfHighSpeed.Name = "DfHighSpeed"
        Me.DfHighSpeed.Size = New System.Drawing.Size(112, 17)
        Me.DfHighSpeed.TabIndex = 9
        Me.DfHighSpeed.Text = "Adapt to low RAM"
        Me.DfHighSpeed.UseVisualStyleBackColor = True
        '
        'DfContextHelp
        '
        Me.DfContextHelp.AutoSize = True
        Me.DfContextHelp.Location = New System.Drawing.Point(6, 124)
        Me.DfContextHelp.Name = "DfContextHelp"
        Me.DfContextHelp.Size = New System.Drawing.Size(128, 17)
        Me.DfContextHelp.TabIndex = 5
        Me.DfContextHelp.Text = "Show contextual help"
        Me.DfContextHelp.UseVisualStyleBackColor = True
        '
        'DfAssimilateInfo
        '
        Me.DfAssimilateInfo.AutoSize = True
        Me.DfAssimilateInfo.Location = New System.Drawing.Point(161, 55)
        Me.DfAssimilateInfo.Name = "DfAssimilateInfo"
        Me.DfAssimilateInfo.Size = New System.Drawing.Size(154, 17)
        Me.DfAssimilateInfo.TabIndex = 7
        Me.DfAssimilateInfo.Text = "Include icons in foreground"
        Me.DfAssimilateInfo.UseVisualStyleBackColor = True
        '
        'DfLoneEditing
        '
        Me.DfLoneEditing.AutoSize = True
        Me.DfLoneEditing.Location = New System.Drawing.Point(161, 32)
        Me.DfLoneEditing.Name = "DfLoneEditing"
        Me.DfLoneEditing.Size = New System.Drawing.Size(137, 17)
        Me.DfLoneEditing.TabIndex = 6
        Me.DfLoneEditing.Text = "Edit one plane at a time"
        Me.DfLoneEditing.UseVisualStyleBackColor = True
        '
        'DfSimultaneous
        '
        Me.DfSimultaneous.AutoSize = True
        Me.DfSimultaneous.Location = New System.Drawing.Point(6, 101)
        Me.DfSimultaneous.Name = "DfSimultaneous"
        Me.DfSimultaneous.Size = New System.Drawing.Size(147, 17)
        Me.DfSimultaneous.TabIndex = 4
        Me.DfSimultaneous.Text = "Show simultaneous tileset"
        Me.DfSimultaneous.UseVisualStyleBackColor = True
        '
        'DfAutoCancel
        '
        Me.DfAutoCancel.AutoSize = True
        Me.DfAutoCancel.Location = New System.Drawing.Point(161, 78)
        Me.DfAutoCancel.Name = "DfAutoCancel"
        Me.DfAutoCancel.Size = New System.Drawing.Size(149, 17)
        Me.DfAutoCancel.TabIndex = 8
        Me.DfAutoCancel.Text = "Cancel tools after one use"
        Me.DfAutoCancel.UseVisualStyleBackColor = True
        '
        'DfTileProps
        '
        Me.DfTileProps.AutoSize = True
        Me.DfTileProps.Location = New System.Drawing.Point(6, 78)
        Me.DfTileProps.Name = "DfTileProps"
        Me.DfTileProps.Size = New System.Drawing.Size(118, 17)
        Me.DfTileProps.TabIndex = 3
        Me.DfTileProps.Text = "Show tile properties"
        Me.DfTileProps.UseVisualStyleBackColor = True
        '
        'DfLinks
        '
        Me.DfLinks.AutoSize = True
        Me.DfLinks.Location = New System.Drawing.Point(6, 55)
        Me.DfLinks.Name = "DfLinks"
        Me.DfLinks.Size = New System.Drawing.Size(123, 17)
        Me.DfLinks.TabIndex = 2
        Me.DfLinks.Text = "Show infoplane links"
        Me.DfLinks.UseVisualStyleBackColor = True
        '
        'DfGrid
        '
        Me.DfGrid.AutoSize = True
        Me.DfGrid.Location = New System.Drawing.Point(6, 32)
        Me.DfGrid.Name = "DfGrid"
        Me.DfGrid.Size = New System.Drawing.Size(91, 17)
        Me.DfGrid.TabIndex = 1
        Me.DfGrid.Text = "Show the grid"
        Me.DfGrid.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 3)
        Me.Label3.MaximumSize = New System.Drawing.Size(319, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(306, 26)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "This tab configures the editor settings that are automatically set when Abiathar " & _
            "opens."
        '
        'TabVisual
        '
        Me.TabVisual.BackColor = System.Drawing.SystemColors.Control
        Me.TabVisual.Controls.Add(Me.VsSingleTileBrush)
        Me.TabVisual.Controls.Add(Me.VsHighlightCursor)
        Me.TabVisual.Controls.Add(Me.VsFindFullTile)
        Me.TabVisual.Controls.Add(Me.VsSolidPreview)
        Me.TabVisual.Location = New System.Drawing.Point(4, 22)
        Me.TabVisual.Name = "TabVisual"
        Me.TabVisual.Padding = New System.Windows.Forms.Padding(3)
        Me.TabVisual.Size = New System.Drawing.Size(328, 173)
        Me.TabVisual.TabIndex = 3
        Me.TabVisual.Text = "Visual"
        '
        'VsSingleTileBrush
        '
        Me.VsSingleTileBrush.AutoSize = True
        Me.VsSingleTileBrush.Location = New System.Drawing.Point(6, 75)
        Me.VsSingleTileBrush.Name = "VsSingleTileBrush"
        Me.VsSingleTileBrush.Size = New System.Drawing.Size(215, 17)
        Me.VsSingleTileBrush.TabIndex = 3
        Me.VsSingleTileBrush.Text = "Show the selected tiles under the cursor"
        Me.VsSingleTileBrush.UseVisualStyleBackColor = True
        '
        'VsHighlightCursor
        '
        Me.VsHighlightCursor.AutoSize = True
        Me.VsHighlightCursor.Location = New System.Drawing.Point(6, 52)
        Me.VsHighlightCursor.Name = "VsHighlightCursor"
        Me.VsHighlightCursor.Size = New System.Drawing.Size(181, 17)
        Me.VsHighlightCursor.TabIndex = 2
        Me.VsHighlightCursor.Text = "Highlight the tile under the cursor"
        Me.VsHighlightCursor.UseVisualStyleBackColor = True
        '
        'VsFindFullTile
        '
        Me.VsFindFullTile.AutoSize = True
        Me.VsFindFullTile.Location = New System.Drawing.Point(6, 29)
        Me.VsFindFullTile.Name = "VsFindFullTile"
        Me.VsFindFullTile.Size = New System.Drawing.Size(254, 17)
        Me.VsFindFullTile.TabIndex = 1
        Me.VsFindFullTile.Text = "Translucent full-tile highlights for the Find overlay"
        Me.VsFindFullTile.UseVisualStyleBackColor = True
        '
        'VsSolidPreview
        '
        Me.VsSolidPreview.AutoSize = True
        Me.VsSolidPreview.Location = New System.Drawing.Point(6, 6)
        Me.VsSolidPreview.Name = "VsSolidPreview"
        Me.VsSolidPreview.Size = New System.Drawing.Size(123, 17)
        Me.VsSolidPreview.TabIndex = 0
        Me.VsSolidPreview.Text = "Solid paste previews"
        Me.VsSolidPreview.UseVisualStyleBackColor = True
        '
        'TabTools
        '
        Me.TabTools.BackColor = System.Drawing.SystemColors.Control
        Me.TabTools.Controls.Add(Me.TlAdvancedSideTileinfo)
        Me.TabTools.Controls.Add(Me.TlResourceAccountantByType)
        Me.TabTools.Controls.Add(Me.TlAlwaysShowTlsCrosshairs)
        Me.TabTools.Controls.Add(Me.TlKeengine)
        Me.TabTools.Controls.Add(Me.TlPathPreview)
        Me.TabTools.Controls.Add(Me.TlSimpleFlood)
        Me.TabTools.Controls.Add(Me.TlCheckNonzeroDelayZeroOffset)
        Me.TabTools.Location = New System.Drawing.Point(4, 22)
        Me.TabTools.Name = "TabTools"
        Me.TabTools.Padding = New System.Windows.Forms.Padding(3)
        Me.TabTools.Size = New System.Drawing.Size(328, 173)
        Me.TabTools.TabIndex = 4
        Me.TabTools.Text = "Tools"
        '
        'TlResourceAccountantByType
        '
        Me.TlResourceAccountantByType.AutoSize = True
        Me.TlResourceAccountantByType.Location = New System.Drawing.Point(6, 98)
        Me.TlResourceAccountantByType.Name = "TlResourceAccountantByType"
        Me.TlResourceAccountantByType.Size = New System.Drawing.Size(249, 17)
        Me.TlResourceAccountantByType.TabIndex = 4
        Me.TlResourceAccountantByType.Text = "Resource Accountant: count items by item type"
        Me.TlResourceAccountantByType.UseVisualStyleBackColor = True
        '
        'TlAlwaysShowTlsCrosshairs
        '
        Me.TlAlwaysShowTlsCrosshairs.AutoSize = True
        Me.TlAlwaysShowTlsCrosshairs.Location = New System.Drawing.Point(6, 121)
        Me.TlAlwaysShowTlsCrosshairs.Name = "TlAlwaysShowTlsCrosshairs"
        Me.TlAlwaysShowTlsCrosshairs.Size = New System.Drawing.Size(281, 17)
        Me.TlAlwaysShowTlsCrosshairs.TabIndex = 5
        Me.TlAlwaysShowTlsCrosshairs.Text = "Show selected tile crosshairs regardless of current tool"
        Me.TlAlwaysShowTlsCrosshairs.UseVisualStyleBackColor = True
        '
        'TlKeengine
        '
        Me.TlKeengine.AutoSize = True
        Me.TlKeengine.Location = New System.Drawing.Point(6, 144)
        Me.TlKeengine.Name = "TlKeengine"
        Me.TlKeengine.Size = New System.Drawing.Size(202, 17)
        Me.TlKeengine.TabIndex = 6
        Me.TlKeengine.Text = "Set tool defaults to emulate Keengine"
        Me.TlKeengine.UseVisualStyleBackColor = True
        '
        'TlPathPreview
        '
        Me.TlPathPreview.AutoSize = True
        Me.TlPathPreview.Location = New System.Drawing.Point(6, 75)
        Me.TlPathPreview.Name = "TlPathPreview"
        Me.TlPathPreview.Size = New System.Drawing.Size(244, 17)
        Me.TlPathPreview.TabIndex = 3
        Me.TlPathPreview.Text = "Path Plotter: show a preview of the path so far"
        Me.TlPathPreview.UseVisualStyleBackColor = True
        '
        'TlSimpleFlood
        '
        Me.TlSimpleFlood.AutoSize = True
        Me.TlSimpleFlood.Location = New System.Drawing.Point(6, 52)
        Me.TlSimpleFlood.Name = "TlSimpleFlood"
        Me.TlSimpleFlood.Size = New System.Drawing.Size(200, 17)
        Me.TlSimpleFlood.TabIndex = 2
        Me.TlSimpleFlood.Text = "Flood Filler: use simple plane controls"
        Me.TlSimpleFlood.UseVisualStyleBackColor = True
        '
        'TlCheckNonzeroDelayZeroOffset
        '
        Me.TlCheckNonzeroDelayZeroOffset.AutoSize = True
        Me.TlCheckNonzeroDelayZeroOffset.Location = New System.Drawing.Point(6, 6)
        Me.TlCheckNonzeroDelayZeroOffset.Name = "TlCheckNonzeroDelayZeroOffset"
        Me.TlCheckNonzeroDelayZeroOffset.Size = New System.Drawing.Size(319, 17)
        Me.TlCheckNonzeroDelayZeroOffset.TabIndex = 0
        Me.TlCheckNonzeroDelayZeroOffset.Text = "Tile Property Modifier: check for nonzero delay with zero offset"
        Me.TlCheckNonzeroDelayZeroOffset.UseVisualStyleBackColor = True
        '
        'TabHex
        '
        Me.TabHex.BackColor = System.Drawing.SystemColors.Control
        Me.TabHex.Controls.Add(Me.HxMouseoverIds)
        Me.TabHex.Controls.Add(Me.HxMouseoverCoords)
        Me.TabHex.Controls.Add(Me.HxSelTiles)
        Me.TabHex.Controls.Add(Me.Label5)
        Me.TabHex.Location = New System.Drawing.Point(4, 22)
        Me.TabHex.Name = "TabHex"
        Me.TabHex.Padding = New System.Windows.Forms.Padding(3)
        Me.TabHex.Size = New System.Drawing.Size(328, 173)
        Me.TabHex.TabIndex = 5
        Me.TabHex.Text = "Hex"
        '
        'HxMouseoverIds
        '
        Me.HxMouseoverIds.AutoSize = True
        Me.HxMouseoverIds.Location = New System.Drawing.Point(6, 65)
        Me.HxMouseoverIds.Name = "HxMouseoverIds"
        Me.HxMouseoverIds.Size = New System.Drawing.Size(117, 17)
        Me.HxMouseoverIds.TabIndex = 3
        Me.HxMouseoverIds.Text = "Mouse-over tile IDs"
        Me.HxMouseoverIds.UseVisualStyleBackColor = True
        '
        'HxMouseoverCoords
        '
        Me.HxMouseoverCoords.AutoSize = True
        Me.HxMouseoverCoords.Location = New System.Drawing.Point(6, 42)
        Me.HxMouseoverCoords.Name = "HxMouseoverCoords"
        Me.HxMouseoverCoords.Size = New System.Drawing.Size(140, 17)
        Me.HxMouseoverCoords.TabIndex = 2
        Me.HxMouseoverCoords.Text = "Mouse-over coordinates"
        Me.HxMouseoverCoords.UseVisualStyleBackColor = True
        '
        'HxSelTiles
        '
        Me.HxSelTiles.AutoSize = True
        Me.HxSelTiles.Location = New System.Drawing.Point(6, 19)
        Me.HxSelTiles.Name = "HxSelTiles"
        Me.HxSelTiles.Size = New System.Drawing.Size(103, 17)
        Me.HxSelTiles.TabIndex = 1
        Me.HxSelTiles.Text = "Selected tile IDs"
        Me.HxSelTiles.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 3)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(182, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Show these numbers in hexadecimal:"
        '
        'TabBitmapExporter
        '
        Me.TabBitmapExporter.BackColor = System.Drawing.SystemColors.Control
        Me.TabBitmapExporter.Controls.Add(Me.Label8)
        Me.TabBitmapExporter.Controls.Add(Me.Label7)
        Me.TabBitmapExporter.Controls.Add(Me.EiFilename)
        Me.TabBitmapExporter.Controls.Add(Me.EiSuppressConfirm)
        Me.TabBitmapExporter.Controls.Add(Me.EiKeepZoom)
        Me.TabBitmapExporter.Controls.Add(Me.EiCropBorder)
        Me.TabBitmapExporter.Controls.Add(Me.Label6)
        Me.TabBitmapExporter.Location = New System.Drawing.Point(4, 22)
        Me.TabBitmapExporter.Name = "TabBitmapExporter"
        Me.TabBitmapExporter.Padding = New System.Windows.Forms.Padding(3)
        Me.TabBitmapExporter.Size = New System.Drawing.Size(328, 173)
        Me.TabBitmapExporter.TabIndex = 6
        Me.TabBitmapExporter.Text = "Export Image"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(6, 112)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(316, 35)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "(%l = level name, %n = level number, %p = Abiathar directory, %d = resource direc" & _
            "tory, %f = .adeps name)"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 92)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(160, 13)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "Automatically determine filename"
        '
        'EiFilename
        '
        Me.EiFilename.Location = New System.Drawing.Point(169, 89)
        Me.EiFilename.Name = "EiFilename"
        Me.EiFilename.Size = New System.Drawing.Size(153, 20)
        Me.EiFilename.TabIndex = 4
        '
        'EiSuppressConfirm
        '
        Me.EiSuppressConfirm.AutoSize = True
        Me.EiSuppressConfirm.Location = New System.Drawing.Point(6, 66)
        Me.EiSuppressConfirm.Name = "EiSuppressConfirm"
        Me.EiSuppressConfirm.Size = New System.Drawing.Size(195, 17)
        Me.EiSuppressConfirm.TabIndex = 3
        Me.EiSuppressConfirm.Text = "Suppress confirmation message box"
        Me.EiSuppressConfirm.UseVisualStyleBackColor = True
        '
        'EiKeepZoom
        '
        Me.EiKeepZoom.AutoSize = True
        Me.EiKeepZoom.Location = New System.Drawing.Point(6, 43)
        Me.EiKeepZoom.Name = "EiKeepZoom"
        Me.EiKeepZoom.Size = New System.Drawing.Size(175, 17)
        Me.EiKeepZoom.TabIndex = 2
        Me.EiKeepZoom.Text = "Preserve the current zoom level"
        Me.EiKeepZoom.UseVisualStyleBackColor = True
        '
        'EiCropBorder
        '
        Me.EiCropBorder.AutoSize = True
        Me.EiCropBorder.Location = New System.Drawing.Point(6, 20)
        Me.EiCropBorder.Name = "EiCropBorder"
        Me.EiCropBorder.Size = New System.Drawing.Size(203, 17)
        Me.EiCropBorder.TabIndex = 1
        Me.EiCropBorder.Text = "Crop out the two-tile-wide level border"
        Me.EiCropBorder.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 4)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(284, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "These settings control the behavior of View | Export Image."
        '
        'TabColors
        '
        Me.TabColors.BackColor = System.Drawing.SystemColors.Control
        Me.TabColors.Controls.Add(Me.Label9)
        Me.TabColors.Controls.Add(Me.CoHex)
        Me.TabColors.Controls.Add(Me.CoOpacity)
        Me.TabColors.Controls.Add(Me.CoPickColor)
        Me.TabColors.Controls.Add(Me.CoDemonstration)
        Me.TabColors.Controls.Add(Me.CoColorsList)
        Me.TabColors.Location = New System.Drawing.Point(4, 22)
        Me.TabColors.Name = "TabColors"
        Me.TabColors.Padding = New System.Windows.Forms.Padding(3)
        Me.TabColors.Size = New System.Drawing.Size(328, 173)
        Me.TabColors.TabIndex = 7
        Me.TabColors.Text = "Colors"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(142, 76)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(92, 13)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "Hex code (ARGB)"
        '
        'CoHex
        '
        Me.CoHex.Location = New System.Drawing.Point(240, 73)
        Me.CoHex.Name = "CoHex"
        Me.CoHex.Size = New System.Drawing.Size(82, 20)
        Me.CoHex.TabIndex = 4
        '
        'CoOpacity
        '
        Me.CoOpacity.AutoSize = False
        Me.CoOpacity.Location = New System.Drawing.Point(223, 44)
        Me.CoOpacity.Maximum = 255
        Me.CoOpacity.Name = "CoOpacity"
        Me.CoOpacity.Size = New System.Drawing.Size(99, 23)
        Me.CoOpacity.TabIndex = 3
        Me.CoOpacity.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'CoPickColor
        '
        Me.CoPickColor.Location = New System.Drawing.Point(142, 44)
        Me.CoPickColor.Name = "CoPickColor"
        Me.CoPickColor.Size = New System.Drawing.Size(75, 23)
        Me.CoPickColor.TabIndex = 2
        Me.CoPickColor.Text = "Pick Color"
        Me.CoPickColor.UseVisualStyleBackColor = True
        '
        'CoDemonstration
        '
        Me.CoDemonstration.Location = New System.Drawing.Point(142, 6)
        Me.CoDemonstration.Name = "CoDemonstration"
        Me.CoDemonstration.Size = New System.Drawing.Size(180, 32)
        Me.CoDemonstration.TabIndex = 1
        Me.CoDemonstration.UseDoubleBuffering = True
        '
        'CoColorsList
        '
        Me.CoColorsList.FormattingEnabled = True
        Me.CoColorsList.Location = New System.Drawing.Point(6, 6)
        Me.CoColorsList.Name = "CoColorsList"
        Me.CoColorsList.Size = New System.Drawing.Size(130, 160)
        Me.CoColorsList.TabIndex = 0
        '
        'TabAdvanced
        '
        Me.TabAdvanced.BackColor = System.Drawing.SystemColors.Control
        Me.TabAdvanced.Controls.Add(Label10)
        Me.TabAdvanced.Controls.Add(Me.AdVeriMaps)
        Me.TabAdvanced.Controls.Add(Me.AdQueryImfType)
        Me.TabAdvanced.Controls.Add(Me.AdCrashNow)
        Me.TabAdvanced.Controls.Add(Me.AdCacheAll)
        Me.TabAdvanced.Controls.Add(Me.AdHideLocked)
        Me.TabAdvanced.Controls.Add(Me.AdCurrentTile)
        Me.TabAdvanced.Location = New System.Drawing.Point(4, 22)
        Me.TabAdvanced.Name = "TabAdvanced"
        Me.TabAdvanced.Padding = New System.Windows.Forms.Padding(3)
        Me.TabAdvanced.Size = New System.Drawing.Size(328, 173)
        Me.TabAdvanced.TabIndex = 8
        Me.TabAdvanced.Text = "Advanced"
        '
        'AdVeriMaps
        '
        Me.AdVeriMaps.Location = New System.Drawing.Point(152, 121)
        Me.AdVeriMaps.Name = "AdVeriMaps"
        Me.AdVeriMaps.Size = New System.Drawing.Size(100, 20)
        Me.AdVeriMaps.TabIndex = 5
        '
        'AdQueryImfType
        '
        Me.AdQueryImfType.AutoSize = True
        Me.AdQueryImfType.Location = New System.Drawing.Point(6, 98)
        Me.AdQueryImfType.Name = "AdQueryImfType"
        Me.AdQueryImfType.Size = New System.Drawing.Size(212, 17)
        Me.AdQueryImfType.TabIndex = 4
        Me.AdQueryImfType.Text = "Ask about the type of imported IMF files"
        Me.AdQueryImfType.UseVisualStyleBackColor = True
        '
        'AdCrashNow
        '
        Me.AdCrashNow.AutoSize = True
        Me.AdCrashNow.Location = New System.Drawing.Point(6, 75)
        Me.AdCrashNow.Name = "AdCrashNow"
        Me.AdCrashNow.Size = New System.Drawing.Size(138, 17)
        Me.AdCrashNow.TabIndex = 3
        Me.AdCrashNow.Text = "Show Help | Crash Now"
        Me.AdCrashNow.UseVisualStyleBackColor = True
        '
        'AdCacheAll
        '
        Me.AdCacheAll.AutoSize = True
        Me.AdCacheAll.Location = New System.Drawing.Point(6, 52)
        Me.AdCacheAll.Name = "AdCacheAll"
        Me.AdCacheAll.Size = New System.Drawing.Size(140, 17)
        Me.AdCacheAll.TabIndex = 2
        Me.AdCacheAll.Text = "Show Tileset | Cache All"
        Me.AdCacheAll.UseVisualStyleBackColor = True
        '
        'AdHideLocked
        '
        Me.AdHideLocked.AutoSize = True
        Me.AdHideLocked.Location = New System.Drawing.Point(6, 29)
        Me.AdHideLocked.Name = "AdHideLocked"
        Me.AdHideLocked.Size = New System.Drawing.Size(152, 17)
        Me.AdHideLocked.TabIndex = 1
        Me.AdHideLocked.Text = "Show Plane | Hide Locked"
        Me.AdHideLocked.UseVisualStyleBackColor = True
        '
        'AdCurrentTile
        '
        Me.AdCurrentTile.AutoSize = True
        Me.AdCurrentTile.Location = New System.Drawing.Point(6, 6)
        Me.AdCurrentTile.Name = "AdCurrentTile"
        Me.AdCurrentTile.Size = New System.Drawing.Size(141, 17)
        Me.AdCurrentTile.TabIndex = 0
        Me.AdCurrentTile.Text = "Show View | Current Tile"
        Me.AdCurrentTile.UseVisualStyleBackColor = True
        '
        'ButtonSave
        '
        Me.ButtonSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSave.Location = New System.Drawing.Point(273, 217)
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(75, 23)
        Me.ButtonSave.TabIndex = 100
        Me.ButtonSave.Text = "Save"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'TlAdvancedSideTileinfo
        '
        Me.TlAdvancedSideTileinfo.AutoSize = True
        Me.TlAdvancedSideTileinfo.Location = New System.Drawing.Point(6, 29)
        Me.TlAdvancedSideTileinfo.Name = "TlAdvancedSideTileinfo"
        Me.TlAdvancedSideTileinfo.Size = New System.Drawing.Size(297, 17)
        Me.TlAdvancedSideTileinfo.TabIndex = 1
        Me.TlAdvancedSideTileinfo.Text = "Tile Property Modifier: show dropdowns for side properties"
        Me.TlAdvancedSideTileinfo.UseVisualStyleBackColor = True
        '
        'Settings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(360, 252)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.TabsHost)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Settings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configuration"
        Me.TabsHost.ResumeLayout(False)
        Me.TabGeneral.ResumeLayout(False)
        Me.TabGeneral.PerformLayout()
        CType(Me.GnMouseDivisor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GnArrowMul, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabDefaults.ResumeLayout(False)
        Me.TabDefaults.PerformLayout()
        Me.TabVisual.ResumeLayout(False)
        Me.TabVisual.PerformLayout()
        Me.TabTools.ResumeLayout(False)
        Me.TabTools.PerformLayout()
        Me.TabHex.ResumeLayout(False)
        Me.TabHex.PerformLayout()
        Me.TabBitmapExporter.ResumeLayout(False)
        Me.TabBitmapExporter.PerformLayout()
        Me.TabColors.ResumeLayout(False)
        Me.TabColors.PerformLayout()
        CType(Me.CoOpacity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabAdvanced.ResumeLayout(False)
        Me.TabAdvanced.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabsHost As System.Windows.Forms.TabControl
    Friend WithEvents TabGeneral As System.Windows.Forms.TabPage
    Friend WithEvents TabDefaults As System.Windows.Forms.TabPage
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents TabVisual As System.Windows.Forms.TabPage
    Friend WithEvents GnDrag As System.Windows.Forms.CheckBox
    Friend WithEvents GnFreeScroll As System.Windows.Forms.CheckBox
    Friend WithEvents GnPaneFocus As System.Windows.Forms.CheckBox
    Friend WithEvents GnPlaneLabels As System.Windows.Forms.CheckBox
    Friend WithEvents TabTools As System.Windows.Forms.TabPage
    Friend WithEvents GnSnapSelTiles As System.Windows.Forms.CheckBox
    Friend WithEvents GnMouseDivisor As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GnArrowMul As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DfLinks As System.Windows.Forms.CheckBox
    Friend WithEvents DfGrid As System.Windows.Forms.CheckBox
    Friend WithEvents DfTileProps As System.Windows.Forms.CheckBox
    Friend WithEvents DfAutoCancel As System.Windows.Forms.CheckBox
    Friend WithEvents DfSimultaneous As System.Windows.Forms.CheckBox
    Friend WithEvents DfLoneEditing As System.Windows.Forms.CheckBox
    Friend WithEvents DfAssimilateInfo As System.Windows.Forms.CheckBox
    Friend WithEvents DfContextHelp As System.Windows.Forms.CheckBox
    Friend WithEvents DfHighSpeed As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents DfZoom As System.Windows.Forms.ComboBox
    Friend WithEvents VsSolidPreview As System.Windows.Forms.CheckBox
    Friend WithEvents VsFindFullTile As System.Windows.Forms.CheckBox
    Friend WithEvents VsHighlightCursor As System.Windows.Forms.CheckBox
    Friend WithEvents VsSingleTileBrush As System.Windows.Forms.CheckBox
    Friend WithEvents TabHex As System.Windows.Forms.TabPage
    Friend WithEvents TabBitmapExporter As System.Windows.Forms.TabPage
    Friend WithEvents TlCheckNonzeroDelayZeroOffset As System.Windows.Forms.CheckBox
    Friend WithEvents TlSimpleFlood As System.Windows.Forms.CheckBox
    Friend WithEvents TlPathPreview As System.Windows.Forms.CheckBox
    Friend WithEvents TlKeengine As System.Windows.Forms.CheckBox
    Friend WithEvents HxSelTiles As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TabColors As System.Windows.Forms.TabPage
    Friend WithEvents TabAdvanced As System.Windows.Forms.TabPage
    Friend WithEvents HxMouseoverIds As System.Windows.Forms.CheckBox
    Friend WithEvents HxMouseoverCoords As System.Windows.Forms.CheckBox
    Friend WithEvents EiCropBorder As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents EiKeepZoom As System.Windows.Forms.CheckBox
    Friend WithEvents EiSuppressConfirm As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents EiFilename As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents CoHex As System.Windows.Forms.TextBox
    Friend WithEvents CoOpacity As System.Windows.Forms.TrackBar
    Friend WithEvents CoPickColor As System.Windows.Forms.Button
    Friend WithEvents CoColorsList As System.Windows.Forms.ListBox
    Friend WithEvents CoDemonstration As Abiathar.BufferedPanel
    Friend WithEvents AdHideLocked As System.Windows.Forms.CheckBox
    Friend WithEvents AdCurrentTile As System.Windows.Forms.CheckBox
    Friend WithEvents AdQueryImfType As System.Windows.Forms.CheckBox
    Friend WithEvents AdCrashNow As System.Windows.Forms.CheckBox
    Friend WithEvents AdCacheAll As System.Windows.Forms.CheckBox
    Friend WithEvents AdVeriMaps As System.Windows.Forms.TextBox
    Friend WithEvents TlAlwaysShowTlsCrosshairs As System.Windows.Forms.CheckBox
    Friend WithEvents TlResourceAccountantByType As System.Windows.Forms.CheckBox
    Friend WithEvents TlAdvancedSideTileinfo As System.Windows.Forms.CheckBox
End Class
