Imports FMod
Imports Abiathar.Interop
Imports System.Xml.Linq

Partial Public Class Main
    ''' <summary>The selected tile of each plane, and what it was at the last RerenderSelTiles</summary>
    Public Shared SelTile(2) As UShort, LastSelTiles(2) As UShort
    ''' <summary>Ten favourite tiles per plane; slot 0 holds the previous selection</summary>
    Public Shared MiniPalettes(2, 9) As UShort
    ''' <summary>The current level (CurLevelID), Nothing for none</summary>
    Public Shared ReadOnly Property CurLevel As GalaxyLevel
        Get
            If Levels Is Nothing OrElse CurLevelID < 0 OrElse Not Levels.Levels.ContainsKey(CurLevelID) Then Return Nothing
            Return Levels.Levels(CurLevelID)
        End Get
    End Property
    ''' <summary>The palette shown (a Tileset value, 0 to 2)</summary>
    Public Shared ShowTileset As Byte
    Public Shared ShowGrid, RenderLinks, ShowTileinfo, HighlightCurTile As Boolean
    Public Shared PixelsPerTile As Integer = 32
    Public Shared TlsPixelsPerTile As Integer = 32
    Public Shared ReadOnly ZoomLevels As Short() = {4, 8, 12, 16, 24, 32, 48, 64}
    Public Shared LoadedTools As New List(Of IAbiatharLevelTool)
    Public Shared LoadedTileTools As New List(Of IAbiatharTilesetTool)

    ''' <summary>
    ''' The open project's "Core" configuration section, Nothing with no project
    ''' </summary>
    Public Shared ReadOnly Property FileConfig As AbiatharFileConfig
        Get
            If AbiatharFile Is Nothing Then Return Nothing
            Return CType(AbiatharFile.Config("Core"), AbiatharFileConfig)
        End Get
    End Property

    ''' <summary>
    ''' A number in hexadecimal, padded to Digits, or in decimal
    ''' </summary>
    Public Shared Function HexNum(ByVal Value As Integer, ByVal Digits As Integer, ByVal UseHex As Boolean) As String
        Return If(UseHex, Hex(Value).PadLeft(Digits, "0"c), CStr(Value))
    End Function

    ''' <summary>
    ''' Hands the event to every event-bus handler whose parameter type it is, in the order they were registered
    ''' </summary>
    Public Shared Sub DoEventBus(ByVal Evt As Object)
        If EventBusStops Is Nothing Then Return
        For Each BusStop In EventBusStops.ToList()
            If BusStop.Item2.IsInstanceOfType(Evt) Then BusStop.Item1.Invoke(BusStop.Item3, {Evt})
        Next
    End Sub

#Region "Start"
    ''' <summary>
    ''' Sets up the shared state, loads editor.aconf, loads the extensions and registers their tools, and applies the
    ''' default view
    ''' </summary>
    Private Sub Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        StartPath = IO.Directory.GetCurrentDirectory()
        IsPEOS = Splash.IsPEOS
        LevelViewStates = New Dictionary(Of Byte, LevelViewSettings)
        TileViewStates = New Dictionary(Of Tileset, TilesetViewSettings)
        UndoStack = New Stack(Of Tuple(Of DateTime, IUndoableAction))
        RedoStack = New Stack(Of Tuple(Of DateTime, IUndoableAction))
        PlaneStates = {PlaneState.Active, PlaneState.Active, PlaneState.Active}
        CurLevelID = -1
        ReDim CopiedBlocks(8)
        ReDim CopiedBlockViewStates(8)
        WireupStateWrapper = New StateManager
        GeneralConfig = New AbiatharCoreConfig
        If IO.File.Exists("editor.aconf") Then
            GeneralConfig.Load("editor.aconf")
            GeneralConfig.AdaptVersion()
        End If

        LoadedExtensions = New List(Of IAbiatharExtension)
        EventBusStops = New List(Of Tuple(Of Reflection.MethodInfo, Type, Object))
        CoreExtension = New StandardTools
        TourExtension = New Tour
        For Each Extension As IAbiatharExtension In {CoreExtension, TourExtension}
            LoadedExtensions.Add(Extension)
            CacheEventBusStops(Extension)
        Next
        Dim LevelTools As New AbiatharRegisterToolsEvent(Of IAbiatharLevelTool)(WireupStateWrapper)
        DoEventBus(LevelTools)
        LoadedTools = LevelTools.Tools
        Dim TileTools As New AbiatharRegisterToolsEvent(Of IAbiatharTilesetTool)(WireupStateWrapper)
        DoEventBus(TileTools)
        LoadedTileTools = TileTools.Tools
        For Each Tool In LoadedTools
            Dim Chosen As IAbiatharLevelTool = Tool
            For Each ToolsMenu In {ToolsToolStripMenuItem, ToolsCombinedToolStripMenuItem}
                ToolsMenu.DropDownItems.Add(New ToolStripMenuItem(Tool.Name, Tool.Icon, Sub() SetCurTool(Chosen, True)) With {.Tag = Tool, .ShortcutKeyDisplayString = Tool.ShortcutText})
            Next
        Next
        ToolsCombinedToolStripMenuItem.DropDownItems.Add(New ToolStripSeparator)
        For Each Tool In LoadedTileTools
            Dim Chosen As IAbiatharTilesetTool = Tool
            For Each ToolsMenu In {ToolsTilesetToolStripMenuItem, ToolsCombinedToolStripMenuItem}
                ToolsMenu.DropDownItems.Add(New ToolStripMenuItem(Tool.Name, Tool.Icon, Sub() SetCurTileTool(Chosen, True)) With {.Tag = Tool, .ShortcutKeyDisplayString = Tool.ShortcutText})
            Next
        Next
        SetCurTool(Nothing, False)
        SetCurTileTool(Nothing, False)

        LabelVersion.Text = Versioning.CurrentVersionName
        OSToolStripMenuItem.Visible = IsPEOS

        ' The find highlight's controls in the status strip, shown with the highlight
        FindToolSeparators = {New ToolStripSeparator With {.Visible = False}, New ToolStripSeparator With {.Visible = False}}
        FindToolCheckBox = New CheckBox With {.Text = "Pulse", .BackColor = Color.Transparent}
        AddHandler FindToolCheckBox.CheckedChanged, Sub() EnableFindPulse()
        FindToolStatusItem = New ToolStripControlHost(FindToolCheckBox) With {.Visible = False}
        StatusStrip.Items.AddRange({FindToolSeparators(0), FindToolStatusItem, FindToolSeparators(1)})
        ZoomLabel = New ToolStripStatusLabel()
        StatusStrip.Items.Insert(StatusStrip.Items.IndexOf(LabelLevelName) + 1, ZoomLabel)
        HighlightCurTile = GeneralConfig.ShowAdvancedMenuOptions.HighlightCurrentTile
        ApplyConfig(Nothing)

        ' The Extensions menu: each loaded extension, which tells about itself
        ExtensionsToolStripMenuItem.Visible = True
        For Each Extension In LoadedExtensions
            Dim Shown As IAbiatharExtension = Extension
            ExtensionsToolStripMenuItem.DropDownItems.Add(Extension.Metadata.Name, Nothing, Sub() ShowAbout(Shown.Metadata))
        Next

        For Plane As Byte = 0 To 2
            SetPlaneState(Plane, PlaneState.Active)
        Next
        UpdateLevelsList()
        UpdateLevelLabel()
        UpdateSelTiles()
        UpdateToolInfo()
        AddHandler Application.Idle, AddressOf KeepKeyboard
    End Sub

    ''' <summary>
    ''' On the first run (no editor.aconf yet): the setup, then the welcome, whose OK starts the tour
    ''' </summary>
    Private Sub Main_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' The editor's own OS works on the drive chosen here
        If IsPEOS AndAlso PeosDrive.ShowDialog(Me) = DialogResult.OK Then StartPath = PeosDrive.ChosenLetter & ":\"
        If Not IO.File.Exists("editor.aconf") Then
            Oobe.GeneralConfig = GeneralConfig
            Oobe.ShowDialog(Me)
            GeneralConfig = Oobe.GeneralConfig
            GeneralConfig.Save("editor.aconf")
            If Welcome.ShowDialog(Me) = DialogResult.OK Then StartTour()
        End If
        ' An executable given on the command line (dropped on the editor) is unpacked
        For Each Argument In My.Application.CommandLineArgs.Where(Function(a) IO.Path.GetExtension(a).ToLower() = ".exe")
            UnLzExe(Argument)
        Next
        If GeneralConfig.ShowDidYouKnow Then TimerTip.Start()
    End Sub

    Private Sub StdViewer_Paint(sender As Object, e As PaintEventArgs) Handles StdViewer.Paint
        RenderViewer(sender, e, ShowTileset, ShowingTileset)
    End Sub

    Private Sub PanelLevelView_Paint(sender As Object, e As PaintEventArgs) Handles PanelLevelView.Paint
        RenderViewer(sender, e, ShowTileset, False)
    End Sub

    Private Sub PanelTiles_Paint(sender As Object, e As PaintEventArgs) Handles PanelTiles.Paint
        RenderViewer(sender, e, ShowTileset, True)
    End Sub
#End Region

#Region "Tiles"
    ''' <summary>
    ''' A tile's picture, from the project's graphics, kept in TileCache; a blank tile without graphics
    ''' </summary>
    Public Shared Function GetCachedTile(ByVal Plane As Byte, ByVal Tile As UShort) As Bitmap
        If TileCache Is Nothing Then TileCache = {New Dictionary(Of UShort, Bitmap), New Dictionary(Of UShort, Bitmap), New Dictionary(Of UShort, Bitmap)}
        Dim Image As Bitmap = Nothing
        If TileCache(Plane).TryGetValue(Tile, Image) Then Return Image
        If Graphics IsNot Nothing Then Image = Graphics.GetTileImage(Plane, Tile)
        If Image Is Nothing Then Image = New Bitmap(16, 16)
        TileCache(Plane)(Tile) = Image
        Return Image
    End Function

    ''' <summary>
    ''' Shows the selected tiles in their bays
    ''' </summary>
    Public Shared Sub UpdateSelTiles()
        Dim Bays As PictureBox() = {My.Forms.Main.TileBackground, My.Forms.Main.TileForeground, My.Forms.Main.TileInfoplane}
        Dim Labels As Label() = {My.Forms.Main.LabelTileBackground, My.Forms.Main.LabelTileForeground, My.Forms.Main.LabelTileInfoplane}
        For Plane As Byte = 0 To 2
            Bays(Plane).Invalidate()
            Labels(Plane).Text = HexNum(SelTile(Plane), 4, GeneralConfig.UseHexadecimalDisplay.SelectedTile)
        Next
    End Sub

    ''' <summary>
    ''' Left: shows the plane's palette. Right: asks for a tile ID for the plane's bay (the infoplane's through the
    ''' Infoplane Helper unless FromMenu)
    ''' </summary>
    Public Sub TilePaletteRequested(ByVal Button As MouseButtons, ByVal Plane As Integer, ByVal FromMenu As Boolean)
        If Levels Is Nothing Then Return
        If Button = MouseButtons.Left Then
            ShowTile(CShort(Plane))
            Return
        End If
        Dim Helper As Boolean = Plane = 2 And Not FromMenu
        If Helper Then Infoplane.Setup(SelTile(Plane)) Else SetTileID.NumValue.Value = SelTile(Plane)
        If If(Helper, Infoplane.ShowDialog(Me), SetTileID.ShowDialog(Me)) = DialogResult.OK Then
            SelTile(Plane) = If(Helper, Infoplane.RecompValue(), CUShort(SetTileID.NumValue.Value))
            WireupStateWrapper.NotifySelTileChange(Plane)
            WireupStateWrapper.ViewState.RerenderSelTiles()
        End If
    End Sub
#End Region

#Region "Tools"
    ''' <summary>
    ''' The configured default tool (DefaultLevelToolID or DefaultTilesetToolID), or the first that can be one
    ''' </summary>
    Private Shared Function DefaultTool(Of T As IAbiatharTool)(Tools As List(Of T), ID As Integer, CanBeDefault As Func(Of T, Boolean)) As T
        Dim Choice As T = Tools.ElementAtOrDefault(ID)
        If Choice Is Nothing OrElse Not CanBeDefault(Choice) Then Choice = Tools.FirstOrDefault(CanBeDefault)
        Return Choice
    End Function

    ''' <summary>
    ''' Cancels the level tool and starts Tool, or the default tool for Nothing
    ''' </summary>
    Public Shared Sub SetCurTool(ByVal Tool As IAbiatharLevelTool, ByVal Voluntary As Boolean)
        If CurTool IsNot Nothing Then CurTool.Canceled(Voluntary, WireupStateWrapper)
        CurTool = If(Tool, DefaultTool(LoadedTools, GeneralConfig.DefaultLevelToolID, Function(t) t.CanBeDefault))
        LevelToolData = ""
        LevelContextHelp = ""
        DragClickMode = ClickDragTranslationMode.Deactivated
        If CurTool IsNot Nothing AndAlso CurLevel IsNot Nothing Then CurTool.StartUse(New LevelWrapper(CurLevel), WireupStateWrapper)
        UpdateToolInfo()
    End Sub

    ''' <summary>Whether the tileset tool has been started on a palette (which needs a project)</summary>
    Private Shared TileToolStarted As Boolean

    ''' <summary>
    ''' Cancels the tileset tool and starts Tool, or the default tileset tool for Nothing
    ''' </summary>
    Public Shared Sub SetCurTileTool(ByVal Tool As IAbiatharTilesetTool, ByVal Voluntary As Boolean)
        If CurTileTool IsNot Nothing And TileToolStarted Then CurTileTool.Canceled(Voluntary, WireupStateWrapper)
        TileToolStarted = False
        CurTileTool = If(Tool, DefaultTool(LoadedTileTools, GeneralConfig.DefaultTilesetToolID, Function(t) t.CanBeDefault))
        TileToolData = ""
        TileContextHelp = ""
        DragClickTileMode = ClickDragTranslationMode.Deactivated
        StartTileTool()
        UpdateToolInfo()
    End Sub

    ''' <summary>
    ''' Starts the tileset tool on the shown palette, or moves it there when it has started already
    ''' </summary>
    Private Shared Sub StartTileTool()
        If CurTileTool Is Nothing Or AbiatharFile Is Nothing Then Return
        If TileToolStarted Then
            CurTileTool.SwitchSet(WireupStateWrapper.CurTileset, WireupStateWrapper)
        Else
            CurTileTool.StartUse(WireupStateWrapper.CurTileset, WireupStateWrapper)
            TileToolStarted = True
        End If
    End Sub

    ''' <summary>
    ''' Shows the current tools, their info texts and their context help
    ''' </summary>
    Public Shared Sub UpdateToolInfo()
        With My.Forms.Main
            .LabelCurTool.Text = If(CurTool Is Nothing, "No tool", CurTool.Name) & " / " & If(CurTileTool Is Nothing, "No tileset tool", CurTileTool.Name)
            .LabelToolData.Text = If(OnPalette, TileToolData, LevelToolData)
            .LabelContextTool.Text = If(OnPalette, If(CurTileTool Is Nothing, "", CurTileTool.Name), If(CurTool Is Nothing, "", CurTool.Name))
            .LabelContextHelp.Text = If(OnPalette, TileContextHelp, LevelContextHelp)
            ' The level's tools, the palette's, or both beside a detached palette
            .ToolsToolStripMenuItem.Visible = Not ShowingTileset And Not HasDetachedTileset
            .ToolsTilesetToolStripMenuItem.Visible = ShowingTileset And Not HasDetachedTileset
            .ToolsCombinedToolStripMenuItem.Visible = HasDetachedTileset
            For Each ToolsMenu In {.ToolsToolStripMenuItem, .ToolsTilesetToolStripMenuItem, .ToolsCombinedToolStripMenuItem}
                For Each Item As ToolStripMenuItem In ToolsMenu.DropDownItems.OfType(Of ToolStripMenuItem)()
                    Item.Checked = Item.Tag Is CurTool Or Item.Tag Is CurTileTool
                Next
            Next
        End With
    End Sub
#End Region

#Region "Levels"
    ''' <summary>
    ''' Makes a level current (-1 for none), switching the level tool to it
    ''' </summary>
    Public Shared Sub SetCurLevel(ByVal ID As Short)
        CurLevelID = ID
        If CurLevel IsNot Nothing Then
            If Not LevelViewStates.ContainsKey(ID) Then InitializeLevelDrawingSurfaces(CurLevel, ID)
            If CurTool IsNot Nothing Then CurTool.SwitchLevel(New LevelWrapper(CurLevel), WireupStateWrapper)
        End If
        UpdateLevelsList()
        UpdateLevelLabel()
        Repaint(True, False, False)
    End Sub

    Public Shared Sub UpdateLevelLabel()
        My.Forms.Main.LabelLevelName.Text = If(CurLevel Is Nothing, "No level", "Level " & CurLevelID & ": " & CurLevel.Name)
    End Sub

    ''' <summary>
    ''' Lists the levels at the end of the Level menu, the current one checked
    ''' </summary>
    Public Shared Sub UpdateLevelsList()
        Dim Menu As ToolStripItemCollection = My.Forms.Main.LevelToolStripMenuItem.DropDownItems
        Dim First As Integer = Menu.IndexOf(My.Forms.Main.BToolStripMenuItem) + 1
        While Menu.Count > First
            Menu.RemoveAt(First)
        End While
        If Levels Is Nothing Then Return
        For Each ID In Levels.Levels.Keys.OrderBy(Function(k) k)
            Dim LevelID As Byte = ID
            Dim Item As New ToolStripMenuItem(ID & ": " & Levels.Levels(ID).Name) With {.Checked = ID = CurLevelID}
            AddHandler Item.Click, Sub() SetCurLevel(LevelID)
            Menu.Add(Item)
        Next
    End Sub
#End Region

#Region "Drawing surfaces"
    ''' <summary>
    ''' The planes of a level's view: its three tile planes, the tile properties, links, find highlight, selection and
    ''' paste preview, then what extensions add
    ''' </summary>
    Public Shared Function CreateLevelDrawingSurfaces(ByVal Level As IAbiatharLevelWrapper, ByVal OffsetX As Short, ByVal OffsetY As Short) As LevelViewSettings
        Dim View As New LevelViewSettings With {.OffsetX = OffsetX, .OffsetY = OffsetY, .Planes = New List(Of ILevelRenderPlane)}
        View.Planes.Add(New TileRenderPlane("Abiathar:Background", 0))
        View.Planes.Add(New TileRenderPlane("Abiathar:Foreground", 1))
        View.Planes.Add(New TileRenderPlane("Abiathar:Infoplane", 2))
        View.Planes.Add(New PropertyRenderPlane())
        View.Planes.Add(New LinksRenderPlane("Abiathar:Links", Function(Info) FileConfig IsNot Nothing AndAlso Info > FileConfig.InfoplaneTileCount, Function(Info) New Point(Info \ 256, Info Mod 256), 2))
        View.Planes.Add(New FindRenderPlane())
        View.Planes.Add(New SelectionRenderPlane())
        View.Planes.Add(New PastePreviewRenderPlane())
        DoEventBus(New AbiatharLevelViewStateInitializeEvent(WireupStateWrapper, View.Planes))
        For Each Plane In View.Planes
            Help.SetRenderProps(Plane, Level, WireupStateWrapper)
        Next
        Return View
    End Function

    Public Shared Sub InitializeLevelDrawingSurfaces(ByVal Level As GalaxyLevel, ByVal ID As Byte)
        LevelViewStates(ID) = CreateLevelDrawingSurfaces(New LevelWrapper(Level), 0, 0)
    End Sub

    ''' <summary>
    ''' The planes of a palette's view: its tiles, their properties, the selection and the selected tile, then what
    ''' extensions add
    ''' </summary>
    Public Shared Sub InitializeTileDrawingSurfaces(ByVal Palette As Tileset)
        Dim View As New TilesetViewSettings With {.Planes = New List(Of ITilesetRenderPlane)}
        View.Planes.Add(New LevelOverlayPlane("Abiathar:Tiles"))
        View.Planes.Add(New PropertyRenderTlsplane("Abiathar:Properties"))
        View.Planes.Add(New SelectionRenderTlsplane())
        View.Planes.Add(New SelectedTileRenderTlsplane())
        DoEventBus(New AbiatharTileViewStateInitializeEvent(WireupStateWrapper, Palette, View.Planes))
        For Each Plane In View.Planes
            Help.SetTileRenderProps(Plane, WireupStateWrapper.TilePalette(Palette), WireupStateWrapper)
        Next
        TileViewStates(Palette) = View
    End Sub

    ''' <summary>The palette on screen: the combined one for the foreground when the infoplane is combined</summary>
    Private Shared ReadOnly Property CurrentPalette As Tileset
        Get
            Return If(ShowTileset = 1 And CombineInfoplane, Tileset.ForegroundInfo, CType(ShowTileset, Tileset))
        End Get
    End Property

    Public Shared Function GetCurrentTilesetYOffset() As Integer
        If TileViewStates Is Nothing OrElse Not TileViewStates.ContainsKey(CurrentPalette) Then Return 0
        Return TileViewStates(CurrentPalette).OffsetY
    End Function

    Public Shared Sub SetTilesetYOffset(ByVal Value As Integer)
        If TileViewStates Is Nothing Then Return
        If Not TileViewStates.ContainsKey(CurrentPalette) Then InitializeTileDrawingSurfaces(CurrentPalette)
        TileViewStates(CurrentPalette).OffsetY = Value
        LockTileViewWindow(False)
    End Sub

    ''' <summary>The shown palette's scroll position in rows (0 or less)</summary>
    Public Shared Property TilesetOffsetY As Integer
        Get
            Return GetCurrentTilesetYOffset()
        End Get
        Set(value As Integer)
            SetTilesetYOffset(value)
        End Set
    End Property
#End Region

#Region "View"
    ''' <summary>
    ''' Keeps the level in view: without free scrolling the level's edges stay at the viewer's edges
    ''' </summary>
    Public Shared Sub LockViewWindow()
        If CurLevel Is Nothing OrElse Not LevelViewStates.ContainsKey(CurLevelID) Then Return
        Dim View As LevelViewSettings = LevelViewStates(CurLevelID)
        Dim Across As Integer = LevelViewer.Width \ PixelsPerTile, Down As Integer = LevelViewer.Height \ PixelsPerTile
        Dim Slack As Integer = If(GeneralConfig.FreeScroll, Math.Min(Across, Down) \ 2, 0)
        View.OffsetX = Math.Min(Slack, Math.Max(Math.Min(0, Across - CurLevel.Width) - Slack, View.OffsetX))
        View.OffsetY = Math.Min(Slack, Math.Max(Math.Min(0, Down - CurLevel.Height) - Slack, View.OffsetY))
    End Sub

    ''' <summary>
    ''' Keeps the palette's rows in view
    ''' </summary>
    Public Shared Sub LockTileViewWindow(ByVal Force As Boolean)
        If TileViewStates Is Nothing OrElse Not TileViewStates.ContainsKey(CurrentPalette) OrElse AbiatharFile Is Nothing Then Return
        Dim Rows As Integer = WireupStateWrapper.TilePalette(CurrentPalette).Height
        Dim Shown As Integer = My.Forms.Main.StdViewer.Height \ TlsPixelsPerTile
        With TileViewStates(CurrentPalette)
            .OffsetY = Math.Min(0, Math.Max(Math.Min(0, Shown - Rows), .OffsetY))
        End With
    End Sub

    ''' <summary>
    ''' Redraws the viewer (and a detached palette), then the selected tiles, and with Full every plane from scratch
    ''' </summary>
    Public Shared Sub Repaint(ByVal Viewer As Boolean, ByVal SelTiles As Boolean, ByVal Full As Boolean)
        If Full Then
            If LevelViewStates IsNot Nothing Then
                For Each View In LevelViewStates.Values
                    View.Planes.ForEach(Sub(p) p.MarkDirty())
                Next
            End If
            If TileViewStates IsNot Nothing Then
                For Each View In TileViewStates.Values
                    View.Planes.ForEach(Sub(p) p.MarkDirty())
                Next
            End If
        End If
        If Viewer Then
            My.Forms.Main.StdViewer.Invalidate()
            My.Forms.Main.PanelLevelView.Invalidate()
            My.Forms.Main.PanelTiles.Invalidate()
        End If
        If SelTiles Then UpdateSelTiles()
    End Sub

    ''' <summary>
    ''' Draws a level's planes at PPT pixels per tile: the picture planes scaled, the ephemeral ones drawn directly;
    ''' Include picks the planes (all when Nothing)
    ''' </summary>
    Public Shared Sub RenderLevelInViewer(ByVal Sender As Object, ByVal G As Graphics, ByVal View As LevelViewSettings, ByVal PPT As Integer, ByVal UseOffset As Boolean, ByVal FillBackground As Boolean, Optional ByVal Include As Func(Of ILevelRenderPlane, Boolean) = Nothing)
        Dim OffsetX As Integer = If(UseOffset, View.OffsetX, 0), OffsetY As Integer = If(UseOffset, View.OffsetY, 0)
        If FillBackground Then G.Clear(Color.FromArgb(GeneralConfig.Colors.Background))
        For Each Plane In View.Planes
            If Include Is Nothing OrElse Include(Plane) Then DrawPlane(G, Plane, PPT, OffsetX, OffsetY)
        Next
    End Sub

    ''' <summary>
    ''' Draws one plane when it renders now: its picture scaled to PPT pixels per tile, at the offset (in tiles) when the
    ''' plane considers it, or an ephemeral plane directly, handed the offset
    ''' </summary>
    Private Shared Sub DrawPlane(ByVal G As Graphics, ByVal Plane As IRenderPlane, ByVal PPT As Integer, ByVal OffsetX As Integer, ByVal OffsetY As Integer)
        If Not Plane.RenderNow Then Return
        If Not Plane.ConsiderOffset And Not Plane.IsEphemeral Then OffsetX = 0 : OffsetY = 0
        G.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
        G.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
        If Plane.IsEphemeral Then
            Plane.RenderEphemeral(G, PPT, OffsetX, OffsetY)
        Else
            If Plane.NeedsUpdate Then Plane.Render()
            Dim Image As Bitmap = Plane.Image
            If Image IsNot Nothing Then G.DrawImage(Image, OffsetX * PPT, OffsetY * PPT, Image.Width * PPT \ 16, Image.Height * PPT \ 16)
        End If
    End Sub

    ''' <summary>
    ''' Paints a viewer: the palette when it shows one, else the current level, then the grid
    ''' </summary>
    Public Shared Sub RenderViewer(ByVal Sender As Object, ByVal E As PaintEventArgs, ByVal Palette As Integer, ByVal ShowPalette As Boolean)
        Dim G As Graphics = E.Graphics
        G.Clear(Color.FromArgb(GeneralConfig.Colors.Background))
        If AbiatharFile Is Nothing Then Return
        Dim PPT As Integer = PixelsPerTile
        If ShowPalette Then
            PPT = TlsPixelsPerTile
            Dim ID As Tileset = If(Palette = 1 And CombineInfoplane, Tileset.ForegroundInfo, CType(Palette, Tileset))
            If Not TileViewStates.ContainsKey(ID) Then InitializeTileDrawingSurfaces(ID)
            Dim View As TilesetViewSettings = TileViewStates(ID)
            For Each Plane In View.Planes
                DrawPlane(G, Plane, PPT, 0, View.OffsetY)
            Next
            If TileMouseLocHilite And TileMouseLastPlace.HasValue Then HighlightTile(G, TileMouseLastPlace.Value.X, TileMouseLastPlace.Value.Y + View.OffsetY, PPT)
        ElseIf CurLevel IsNot Nothing Then
            Dim View As LevelViewSettings = LevelViewStates(CurLevelID)
            RenderLevelInViewer(Sender, G, View, PPT, True, False)
            If LevelMouseLocHilite And LevelMouseLastPlace.HasValue Then HighlightTile(G, LevelMouseLastPlace.Value.X + View.OffsetX, LevelMouseLastPlace.Value.Y + View.OffsetY, PPT)
        End If
        If ShowGrid Then
            Using GridPen As New Pen(Color.FromArgb(GeneralConfig.Colors.Grid))
                For X = 0 To CInt(G.VisibleClipBounds.Right) Step PPT
                    G.DrawLine(GridPen, X, 0, X, G.VisibleClipBounds.Bottom)
                Next
                For Y = 0 To CInt(G.VisibleClipBounds.Bottom) Step PPT
                    G.DrawLine(GridPen, 0, Y, G.VisibleClipBounds.Right, Y)
                Next
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Marks the tile under the mouse (at X, Y tiles in the viewer)
    ''' </summary>
    Private Shared Sub HighlightTile(ByVal G As Graphics, ByVal X As Integer, ByVal Y As Integer, ByVal PPT As Integer)
        Using Highlight As New SolidBrush(Color.FromArgb(GeneralConfig.Colors.MouseoverTileHighlight))
            G.FillRectangle(Highlight, X * PPT, Y * PPT, PPT, PPT)
        End Using
    End Sub

    ''' <summary>
    ''' Sends the last mouse position to the tools again
    ''' </summary>
    Public Shared Sub FireMouseover()
        Dim Viewer As BufferedPanel = LevelViewer
        Dim At As Point = Viewer.PointToClient(Control.MousePosition)
        Viewer.FireMouseover(New MouseEventArgs(Control.MouseButtons, 0, At.X, At.Y, 0))
    End Sub

    ''' <summary>
    ''' Shows a plane's palette in the viewer (or the detached palette window)
    ''' </summary>
    Public Sub ShowTile(ByVal Plane As Short)
        ShowTileset = Plane
        If Not HasDetachedTileset Then ShowingTileset = True
        If TileViewStates IsNot Nothing AndAlso Not TileViewStates.ContainsKey(CurrentPalette) Then InitializeTileDrawingSurfaces(CurrentPalette)
        StartTileTool()
        UpdateToolInfo()
        Repaint(True, False, False)
    End Sub

    ''' <summary>
    ''' Sets a plane's state, shows it in its label and the Plane menu, and tells the extensions
    ''' </summary>
    Public Sub SetPlaneState(ByVal Plane As Byte, ByVal State As PlaneState)
        PlaneStates(Plane) = State
        Dim StatusLabels As Label() = {LabelBackgroundStatus, LabelForegroundStatus, LabelInfoplaneStatus}
        Dim Active As Integer() = {GeneralConfig.Colors.ActiveBackground, GeneralConfig.Colors.ActiveForeground, GeneralConfig.Colors.ActiveInfoplane}
        StatusLabels(Plane).Text = State.ToString()
        StatusLabels(Plane).ForeColor = If(State = PlaneState.Active, Color.FromArgb(GeneralConfig.Colors.ActiveStatus), SystemColors.GrayText)
        StatusLabels(Plane).BackColor = If(State = PlaneState.Active, Color.FromArgb(Active(Plane)), SystemColors.Control)
        Dim Items As ToolStripMenuItem(,) = {{EditingToolStripMenuItem, VisibleToolStripMenuItem, HiddenToolStripMenuItem},
            {EditingToolStripMenuItem1, VisibleToolStripMenuItem1, HiddenToolStripMenuItem1}, {EditingToolStripMenuItem2, VisibleToolStripMenuItem2, HiddenToolStripMenuItem2}}
        For i = 0 To 2
            Items(Plane, i).Checked = i = State
        Next
        DoEventBus(New AbiatharPlaneStateChangeEvent(WireupStateWrapper))
        Repaint(True, False, False)
    End Sub

    ''' <summary>
    ''' Shows the palette beside the level in the window (simultaneous mode), or the level or palette alone in the viewer
    ''' </summary>
    Public Shared Sub SetDetachedTileset(ByVal Detached As Boolean)
        If Detached = HasDetachedTileset Then Return
        HasDetachedTileset = Detached
        My.Forms.Main.DetachToolStripMenuItem.Checked = Detached
        ' The level and the palette side by side in the window
        My.Forms.Main.StdViewer.Visible = Not Detached
        My.Forms.Main.PanelLevelView.Visible = Detached
        My.Forms.Main.PanelTiles.Visible = Detached
        ShowingTileset = False
        FocusTileset = False
        If Detached Then TlsPixelsPerTile = My.Forms.Main.PanelTiles.Width \ 18
        UpdateToolInfo()
        Repaint(True, False, False)
    End Sub

    ''' <summary>
    ''' Has the find highlight look again for the tiles it marks, on each level when it is next drawn
    ''' </summary>
    Public Shared Sub RefreshFindPlane()
        For Each View In LevelViewStates.Values
            View.GetPlaneByName(Of FindRenderPlane)("Abiathar:Find").Initialized = False
        Next
    End Sub
#End Region

#Region "Project"
    ''' <summary>
    ''' Writes the levels (GAMEMAPS, MAPHEAD, and MAPDICT for Huffman maps), the tile info where the project keeps it
    ''' editable, and the project file
    ''' </summary>
    Public Sub SaveWorkingSet()
        Dim Config As AbiatharFileConfig = FileConfig
        Dim Maps As New GalaxyLevelSet
        For Each Entry In Levels.Levels
            Maps.Levels.Add(Entry.Key, Entry.Value)
        Next
        Maps.ToFiles(InProject(Config.MapFiles.GameMaps), InProject(Config.MapFiles.MapHead), Config.MapType, If(Config.MapFiles.MapDict Is Nothing, Nothing, InProject(Config.MapFiles.MapDict)))
        If Config.TileInfoLoader.UseTileinfo And Not Config.TileInfoLoader.InMemory And TileInfo IsNot Nothing Then
            If Config.TileInfoLoader.InMaphead Then
                Using Head As New IO.FileStream(InProject(Config.MapFiles.MapHead), IO.FileMode.Append)
                    Dim Info As Byte() = TileInfo.ToBytes()
                    Head.Write(Info, 0, Info.Length)
                End Using
            Else
                IO.File.WriteAllBytes(InProject(Config.MapFiles.TileInfo), TileInfo.ToBytes())
            End If
        End If
        If Config.UseVeriMaps AndAlso GeneralConfig.VeriMapsCertPath <> "" Then
            VeriMapsCert = New VeriMapsCertificate With {.Path = GeneralConfig.VeriMapsCertPath}
            Try
                Dim Files As String() = LevelFiles()
                VeriMapsCert.Sign(Files, Files(0) & ".vmsig")
            Catch Ex As Exception
                MsgBox("The levels were saved, but not signed: " & Ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End If
        ShowVeriMaps()
        WriteProjectFile(AbiatharFile, AbiatharPath)
        ChangesMade = False
        UndoStack.Clear()
        RedoStack.Clear()
    End Sub

    ''' <summary>
    ''' A file of the project's resource folder
    ''' </summary>
    Friend Shared Function InProject(ByVal File As String) As String
        Return IO.Path.Combine(OpenedLocation, File)
    End Function

    ''' <summary>
    ''' The level files: GAMEMAPS, MAPHEAD, and MAPDICT for Huffman maps
    ''' </summary>
    Private Shared Function LevelFiles() As String()
        Dim Files As AbiatharFileConfig.MapFileConfig = FileConfig.MapFiles
        Return {Files.GameMaps, Files.MapHead, Files.MapDict}.Take(If(FileConfig.MapType = "Huffman", 3, 2)).Select(AddressOf InProject).ToArray()
    End Function

    ''' <summary>
    ''' The level files' VeriMaps signature (GAMEMAPS's name with .vmsig) in the status bar, where the project signs them
    ''' or they are signed
    ''' </summary>
    Private Sub ShowVeriMaps()
        Dim Signer As String = ""
        Dim Files As String() = LevelFiles()
        Dim Verdict As VeriMapsCertificate.Verdict = VeriMapsCertificate.Check(Files, Files(0) & ".vmsig", Signer)
        LabelVeriMaps.Visible = FileConfig.UseVeriMaps Or Verdict <> VeriMapsCertificate.Verdict.None
        LabelVeriMaps.Image = {My.Resources.VmNone, My.Resources.VmGood, My.Resources.VmSelfSigned, My.Resources.VmBad}(Verdict)
        LabelVeriMaps.Text = {"No VeriMaps signature", "Signed by " & Signer, "Self-signed by " & Signer, "The levels don't match their VeriMaps signature"}(Verdict)
        VeriMapsSignatureToolStripMenuItem.Checked = FileConfig.UseVeriMaps
    End Sub

    ''' <summary>
    ''' Writes the project file (.adeps): an element per configuration section, named as the section
    ''' </summary>
    Private Shared Sub WriteProjectFile(ByVal Sections As AbiatharDependencyFile, ByVal FileName As String)
        Dim Project As New XElement("AbiatharProject")
        For Each Section In Sections.Config
            Project.Add(Section.Value.ToXml(Section.Key))
        Next
        Project.Save(FileName)
    End Sub

    ''' <summary>
    ''' Opens a project file: each section goes to the extension that claims its name ("Core" to AbiatharFileConfig),
    ''' then the levels, tile info and graphics it names are loaded. A project that can't be loaded leaves none open.
    ''' </summary>
    Public Function OpenProject(ByVal FileName As String) As Boolean
        If Not CloseWorkingSet(False) Then Return False
        Try
            Dim Project As New AbiatharDependencyFile With {.Config = New Dictionary(Of String, BriberiaConfig)}
            For Each Section In XDocument.Load(FileName).Root.Elements()
                Dim Claim As New AbiatharLoadFileConfigEvent(WireupStateWrapper, Section.Name.LocalName)
                DoEventBus(Claim)
                If Claim.ConfigTemplate Is Nothing Then Continue For
                Claim.ConfigTemplate.LoadXml(Section)
                Project.Config(Claim.Name) = Claim.ConfigTemplate
            Next
            If Not Project.Config.ContainsKey("Core") Then Throw New IO.InvalidDataException("The file holds no project settings.")
            AbiatharFile = Project
            AbiatharPath = IO.Path.GetFullPath(FileName)
            LoadWorkingSet()
            Return True
        Catch Ex As Exception
            ChangesMade = False
            CloseWorkingSet(False)
            MsgBox("The project could not be opened: " & Ex.Message, MsgBoxStyle.Critical)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Loads what the open project's settings name from its resource folder: the levels, the tile info (its own file,
    ''' after MAPHEAD's offsets, or the episode's default in memory) and the graphics (EGAGRAPH, or the episode's default
    ''' bitmaps), then shows the first level
    ''' </summary>
    Private Sub LoadWorkingSet()
        Dim Config As AbiatharFileConfig = FileConfig
        OpenedLocation = IO.Path.GetDirectoryName(AbiatharPath)
        If Config.CreationInfo IsNot Nothing AndAlso Config.CreationInfo.Directory <> "" Then OpenedLocation = IO.Path.Combine(OpenedLocation, Config.CreationInfo.Directory)
        Dim Names As New List(Of String) From {Config.MapFiles.GameMaps, Config.MapFiles.MapHead, Config.MapFiles.MapDict, Config.MapFiles.TileInfo}
        If Config.GraphicsFiles IsNot Nothing Then Names.AddRange({Config.GraphicsFiles.EgaGraph, Config.GraphicsFiles.EgaHead, Config.GraphicsFiles.EgaDict})
        For Each Listed In Names
            If Not IsRelativeSubPath(Listed) Then Throw New IO.InvalidDataException(Listed & " is not a file in the project's folder.")
        Next
        Levels = GalaxyLevelSet.FromFiles(InProject(Config.MapFiles.GameMaps), InProject(Config.MapFiles.MapHead), Config.MapType, If(Config.MapType = "Huffman", InProject(Config.MapFiles.MapDict), Nothing))
        TileInfo = New GalaxyTiles
        With Config.TileInfoLoader
            If .UseTileinfo Then
                Dim Data As Byte() = If(.InMemory, DefaultData(Config, DefaultFile.TileInfo), IO.File.ReadAllBytes(InProject(If(.InMaphead, Config.MapFiles.MapHead, Config.MapFiles.TileInfo))))
                TileInfo = GalaxyTiles.FromBytes(Data, If(.InMaphead And Not .InMemory, 402, 0), Config.EgaSettings.BackTileCount, Config.EgaSettings.ForeTileCount)
            End If
        End With
        LoadGraphics(Config)
        TileProperty.LoadPropertyLists(Config)
        LastKnownInfoplane = Config.InfoplaneTileCount
        BackgroundAnimHelper.SwapFields = Config.SwapBackgroundTileinfoFields
        TileCache = Nothing
        SetCurLevel(If(Levels.Levels.Count = 0, -1, Levels.Levels.Keys.Min()))
        SetCurTool(Nothing, False)
        SetCurTileTool(Nothing, False)
        UpdateTitleBar()
        UpdateSelTiles()
        ShowVeriMaps()
        ' The picture over the viewer stands in for a level while no project is open
        PictAuthor.Visible = False
    End Sub

    ''' <summary>
    ''' A default file of the project's episode
    ''' </summary>
    Private Shared Function DefaultData(ByVal Config As AbiatharFileConfig, ByVal Kind As DefaultFile) As Byte()
        Dim Defaults As DefaultFileSet = DefaultResxLookup.GetFileSet(Config.DefaultSet)
        If Defaults Is Nothing Then Throw New IO.InvalidDataException("The project's episode has no default files.")
        Return CType(Defaults.File(Kind), IO.MemoryStream).ToArray()
    End Function

    ''' <summary>
    ''' Loads the project's tile pictures into Graphics: from EGAGRAPH, or from the episode's default bitmaps when the
    ''' project names no EGAGRAPH; with the project's colour mappings, and its own infoplane icons where it has them
    ''' </summary>
    Private Shared Sub LoadGraphics(ByVal Config As AbiatharFileConfig)
        Dim Files As AbiatharFileConfig.GraphFileConfig = Config.GraphicsFiles
        Dim Tiles As IAbiatharGraphics
        If Files Is Nothing OrElse Files.UseBitmap OrElse Files.EgaGraph = "" Then
            Tiles = New BitmapGraphics With {
                .UnmaskedBmp = New Bitmap(New IO.MemoryStream(DefaultData(Config, DefaultFile.Head_UBMP))),
                .MaskedBmp = New Bitmap(New IO.MemoryStream(DefaultData(Config, DefaultFile.Head_MBMP)))}
        Else
            Dim Chunks As GalaxyGraphicsChunkSettings = DefaultResxLookup.ChunkSettings(Config)
            Tiles = New EgaGraphics With {.EgaSettings = Chunks, .EgaResources = GalaxyGraphics.FromFiles(InProject(Files.EgaGraph), InProject(Files.EgaHead), InProject(Files.EgaDict), Chunks)}
        End If
        Graphics = New AbiatharGraphics With {.MainGraphics = Tiles}
        Graphics.SetPalette(Config.ColorMappings)
        If Config.InfoplaneBitmap <> "" Then Graphics.InfoplaneBmp = New Bitmap(InProject(Config.InfoplaneBitmap))
    End Sub

    ''' <summary>
    ''' Makes a new project from the New Project dialog's settings: the episode's default files it chose to dump are
    ''' written into its folder, the extensions add their sections, and the project file is written and opened
    ''' </summary>
    Public Function CreateProject(ByVal Config As AbiatharFileConfig, ByVal FileName As String) As Boolean
        If Not CloseWorkingSet(False) Then Return False
        Try
            DumpDefaults(Config)
            Config.CreationInfo.Directory = ResourceFolder(Config.CreationInfo.Directory, FileName)
            Dim Sections As New Dictionary(Of String, BriberiaConfig) From {{"Core", Config}}
            DoEventBus(New AbiatharRegisterFileConfigEvent(WireupStateWrapper, Sections))
            WriteProjectFile(New AbiatharDependencyFile With {.Config = Sections}, FileName)
        Catch Ex As Exception
            MsgBox("The project could not be created: " & Ex.Message, MsgBoxStyle.Critical)
            Return False
        End Try
        Return OpenProject(FileName)
    End Function

    ''' <summary>
    ''' The resource folder as the project file keeps it: "" beside the project file, so the two can move together,
    ''' else its full path
    ''' </summary>
    Private Shared Function ResourceFolder(ByVal Folder As String, ByVal ProjectFile As String) As String
        Folder = IO.Path.GetFullPath(Folder).TrimEnd(IO.Path.DirectorySeparatorChar)
        Return If(Folder = IO.Path.GetDirectoryName(IO.Path.GetFullPath(ProjectFile)), "", Folder)
    End Function

    ''' <summary>
    ''' Writes the episode's default level files and tile info into the new project's folder where the New Project
    ''' dialog chose to dump them; tile info kept with MAPHEAD goes after its offsets
    ''' </summary>
    Private Shared Sub DumpDefaults(ByVal Config As AbiatharFileConfig)
        Dim Defaults As DefaultFileSet = DefaultResxLookup.GetFileSet(Config.DefaultSet)
        Dim Dump = Sub(Kind As DefaultFile, Name As String, AfterOffsets As Boolean)
                       Using Target As New IO.FileStream(IO.Path.Combine(Config.CreationInfo.Directory, Name), If(AfterOffsets, IO.FileMode.OpenOrCreate, IO.FileMode.Create))
                           If AfterOffsets Then Target.SetLength(402) : Target.Seek(0, IO.SeekOrigin.End)
                           Defaults.File(Kind).CopyTo(Target)
                       End Using
                   End Sub
        If Config.CreationInfo.MapSource = AbiatharFileConfig.ResxSource.Dump Then
            Dump(DefaultFile.GameMaps, Config.MapFiles.GameMaps, False)
            Dump(DefaultFile.MapHead, Config.MapFiles.MapHead, False)
            If Config.MapType = "Huffman" Then Dump(DefaultFile.MapDict, Config.MapFiles.MapDict, False)
        End If
        If Config.TileInfoLoader.UseTileinfo And Config.CreationInfo.TileinfoSource = AbiatharFileConfig.ResxSource.Dump Then
            Dump(DefaultFile.TileInfo, If(Config.TileInfoLoader.InMaphead, Config.MapFiles.MapHead, Config.MapFiles.TileInfo), Config.TileInfoLoader.InMaphead)
        End If
    End Sub

    ''' <summary>
    ''' Closes the project, offering to save unsaved changes first; False when the user keeps it open
    ''' </summary>
    Public Function CloseWorkingSet(ByVal Exiting As Boolean) As Boolean
        If AbiatharFile Is Nothing Then Return True
        If ChangesMade Then
            Select Case MsgBox("Save changes to the project?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question)
                Case MsgBoxResult.Yes : SaveWorkingSet()
                Case MsgBoxResult.Cancel : Return False
            End Select
        End If
        SetCurTool(Nothing, False)
        SetCurTileTool(Nothing, False)
        If Exiting Then Return True
        For Each View In LevelViewStates.Values
            View.Destroy()
        Next
        LevelViewStates.Clear()
        TileViewStates.Clear()
        TileCache = Nothing
        Levels = Nothing
        AbiatharFile = Nothing
        TileInfo = Nothing
        If Graphics IsNot Nothing Then Graphics.Dispose()
        Graphics = Nothing
        ShowingTileset = False
        UndoStack.Clear()
        RedoStack.Clear()
        ChangesMade = False
        UpdateTitleBar()
        PictAuthor.Visible = True
        LabelVeriMaps.Visible = False
        UpdateSelTiles()
        SetCurLevel(-1)
        Return True
    End Function

    ''' <summary>
    ''' Makes sure the project names its sound files, asking for them when it does not; False when the user gives up
    ''' </summary>
    Public Function SetupAudio() As Boolean
        If AbiatharFile Is Nothing Then Return False
        If FileConfig.AudioSettings Is Nothing Then
            MsgBox("This project's episode has no sounds to edit.", MsgBoxStyle.Exclamation)
            Return False
        End If
        If FileConfig.AudioFiles IsNot Nothing Then Return True
        FileConfig.AudioFiles = AskAudioFiles()
        ChangesMade = ChangesMade Or FileConfig.AudioFiles IsNot Nothing
        Return FileConfig.AudioFiles IsNot Nothing
    End Function

    ''' <summary>
    ''' The patch lines the project's files need, in CKPatch form: the header, the level files, the graphics, the tile
    ''' info, the sound files, the song of each level, and the footer
    ''' </summary>
    Public Shared Function AutoGenPatches() As String
        Dim Config As AbiatharFileConfig = FileConfig
        Dim Patch As AbiatharFileConfig.PatchConfig = Config.PatchGenerator
        Dim Lines As New List(Of String)
        Dim Add = Sub(Command As String, File As String)
                      If Command <> "" And File <> "" Then Lines.Add(Command.TrimEnd() & " " & File)
                  End Sub
        Lines.Add("%ext " & Patch.CKPatchExtension)
        Add(Patch.MapHeadCommand, Config.MapFiles.MapHead)
        If Config.MapType = "Huffman" Then Add(Patch.MapDictCommand, Config.MapFiles.MapDict)
        If Config.GraphicsFiles IsNot Nothing AndAlso Not Config.GraphicsFiles.UseBitmap Then
            Add("%egahead", Config.GraphicsFiles.EgaHead)
            Add(Patch.EgaDictOverrideCommand, Config.GraphicsFiles.EgaDict)
        End If
        If Config.TileInfoLoader.UseTileinfo And Not Config.TileInfoLoader.InMemory And Not Config.TileInfoLoader.InMaphead Then Add(Patch.TileInfoCommand, Config.MapFiles.TileInfo)
        If Config.AudioFiles IsNot Nothing Then
            Add(Patch.AudioHedCommand, Config.AudioFiles.AudioHed)
            Add(Patch.AudioDctCommand, Config.AudioFiles.AudioDct)
            Dim Songs As List(Of Integer) = Config.AudioFiles.LevelChunkMappings
            If Songs IsNot Nothing AndAlso Songs.Count > 0 AndAlso Patch.MusicMappingCommand <> "" Then
                Lines.Add(Patch.MusicMappingCommand & " " & String.Join(" ", Songs.Select(Function(c) "$" & Hex(Math.Max(0, c - Config.AudioSettings.ImfStart)).PadLeft(4, "0"c) & "W")))
            End If
        End If
        Lines.Add("%end")
        Return String.Join(vbCrLf, Lines)
    End Function
#End Region

#Region "File menu"
    ''' <summary>
    ''' A file to open (it must exist) or to save, from the file dialog; "" when the user cancels
    ''' </summary>
    Private Function AskFile(ByVal IsSave As Boolean, ByVal Title As String, ByVal Filter As String, ByVal Folder As String) As String
        Using Dialog = CreateFileDialog(IsSave)
            Dialog.Title = Title
            Dialog.Filter = Filter
            Dialog.DefaultExt = Filter.Split("|"c)(1).TrimStart("*"c, "."c)
            Dialog.CheckFileExists = Not IsSave
            Dialog.InitialDirectory = Folder
            Return If(Dialog.ShowDialog(Me) = DialogResult.OK, Dialog.FileName, "")
        End Using
    End Function

    Private Sub GatherToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GatherToolStripMenuItem.Click
        If DependencyGatherer.ShowDialog(Me) <> DialogResult.OK OrElse DependencyGatherer.DepsFile Is Nothing Then Return
        Dim Config As AbiatharFileConfig = DependencyGatherer.DepsFile
        Dim FileName As String = AskFile(True, "Save the new project as", "Abiathar projects|*.adeps", Config.CreationInfo.Directory)
        If FileName <> "" Then CreateProject(Config, FileName)
    End Sub

    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem.Click
        Dim FileName As String = AskFile(False, "Open a project", "Abiathar projects|*.adeps", OpenedLocation)
        If FileName <> "" Then OpenProject(FileName)
    End Sub

    Private Sub SaveToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveToolStripMenuItem.Click
        If AbiatharFile IsNot Nothing Then SaveWorkingSet()
    End Sub

    Private Sub CloseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseToolStripMenuItem.Click
        CloseWorkingSet(False)
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Close()
    End Sub

    ''' <summary>
    ''' The window closes only once the project does (the user may keep it open); then the extensions are told
    ''' </summary>
    Private Sub Main_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = Not CloseWorkingSet(True)
        If Not e.Cancel Then DoEventBus(New AbiatharClosingEvent(WireupStateWrapper))
    End Sub

    ''' <summary>
    ''' The New Project dialog on the open project's episode, folder and files: the files chosen replace the project's,
    ''' the project file is written and the project opened again from them
    ''' </summary>
    Private Sub ReconfigToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReconfigToolStripMenuItem.Click
        If AbiatharFile Is Nothing Then Return
        Dim Project As AbiatharDependencyFile = AbiatharFile, FileName As String = AbiatharPath, Config As AbiatharFileConfig = FileConfig
        Dim Prefill As EventHandler = Sub()
                                          With DependencyGatherer
                                              Dim Episode As Integer = .ProfConf.Profiles.FindIndex(Function(p) p.Defaults.DefaultSet = Config.DefaultSet And p.Defaults.MapType = Config.MapType)
                                              If Episode >= 0 Then .ComboEpisode.SelectedIndex = Episode
                                              .TextFolder.Text = OpenedLocation
                                              .CheckDumpMaps.Checked = False
                                              .CheckDumpGraphics.Checked = Config.GraphicsFiles Is Nothing OrElse Config.GraphicsFiles.UseBitmap OrElse Config.GraphicsFiles.EgaGraph = ""
                                              If Not .CheckDumpGraphics.Checked Then
                                                  .ComboEgagraph.Text = Config.GraphicsFiles.EgaGraph
                                                  .ComboEgahead.Text = Config.GraphicsFiles.EgaHead
                                                  .ComboEgadict.Text = Config.GraphicsFiles.EgaDict
                                              End If
                                              .ComboGamemaps.Text = Config.MapFiles.GameMaps
                                              .ComboMaphead.Text = Config.MapFiles.MapHead
                                              .ComboMapdict.Text = Config.MapFiles.MapDict
                                              With Config.TileInfoLoader
                                                  DependencyGatherer.ComboMetamap.SelectedIndex = Math.Min(DependencyGatherer.ComboMetamap.Items.Count - 1, If(Not .UseTileinfo, 0, If(.InMemory, 3, If(.InMaphead, 2, 1))))
                                              End With
                                              .ComboTileinfo.Text = Config.MapFiles.TileInfo
                                          End With
                                      End Sub
        AddHandler DependencyGatherer.Shown, Prefill
        Dim Answer As DialogResult = DependencyGatherer.ShowDialog(Me)
        RemoveHandler DependencyGatherer.Shown, Prefill
        If Answer <> DialogResult.OK OrElse DependencyGatherer.DepsFile Is Nothing OrElse Not CloseWorkingSet(False) Then Return
        With DependencyGatherer.DepsFile
            Try
                DumpDefaults(DependencyGatherer.DepsFile)
            Catch Ex As Exception
                MsgBox("The default files could not be written: " & Ex.Message, MsgBoxStyle.Critical)
                Return
            End Try
            Config.CreationInfo.Directory = ResourceFolder(.CreationInfo.Directory, FileName)
            Config.MapFiles = .MapFiles
            Config.TileInfoLoader = .TileInfoLoader
            Config.GraphicsFiles = .GraphicsFiles
        End With
        WriteProjectFile(Project, FileName)
        OpenProject(FileName)
    End Sub
#End Region

#Region "Keys"
    ''' <summary>
    ''' The active window takes the keyboard itself when no window of the editor has it (as after a dialog closes), so
    ''' the keys keep reaching Main_KeyDown
    ''' </summary>
    Private Sub KeepKeyboard(sender As Object, e As EventArgs)
        If ActiveForm Is Me AndAlso Not Application.OpenForms.Cast(Of Form)().Any(Function(f) f.ContainsFocus) Then Focus()
    End Sub

    Private Sub Main_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        RemoveHandler Application.Idle, AddressOf KeepKeyboard
    End Sub

    ''' <summary>
    ''' The keys the menus show (their items have no shortcut keys of their own) click the items
    ''' </summary>
    Private Sub Main_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' The current tool of the pane in use may take the key first
        If AbiatharFile IsNot Nothing AndAlso If(OnPalette, CurTileTool IsNot Nothing AndAlso CurTileTool.HandlesKeyPress AndAlso CurTileTool.KeyPress(e.KeyCode, e.Control, e.Alt, e.Shift, WireupStateWrapper),
                                                 CurTool IsNot Nothing AndAlso CurTool.HandlesKeyPress AndAlso CurTool.KeyPress(e.KeyCode, e.Control, e.Alt, e.Shift, WireupStateWrapper)) Then
            e.Handled = True
            Return
        End If
        If ToolKey(e) Then
            e.Handled = True
            Return
        End If
        Dim Item As ToolStripMenuItem = Nothing
        Select Case e.KeyData
            Case Keys.N : Item = GatherToolStripMenuItem
            Case Keys.O : Item = OpenToolStripMenuItem
            Case Keys.S : Item = SaveToolStripMenuItem
            Case Keys.Control Or Keys.X : Item = CloseToolStripMenuItem
            Case Keys.F12 : Item = ConfigurationToolStripMenuItem
            Case Keys.Shift Or Keys.OemQuestion : Item = ContextualToolStripMenuItem
            Case Keys.Z : Item = UndoToolStripMenuItem
            Case Keys.Shift Or Keys.Z : Item = RedoToolStripMenuItem
            Case Keys.Control Or Keys.Alt Or Keys.Up : Item = ClipboardsToolStripMenuItem
            Case Keys.Control Or Keys.Alt Or Keys.Down : Item = RetrieveClipboardToolStripMenuItem
            Case Keys.Insert : Item = AddToolStripMenuItem
            Case Keys.Control Or Keys.Insert : Item = ImportToolStripMenuItem
            Case Keys.Alt Or Keys.Insert : Item = ExportToolStripMenuItem
            Case Keys.Shift Or Keys.Insert : Item = CopyToolStripMenuItem
            Case Keys.Shift Or Keys.P : Item = PropertiesToolStripMenuItem
            Case Keys.Delete : Item = DeleteToolStripMenuItem
            Case Keys.Oemplus, Keys.Oemplus Or Keys.Shift, Keys.Add : Item = ZoomInToolStripMenuItem
            Case Keys.OemMinus, Keys.Subtract : Item = ZoomOutToolStripMenuItem
            Case Keys.Y : Item = GridToolStripMenuItem
            Case Keys.L : Item = LinksToolStripMenuItem
            Case Keys.B : Item = TilePropertiesToolStripMenuItem
            Case Keys.H : Item = FindHighlightToolStripMenuItem
            Case Keys.OemPipe : If Not OnPalette Then Item = ZipToToolStripMenuItem
            Case Keys.OemCloseBrackets : Item = ExportImageToolStripMenuItem
            Case Keys.Shift Or Keys.Enter : Item = ReloadToolStripMenuItem
            Case Keys.F1 : Item = EditingToolStripMenuItem
            Case Keys.F2 : Item = VisibleToolStripMenuItem
            Case Keys.F3 : Item = HiddenToolStripMenuItem
            Case Keys.F5 : Item = EditingToolStripMenuItem1
            Case Keys.F6 : Item = VisibleToolStripMenuItem1
            Case Keys.F7 : Item = HiddenToolStripMenuItem1
            Case Keys.F9 : Item = EditingToolStripMenuItem2
            Case Keys.F10 : Item = VisibleToolStripMenuItem2
            Case Keys.F11 : Item = HiddenToolStripMenuItem2
            Case Keys.Alt Or Keys.D1 : Item = EnterIDBack
            Case Keys.Alt Or Keys.D2 : Item = EnterIDFore
            Case Keys.Alt Or Keys.D3 : Item = EnterIDInfo
            Case Keys.M : Item = LoneEditingToolStripMenuItem
            Case Keys.D7, Keys.NumPad7 : Item = BackgroundToolStripMenuItem1
            Case Keys.D8, Keys.NumPad8 : Item = ForegroundToolStripMenuItem1
            Case Keys.D9, Keys.NumPad9 : Item = InfoplaneToolStripMenuItem1
            Case Keys.Space : Item = LevelViewToolStripMenuItem
            Case Keys.I : Item = AssimilateInfoplaneToolStripMenuItem
            Case Keys.T : Item = DetachToolStripMenuItem
            Case Keys.D1, Keys.D2, Keys.D3, Keys.NumPad1, Keys.NumPad2, Keys.NumPad3
                ' Over a palette they show that palette; over the level they toggle that plane
                Dim Plane As Integer = (e.KeyCode - Keys.D1) Mod (Keys.NumPad1 - Keys.D1)
                If OnPalette Then Item = {BackgroundToolStripMenuItem1, ForegroundToolStripMenuItem1, InfoplaneToolStripMenuItem1}(Plane) Else If AbiatharFile IsNot Nothing Then TogglePlane(Plane)
        End Select
        If Item IsNot Nothing Then Item.PerformClick() Else If Not ViewKey(e) Then Return
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub
#End Region

    Partial Public Class StateManager
        Partial Public Class ViewStateGenerator
            ''' <summary>
            ''' Coordinates and tile numbers are shown in hexadecimal as UseHexadecimalDisplay says
            ''' </summary>
            Public Function GetNumberDisplay(Value As Integer, Digits As Integer, Type As AbiatharNumberType) As String Implements IViewState.GetNumberDisplay
                With Main.GeneralConfig.UseHexadecimalDisplay
                    Return HexNum(Value, Digits, If(Type = AbiatharNumberType.Coordinate, .MouseOverCoordinate, .MouseOverTile))
                End With
            End Function
        End Class
    End Class
End Class
