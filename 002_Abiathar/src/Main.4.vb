' Handles plane visibility toggling for the editor form and carries the StateManager, which
' answers the IAbiatharState interface mostly by reading and writing Main's shared fields: current
' level and level set, tools, undo and redo stacks, selected tiles, clipboard and per-level and
' per-tileset view states. Its nested LevelGenerator builds new levels through
' Main.NewLevelObject, and ViewStateGenerator drives scrolling, dirty marking and repainting of
' the render planes held in LevelViewStates and TileViewStates. Level and level-set wrappers are
' made anew on each property read, so identity checks must compare the wrapped level objects, as
' IsLevelCurrent does. Changes to selected tiles or tileinfo only reach the render planes once the
' matching Notify method runs.
Imports System.Math
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Linq
Imports Abiathar.Interop
Imports FMod

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Per-plane display state, indexed by plane 0 to 2 as the loop in TogglePlaneVisibility reads
    ''' it; shared, so StateManager.PlaneStates hands out this same field.
    ''' </summary>
    Friend Shared PlaneStates() As PlaneState

    ''' <summary>
    ''' In single-plane mode a hidden plane cannot become Active while another plane is Active: it
    ''' becomes Locked instead. For example, with plane 0 Active and plane 1 Hidden, toggling plane
    ''' 1 sets it to Locked. Any plane that is not Hidden, Locked included, goes to Hidden.
    ''' </summary>
    Private Sub TogglePlaneVisibility(Plane As Integer)
        If SinglePlane Then
            If PlaneStates(Plane) = PlaneState.Hidden Then
                Dim OtherActive As Boolean = False
                For i = 0 To 2
                    If i <> Plane And PlaneStates(i) = PlaneState.Active Then OtherActive = True
                Next
                ' With a detached tileset and no other Active plane, the plane is shown through
                ' ShowTile rather than a direct state change.
                If HasDetachedTileset And Not OtherActive Then
                    ShowTile(CShort(Plane))
                Else
                    SetPlaneState(CByte(Plane), If(OtherActive, PlaneState.Locked, PlaneState.Active))
                End If
            Else
                SetPlaneState(CByte(Plane), PlaneState.Hidden)
            End If
        Else
            ' Outside single-plane mode the toggle is only between Hidden and Active, so a Locked
            ' plane toggles to Hidden.
            SetPlaneState(CByte(Plane), If(PlaneStates(Plane) = PlaneState.Hidden, PlaneState.Active, PlaneState.Hidden))
        End If
    End Sub

    Partial Public Class StateManager
        Implements Interop.IAbiatharState

        ''' <summary>
        ''' A hard abort, or the ToolsNoPersist setting, drops the tool entirely; otherwise the same
        ''' tool object is passed back to SetCurTool or SetCurTileTool, which resets it but leaves
        ''' it selected.
        ''' </summary>
        Public Sub CancelTool(TileTool As Boolean, HardAbort As Boolean) Implements Interop.IAbiatharState.CancelTool
            If TileTool = False Then
                If HardAbort Or ToolsNoPersist Then
                    Main.SetCurTool(Nothing, True)
                Else
                    Main.SetCurTool(CurTool, True)
                End If
            Else
                If HardAbort Or ToolsNoPersist Then
                    Main.SetCurTileTool(Nothing, True)
                Else
                    Main.SetCurTileTool(CurTileTool, True)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Both stacks are cleared together, so no redo entry is left that refers to history the
        ''' undo stack no longer holds.
        ''' </summary>
        Public Sub ClearUndoStack() Implements Interop.IAbiatharState.ClearUndoStack
            UndoStack.Clear()
            RedoStack.Clear()
        End Sub

        Public ReadOnly Property CurLevel As Interop.IAbiatharLevelWrapper Implements Interop.IAbiatharState.CurLevel
            Get
                ' A new wrapper comes back on every read, so two reads are never the same object;
                ' compare the wrapped level, as IsLevelCurrent does.
                Return New LevelWrapper(Main.CurLevel)
            End Get
        End Property

        Public ReadOnly Property CurLevelID As Byte Implements Interop.IAbiatharState.CurLevelID
            Get
                Return Main.CurLevelID
            End Get
        End Property

        Public Sub DestroyLevelViewState(ID As Byte) Implements Interop.IAbiatharState.DestroyLevelViewState
            LevelViewStates.Remove(ID)
        End Sub

        ''' <summary>
        ''' Fast mode is the DisableUndo setting, and PushUndoStack discards actions while it is on.
        ''' </summary>
        Public ReadOnly Property FastMode As Boolean Implements Interop.IAbiatharState.FastMode
            Get
                Return DisableUndo
            End Get
        End Property

        Public Sub InitializeLevelViewState(ID As Byte) Implements Interop.IAbiatharState.InitializeLevelViewState
            ' The ID must exist in the level set, because the lookup happens before any drawing
            ' surface is built.
            Main.InitializeLevelDrawingSurfaces(Main.Levels.Levels(ID), ID)
        End Sub

        Private ReadOnly _LevelGen As New LevelGenerator
        Public ReadOnly Property LevelGen As Interop.ILevelGenerator Implements Interop.IAbiatharState.LevelGen
            Get
                Return _LevelGen
            End Get
        End Property

        Public ReadOnly Property Levels As Interop.IAbiatharLevelSetWrapper Implements Interop.IAbiatharState.Levels
            Get
                Return New LevelSetWrapper(Main.Levels)
            End Get
        End Property

        Public Sub MarkChangesMade() Implements Interop.IAbiatharState.MarkChangesMade
            ChangesMade = True
        End Sub

        Public ReadOnly Property PlaneStates As Byte() Implements Interop.IAbiatharState.PlaneStates
            Get
                Return Main.PlaneStates
            End Get
        End Property

        ''' <summary>
        ''' Each action is stored with the time it was pushed. A new action empties the redo stack,
        ''' because redo entries recorded before it no longer follow from the current state.
        ''' </summary>
        Public Sub PushUndoStack(Act As Interop.IUndoableAction) Implements Interop.IAbiatharState.PushUndoStack
            If FastMode = False Then
                UndoStack.Push(Tuple.Create(Now, Act))
                RedoStack.Clear()
            End If
        End Sub

        ''' <summary>
        ''' A view state for ID must already exist, since its scroll offsets are read first;
        ''' NewLevel must be a LevelWrapper, or the DirectCast throws. The old level and view state
        ''' are removed before the new ones go in under the same ID, and the saved offsets are
        ''' written back afterwards so the view does not jump.
        ''' </summary>
        Public Sub ReplaceLevel(ID As Byte, NewLevel As Interop.IAbiatharLevelWrapper) Implements Interop.IAbiatharState.ReplaceLevel
            Dim OffsetX = LevelViewStates(ID).OffsetX
            Dim OffsetY = LevelViewStates(ID).OffsetY
            Main.Levels.Levels.Remove(ID)
            LevelViewStates.Remove(ID)
            Main.Levels.Levels.Add(ID, DirectCast(NewLevel, LevelWrapper).GalaxyLevel)
            Main.InitializeLevelDrawingSurfaces(DirectCast(NewLevel, LevelWrapper).GalaxyLevel, ID)
            LevelViewStates(ID).OffsetX = OffsetX
            LevelViewStates(ID).OffsetY = OffsetY
            Main.UpdateLevelsList()
            Main.UpdateLevelLabel()
            ' The current tool is passed back to SetCurTool with False, unlike the True that
            ' CancelTool and SetTool pass.
            If CurTool IsNot Nothing Then Main.SetCurTool(CurTool, False)
        End Sub

        Public ReadOnly Property SelTiles As UInt16() Implements Interop.IAbiatharState.SelTiles
            Get
                ' Returns the live selection array rather than a copy; writes to it reach the
                ' palettes only after NotifySelTileChange.
                Return SelTile
            End Get
        End Property

        Private ReadOnly _ViewState As New ViewStateGenerator
        Public ReadOnly Property ViewState As Interop.IViewState Implements Interop.IAbiatharState.ViewState
            Get
                Return _ViewState
            End Get
        End Property

        Public ReadOnly Property CurTileTool As Interop.IAbiatharTilesetTool Implements Interop.IAbiatharState.CurTileTool
            Get
                Return Main.CurTileTool
            End Get
        End Property

        Public ReadOnly Property CurTool As Interop.IAbiatharLevelTool Implements Interop.IAbiatharState.CurTool
            Get
                Return Main.CurTool
            End Get
        End Property

        Public ReadOnly Property FileConfig As Dictionary(Of String, BriberiaConfig) Implements IAbiatharState.FileConfig
            Get
                Return AbiatharFile.Config
            End Get
        End Property

        Private ReadOnly _Tileinfo As New TileinfoRegistry
        Public ReadOnly Property TileinfoAccessor As ITileinfoRegistry Implements Interop.IAbiatharState.TileinfoAccessor
            Get
                Return _Tileinfo
            End Get
        End Property

        Public ReadOnly Property CurTileset As Interop.IAbiatharTilesetViewWrapper Implements Interop.IAbiatharState.CurTileset
            Get
                Dim _ShowingTileset As Interop.Tileset = CType(ShowTileset, Interop.Tileset)
                ' With the infoplane combined, the foreground palette is reported as the combined
                ' palette. ShowingTileset uses the same rule.
                If _ShowingTileset = Interop.Tileset.Foreground Then If CombineInfoplane = True Then _ShowingTileset = Interop.Tileset.ForegroundInfo
                Return New TilePaletteWrapper(_ShowingTileset)
            End Get
        End Property

        Public ReadOnly Property TilePalette(ID As Interop.Tileset) As Interop.IAbiatharTilesetViewWrapper Implements IAbiatharState.TilePalette
            Get
                Return New TilePaletteWrapper(ID)
            End Get
        End Property

        ''' <summary>
        ''' Palette planes get the new selection first, then listeners are notified, and the find
        ''' highlight looks for the new tiles. A repaint happens only when a palette or the find
        ''' highlight is visible.
        ''' </summary>
        Public Sub NotifySelTileChange(Plane As Byte) Implements Interop.IAbiatharState.NotifySelTileChange
            ' Every open tileset viewport is updated, including one in a detached window, before
            ' the event fires, so listeners see planes that already hold the new selection.
            For Each TilesetVp In TileViewStates
                For Each RenderPlane In TilesetVp.Value.Planes
                    RenderPlane.UpdateSelectedTile(Plane, SelTile(Plane))
                Next
            Next
            Main.DoEventBus(New AbiatharSelTileChangeEvent(Me, Plane))
            If Main.ShowFindHighlight Then Main.RefreshFindPlane()
            If HasDetachedTileset = True Or Main.ShowingTileset = True Or Main.ShowFindHighlight Then
                Main.Repaint(True, False, False)
            End If
        End Sub

        Public Sub SetTool(TileTool As Boolean, ToolObj As Interop.IAbiatharTool) Implements Interop.IAbiatharState.SetTool
            If TileTool = True Then
                Main.SetCurTileTool(ToolObj, True)
            Else
                Main.SetCurTool(ToolObj, True)
            End If
        End Sub

        ''' <summary>
        ''' Every level render plane except find planes, and every tileset render plane except level
        ''' overlay planes, is marked dirty. No repaint is requested here.
        ''' </summary>
        Public Sub NotifyTileinfoChange(Plane As Byte) Implements Interop.IAbiatharState.NotifyTileinfoChange
            For Each LevelVp In LevelViewStates
                For Each LevelVpPlane In LevelVp.Value.Planes.Where(Function(x) Not TypeOf x Is FindRenderPlane)
                    LevelVpPlane.MarkDirty()
                Next
            Next
            For Each TileVp In TileViewStates
                For Each RenderPlane In TileVp.Value.Planes.Where(Function(x) Not TypeOf x Is LevelOverlayPlane)
                    RenderPlane.MarkDirty()
                Next
            Next
        End Sub

        ''' <summary>
        ''' Level tools and tile tools keep separate drag translation modes, so setting one leaves
        ''' the other as it was.
        ''' </summary>
        Public Sub SetDragTranslationMode(Mode As Interop.ClickDragTranslationMode, TileTool As Boolean) Implements Interop.IAbiatharState.SetDragTranslationMode
            If TileTool Then
                DragClickTileMode = Mode
            Else
                DragClickMode = Mode
            End If
        End Sub

        Private ReadOnly _UiProcess As New UiProcessState
        Public ReadOnly Property UiProcessingState As Interop.IUiProcessingState Implements Interop.IAbiatharState.UiProcessingState
            Get
                Return _UiProcess
            End Get
        End Property

        Public ReadOnly Property SizeRestrictions As Interop.LevelSizeRestrictions Implements Interop.IAbiatharState.SizeRestrictions
            Get
                Return Main.SizeRestrictions
            End Get
        End Property

        Public ReadOnly Property ExtraDataFields As String() Implements Interop.IAbiatharState.ExtraDataFields
            Get
                ' An empty array, never Nothing, when no level format is loaded, so callers can
                ' loop over the result without a null check.
                If LevelFormat Is Nothing Then Return {}
                Return LevelFormat.SupportedExtraData
            End Get
        End Property

        Public ReadOnly Property LevelGenre As String Implements Interop.IAbiatharState.LevelGenre
            Get
                ' The loaded level format decides the genre; without one it is chosen from the
                ' SwapBackgroundTileinfoFields flag in the file config.
                If LevelFormat IsNot Nothing Then Return Main.LevelFormat.LevelGenre
                If Main.FileConfig.SwapBackgroundTileinfoFields Then Return "3Plane2D" Else Return "3PlaneKeen"
            End Get
        End Property

        Public ReadOnly Property HasProject As Boolean Implements Interop.IAbiatharState.HasProject
            Get
                Return AbiatharFile IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property HasCurLevel As Boolean Implements Interop.IAbiatharState.HasCurLevel
            Get
                Return Main.CurLevel IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' The clipboard holds one 2D tile array per plane, three in all; a plane can be Nothing
        ''' when it holds no data.
        ''' </summary>
        Public Property Clipboard As UInt16()(,) Implements Interop.IAbiatharState.Clipboard
            Get
                If CurrentClipboard Is Nothing Then Return Nothing
                ' The getter hands out clones of each plane. UInt16 is a value type, so every
                ' clone is a full copy, and callers cannot change the stored clipboard through
                ' what they receive.
                Dim ReturnArray(2)(,) As UInt16
                For i = 0 To 2
                    If CurrentClipboard(i) IsNot Nothing Then ReturnArray(i) = CType(CurrentClipboard(i).Clone, UShort(,))
                Next
                Return ReturnArray
            End Get
            Set(value As UShort()(,))
                If value Is Nothing Then
                    CurrentClipboard = Nothing
                Else
                    ' A wrong plane count throws before CurrentClipboard is touched, so the old
                    ' clipboard stays and no change event is raised.
                    If value.Length <> 3 Then Throw New ArgumentException("Clipboard must have 3 planes")
                    CurrentClipboard = DirectCast(Array.CreateInstance(GetType(UInt16(,)), 3), UInt16()(,))
                    For i = 0 To 2
                        ' Incoming planes are cloned too, so later edits by the caller do not
                        ' reach the stored clipboard.
                        If value(i) IsNot Nothing Then CurrentClipboard(i) = CType(value(i).Clone, UInt16(,))
                    Next
                End If
                ' The change event fires both when the clipboard is set and when it is cleared.
                Main.DoEventBus(New AbiatharClipboardChangeEvent(WireupStateWrapper))
            End Set
        End Property

        Public Function IsLevelCurrent(Level As Interop.IAbiatharLevelWrapper) As Boolean Implements Interop.IAbiatharState.IsLevelCurrent
            ' Wrappers are built fresh on each read, so identity is tested on the wrapped level
            ' objects. Both arguments must be LevelWrapper instances.
            Return DirectCast(Level, LevelWrapper).GalaxyLevel Is DirectCast(CurLevel, LevelWrapper).GalaxyLevel
        End Function

        Public Sub DoVisibleLongOperation(ByVal Operation As System.Action, InfoText As String) Implements Interop.IAbiatharState.DoVisibleLongOperation
            ' The operation runs through Wait.DoOperation, with InfoText as the text shown for it.
            Wait.DoOperation(InfoText, Operation)
        End Sub

        Public Function GetExtension(Name As String) As IAbiatharExtension Implements IAbiatharState.GetExtension
            ' Linear search that returns the first loaded extension whose metadata name matches,
            ' or Nothing when none does.
            For Each CurExtension In LoadedExtensions
                If CurExtension.Metadata.Name = Name Then Return CurExtension
            Next
            Return Nothing
        End Function

        Partial Public Class LevelGenerator
            Implements ILevelGenerator

            ''' <summary>
            ''' The size is given by the caller; only the name and signature come from
            ''' MetadataSource.
            ''' </summary>
            Public Function NewFromMetadata(Width As UInt16, Height As UInt16, MetadataSource As IAbiatharLevelWrapper) As IAbiatharLevelWrapper Implements ILevelGenerator.NewFromMetadata
                Dim NewLevel = Main.NewLevelObject(Width, Height)
                NewLevel.Name = MetadataSource.Name
                NewLevel.Sig = MetadataSource.Signature
                Return New LevelWrapper(NewLevel)
            End Function

            ''' <summary>
            ''' Width, height, name and signature all come from PropertySource; the level itself is
            ''' built fresh by NewLevelObject.
            ''' </summary>
            Public Function NewFromProps(PropertySource As IAbiatharLevelWrapper) As IAbiatharLevelWrapper Implements ILevelGenerator.NewFromProps
                Dim NewLevel = Main.NewLevelObject(PropertySource.Width, PropertySource.Height)
                NewLevel.Name = PropertySource.Name
                NewLevel.Sig = PropertySource.Signature
                Return New LevelWrapper(NewLevel)
            End Function

            ''' <summary>
            ''' Name is empty unless given; no signature is set here.
            ''' </summary>
            Public Function NewLevel(Width As UInt16, Height As UInt16, Optional Name As String = "") As IAbiatharLevelWrapper Implements ILevelGenerator.NewLevel
                Dim CreatedLevel = Main.NewLevelObject(Width, Height)
                CreatedLevel.Name = Name
                Return New LevelWrapper(CreatedLevel)
            End Function
        End Class

        Partial Public Class ViewStateGenerator
            Implements IViewState

            Public Function GetTileImage(Plane As Byte, Tile As UInt16) As Bitmap Implements IViewState.GetTileImage
                Return Main.GetCachedTile(Plane, Tile)
            End Function

            ''' <summary>
            ''' Reads and writes the scroll offset of the level's view state, which must already
            ''' exist. The setter does not repaint.
            ''' </summary>
            Public Property LevelViewOffset(ID As Byte) As Point Implements IViewState.LevelViewOffset
                Get
                    Dim ViewSettings = LevelViewStates(ID)
                    Return New Point(ViewSettings.OffsetX, ViewSettings.OffsetY)
                End Get
                Set(value As Point)
                    Dim ViewSettings = LevelViewStates(ID)
                    ViewSettings.OffsetX = value.X
                    ViewSettings.OffsetY = value.Y
                End Set
            End Property

            ''' <summary>
            ''' Marks every render plane of the level dirty, find planes included, unlike
            ''' NotifyTileinfoChange.
            ''' </summary>
            Public Sub MarkLevelDirty(ID As Byte) Implements IViewState.MarkLevelDirty
                For Each Plane In LevelViewStates(ID).Planes
                    Plane.MarkDirty()
                Next
            End Sub

            ''' <summary>
            ''' Only render planes drawn from the given level plane are marked dirty. The find plane
            ''' is rebuilt whenever the highlight is on, since the matches it shows depend on the
            ''' tiles.
            ''' </summary>
            Public Sub MarkPlaneDirty(ID As Byte, Plane As Byte) Implements IViewState.MarkPlaneDirty
                For Each RenderPlane In LevelViewStates(ID).Planes
                    If RenderPlane.LevelPlane = Plane Then RenderPlane.MarkDirty()
                Next
                If Main.ShowFindHighlight Then Main.RefreshFindPlane()
            End Sub

            ''' <summary>
            ''' Passes both the new and the old tile, so each matching render plane can update that
            ''' single cell instead of redrawing everything.
            ''' </summary>
            Public Sub MarkTileDirty(LevelID As Byte, Plane As Byte, X As UInt16, Y As UInt16, NewTile As UInt16, OldTile As UInt16) Implements IViewState.MarkTileDirty
                For Each RenderPlane In LevelViewStates(LevelID).Planes
                    If RenderPlane.LevelPlane = Plane Then RenderPlane.UpdateTile(X, Y, NewTile, OldTile)
                Next
                ' The find plane is looked up by name and cast; with the highlight on, the level
                ' must have a FindRenderPlane under that name.
                If Main.ShowFindHighlight Then DirectCast(LevelViewStates(LevelID).GetPlaneByName("Abiathar:Find"), FindRenderPlane).TileUpdate(X, Y)
            End Sub

            Public Sub RefreshLevelList() Implements IViewState.RefreshLevelList
                Main.UpdateLevelsList()
            End Sub

            ''' <summary>
            ''' Acts only on planes whose selection changed since the last call. The previous tile
            ''' goes into the first mini palette slot, and LastSelTiles catches up so the next call
            ''' sees no change.
            ''' </summary>
            Public Sub RerenderSelTiles() Implements IViewState.RerenderSelTiles
                For i = 0 To 2
                    If SelTile(i) <> LastSelTiles(i) Then
                        MiniPalettes(i, 0) = LastSelTiles(i)
                        LastSelTiles(i) = SelTile(i)
                        If GeneralConfig.SnapToSelTiles Then
                            ' With the infoplane combined, selections on plane 1 are shown in
                            ' tileset 3, so that is the viewer that gets snapped.
                            Dim ShowPlane = If(i = 1 And CombineInfoplane = True, 3, i)
                            If TileViewStates.ContainsKey(CType(ShowPlane, Interop.Tileset)) Then
                                Dim ScaleFactor = Main.TlsPixelsPerTile
                                Dim TilePos = New TilePaletteWrapper(CType(ShowPlane, Interop.Tileset)).TilePos(SelTile(i))
                                If TilePos IsNot Nothing Then
                                    Dim ViewSettings = TileViewStates(CType(ShowPlane, Interop.Tileset))
                                    Dim CurrentOffset = CInt(ViewSettings.OffsetY)
                                    ' A tile's row on screen is its Y plus OffsetY. The snap
                                    ' happens when that row is above the top, or its bottom edge
                                    ' in pixels is past the viewer height. For example, Y 40 and
                                    ' OffsetY -10 give row 30; at 32 pixels per tile, 31 times 32
                                    ' is 992, which exceeds a 600 pixel viewer, so OffsetY becomes
                                    ' -37 and the tile lands on row 3.
                                    If TilePos.Value.Y + CurrentOffset < 0 Or ((TilePos.Value.Y + CurrentOffset + 1) * ScaleFactor > (Main.StdViewer.Height)) Then
                                        'Snap the viewer to the selected tile
                                        ViewSettings.OffsetY = -TilePos.Value.Y + 3
                                        Main.LockTileViewWindow(True)
                                        If Main.ShowingTileset Or HasDetachedTileset Then
                                            Main.Repaint(True, False, False)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
                ' Runs on every call, even when no selection changed and nothing was snapped.
                Main.UpdateSelTiles()
            End Sub

            Public Sub RerenderViewer() Implements IViewState.RerenderViewer
                Main.Repaint(True, False, False)
                ' Records that a repaint happened, in addition to the repaint itself.
                ScreenRepainted = True
            End Sub

            ''' <summary>
            ''' Level tools and tile tools each have their own text slot, so one does not overwrite
            ''' the other; UpdateToolInfo then shows the result.
            ''' </summary>
            Public Sub SetInfoText(Text As String, Optional TileTool As Boolean = False) Implements IViewState.SetInfoText
                If TileTool Then
                    TileToolData = Text
                Else
                    LevelToolData = Text
                End If
                Main.UpdateToolInfo()
            End Sub

            Public ReadOnly Property ShowingLevel As Boolean Implements IViewState.ShowingLevel
                Get
                    ' A detached tileset leaves the level visible in the main view, so the level
                    ' counts as shown either then or when the main view is not showing the
                    ' tileset.
                    Return HasDetachedTileset = True Or Main.ShowingTileset = False
                End Get
            End Property

            Public ReadOnly Property ShowingTileset As Tileset? Implements IViewState.ShowingTileset
                Get
                    ' Nothing when no tileset is visible. Otherwise the foreground is reported as
                    ' ForegroundInfo while the infoplane is combined, the same rule CurTileset
                    ' uses.
                    If HasDetachedTileset = True Or Main.ShowingTileset = True Then
                        If ShowTileset = Interop.Tileset.Foreground And CombineInfoplane = True Then
                            Return Interop.Tileset.ForegroundInfo
                        Else
                            Return CType(Main.ShowTileset, Interop.Tileset)
                        End If
                    Else
                        Return Nothing
                    End If
                End Get
            End Property

            ''' <summary>
            ''' Both getter and setter work on the Y offset of the tileset currently shown, through
            ''' Main.
            ''' </summary>
            Public Property TileViewOffset(TileSet As Byte) As Short Implements IViewState.TileViewOffset
                Get
                    Return CShort(Main.GetCurrentTilesetYOffset())
                End Get
                Set(value As Short)
                    Main.SetTilesetYOffset(value)
                End Set
            End Property

            Public ReadOnly Property VariableTilesetWidth As Boolean Implements IViewState.VariableTilesetWidth
                Get
                    Return Main.VariableTilesetWidth
                End Get
            End Property

            Public ReadOnly Property Config As BriberiaConfig Implements IViewState.Config
                Get
                    Return Main.GeneralConfig
                End Get
            End Property

            ''' <summary>
            ''' With no levels the current ID becomes -1. Otherwise the scan moves down from the
            ''' current ID and turns upward from 0 once it passes below zero. With levels 5 and 9
            ''' and current ID 7 it stops at 5; with only level 9 and current ID 3 it goes 2, 1, 0,
            ''' then counts up from 0 to 9. Keys are Byte values and at least one exists, so the
            ''' loop ends.
            ''' </summary>
            Public Sub MoveToExtantLevel() Implements IViewState.MoveToExtantLevel
                If Main.Levels.Levels.Count = 0 Then
                    Main.CurLevelID = -1
                    GoTo Escape
                End If
                Dim ScanDirection As Short = -1
                Do Until Main.Levels.Levels.ContainsKey(Main.CurLevelID)
                    Main.CurLevelID += ScanDirection
                    If Main.CurLevelID < 0 Then
                        ScanDirection = 1
                        Main.CurLevelID = 0
                    End If
                Loop
Escape:
                Main.SetCurLevel(CShort(Main.CurLevelID))
                Main.UpdateLevelLabel()
            End Sub

            ''' <summary>
            ''' Drawing surfaces for the level are built on demand, which needs the level to be in
            ''' the level set. Returns the first plane with the given name, or Nothing.
            ''' </summary>
            Public Function GetPlane(PlaneName As String, LevelID As Byte) As ILevelRenderPlane Implements IViewState.GetPlane
                If Not LevelViewStates.ContainsKey(LevelID) Then Main.InitializeLevelDrawingSurfaces(Main.Levels.Levels(LevelID), LevelID)
                For Each CurPlane In LevelViewStates(LevelID).Planes
                    If CurPlane.PlaneName = PlaneName Then Return CurPlane
                Next
                Return Nothing
            End Function

            ''' <summary>
            ''' Like GetPlane, but for tileset viewports: drawing surfaces are built on demand
            ''' before the search by name.
            ''' </summary>
            Public Function GetTilePlane(PlaneName As String, Tileset As Tileset) As ITilesetRenderPlane Implements IViewState.GetTilePlane
                If Not TileViewStates.ContainsKey(Tileset) Then Main.InitializeTileDrawingSurfaces(Tileset)
                For Each CurPlane In TileViewStates(Tileset).Planes
                    If CurPlane.PlaneName = PlaneName Then Return CurPlane
                Next
                Return Nothing
            End Function

            Public Sub ShowTip(Tip As String) Implements IViewState.ShowTip
                Main.ShowTip(Tip, True)
            End Sub

            ''' <summary>
            ''' Level tools and tile tools keep separate help text, just as SetInfoText does.
            ''' </summary>
            Public Sub SetContextHelpText(Text As String, Optional FromTileTool As Boolean = False) Implements IViewState.SetContextHelpText
                If FromTileTool Then
                    TileContextHelp = Text
                Else
                    LevelContextHelp = Text
                End If
                Main.UpdateToolInfo()
            End Sub

            Public Sub RefreshMouse() Implements IViewState.RefreshMouse
                ' Runs the mouse-over handling again, so the display follows changed tool state
                ' without waiting for the mouse to move.
                Main.FireMouseover()
            End Sub

            ''' <summary>
            ''' Only sets the flag, for tile or level tools; no repaint is requested here.
            ''' </summary>
            Public Sub SetMouseLocHighlight(Enable As Boolean, TileTool As Boolean) Implements IViewState.SetMouseLocHighlight
                If TileTool Then
                    TileMouseLocHilite = Enable
                Else
                    LevelMouseLocHilite = Enable
                End If
            End Sub
        End Class
    End Class

End Class
