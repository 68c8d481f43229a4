Imports FMod
Imports Abiathar.Interop

''' <summary>
''' The view and its input: the mouse on the level and the palettes, the view, plane and tileset menus, and the keys
''' that move the view
''' </summary>
Partial Public Class Main
#Region "Mouse"
    ''' <summary>
    ''' Per pane (0 the level, 1 a palette) while a button is held: the tile it was first held on, the last tile the drag
    ''' reached, and whether the drag has clicked yet
    ''' </summary>
    Private Shared HeldOn(1) As Point?, DragLast(1) As Point, Dragged(1) As Boolean
    ''' <summary>Wheel detents not yet scrolled (MouseScrollDetScale detents make a tile)</summary>
    Private Shared WheelDetents As Integer

    ''' <summary>The viewer the level is drawn in: the left pane in simultaneous mode</summary>
    Public Shared ReadOnly Property LevelViewer As BufferedPanel
        Get
            Return If(HasDetachedTileset, My.Forms.Main.PanelLevelView, My.Forms.Main.StdViewer)
        End Get
    End Property

    ''' <summary>
    ''' Whether the keys, the zoom and the tools' texts are the palette's: it is shown, or the mouse was last over it
    ''' beside the level
    ''' </summary>
    Public Shared ReadOnly Property OnPalette As Boolean
        Get
            Return ShowingTileset Or (HasDetachedTileset And FocusTileset)
        End Get
    End Property

    ''' <summary>
    ''' The level tile under a point of the level's viewer, Nothing outside the level
    ''' </summary>
    Public Shared Function LevelTileAt(ByVal At As Point) As Point?
        If CurLevel Is Nothing Then Return Nothing
        Dim View As LevelViewSettings = LevelViewStates(CurLevelID)
        Dim X As Integer = CInt(Math.Floor(At.X / PixelsPerTile)) - View.OffsetX, Y As Integer = CInt(Math.Floor(At.Y / PixelsPerTile)) - View.OffsetY
        If X < 0 Or Y < 0 Or X >= CurLevel.Width Or Y >= CurLevel.Height Then Return Nothing
        Return New Point(X, Y)
    End Function

    ''' <summary>
    ''' The palette position under a point of a palette viewer, Nothing above or left of it
    ''' </summary>
    Private Shared Function PaletteTileAt(ByVal At As Point) As Point?
        Dim X As Integer = CInt(Math.Floor(At.X / TlsPixelsPerTile)), Y As Integer = CInt(Math.Floor(At.Y / TlsPixelsPerTile)) - TilesetOffsetY
        If X < 0 Or Y < 0 Then Return Nothing
        Return New Point(X, Y)
    End Function

    ''' <summary>
    ''' A click on a level tile (Pane 0) or palette position (Pane 1) for the current tool; Translated marks one made
    ''' from a drag
    ''' </summary>
    Private Shared Sub ToolClick(ByVal Pane As Integer, ByVal At As Point, ByVal RightClick As Boolean, ByVal Translated As Boolean)
        TranslatingClick = Translated
        Try
            If Pane = 0 Then
                If CurTool IsNot Nothing AndAlso CurTool.HandlesInLevelClick Then CurTool.InLevelClick(At.X, At.Y, RightClick, WireupStateWrapper)
            ElseIf CurTileTool IsNot Nothing AndAlso CurTileTool.HandlesTileClick Then
                CurTileTool.TileClick(At.X, At.Y, RightClick, WireupStateWrapper)
            End If
        Finally
            TranslatingClick = False
        End Try
    End Sub

    ''' <summary>
    ''' The mouse moved over a pane: with a button held, the drag becomes clicks as the tool's translation mode says
    ''' (every tile crossed, or the first tile once the drag leaves it); then the tool hears of the move
    ''' </summary>
    Private Shared Sub PointerMove(ByVal Pane As Integer, ByVal Tile As Point?, ByVal Buttons As MouseButtons)
        Dim Left As Boolean = (Buttons And MouseButtons.Left) <> 0, Right As Boolean = (Buttons And MouseButtons.Right) <> 0
        If Not (Left Or Right) Then HeldOn(Pane) = Nothing
        If Tile Is Nothing Then Return
        If (Left Or Right) And HeldOn(Pane) Is Nothing Then PointerDown(Pane, Tile)
        If HeldOn(Pane).HasValue AndAlso Tile.Value <> DragLast(Pane) AndAlso WireupStateWrapper.UiProcessingState.DragTranslationActive(Pane = 1) Then
            ' The drag is at this tile before the tool hears of it: a tool that sends the mouse again (RefreshMouse)
            ' must not be clicked twice
            Dim From As Point = DragLast(Pane), First As Boolean = Not Dragged(Pane)
            DragLast(Pane) = Tile.Value
            Dragged(Pane) = True
            If First Then ToolClick(Pane, HeldOn(Pane).Value, Right, True)
            ' The mode the tool is in once it has the drag's first click
            Dim Mode As ClickDragTranslationMode = If(Pane = 0, DragClickMode, DragClickTileMode)
            If Mode = ClickDragTranslationMode.InLevelClick Or Mode = ClickDragTranslationMode.NoDrag Then
                ' Every tile on the way is clicked, also when the mouse skipped some
                Dim Steps As Integer = Math.Max(Math.Abs(Tile.Value.X - From.X), Math.Abs(Tile.Value.Y - From.Y))
                For i = 1 To Steps
                    ToolClick(Pane, New Point(From.X + (Tile.Value.X - From.X) * i \ Steps, From.Y + (Tile.Value.Y - From.Y) * i \ Steps), Right, True)
                Next
            End If
        End If
        If Pane = 0 Then
            If CurTool IsNot Nothing AndAlso CurTool.HandlesInLevelMouseMove Then CurTool.InLevelMouseMove(Tile.Value.X, Tile.Value.Y, Left, Right, WireupStateWrapper)
        ElseIf CurTileTool IsNot Nothing AndAlso CurTileTool.HandlesTileMouseMove Then
            CurTileTool.TileMouseMove(Tile.Value.X, Tile.Value.Y, Left, Right, WireupStateWrapper)
        End If
    End Sub

    ''' <summary>
    ''' A button pressed over a pane: a drag starts at that tile
    ''' </summary>
    Private Shared Sub PointerDown(ByVal Pane As Integer, ByVal Tile As Point?)
        HeldOn(Pane) = Tile
        If Tile.HasValue Then DragLast(Pane) = Tile.Value
        Dragged(Pane) = False
    End Sub

    ''' <summary>
    ''' A click (pressed and released over the pane) is the tool's click at the tile it was released on
    ''' </summary>
    Private Shared Sub PointerClick(ByVal Pane As Integer, ByVal Tile As Point?, ByVal Button As MouseButtons)
        If Tile.HasValue And (Button = MouseButtons.Left Or Button = MouseButtons.Right) Then ToolClick(Pane, Tile.Value, Button = MouseButtons.Right, False)
    End Sub

    Private Sub LevelViewer_MouseMove(sender As Object, e As MouseEventArgs) Handles StdViewer.MouseMove, PanelLevelView.MouseMove
        If sender Is StdViewer And ShowingTileset Then
            TilePaletteMouseOver(sender, e, 0)
            Return
        End If
        If CurLevel Is Nothing Then Return
        If GeneralConfig.ChangePaneFocusOnMouseover And FocusTileset Then
            FocusTileset = False
            UpdateToolInfo()
        End If
        Dim View As LevelViewSettings = LevelViewStates(CurLevelID)
        If (e.Button And MouseButtons.Middle) = 0 Then
            MiddleDragging = Nothing
        ElseIf MiddleDragging Is Nothing Then
            MiddleDragging = e.Location
            OriginalDrag = New Point(View.OffsetX, View.OffsetY)
        Else
            ' Panning: the level follows the mouse a whole tile at a time
            View.OffsetX = CShort(OriginalDrag.Value.X + Math.Floor((e.X - MiddleDragging.Value.X) / PixelsPerTile))
            View.OffsetY = CShort(OriginalDrag.Value.Y + Math.Floor((e.Y - MiddleDragging.Value.Y) / PixelsPerTile))
            LockViewWindow()
        End If
        Dim Tile As Point? = LevelTileAt(e.Location)
        LevelMouseLastPlace = Tile
        ShowCoords(Tile)
        PointerMove(0, Tile, e.Button)
        Repaint(True, False, False)
    End Sub

    Private Sub Viewer_MouseDown(sender As Object, e As MouseEventArgs) Handles StdViewer.MouseDown, PanelLevelView.MouseDown, PanelTiles.MouseDown
        If e.Button <> MouseButtons.Left And e.Button <> MouseButtons.Right Then Return
        If sender Is PanelTiles Or (sender Is StdViewer And ShowingTileset) Then PointerDown(1, PaletteTileAt(e.Location)) Else PointerDown(0, LevelTileAt(e.Location))
    End Sub

    Private Sub LevelViewer_Click(sender As Object, e As EventArgs) Handles StdViewer.Click, PanelLevelView.Click
        Dim Mouse As MouseEventArgs = CType(e, MouseEventArgs)
        If sender Is StdViewer And ShowingTileset Then
            TilePaletteClick(sender, Mouse, 0)
        Else
            PointerClick(0, LevelTileAt(Mouse.Location), Mouse.Button)
        End If
    End Sub

    ''' <summary>
    ''' A release ends the drag, or the middle-button pan
    ''' </summary>
    Private Sub Viewer_MouseUp(sender As Object, e As MouseEventArgs) Handles StdViewer.MouseUp, PanelLevelView.MouseUp, PanelTiles.MouseUp
        If e.Button = MouseButtons.Middle Then MiddleDragging = Nothing Else Array.Clear(HeldOn, 0, HeldOn.Length)
    End Sub

    Private Sub Viewer_MouseLeave(sender As Object, e As EventArgs) Handles StdViewer.MouseLeave, PanelLevelView.MouseLeave, PanelTiles.MouseLeave
        LevelMouseLastPlace = Nothing
        TileMouseLastPlace = Nothing
        ShowCoords(Nothing)
        Repaint(True, False, False)
    End Sub

    Private Sub PanelTiles_MouseMove(sender As Object, e As MouseEventArgs) Handles PanelTiles.MouseMove
        TilePaletteMouseOver(sender, e, 1)
    End Sub

    Private Sub PanelTiles_MouseClick(sender As Object, e As MouseEventArgs) Handles PanelTiles.MouseClick
        TilePaletteClick(sender, e, 1)
    End Sub

    ''' <summary>
    ''' A click on a palette goes to the tileset tool, at the palette position under the mouse
    ''' </summary>
    Public Shared Sub TilePaletteClick(ByVal Sender As Object, ByVal E As MouseEventArgs, ByVal Pane As Integer)
        If AbiatharFile Is Nothing Then Return
        PointerClick(1, PaletteTileAt(E.Location), E.Button)
        Repaint(True, False, False)
    End Sub

    Public Shared Sub TilePaletteMouseOver(ByVal Sender As Object, ByVal E As MouseEventArgs, ByVal Pane As Integer)
        If AbiatharFile Is Nothing Then Return
        If GeneralConfig.ChangePaneFocusOnMouseover And HasDetachedTileset And Not FocusTileset Then
            FocusTileset = True
            UpdateToolInfo()
        End If
        TileMouseLastPlace = PaletteTileAt(E.Location)
        PointerMove(1, TileMouseLastPlace, E.Button)
        Repaint(True, False, False)
    End Sub

    ''' <summary>
    ''' The wheel scrolls the level down and up, or left and right with Ctrl, a tile every MouseScrollDetScale
    ''' detents; over a palette it scrolls the palette
    ''' </summary>
    Private Sub Main_MouseWheel(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel
        If AbiatharFile Is Nothing Then Return
        WheelDetents += e.Delta \ 120
        Dim Tiles As Integer = WheelDetents \ Math.Max(1, CInt(GeneralConfig.MouseScrollDetScale))
        If Tiles = 0 Then Return
        WheelDetents -= Tiles * Math.Max(1, CInt(GeneralConfig.MouseScrollDetScale))
        Dim OverPalette As Boolean = If(HasDetachedTileset, PanelTiles.ClientRectangle.Contains(PanelTiles.PointToClient(MousePosition)), ShowingTileset)
        If OverPalette Then
            TilesetOffsetY += Tiles
        Else
            ScrollLevel(If(ModifierKeys = Keys.Control, -Tiles, 0), If(ModifierKeys = Keys.Control, 0, -Tiles))
        End If
        Repaint(True, False, False)
    End Sub

    ''' <summary>
    ''' The tile under the mouse in the status bar, with its tiles
    ''' </summary>
    Private Shared Sub ShowCoords(ByVal Tile As Point?)
        Dim Label As Label = My.Forms.Main.LabelCoords
        Label.Visible = Tile.HasValue
        If Not Tile.HasValue Then Return
        Dim Number = Function(Value As Integer, Type As AbiatharNumberType) WireupStateWrapper.ViewState.GetNumberDisplay(Value, 4, Type)
        Label.Text = "(" & Number(Tile.Value.X, AbiatharNumberType.Coordinate) & ", " & Number(Tile.Value.Y, AbiatharNumberType.Coordinate) & "): " &
            String.Join(" / ", Enumerable.Range(0, 3).Select(Function(p) Number(CurLevel.Data(Tile.Value.X, Tile.Value.Y, p), AbiatharNumberType.Tile)))
    End Sub
#End Region

#Region "Scrolling and zoom"
    ''' <summary>
    ''' Moves the view over the level by whole tiles (positive: right and down), kept in the level unless free
    ''' scrolling is set
    ''' </summary>
    Public Shared Sub ScrollLevel(ByVal Across As Integer, ByVal Down As Integer)
        If CurLevel Is Nothing Then Return
        With LevelViewStates(CurLevelID)
            .OffsetX = CShort(Math.Max(Short.MinValue, Math.Min(Short.MaxValue, .OffsetX - Across)))
            .OffsetY = CShort(Math.Max(Short.MinValue, Math.Min(Short.MaxValue, .OffsetY - Down)))
        End With
        LockViewWindow()
        Repaint(True, False, False)
    End Sub

    ''' <summary>
    ''' The next zoom step in or out from ZoomLevels, for the level or, when it is shown or has the focus, the palette
    ''' </summary>
    Private Sub Zoom(ByVal Steps As Integer)
        Dim Current As Integer = If(OnPalette, TlsPixelsPerTile, PixelsPerTile)
        Dim At As Integer = Array.FindLastIndex(ZoomLevels, Function(z) z <= Current)
        Dim Chosen As Integer = ZoomLevels(Math.Max(0, Math.Min(ZoomLevels.Length - 1, At + Steps)))
        If OnPalette Then TlsPixelsPerTile = Chosen Else PixelsPerTile = Chosen
        ZoomLabel.Text = PixelsPerTile & " px/tile"
        LockViewWindow()
        LockTileViewWindow(False)
        Repaint(True, False, False)
    End Sub

    Private Sub ZoomInToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZoomInToolStripMenuItem.Click
        Zoom(1)
    End Sub

    Private Sub ZoomOutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZoomOutToolStripMenuItem.Click
        Zoom(-1)
    End Sub

    ''' <summary>
    ''' The keys that move the view: arrows scroll the level or palette (ArrowScrollMul tiles, 5 times with Ctrl, 3 times
    ''' with Shift), Backspace goes to the upper left, PageUp and PageDown to the previous and next level; True when the
    ''' key was one of them
    ''' </summary>
    Private Function ViewKey(ByVal e As KeyEventArgs) As Boolean
        If AbiatharFile Is Nothing Then Return False
        Dim Jump As Integer = Math.Max(1, CInt(GeneralConfig.ArrowScrollMul)) * If(e.Control, 5, 1) * If(e.Shift, 3, 1)
        Select Case e.KeyCode
            Case Keys.Left, Keys.Right
                If Not OnPalette Then ScrollLevel(If(e.KeyCode = Keys.Left, -Jump, Jump), 0)
            Case Keys.Up, Keys.Down
                If OnPalette Then TilesetOffsetY += If(e.KeyCode = Keys.Up, Jump, -Jump) Else ScrollLevel(0, If(e.KeyCode = Keys.Up, -Jump, Jump))
            Case Keys.Back
                If OnPalette Then
                    TilesetOffsetY = 0
                ElseIf CurLevel IsNot Nothing Then
                    LevelViewStates(CurLevelID).OffsetX = 0
                    LevelViewStates(CurLevelID).OffsetY = 0
                End If
            Case Keys.PageUp, Keys.PageDown
                Dim IDs As IEnumerable(Of Byte) = Levels.Levels.Keys.OrderBy(Function(k) k)
                Dim Target As Byte() = If(e.KeyCode = Keys.PageUp, IDs.Where(Function(k) k < CurLevelID).Reverse(), IDs.Where(Function(k) k > CurLevelID)).Take(1).ToArray()
                If Target.Length > 0 Then SetCurLevel(Target(0))
            Case Else
                Return False
        End Select
        Repaint(True, False, False)
        Return True
    End Function
#End Region

#Region "View menu"
    Private Sub GridToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GridToolStripMenuItem.Click
        ShowGrid = Not ShowGrid
        GridToolStripMenuItem.Checked = ShowGrid
        Repaint(True, False, False)
    End Sub

    Private Sub LinksToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LinksToolStripMenuItem.Click
        RenderLinks = Not RenderLinks
        LinksToolStripMenuItem.Checked = RenderLinks
        Repaint(True, False, False)
    End Sub

    Private Sub TilePropertiesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TilePropertiesToolStripMenuItem.Click
        ShowTileinfo = Not ShowTileinfo
        TilePropertiesToolStripMenuItem.Checked = ShowTileinfo
        TileinfoOverlayControl.Visible = ShowTileinfo
        Repaint(True, False, True)
    End Sub

    Private Sub CurrentTileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CurrentTileToolStripMenuItem.Click
        HighlightCurTile = Not HighlightCurTile
        CurrentTileToolStripMenuItem.Checked = HighlightCurTile
        Repaint(True, False, False)
    End Sub

    ''' <summary>
    ''' A level drawn as the view shows it (its tile planes, links and tile properties), at 16 pixels per tile or the
    ''' current zoom, without the two-tile border when BitmapExporter.ClipLevelBorders is set
    ''' </summary>
    Public Shared Function LevelPicture(ByVal ID As Byte) As Bitmap
        Dim Level As GalaxyLevel = Levels.Levels(ID)
        If Not LevelViewStates.ContainsKey(ID) Then InitializeLevelDrawingSurfaces(Level, ID)
        Dim PPT As Integer = If(GeneralConfig.BitmapExporter.PreserveZoomLevel, PixelsPerTile, 16)
        Dim Border As Integer = If(GeneralConfig.BitmapExporter.ClipLevelBorders, 2, 0)
        Dim Picture As New Bitmap(Math.Max(1, Level.Width - 2 * Border) * PPT, Math.Max(1, Level.Height - 2 * Border) * PPT)
        Using G As Graphics = Drawing.Graphics.FromImage(Picture)
            G.TranslateTransform(-Border * PPT, -Border * PPT)
            RenderLevelInViewer(Nothing, G, LevelViewStates(ID), PPT, False, True, Function(p) p.LevelPlane <= 2 OrElse TypeOf p Is LinksRenderPlane OrElse TypeOf p Is PropertyRenderPlane)
        End Using
        Return Picture
    End Function

    ''' <summary>
    ''' The file a level's picture goes to by the BitmapExporter.AutoFilename pattern (%l level name, %n level number,
    ''' %p editor folder, %d project folder, %f project file name)
    ''' </summary>
    Private Shared Function PictureFileName(ByVal ID As Byte) As String
        Return GeneralConfig.BitmapExporter.AutoFilename.Replace("%l", Levels.Levels(ID).Name).Replace("%n", CStr(ID)).Replace("%p", StartPath).Replace("%d", OpenedLocation).Replace("%f", IO.Path.GetFileNameWithoutExtension(AbiatharPath))
    End Function

    Private Shared Sub SavePicture(ByVal Picture As Bitmap, ByVal FileName As String)
        Picture.Save(FileName, If(IO.Path.GetExtension(FileName).ToLower() = ".bmp", Imaging.ImageFormat.Bmp, Imaging.ImageFormat.Png))
        Picture.Dispose()
    End Sub

    Private Sub ExportImageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportImageToolStripMenuItem.Click
        If CurLevel Is Nothing Then Return
        Dim FileName As String = PictureFileName(CurLevelID)
        If FileName = "" Then FileName = AskFile(True, "Export Image", "PNG images|*.png|Bitmaps|*.bmp", OpenedLocation)
        If FileName = "" Then Return
        SavePicture(LevelPicture(CurLevelID), FileName)
        If Not GeneralConfig.BitmapExporter.SuppressConfirm Then MsgBox("The level was exported to " & FileName & ".", MsgBoxStyle.Information)
    End Sub

    Private Sub RenderAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RenderAllToolStripMenuItem.Click
        If Levels Is Nothing Then Return
        If GeneralConfig.BitmapExporter.AutoFilename = "" Then
            MsgBox("Render All names the pictures by the automatic file name of Export Image. Set one in the Configuration window first.", MsgBoxStyle.Exclamation)
            Return
        End If
        For Each ID In Levels.Levels.Keys.ToList()
            SavePicture(LevelPicture(ID), PictureFileName(ID))
        Next
        If Not GeneralConfig.BitmapExporter.SuppressConfirm Then MsgBox(Levels.Levels.Count & " levels were exported.", MsgBoxStyle.Information)
    End Sub

    Private Sub ReloadToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReloadToolStripMenuItem.Click
        If AbiatharFile IsNot Nothing Then ReloadGraphics()
    End Sub

    ''' <summary>
    ''' Draws every tile of the graphics into the tile cache at once
    ''' </summary>
    Private Sub CacheAllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CacheAllToolStripMenuItem.Click
        If AbiatharFile Is Nothing Then Return
        Dim Counts As Integer() = {FileConfig.EgaSettings.BackTileCount, FileConfig.EgaSettings.ForeTileCount, FileConfig.EgaSettings.ForeTileCount}
        For Plane As Byte = 0 To 2
            For Tile = 0 To Counts(Plane) - 1
                GetCachedTile(Plane, CUShort(Tile))
            Next
        Next
    End Sub
#End Region

#Region "Plane menu"
    Private Sub PlaneStateItem_Click(sender As Object, e As EventArgs) Handles EditingToolStripMenuItem.Click, VisibleToolStripMenuItem.Click, HiddenToolStripMenuItem.Click,
        EditingToolStripMenuItem1.Click, VisibleToolStripMenuItem1.Click, HiddenToolStripMenuItem1.Click, EditingToolStripMenuItem2.Click, VisibleToolStripMenuItem2.Click, HiddenToolStripMenuItem2.Click
        Dim Items As ToolStripMenuItem() = {EditingToolStripMenuItem, VisibleToolStripMenuItem, HiddenToolStripMenuItem, EditingToolStripMenuItem1, VisibleToolStripMenuItem1,
            HiddenToolStripMenuItem1, EditingToolStripMenuItem2, VisibleToolStripMenuItem2, HiddenToolStripMenuItem2}
        Dim Index As Integer = Array.IndexOf(Items, sender)
        SetPlaneState(CByte(Index \ 3), CType(Index Mod 3, PlaneState))
    End Sub

    ''' <summary>
    ''' A click on a plane's state label makes the plane more interactive (Hidden, Locked, Active), a right-click less
    ''' </summary>
    Private Sub PlaneStatusLabel_MouseClick(sender As Object, e As MouseEventArgs) Handles LabelBackgroundStatus.MouseClick, LabelForegroundStatus.MouseClick, LabelInfoplaneStatus.MouseClick
        Dim Plane As Byte = CByte(Array.IndexOf({LabelBackgroundStatus, LabelForegroundStatus, LabelInfoplaneStatus}, sender))
        SetPlaneState(Plane, CType(Math.Max(0, Math.Min(2, PlaneStates(Plane) + If(e.Button = MouseButtons.Right, 1, -1))), PlaneState))
    End Sub

    Private Sub LoneEditingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LoneEditingToolStripMenuItem.Click
        SinglePlane = Not SinglePlane
        LoneEditingToolStripMenuItem.Checked = SinglePlane
    End Sub

    ''' <summary>
    ''' Every plane that is not hidden becomes State
    ''' </summary>
    Private Sub SetShownPlanes(ByVal State As PlaneState)
        For Plane As Byte = 0 To 2
            If PlaneStates(Plane) <> PlaneState.Hidden Then SetPlaneState(Plane, State)
        Next
    End Sub

    Private Sub ReadonlyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReadonlyToolStripMenuItem.Click
        SetShownPlanes(PlaneState.Locked)
    End Sub

    Private Sub FullEditingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FullEditingToolStripMenuItem.Click
        For Plane As Byte = 0 To 2
            SetPlaneState(Plane, PlaneState.Active)
        Next
    End Sub

    Private Sub HideLockedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HideLockedToolStripMenuItem.Click
        For Plane As Byte = 0 To 2
            If PlaneStates(Plane) = PlaneState.Locked Then SetPlaneState(Plane, PlaneState.Hidden)
        Next
    End Sub

    ''' <summary>
    ''' Keys 1 to 3 over the level toggle a plane between Active and Locked, or with TED5-style plane controls between
    ''' shown and hidden
    ''' </summary>
    Private Sub TogglePlane(ByVal Plane As Integer)
        If GeneralConfig.NostalgicPlaneControl Then
            TogglePlaneVisibility(Plane)
        Else
            SetPlaneState(CByte(Plane), If(PlaneStates(Plane) = PlaneState.Active, PlaneState.Locked, PlaneState.Active))
        End If
    End Sub
#End Region

#Region "Tools and undo"
    ''' <summary>
    ''' A tool's key (with its modifiers) chooses it for the pane in use; the current tool's key again, or Esc, goes back
    ''' to the default tool. True when the key was one of them.
    ''' </summary>
    Private Shared Function ToolKey(ByVal e As KeyEventArgs) As Boolean
        Dim Matches = Function(Key As ToolShortcutKeys) Key IsNot Nothing AndAlso Key.KeyCode = e.KeyCode AndAlso Key.Control = e.Control AndAlso Key.Alt = e.Alt AndAlso Key.Shift = e.Shift
        If OnPalette Then
            Dim Tool As IAbiatharTilesetTool = LoadedTileTools.FirstOrDefault(Function(t) Matches(t.ShortcutKey))
            If Tool Is Nothing And e.KeyData <> Keys.Escape Then Return False
            SetCurTileTool(If(Tool Is CurTileTool, Nothing, Tool), True)
        Else
            Dim Tool As IAbiatharLevelTool = LoadedTools.FirstOrDefault(Function(t) Matches(t.ShortcutKey))
            If Tool Is Nothing And e.KeyData <> Keys.Escape Then Return False
            SetCurTool(If(Tool Is CurTool, Nothing, Tool), True)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Takes back the newest action, which Redo can do again
    ''' </summary>
    Private Sub UndoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UndoToolStripMenuItem.Click
        If AbiatharFile Is Nothing OrElse UndoStack.Count = 0 Then Return
        Dim Entry As Tuple(Of DateTime, IUndoableAction) = UndoStack.Pop()
        Entry.Item2.Undo(WireupStateWrapper)
        RedoStack.Push(Entry)
        ChangesMade = True
        Repaint(True, False, False)
    End Sub

    Private Sub RedoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RedoToolStripMenuItem.Click
        If AbiatharFile Is Nothing OrElse RedoStack.Count = 0 Then Return
        Dim Entry As Tuple(Of DateTime, IUndoableAction) = RedoStack.Pop()
        Entry.Item2.Redo(WireupStateWrapper)
        UndoStack.Push(Entry)
        ChangesMade = True
        Repaint(True, False, False)
    End Sub

    Private Sub AutoToolCancelToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AutoToolCancelToolStripMenuItem.Click
        ToolsNoPersist = Not ToolsNoPersist
        AutoToolCancelToolStripMenuItem.Checked = ToolsNoPersist
    End Sub

    Private Sub HighSpeedModeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HighSpeedModeToolStripMenuItem.Click
        DisableUndo = Not DisableUndo
        HighSpeedModeToolStripMenuItem.Checked = DisableUndo
    End Sub
#End Region

#Region "Tileset menu"
    Private Sub PaletteItem_Click(sender As Object, e As EventArgs) Handles BackgroundToolStripMenuItem1.Click, ForegroundToolStripMenuItem1.Click, InfoplaneToolStripMenuItem1.Click
        If AbiatharFile Is Nothing Then Return
        Dim Plane As Integer = Array.IndexOf({BackgroundToolStripMenuItem1, ForegroundToolStripMenuItem1, InfoplaneToolStripMenuItem1}, sender)
        ' Lone Editing: the plane whose palette is shown is the one being edited
        If SinglePlane Then
            For Other As Byte = 0 To 2
                If Other = Plane Or (CombineInfoplane And Plane > 0 And Other > 0) Then
                    SetPlaneState(Other, PlaneState.Active)
                ElseIf PlaneStates(Other) = PlaneState.Active Then
                    SetPlaneState(Other, PlaneState.Locked)
                End If
            Next
        End If
        ShowTile(CShort(Plane))
    End Sub

    Private Sub LevelViewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LevelViewToolStripMenuItem.Click
        ShowingTileset = False
        UpdateToolInfo()
        Repaint(True, False, False)
    End Sub

    Private Sub AssimilateInfoplaneToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AssimilateInfoplaneToolStripMenuItem.Click
        CombineInfoplane = Not CombineInfoplane
        AssimilateInfoplaneToolStripMenuItem.Checked = CombineInfoplane
        If ShowingTileset Or HasDetachedTileset Then ShowTile(ShowTileset)
    End Sub

    Private Sub DetachToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DetachToolStripMenuItem.Click
        SetDetachedTileset(Not HasDetachedTileset)
    End Sub

    ''' <summary>
    ''' A tile bay shows its plane's selected tile, scaled as the viewers scale tiles
    ''' </summary>
    Private Sub TileBay_Paint(sender As Object, e As PaintEventArgs) Handles TileBackground.Paint, TileForeground.Paint, TileInfoplane.Paint
        Dim Plane As Byte = CByte(Array.IndexOf({TileBackground, TileForeground, TileInfoplane}, sender))
        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
        e.Graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
        e.Graphics.DrawImage(GetCachedTile(Plane, SelTile(Plane)), CType(sender, PictureBox).ClientRectangle)
    End Sub

    ''' <summary>
    ''' A click on a selected tile bay: the plane's palette (left), a tile ID for it (right), or its mini-palette
    ''' (middle)
    ''' </summary>
    Private Sub TileBay_MouseClick(sender As Object, e As MouseEventArgs) Handles TileBackground.MouseClick, TileForeground.MouseClick, TileInfoplane.MouseClick
        Dim Plane As Integer = Array.IndexOf({TileBackground, TileForeground, TileInfoplane}, sender)
        If e.Button = MouseButtons.Middle Then
            If AbiatharFile IsNot Nothing Then ShowMinipalette(Plane, False)
        ElseIf e.Button = MouseButtons.Left Then
            PaletteItem_Click({BackgroundToolStripMenuItem1, ForegroundToolStripMenuItem1, InfoplaneToolStripMenuItem1}(Plane), e)
        Else
            TilePaletteRequested(e.Button, Plane, False)
        End If
    End Sub
#End Region
End Class
