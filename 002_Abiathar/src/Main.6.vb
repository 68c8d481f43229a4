' Gives plugin code that only knows the Interop interfaces access to the editor's live state, by
' forwarding each member to fields and methods on Main. The nested classes split the work: view
' settings, viewer and palette control, creation of new levels, tileset palette geometry and
' packed tileinfo access. Level view state is kept in Main.LevelViewStates, keyed by level ID, and
' nearly every per-level call indexes it. So InitializeLevelViewState must run for a level before
' that level's offset, dirty-marking or plane lookups are used, and again after
' DestroyLevelViewState. Undo and redo go through Main's two stacks, and PushUndoStack and
' ClearUndoStack keep them in step.
Imports System.Runtime.Serialization.Formatters.Binary, System.Collections.ObjectModel, System.Net, FMod, System.IO, System.Runtime.InteropServices, System.IO.Compression, System.Xml.Serialization, Abiathar

Partial Public Class Main
    Inherits Form

    ''' <summary>
    ''' The view state, level generator and tileinfo registry are each created once per StateManager
    ''' and handed out on every get. Level, level set and palette wrappers are built fresh on each
    ''' access instead.
    ''' </summary>
    Public Class StateManager
        Implements Interop.IAbiatharState

        ''' <summary>
        ''' Each flag is read from Main at the moment it is asked for, not copied, so a caller
        ''' holding this object always sees the current toggle.
        ''' </summary>
        Public Class StdViewSettings
            Implements Interop.IAbiatharCoreViewSettings

            Public ReadOnly Property CurTile As Boolean Implements Interop.IAbiatharCoreViewSettings.CurTile
                Get
                    Return Main.HighlightCurTile
                End Get
            End Property

            Public ReadOnly Property Grid As Boolean Implements Interop.IAbiatharCoreViewSettings.Grid
                Get
                    Return Main.ShowGrid
                End Get
            End Property

            Public ReadOnly Property Links As Boolean Implements Interop.IAbiatharCoreViewSettings.Links
                Get
                    Return Main.RenderLinks
                End Get
            End Property

            Public ReadOnly Property TileProps As Boolean Implements Interop.IAbiatharCoreViewSettings.TileProps
                Get
                    Return Main.ShowTileinfo
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Lets plugins move, invalidate and query the level and tileset viewers without touching
        ''' Main directly. Every member that takes a level ID indexes Main.LevelViewStates, so it
        ''' needs a view state to exist for that level.
        ''' </summary>
        Public Class ViewStateGenerator
            Implements Interop.IViewState

            Public Function GetTileImage(ByVal Plane As Byte, ByVal Tile As UShort) As System.Drawing.Bitmap Implements Interop.IViewState.GetTileImage
                Return Main.GetCachedTile(Plane, Tile)
            End Function

            ''' <summary>
            ''' X and Y are stored as two separate fields on the level's view state, so the setter
            ''' writes them one after the other.
            ''' </summary>
            Public Property LevelViewOffset(ByVal ID As Byte) As Drawing.Point Implements Interop.IViewState.LevelViewOffset
                Get
                    Return New Drawing.Point(Main.LevelViewStates(ID).OffsetX, Main.LevelViewStates(ID).OffsetY)
                End Get
                Set(ByVal value As Drawing.Point)
                    Main.LevelViewStates(ID).OffsetX = value.X
                    Main.LevelViewStates(ID).OffsetY = value.Y
                End Set
            End Property

            ''' <summary>
            ''' Invalidates every render plane of the level, whichever level plane each one draws.
            ''' </summary>
            Public Sub MarkLevelDirty(ByVal ID As Byte) Implements Interop.IViewState.MarkLevelDirty
                For Each Pl In Main.LevelViewStates(ID).Planes
                    Pl.MarkDirty()
                Next
            End Sub

            ''' <summary>
            ''' Several render planes may draw the same level plane, so the loop keeps going after a
            ''' match and marks all of them.
            ''' </summary>
            Public Sub MarkPlaneDirty(ByVal ID As Byte, ByVal Plane As Byte) Implements Interop.IViewState.MarkPlaneDirty
                For Each Pl In Main.LevelViewStates(ID).Planes
                    If Pl.LevelPlane = Plane Then
                        Pl.MarkDirty()
                    End If
                Next
            End Sub

            ''' <summary>
            ''' Passes both the new and the old tile value on, so each matching plane can update
            ''' just that cell rather than redrawing the whole plane. Planes drawing other level
            ''' planes are left alone.
            ''' </summary>
            Public Sub MarkTileDirty(ByVal LevelID As Byte, ByVal Plane As Byte, ByVal X As UShort, ByVal Y As UShort, ByVal NewTile As UShort, ByVal OldTile As UShort) Implements Interop.IViewState.MarkTileDirty
                For Each Pl In Main.LevelViewStates(LevelID).Planes
                    If Pl.LevelPlane = Plane Then
                        Pl.UpdateTile(X, Y, NewTile, OldTile)
                    End If
                Next
            End Sub

            Public Sub RefreshLevelList() Implements Interop.IViewState.RefreshLevelList
                Main.UpdateLevelsList()
            End Sub

            Public Sub RerenderSelTiles() Implements Interop.IViewState.RerenderSelTiles
                Main.UpdateSelTiles()
            End Sub

            Public Sub RerenderViewer() Implements Interop.IViewState.RerenderViewer
                Main.Repaint(True, False)
            End Sub

            ''' <summary>
            ''' Tile tools and level tools keep separate info text. Only the slot chosen by TileTool
            ''' is overwritten, and then UpdateToolInfo shows the change.
            ''' </summary>
            Public Sub SetInfoText(ByVal Text As String, Optional ByVal TileTool As Boolean = False) Implements Interop.IViewState.SetInfoText
                If TileTool Then
                    Main.TileToolData = Text
                Else
                    Main.LevelToolData = Text
                End If
                Main.UpdateToolInfo()
            End Sub

            ''' <summary>
            ''' A detached tileset leaves the level visible, so this is true then, or whenever the
            ''' main viewer is not showing the tileset.
            ''' </summary>
            Public ReadOnly Property ShowingLevel As Boolean Implements Interop.IViewState.ShowingLevel
                Get
                    Return Main.HasDetachedTileset Or Not Main.ShowingTileset
                End Get
            End Property

            ''' <summary>
            ''' Returns Nothing when only the level is shown. Foreground with CombineInfoplane on is
            ''' reported as CombineFI, the same mapping CurTileset uses.
            ''' </summary>
            Public ReadOnly Property ShowingTileset As Nullable(Of Interop.Tileset) Implements Interop.IViewState.ShowingTileset
                Get
                    If Main.HasDetachedTileset Or Main.ShowingTileset Then
                        If Main.ShowTileset = Interop.Tileset.Foreground And Main.CombineInfoplane Then
                            Return Interop.Tileset.CombineFI
                        Else
                            Return Main.ShowTileset
                        End If
                    Else
                        Return Nothing
                    End If
                End Get
            End Property

            Public Property TileViewOffset(ByVal TileSet As Byte) As Short Implements Interop.IViewState.TileViewOffset
                Get
                    Return Main.TilesetOffsetY
                End Get
                Set(ByVal value As Short)
                    Main.TilesetOffsetY = value
                End Set
            End Property

            Public ReadOnly Property VariableTilesetWidth As Boolean Implements Interop.IViewState.VariableTilesetWidth
                Get
                    Return Main.VariableTilesetWidth
                End Get
            End Property

            Public ReadOnly Property Config As Interop.BriberiaConfig Implements Interop.IViewState.Config
                Get
                    Return Main.GeneralConfig
                End Get
            End Property

            Public Sub MoveToExtantLevel() Implements Interop.IViewState.MoveToExtantLevel
                ' With no levels, -1 marks that there is no current level before SetCurLevel is
                ' called.
                If Main.Levels.Levels.Count = 0 Then
                    Main.CurLevelID = -1
                Else
                    ' Searches downward first, then upward from 0, so the nearest lower ID wins.
                    ' For example, with levels {5} and current ID 3, the IDs tried are 3, 2, 1, 0,
                    ' then -1, which flips the direction and resets to 0. The search then climbs
                    ' 1…5 and stops at 5. With levels {0, 5} and ID 3, it stops at 0.
                    Dim Direction As Short = -1
                    Do While Not Main.Levels.Levels.ContainsKey(Main.CurLevelID)
                        Main.CurLevelID += Direction
                        If Main.CurLevelID < 0 Then
                            Direction = 1
                            Main.CurLevelID = 0
                        End If
                    Loop
                End If
                ' Runs in both branches, so the -1 sentinel is passed on as well.
                Main.SetCurLevel(Main.CurLevelID)
                Main.UpdateLevelLabel()
            End Sub

            ''' <summary>
            ''' One shared settings object is enough, because its properties read Main live.
            ''' </summary>
            Private _Settings As New StdViewSettings
            Public ReadOnly Property Settings As Interop.IAbiatharCoreViewSettings Implements Interop.IViewState.Settings
                Get
                    Return _Settings
                End Get
            End Property


            ''' <summary>
            ''' Returns the first render plane of the level whose PlaneName equals the argument, or
            ''' Nothing if none does.
            ''' </summary>
            Public Function GetPlane(ByVal PlaneName As String, ByVal LevelID As Byte) As Interop.ILevelRenderPlane Implements Interop.IViewState.GetPlane
                For Each Plane In Main.LevelViewStates(LevelID).Planes
                    If Plane.PlaneName = PlaneName Then
                        Return Plane
                    End If
                Next
                Return Nothing
            End Function

            ''' <summary>
            ''' Same lookup as GetPlane, but over the render planes Main keeps for the given
            ''' tileset.
            ''' </summary>
            Public Function GetTilePlane(ByVal PlaneName As String, ByVal Tileset As Interop.Tileset) As Interop.ITilesetRenderPlane Implements Interop.IViewState.GetTilePlane
                For Each ViewPlane In Main.TileViewStates(Tileset)
                    If ViewPlane.PlaneName = PlaneName Then
                        Return ViewPlane
                    End If
                Next
                Return Nothing
            End Function
        End Class

        ''' <summary>
        ''' Builds GalaxyLevel objects and wraps them. None of these methods adds the level to
        ''' Main.Levels, so the result is unattached until something like ReplaceLevel stores it.
        ''' </summary>
        Public Class LevelGenerator
            Implements Interop.ILevelGenerator

            ''' <summary>
            ''' Only Name and Signature are copied from the source. The size comes from the
            ''' arguments, and no tile data is carried over.
            ''' </summary>
            Public Function NewFromMetadata(ByVal Width As UShort, ByVal Height As UShort, ByVal MetadataSource As Interop.IAbiatharLevelWrapper) As Interop.IAbiatharLevelWrapper Implements Interop.ILevelGenerator.NewFromMetadata
                Dim NewLevel As New GalaxyLevel(Width, Height)
                With NewLevel
                    .Name = MetadataSource.Name
                    .Sig = MetadataSource.Signature
                End With
                Return New LevelWrapper(NewLevel)
            End Function

            ''' <summary>
            ''' Like NewFromMetadata, but the size is also taken from the source, giving a blank
            ''' level with the same dimensions and identity fields.
            ''' </summary>
            Public Function NewFromProps(ByVal PropertySource As Interop.IAbiatharLevelWrapper) As Interop.IAbiatharLevelWrapper Implements Interop.ILevelGenerator.NewFromProps
                Dim NewLevel As New GalaxyLevel(PropertySource.Width, PropertySource.Height)
                With NewLevel
                    .Name = PropertySource.Name
                    .Sig = PropertySource.Signature
                End With
                Return New LevelWrapper(NewLevel)
            End Function

            Public Function NewLevel(ByVal Width As UShort, ByVal Height As UShort, Optional ByVal Name As String = "") As Interop.IAbiatharLevelWrapper Implements Interop.ILevelGenerator.NewLevel
                Dim Result As New GalaxyLevel(Width, Height)
                Result.Name = Name
                Return New LevelWrapper(Result)
            End Function
        End Class

        ''' <summary>
        ''' Describes the grid layout of one tileset palette. Every value is computed on each access
        ''' from Main's current graphics and viewer size, so it follows window resizes and tileset
        ''' changes.
        ''' </summary>
        Public Class TilePaletteWrapper
            Implements Interop.IAbiatharTilesetViewWrapper

            Public Sub New(ByVal ID As Interop.Tileset)
                Rep = ID
            End Sub
            Private Rep As Interop.Tileset

            Public ReadOnly Property Height As UShort Implements Interop.IAbiatharTilesetViewWrapper.Height
                Get
                    ' Rounds up so a partial last row still counts. For example, 100 tiles at
                    ' width 18 gives 100/18 ≈ 5.56, so 6 rows.
                    Return Math.Ceiling(TileCount / Width)
                End Get
            End Property

            Public ReadOnly Property TileCount As UShort Implements Interop.IAbiatharTilesetViewWrapper.TileCount
                Get
                    ' The mask tiles list holds infoplane tiles first and foreground tiles after
                    ' them, split at LastKnownInfoplane. For example, with 500 mask tiles and a
                    ' split at 100, Infoplane counts 100, Foreground 400 and CombineFI 500.
                    Select Case Rep
                        Case Interop.Tileset.Background
                            Return Main.Graphics.Tiles.Count
                        Case Interop.Tileset.Foreground
                            Return Main.Graphics.MaskTiles.Count - Main.LastKnownInfoplane
                        Case Interop.Tileset.Infoplane
                            Return Main.LastKnownInfoplane
                        Case Interop.Tileset.CombineFI
                            Return Main.Graphics.MaskTiles.Count
                        Case Else
                            Return 0
                    End Select
                End Get
            End Property

            Public ReadOnly Property TileIDAt(ByVal X As UShort, ByVal Y As UShort) As UShort? Implements Interop.IAbiatharTilesetViewWrapper.TileIDAt
                Get
                    ' Maps a grid cell to a tile ID in row-major order, and returns Nothing
                    ' outside the grid or past the last tile.
                    Dim RealWidth As UShort = Width
                    Dim RealHeight As UShort = Height
                    Dim TID As UShort
                    If X >= RealWidth Or Y >= RealHeight Or X < 0 Or Y < 0 Then
                        Return Nothing
                    Else
                        TID = (Y * RealWidth) + X
                        If TID >= TileCount Then
                            Return Nothing
                        End If
                        ' Foreground palette positions start after the infoplane tiles, so they
                        ' are shifted back into mask-tile numbering. For example, X=3, Y=2 at
                        ' width 18 gives 39, and with a split at 100 that becomes 139.
                        If Rep = Interop.Tileset.Foreground Then
                            Return TID + Main.LastKnownInfoplane
                        End If
                        Return TID
                    End If
                End Get
            End Property

            ''' <summary>
            ''' Inverse of TileIDAt. A foreground ID below the infoplane split is not in the
            ''' foreground palette, so it gives Nothing. For example, 139 with a split at 100 and
            ''' width 18 becomes 39, which gives Y=2, X=3.
            ''' </summary>
            Public ReadOnly Property TilePos(ByVal Tile As UShort) As Point? Implements Interop.IAbiatharTilesetViewWrapper.TilePos
                Get
                    Dim RealWidth As UShort = Width
                    Dim RealHeight As UShort = Height
                    If Me.ID = Interop.Tileset.Foreground Then
                        If Tile < Main.LastKnownInfoplane Then
                            Return Nothing
                        End If
                        Tile -= Main.LastKnownInfoplane
                    End If
                    Dim Y As UShort = Math.Floor(Tile / RealWidth)
                    Dim X As UShort = Tile - (Y * RealWidth)
                    Return New Point(X, Y)
                End Get
            End Property

            ''' <summary>
            ''' The raw size of the backing list. Unlike TileCount, Foreground, Infoplane and
            ''' CombineFI all report the full mask tile count here.
            ''' </summary>
            Public ReadOnly Property TechnicalCount As UShort Implements Interop.IAbiatharTilesetViewWrapper.TechnicalCount
                Get
                    If Me.ID = Interop.Tileset.Background Then
                        Return Main.Graphics.Tiles.Count
                    End If
                    Return Main.Graphics.MaskTiles.Count
                End Get
            End Property


            ''' <summary>
            ''' A fixed 18 columns unless variable width is on. In that case the detached panel is
            ''' divided into 16-pixel cells, and the main viewer uses the current PixelsPerTile. For
            ''' example, a 400-pixel panel gives 25 columns.
            ''' </summary>
            Public ReadOnly Property Width As UShort Implements Interop.IAbiatharTilesetViewWrapper.Width
                Get
                    If Main.HasDetachedTileset Then
                        Return IIf(Main.VariableTilesetWidth, Math.Floor(Main.PanelTiles.Width / 16), 18)
                    Else
                        Return IIf(Main.VariableTilesetWidth, Math.Floor(Main.StdViewer.Width / Main.PixelsPerTile), 18)
                    End If
                End Get
            End Property

            Public ReadOnly Property ID As Interop.Tileset Implements Interop.IAbiatharTilesetViewWrapper.ID
                Get
                    Return Rep
                End Get
            End Property

            ''' <summary>
            ''' The first mask-tile index shown by this palette, which matches the shift that
            ''' TileIDAt and TilePos apply.
            ''' </summary>
            Public ReadOnly Property ViewStart As UShort Implements Interop.IAbiatharTilesetViewWrapper.ViewStart
                Get
                    If Me.ID = Interop.Tileset.Foreground Then
                        Return Main.LastKnownInfoplane
                    Else
                        Return 0
                    End If
                End Get
            End Property

            ''' <summary>
            ''' The combined palette covers planes 1 and 2. Every other tileset compares the plane
            ''' number directly with its own numeric enum value.
            ''' </summary>
            Public Function Includes(ByVal Plane As Byte) As Boolean Implements Interop.IAbiatharTilesetViewWrapper.Includes
                If Rep = Abiathar.Interop.Tileset.CombineFI Then
                    Return Rep = Interop.Tileset.CombineFI And Plane > 0 And Plane < 3
                Else
                    Return Plane = Rep
                End If
            End Function
        End Class

        ''' <summary>
        ''' Converts per-tile properties to and from the single packed integers plugins work with,
        ''' using the Interop helpers. Both setters refuse to write when the file's metamap is not
        ''' editable.
        ''' </summary>
        Public Class TileinfoRegistry
            Implements Interop.ITileinfoRegistry

            Public Property BackgroundTileProp(ByVal ID As UShort) As UShort Implements Interop.ITileinfoRegistry.BackgroundTileProp
                Get
                    With Main.TileInfo.BackTiles(ID)
                        ' Packs the background tile's animation offset and time into one UShort.
                        Return Interop.PropertyAssemblyHelper.AssembleBackgroundProperty(.AnimOffset, .AnimTime)
                    End With
                End Get
                Set(ByVal value As UShort)
                    ' Checked before anything is written, so a refused set leaves the tile
                    ' untouched.
                    If Not EditableTileinfo Then
                        Throw New InvalidOperationException("Tileinfo editing is disabled")
                    End If
                    With Main.TileInfo.BackTiles(ID)
                        .AnimOffset = Interop.BackgroundAnimHelper.AnimOffset(value)
                        .AnimTime = Interop.BackgroundAnimHelper.AnimTime(value)
                    End With
                End Set
            End Property


            ''' <summary>
            ''' Packs eight foreground fields (the solid sides, top, bottom, special effect,
            ''' foreground flag and animation) into one ULong. The setter unpacks the same value
            ''' field by field with TileinfoHelper.
            ''' </summary>
            Public Property ForegroundTileProp(ByVal ID As UShort) As ULong Implements Interop.ITileinfoRegistry.ForegroundTileProp
                Get
                    With Main.TileInfo.ForeTiles(ID)
                        Return Interop.PropertyAssemblyHelper.AssembleForegroundProperty(.SolidRight, .SolidLeft, .Top, .Bottom, .Special, .IsForeground, .AnimOffset, .AnimTime)
                    End With
                End Get
                Set(ByVal value As ULong)
                    If Not EditableTileinfo Then
                        Throw New InvalidOperationException("Tileinfo editing is disabled")
                    End If
                    With Main.TileInfo.ForeTiles(ID)
                        .AnimOffset = Interop.TileinfoHelper.AnimOffset(value)
                        .AnimTime = Interop.TileinfoHelper.AnimTime(value)
                        .Bottom = Interop.TileinfoHelper.BottomProperty(value)
                        .IsForeground = Interop.TileinfoHelper.IsForeground(value)
                        .SolidLeft = Interop.TileinfoHelper.SolidLeft(value)
                        .SolidRight = Interop.TileinfoHelper.SolidRight(value)
                        .Special = Interop.TileinfoHelper.SpecialEffect(value)
                        .Top = Interop.TileinfoHelper.TopProperty(value)
                    End With
                End Set
            End Property

            Public ReadOnly Property EditableTileinfo As Boolean Implements Interop.ITileinfoRegistry.EditableTileinfo
                Get
                    Return Main.AbiatharFile.Metamap.Editable
                End Get
            End Property
        End Class

        ''' <summary>
        ''' A hard abort, or the no-persist setting, clears the tool slot. Otherwise the same tool
        ''' is set again, which keeps it selected while still passing True through to Main's setter.
        ''' </summary>
        Public Sub CancelTool(ByVal TileTool As Boolean, ByVal HardAbort As Boolean) Implements Interop.IAbiatharState.CancelTool
            If Not TileTool Then
                If HardAbort Or Main.ToolsNoPersist Then
                    Main.SetCurTool(Nothing, True)
                Else
                    Main.SetCurTool(CurTool, True)
                End If
            Else
                If HardAbort Or Main.ToolsNoPersist Then
                    Main.SetCurTileTool(Nothing, True)
                Else
                    Main.SetCurTileTool(CurTileTool, True)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Both stacks are emptied together, so no redo entry outlives the undo history it came
        ''' from.
        ''' </summary>
        Public Sub ClearUndoStack() Implements Interop.IAbiatharState.ClearUndoStack
            Main.UndoStack.Clear()
            Main.RedoStack.Clear()
        End Sub

        ''' <summary>
        ''' A new wrapper is created on every read, so two reads give different wrapper objects
        ''' around the same level.
        ''' </summary>
        Public ReadOnly Property CurLevel As Interop.IAbiatharLevelWrapper Implements Interop.IAbiatharState.CurLevel
            Get
                Return New LevelWrapper(Main.CurLevel)
            End Get
        End Property

        Public ReadOnly Property CurLevelID As Byte Implements Interop.IAbiatharState.CurLevelID
            Get
                Return Main.CurLevelID
            End Get
        End Property

        ''' <summary>
        ''' Drops only the drawing state. The level itself stays in Main.Levels until removed
        ''' separately.
        ''' </summary>
        Public Sub DestroyLevelViewState(ByVal ID As Byte) Implements Interop.IAbiatharState.DestroyLevelViewState
            Main.LevelViewStates.Remove(ID)
        End Sub

        ''' <summary>
        ''' Fast mode is simply undo being disabled. PushUndoStack checks it before recording
        ''' anything.
        ''' </summary>
        Public ReadOnly Property FastMode As Boolean Implements Interop.IAbiatharState.FastMode
            Get
                Return Main.DisableUndo
            End Get
        End Property

        ''' <summary>
        ''' Builds surfaces from the level already stored under ID, so the level must be in
        ''' Main.Levels.Levels first.
        ''' </summary>
        Public Sub InitializeLevelViewState(ByVal ID As Byte) Implements Interop.IAbiatharState.InitializeLevelViewState
            Main.InitializeLevelDrawingSurfaces(Main.Levels.Levels(ID), ID)
        End Sub

        Public ReadOnly Property LevelGen As Interop.ILevelGenerator Implements Interop.IAbiatharState.LevelGen
            Get
                Return _LevelGen
            End Get
        End Property
        Private _LevelGen As New LevelGenerator

        Public ReadOnly Property Levels As Interop.IAbiatharLevelSetWrapper Implements Interop.IAbiatharState.Levels
            Get
                Return New LevelSetWrapper(Main.Levels)
            End Get
        End Property

        Public Sub MarkChangesMade() Implements Interop.IAbiatharState.MarkChangesMade
            Main.ChangesMade = True
        End Sub

        Public ReadOnly Property PlaneStates As Byte() Implements Interop.IAbiatharState.PlaneStates
            Get
                Return Main.PlaneStates
            End Get
        End Property

        ''' <summary>
        ''' Recording a new action makes the redo history invalid, so it is cleared. In fast mode
        ''' the action is discarded and neither stack changes.
        ''' </summary>
        Public Sub PushUndoStack(ByVal Act As Interop.IUndoableAction) Implements Interop.IAbiatharState.PushUndoStack
            If Not FastMode Then
                Main.UndoStack.Push(Act)
                Main.RedoStack.Clear()
            End If
        End Sub

        ''' <summary>
        ''' The order matters here. The scroll offsets are saved before the old view state is
        ''' removed, the new level is stored before its surfaces are built from it, and the offsets
        ''' are restored only once the new view state exists. NewLevel must be a LevelWrapper, or
        ''' DirectCast throws InvalidCastException.
        ''' </summary>
        Public Sub ReplaceLevel(ByVal ID As Byte, ByVal NewLevel As Interop.IAbiatharLevelWrapper) Implements Interop.IAbiatharState.ReplaceLevel
            Dim OffsetX As Integer = Main.LevelViewStates(ID).OffsetX
            Dim OffsetY As Integer = Main.LevelViewStates(ID).OffsetY
            Main.Levels.Levels.Remove(ID)
            Main.LevelViewStates.Remove(ID)
            Main.Levels.Levels.Add(ID, DirectCast(NewLevel, LevelWrapper).GalaxyLevel)
            Main.InitializeLevelDrawingSurfaces(DirectCast(NewLevel, LevelWrapper).GalaxyLevel, ID)
            Main.LevelViewStates(ID).OffsetX = OffsetX
            Main.LevelViewStates(ID).OffsetY = OffsetY
            Main.UpdateLevelLabel()
            Main.UpdateLevelsList()
            ' The current tool is passed back to Main's setter after the level under it has been
            ' swapped out.
            If Main.CurTool IsNot Nothing Then
                Main.SetCurTool(Main.CurTool, False)
            End If
        End Sub

        Public ReadOnly Property SelTiles As UShort() Implements Interop.IAbiatharState.SelTiles
            Get
                Return Main.SelTile
            End Get
        End Property

        Public ReadOnly Property ViewState As Interop.IViewState Implements Interop.IAbiatharState.ViewState
            Get
                Return _ViewState
            End Get
        End Property
        Private _ViewState As New ViewStateGenerator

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

        ''' <summary>
        ''' The file's per-name configuration dictionary, taken from the loaded AbiatharFile.
        ''' </summary>
        Public ReadOnly Property FileConfig As Dictionary(Of String, Interop.BriberiaConfig) Implements Interop.IAbiatharState.FileConfig
            Get
                Return Main.AbiatharFile.Config
            End Get
        End Property

        Public ReadOnly Property TileinfoAccessor As Interop.ITileinfoRegistry Implements Interop.IAbiatharState.TileinfoAccessor
            Get
                Return _Tileinfo
            End Get
        End Property
        Private _Tileinfo As New TileinfoRegistry

        ''' <summary>
        ''' Applies the same Foreground-to-CombineFI mapping as ShowingTileset. The wrapper holds
        ''' only the ID, so its geometry stays live even though a new one is built each time.
        ''' </summary>
        Public ReadOnly Property CurTileset As Interop.IAbiatharTilesetViewWrapper Implements Interop.IAbiatharState.CurTileset
            Get
                Dim ID As Interop.Tileset = Main.ShowTileset
                If ID = Interop.Tileset.Foreground And Main.CombineInfoplane Then
                    ID = Interop.Tileset.CombineFI
                End If
                Return New TilePaletteWrapper(ID)
            End Get
        End Property

        Public ReadOnly Property TilePalette(ByVal ID As Interop.Tileset) As Interop.IAbiatharTilesetViewWrapper Implements Interop.IAbiatharState.TilePalette
            Get
                Return New TilePaletteWrapper(ID)
            End Get
        End Property

        ''' <summary>
        ''' Pushes the newly selected tile for Plane to every render plane of every tileset view,
        ''' then repaints only when a tileset is actually visible.
        ''' </summary>
        Public Sub NotifySelTileChange(ByVal Plane As Byte) Implements Interop.IAbiatharState.NotifySelTileChange
            For Each View In Main.TileViewStates
                For Each Pl In View.Value
                    Pl.UpdateSelectedTile(Plane, Main.SelTile(Plane))
                Next
            Next
            If Main.HasDetachedTileset Or Main.ShowingTileset Then
                Main.Repaint(True, False)
            End If
        End Sub

        ''' <summary>
        ''' Routes the tool to the tile-tool or level-tool slot. Unlike CancelTool, it never falls
        ''' back to the current tool.
        ''' </summary>
        Public Sub SetTool(ByVal TileTool As Boolean, ByVal ToolObj As Interop.IAbiatharTool) Implements Interop.IAbiatharState.SetTool
            If TileTool Then
                Main.SetCurTileTool(ToolObj, True)
            Else
                Main.SetCurTool(ToolObj, True)
            End If
        End Sub

        ''' <summary>
        ''' Only planes reporting HasTileinfo for the changed plane are invalidated, in both level
        ''' and tileset views. No repaint is triggered here, so the caller must ask for one, for
        ''' example with RerenderViewer.
        ''' </summary>
        Public Sub NotifyTileinfoChange(ByVal Plane As Byte) Implements Interop.IAbiatharState.NotifyTileinfoChange
            For Each View In Main.LevelViewStates
                For Each Pl In View.Value.Planes.Where(Function(x) x.HasTileinfo(Plane))
                    Pl.MarkDirty()
                Next
            Next
            For Each View In Main.TileViewStates
                For Each Pl In View.Value.Where(Function(x) x.HasTileinfo(Plane))
                    Pl.MarkDirty()
                Next
            Next
        End Sub
    End Class

End Class
