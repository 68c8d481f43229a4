' Nested in Main.StateManager, these classes expose the editor's live state through interfaces.
' The view-state generator scrolls the current level so that a tile coordinate sits under the
' cursor. The tileinfo registry packs and unpacks background and foreground tile properties. The
' palette wrapper converts between tile IDs and palette grid cells for each tileset, and the UI
' state reports click and drag translation. They read shared Main state: the current level's view
' settings, the file configuration, LastKnownInfoplane and the infoplane bitmap. TileIDAt and
' TilePos act as inverses, and both shift foreground IDs by LastKnownInfoplane when no infoplane
' bitmap is loaded.
Imports Abiathar.Interop
Imports FMod
Imports FMod.BaseOps

Partial Public Class Main
    Inherits Form

#Region "Wireup State Tracker"

    Partial Public Class StateManager
        Implements IAbiatharState

        Partial Public Class ViewStateGenerator
            Implements IViewState

            ''' <summary>
            ''' Sets the level offsets so that tile (X, Y) lands on the screen tile under the
            ''' cursor. If the cursor is outside the viewer, it uses the viewer's centre instead. It
            ''' then lets LockViewWindow constrain the offsets, warns the user if they moved, and
            ''' redraws.
            ''' </summary>
            Public Sub ZipToPoint(X As Integer, Y As Integer, StoreAsLast As Boolean) Implements IViewState.ZipToPoint
                Dim LevelView As LevelViewSettings = LevelViewStates(Main.CurLevelID)
                ' With a detached tileset the level has its own panel, so the cursor is measured
                ' against that panel rather than the standard viewer.
                Dim ReferenceViewer As BufferedPanel = If(HasDetachedTileset,
                    Main.PanelLevelView,
                    Main.StdViewer)
                Dim ReferencePoint As Point
                Dim ScreenPos As Point = ReferenceViewer.PointToClient(MousePosition)
                If ReferenceViewer.ClientRectangle.Contains(ScreenPos) Then
                    ReferencePoint = ScreenPos
                Else 'Use centre of view
                    ' Width / 2 is floating division here, so an odd width is rounded when
                    ' converted to the Point's integer coordinates.
                    ReferencePoint = New Point(ReferenceViewer.Width / 2, ReferenceViewer.Height / 2)
                End If
                ' Offset plus tile coordinate gives the screen tile. For example, a cursor at 100
                ' px with 16 pixels per tile gives Floor(6.25) = 6, so X = 20 yields OffsetX =
                ' -14, and 20 + (-14) = 6.
                Dim RealX As Integer = -X + Math.Floor(ReferencePoint.X / Main.PixelsPerTile)
                Dim RealY As Integer = -Y + Math.Floor(ReferencePoint.Y / Main.PixelsPerTile)
                LevelView.OffsetX = RealX
                LevelView.OffsetY = RealY
                ' Any change LockViewWindow makes to the offsets just set is caught by the
                ' comparison below, which then shows the warning.
                Main.LockViewWindow()
                If Not (CInt(LevelView.OffsetX) = RealX) Or Not (CInt(LevelView.OffsetY) = RealY) Then _
                    MsgBox("Cannot place the target coordinate under the cursor because free scrolling is " &
                            "not enabled.",
                            MsgBoxStyle.Exclamation)
                RerenderViewer()
                RefreshMouse()
                ' Only when requested, the target is written back as "X, Y" into the zip dialog's
                ' coordinate box.
                If StoreAsLast Then ZipToSpot.TextCoords.Text = CStr(X) & ", " & CStr(Y)
            End Sub
        End Class

        Public Class TileinfoRegistry
            Implements ITileinfoRegistry

            ''' <summary>
            ''' IDs past the end of BackTiles read as 0 and are ignored on write. When SwapFields is
            ''' set, AnimTime and AnimOffset trade places, with sign conversions because one field
            ''' is signed and the other unsigned.
            ''' </summary>
            Public Property BackgroundTileProp(ID As UInt16) As UInt16 Implements ITileinfoRegistry.BackgroundTileProp
                Get
                    If Not TileInfo.BackTiles.Count > ID Then Return 0
                    Dim Tile As GalaxyBackTile = TileInfo.BackTiles(ID)
                    If BackgroundAnimHelper.SwapFields Then
                        Return PropertyAssemblyHelper.AssembleBackgroundProperty(
                            ByteToSByte(Tile.AnimTime),
                            SByteToByte(Tile.AnimOffset))
                    Else
                        Return PropertyAssemblyHelper.AssembleBackgroundProperty(
                            Tile.AnimOffset,
                            Tile.AnimTime)
                    End If
                End Get
                Set(value As UInt16)
                    ' The editability check comes before the range check, so a write throws
                    ' whenever editing is disabled, even for an out-of-range ID.
                    If Not EditableTileinfo Then Throw New InvalidOperationException(
                        "Tileinfo editing is disabled")
                    If Not TileInfo.BackTiles.Count > ID Then Exit Property
                    Dim Tile As GalaxyBackTile = TileInfo.BackTiles(ID)
                    ' The setter mirrors the getter's field swap and sign conversions, so a value
                    ' read and then written back round-trips unchanged.
                    If BackgroundAnimHelper.SwapFields Then
                        Tile.AnimOffset = ByteToSByte(BackgroundAnimHelper.AnimTime(value))
                        Tile.AnimTime = SByteToByte(BackgroundAnimHelper.AnimOffset(value))
                    Else
                        Tile.AnimOffset = BackgroundAnimHelper.AnimOffset(value)
                        Tile.AnimTime = BackgroundAnimHelper.AnimTime(value)
                    End If
                End Set
            End Property

            ''' <summary>
            ''' All eight foreground fields, from the four edges to the animation fields, are packed
            ''' into a single UInt64. The setter unpacks each one with TileinfoHelper.
            ''' </summary>
            Public Property ForegroundTileProp(ID As UInt16) As UInt64 Implements ITileinfoRegistry.ForegroundTileProp
                Get
                    If Not TileInfo.ForeTiles.Count > ID Then Return 0
                    Dim Tile As GalaxyForeTile = TileInfo.ForeTiles(ID)
                    Return PropertyAssemblyHelper.AssembleForegroundProperty(
                        Tile.Right, Tile.Left, Tile.Top, Tile.Bottom, Tile.Special,
                        Tile.IsForeground, Tile.AnimOffset, Tile.AnimTime)
                End Get
                Set(value As UInt64)
                    If Not EditableTileinfo Then Throw New InvalidOperationException(
                        "Tileinfo editing is disabled")
                    If Not TileInfo.ForeTiles.Count > ID Then Exit Property
                    Dim Tile As GalaxyForeTile = TileInfo.ForeTiles(ID)
                    Tile.AnimOffset = TileinfoHelper.AnimOffset(value)
                    Tile.AnimTime = TileinfoHelper.AnimTime(value)
                    Tile.Bottom = TileinfoHelper.BottomProperty(value)
                    Tile.IsForeground = TileinfoHelper.IsForeground(value)
                    Tile.Left = TileinfoHelper.LeftProperty(value)
                    Tile.Right = TileinfoHelper.RightProperty(value)
                    Tile.Special = TileinfoHelper.SpecialEffect(value)
                    Tile.Top = TileinfoHelper.TopProperty(value)
                    ' The cached overlay for this tile is deleted so the property plane redraws it
                    ' with the new values.
                    PropertyRenderPlane.DeleteTileCacheOverlay(ID)
                End Set
            End Property

            ''' <summary>
            ''' Writes are allowed only when tileinfo is in use and was not loaded in memory. Both
            ''' setters above enforce this.
            ''' </summary>
            Public ReadOnly Property EditableTileinfo As Boolean Implements ITileinfoRegistry.EditableTileinfo
                Get
                    Return Main.FileConfig.TileInfoLoader.UseTileinfo _
                        And Not Main.FileConfig.TileInfoLoader.InMemory
                End Get
            End Property
        End Class

        Public Class TilePaletteWrapper
            Implements IAbiatharTilesetViewWrapper

            ''' <summary>
            ''' Fixed at construction; every property below branches on this tileset.
            ''' </summary>
            Private ReadOnly Rep As Tileset

            Public Sub New(ID As Tileset)
                Rep = ID
            End Sub

            Public ReadOnly Property Height As UInt16 _
            Implements IAbiatharTilesetViewWrapper.Height

                Get
                    ' The row count rounds up so a partial last row is included. For example, 100
                    ' tiles at width 18 gives Ceiling(5.56) = 6 rows.
                    Return Math.Ceiling(TileCount / Width)
                End Get
            End Property

            Public ReadOnly Property TileCount As UInt16 _
            Implements IAbiatharTilesetViewWrapper.TileCount

                Get
                    Select Case Rep
                        Case Tileset.Background : Return Main.FileConfig.EgaSettings.BackTileCount
                        Case Tileset.Foreground
                            Dim ParentCount As Integer = Main.FileConfig.EgaSettings.ForeTileCount
                            Dim ExclusionCount As Integer
                            ' Without an infoplane bitmap, the first LastKnownInfoplane foreground
                            ' tiles are left out of the foreground palette. The Infoplane case
                            ' reports that same number as its count.
                            If Graphics.InfoplaneBmp Is Nothing _
                                Then ExclusionCount = LastKnownInfoplane _
                                Else ExclusionCount = 0
                            Return ParentCount - ExclusionCount
                        Case Tileset.Infoplane : Return LastKnownInfoplane
                        ' The combined palette counts every foreground tile, with no exclusion.
                        Case Tileset.ForegroundInfo : Return Main.FileConfig.EgaSettings.ForeTileCount
                        Case Else : Return 0
                    End Select
                End Get
            End Property

            Public ReadOnly Property TileIDAt(
            X As UInt16, Y As UInt16) As UInt16? Implements IAbiatharTilesetViewWrapper.TileIDAt

                Get
                    Dim Breadth As UInt16 = Width
                    Dim Length As UInt16 = Height

                    If X >= Breadth Or Y >= Length Or X < 0 Or Y < 0 Then Return Nothing

                    ' Grid cells are numbered row-major. For example, at width 18 the cell (3, 2)
                    ' is index 39. Cells in the unfilled part of the last row fail the TileCount
                    ' check that follows.
                    Dim RealIndex As UInt16 = (Y * Breadth) + X

                    If RealIndex >= TileCount Then Return Nothing

                    ' This shifts past the excluded infoplane tiles. For example, with
                    ' LastKnownInfoplane = 50, index 39 becomes tile ID 89.
                    If Rep = Tileset.Foreground And Graphics.InfoplaneBmp Is Nothing _
                    Then Return RealIndex + LastKnownInfoplane _
                    Else Return RealIndex
                End Get
            End Property

            Public ReadOnly Property Width As UInt16 Implements IAbiatharTilesetViewWrapper.Width
                Get
                    ' The palette has a fixed 18 columns unless variable width is on. In that case
                    ' it uses as many whole tiles as fit across StdViewer at the tileset zoom.
                    If Not VariableTilesetWidth _
                    Then Return 18 _
                    Else Return Math.Floor(Main.StdViewer.Width / Main.TlsPixelsPerTile)
                End Get
            End Property

            Public ReadOnly Property ID As Tileset Implements IAbiatharTilesetViewWrapper.ID
                Get
                    Return Rep
                End Get
            End Property

            Public Function Includes(Plane As Byte) As Boolean _
            Implements IAbiatharTilesetViewWrapper.Includes

                If Rep = Tileset.ForegroundInfo Then
                    ' The combined palette serves both planes 1 and 2. Every other palette
                    ' matches only the plane equal to its own value.
                    Return Rep = Tileset.ForegroundInfo And Plane > 0 And Plane < 3
                Else
                    Return Plane = Rep
                End If
            End Function

            Public ReadOnly Property TilePos(Tile As UInt16) As Point? _
            Implements IAbiatharTilesetViewWrapper.TilePos

                Get
                    ' This reverses TileIDAt. IDs below ViewStart or at or above the full tile
                    ' count have no cell. For example, with an offset of 50 and width 18, ID 89
                    ' becomes 39, giving Y = 2 and X = 3.
                    If Not Tile >= ViewStart Or Tile >= TechnicalCount Then Return Nothing

                    Dim Breadth As UInt16 = Width

                    If ID = Tileset.Foreground And Graphics.InfoplaneBmp Is Nothing _
                    Then If Tile >= Main.LastKnownInfoplane _
                    Then Tile -= Main.LastKnownInfoplane _
                    Else Return Nothing

                    Dim Y As UInt16 = Math.Floor(Tile / Breadth)
                    Dim X As UInt16 = Tile - (Y * Breadth)
                    Return New Point(X, Y)
                End Get
            End Property

            ''' <summary>
            ''' This is the underlying graphics count without any infoplane exclusion. Every tileset
            ''' other than Background, including Infoplane, uses the foreground count.
            ''' </summary>
            Public ReadOnly Property TechnicalCount As UInt16 _
            Implements IAbiatharTilesetViewWrapper.TechnicalCount

                Get
                    If ID = Tileset.Background _
                    Then Return Main.FileConfig.EgaSettings.BackTileCount _
                    Else Return Main.FileConfig.EgaSettings.ForeTileCount
                End Get
            End Property

            ''' <summary>
            ''' This is the first tile ID shown in the palette. It is nonzero only for the
            ''' foreground palette when the infoplane bitmap is absent.
            ''' </summary>
            Public ReadOnly Property ViewStart As UInt16 _
            Implements IAbiatharTilesetViewWrapper.ViewStart

                Get
                    If ID = Tileset.Foreground And Graphics.InfoplaneBmp Is Nothing _
                    Then Return LastKnownInfoplane _
                    Else Return 0
                End Get
            End Property

        End Class

        Public Class UiProcessState
            Implements IUiProcessingState

            Public ReadOnly Property TranslatedClick As Boolean _
            Implements IUiProcessingState.TranslatedClick

                Get
                    Return TranslatingClick
                End Get
            End Property

            ''' <summary>
            ''' This is always False when dragging is globally off. Otherwise it checks the
            ''' tile-tool mode or the general mode, and any value other than Deactivated counts as
            ''' active.
            ''' </summary>
            Public ReadOnly Property DragTranslationActive(TileTool As Boolean) As Boolean _
            Implements IUiProcessingState.DragTranslationActive

                Get
                    If Not GeneralConfig.UseDrag Then Return False
                    Dim Mode As ClickDragTranslationMode = If(TileTool,
                        DragClickTileMode, DragClickMode)
                    Return Mode <> ClickDragTranslationMode.Deactivated
                End Get
            End Property

        End Class

    End Class

#End Region

#Region "Property Declarations"

    ''' <summary>
    ''' Stored as a Byte, with Active as the zero default.
    ''' </summary>
    Public Enum PlaneState As Byte
        Hidden = 2
        Locked = 1
        Active = 0
    End Enum

#End Region

End Class
