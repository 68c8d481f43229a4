' Provides the editor's tileinfo property bridge, a translucent paste-preview render plane, and
' the standard level editing tools. Each tool works on the three level planes 0 to 2 through
' CurLevel.Data, and reads Response.PlaneStates and Response.SelTiles from the shared state. A
' plane state of 0 marks a plane the tools may write. An edit stores the new tile, marks the tile
' or whole plane dirty, calls MarkChangesMade, rerenders the viewer and pushes an undo object.
' Single-tile and paste tools build a stamp of per-plane tile arrays and hand it to the preview
' plane through the base tool's paste-plane helpers.
Option Strict On
Option Explicit On

Imports FMod
Imports Abiathar.Interop

Partial Public Class Main
    Inherits System.Windows.Forms.Form

    Partial Public Class StateManager
        Implements IAbiatharState

        ''' <summary>
        ''' Exposes Main.TileInfo as packed integer properties. Getters pack the tile fields with
        ''' PropertyAssemblyHelper, and setters unpack the same value with the helper classes.
        ''' Writes are refused unless the open file's metamap is editable.
        ''' </summary>
        Public Class TileinfoRegistry
            Implements ITileinfoRegistry

            ''' <summary>
            ''' The background property is a UShort that packs only the animation offset and the
            ''' animation time of the background tile at ID.
            ''' </summary>
            Public Property BackgroundTileProp(ByVal ID As UShort) As UShort Implements ITileinfoRegistry.BackgroundTileProp
                Get
                    With Main.TileInfo.BackTiles(ID)
                        Return PropertyAssemblyHelper.AssembleBackgroundProperty(.AnimOffset, .AnimTime)
                    End With
                End Get
                Set(ByVal value As UShort)
                    ' Setting a property while editing is off throws instead of silently ignoring
                    ' the value, so callers should test EditableTileinfo first.
                    If Not EditableTileinfo Then
                        Throw New InvalidOperationException("Tileinfo editing is disabled")
                    Else
                        With Main.TileInfo.BackTiles(ID)
                            .AnimOffset = BackgroundAnimHelper.AnimOffset(value)
                            .AnimTime = BackgroundAnimHelper.AnimTime(value)
                        End With
                    End If
                End Set
            End Property

            ''' <summary>
            ''' The foreground property packs the right and left solidity, top, bottom, special
            ''' effect, foreground flag and animation fields into one ULong.
            ''' </summary>
            Public Property ForegroundTileProp(ByVal ID As UShort) As ULong Implements ITileinfoRegistry.ForegroundTileProp
                Get
                    Dim Tile As GalaxyForeTile = Main.TileInfo.ForeTiles(ID)
                    ' Top, Bottom and Special are enums, narrowed to Byte for packing. The
                    ' animation fields are read through the GalaxyBackTile view of the same tile.
                    Return PropertyAssemblyHelper.AssembleForegroundProperty(Tile.SolidRight, Tile.SolidLeft, CByte(Tile.Top), CByte(Tile.Bottom), CByte(Tile.Special), Tile.IsForeground, CType(Tile, GalaxyBackTile).AnimOffset, CType(Tile, GalaxyBackTile).AnimTime)
                End Get
                Set(ByVal value As ULong)
                    If Not EditableTileinfo Then
                        Throw New InvalidOperationException("Tileinfo editing is disabled")
                    Else
                        ' Each field is unpacked from the one packed value, mirroring the getter,
                        ' so a value read with the getter and written back leaves the tile
                        ' unchanged.
                        Dim Tile As GalaxyForeTile = Main.TileInfo.ForeTiles(ID)
                        CType(Tile, GalaxyBackTile).AnimOffset = TileinfoHelper.AnimOffset(value)
                        CType(Tile, GalaxyBackTile).AnimTime = TileinfoHelper.AnimTime(value)
                        Tile.Bottom = CType(TileinfoHelper.BottomProperty(value), GalaxyTileBottom)
                        Tile.IsForeground = TileinfoHelper.IsForeground(value)
                        Tile.SolidLeft = TileinfoHelper.SolidLeft(value)
                        Tile.SolidRight = TileinfoHelper.SolidRight(value)
                        Tile.Special = CType(TileinfoHelper.SpecialEffect(value), GalaxyTileProps)
                        Tile.Top = CType(TileinfoHelper.TopProperty(value), GalaxyTileTop)
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Editability follows the Metamap.Editable flag of the currently open file, so it can
            ''' change when another file is loaded.
            ''' </summary>
            Public ReadOnly Property EditableTileinfo() As Boolean Implements ITileinfoRegistry.EditableTileinfo
                Get
                    Return Main.AbiatharFile.Metamap.Editable
                End Get
            End Property

        End Class

    End Class

End Class

''' <summary>
''' A render plane that draws the current stamp over the level, half-transparent by default, with
''' its upper-left tile at ULCorner. It starts hidden and is not bound to any real level plane.
''' </summary>
Public Class PastePreviewRenderPlane
    Inherits AbiatharStandardRenderPlane
    Implements ILevelRenderPlane

    ''' <summary>
    ''' The plane is created with zero size, marked not rendered and hidden, so nothing is drawn
    ''' until a tool shows it.
    ''' </summary>
    Public Sub New(ByVal Name As String)
        MyBase.New(Name, 0, 0)
        Rendered = False
        Me.Visible = False
    End Sub

    Public ReadOnly Property LevelPlane() As Byte Implements ILevelRenderPlane.LevelPlane
        Get
            ' 255 lies outside the plane indexes 0 to 2 used by the tools, so this plane never
            ' stands for a real level plane.
            Return 255
        End Get
    End Property

    Public Sub SetRenderLevel(ByVal Level As IAbiatharLevelWrapper) Implements ILevelRenderPlane.SetRenderLevel
        CurLevel = Level
    End Sub

    'Never concerned with tile updates
    Public Function UpdateTile(ByVal X As UShort, ByVal Y As UShort, ByVal NewTile As UShort, ByVal OldTile As UShort) As Boolean Implements ILevelRenderPlane.UpdateTile
        Return False
    End Function

    Public Overrides ReadOnly Property RenderNow() As Boolean
        Get
            ' Drawing is skipped while the plane is hidden or while the state is in fast mode.
            Return Visible And Not State.FastMode
        End Get
    End Property

    ''' <summary>
    ''' Builds a transparent bitmap covering the whole level at 16 pixels per tile, then draws the
    ''' cached stamp at ULCorner scaled to pixels. For example, ULCorner (3, 2) places the stamp at
    ''' pixel (48, 32). The old bitmap is disposed first so that repeated renders do not pile up GDI
    ''' bitmaps.
    ''' </summary>
    Public Overrides Sub Render()
        If StaticImage IsNot Nothing Then StaticImage.Dispose()
        StaticImage = New Bitmap(CurLevel.Width * 16, CurLevel.Height * 16)
        'Draw the cache
        If CacheStamp IsNot Nothing Then
            Using G As Graphics = Graphics.FromImage(StaticImage)
                G.DrawImage(CacheStamp, New Point(ULCorner.X * 16, ULCorner.Y * 16))
            End Using
        End If
        ' Setting Rendered makes NeedsUpdate false until something clears it again.
        Rendered = True
    End Sub

    ''' <summary>
    ''' Pre-drawn image of the stamp, or Nothing when the stamp has no layers; Render reuses it on
    ''' every redraw.
    ''' </summary>
    Private CacheStamp As Bitmap
    ''' <summary>
    ''' The size comes from the first non-null stamp layer, and the drawing loops then read every
    ''' non-null layer with that size, so each layer must be at least that large. A 3 by 2 stamp
    ''' gives a 48 by 32 pixel cache.
    ''' </summary>
    Public Sub RenderCacheStamp()
        'Blocks in the stamp have variable size, unfortuneately
        Dim StampWidth, StampHeight As UShort
        Dim DimensionSet As Boolean = False
        ' The previous cache is disposed before any new bitmap is made, even when the stamp turns
        ' out to be empty.
        If CacheStamp IsNot Nothing Then CacheStamp.Dispose()
        If Stamp IsNot Nothing Then
            For n As Integer = 0 To 2
                If Stamp(n) IsNot Nothing Then
                    StampWidth = CUShort(Stamp(n).GetLength(0))
                    StampHeight = CUShort(Stamp(n).GetLength(1))
                    'render the static image
                    CacheStamp = New Bitmap(StampWidth * 16, StampHeight * 16)
                    DimensionSet = True
                    Exit For
                End If
            Next
        End If
        ' With no stamp, or with all three layers Nothing, the cache stays Nothing and Render
        ' draws only the empty level-sized bitmap.
        If Not DimensionSet Then
            CacheStamp = Nothing
            Exit Sub
        End If

        'Okay, we've set up the cache image
        Dim Viewer As Interop.IViewState = State.ViewState
        Using G As Graphics = Graphics.FromImage(CacheStamp)
            'Use translucent
            Using SAttr As New System.Drawing.Imaging.ImageAttributes
                Dim TMatrix As New System.Drawing.Imaging.ColorMatrix
                ' A new ColorMatrix is the identity, and Matrix33 scales alpha, so 0.5 draws each
                ' tile at half opacity and leaves the colours alone.
                TMatrix.Matrix33 = 0.5!
                ' In opaque mode the attributes carry no colour matrix, so tiles are drawn
                ' unchanged.
                If Not UseOpaque Then
                    SAttr.SetColorMatrix(TMatrix)
                End If
                ' Layers are drawn in order 0, 1, 2, so higher planes cover lower ones inside the
                ' preview.
                For n As Integer = 0 To 2
                    If Stamp(n) IsNot Nothing Then
                        ' The loops are 1-based and subtract 1 for the array index. Each tile
                        ' image is drawn from its 16 by 16 source rectangle into its own 16 by 16
                        ' slot.
                        For y As Integer = 1 To StampHeight
                            For x As Integer = 1 To StampWidth
                                G.DrawImage(Viewer.GetTileImage(CByte(n), Stamp(n)(x - 1, y - 1)), New Rectangle((x - 1) * 16, (y - 1) * 16, 16, 16), _
                                            0, 0, 16, 16, GraphicsUnit.Pixel, SAttr)
                            Next
                        Next
                    End If
                Next
            End Using
        End Using
    End Sub

    Public Overrides ReadOnly Property NeedsUpdate() As Boolean
        Get
            Return Not Rendered
        End Get
    End Property

    Private UseOpaque As Boolean
    ''' <summary>
    ''' The opaque setting is read only here, so a later change to Core/Preview/Opaque takes effect
    ''' only when a state accessor is set again.
    ''' </summary>
    Public Overrides Sub SetStateAccessor(ByVal State As Interop.IAbiatharState)
        MyBase.SetStateAccessor(State)
        UseOpaque = CBool(ConfigHelper.Element(State.ViewState.Config, "Core/Preview/Opaque"))
    End Sub

End Class

''' <summary>
''' A single-tile tool. A left click writes the selected tile into every writable plane at one spot,
''' and a right click picks up the tiles there as the new selection. It does not paint while
''' dragging.
''' </summary>
Public Class TileTweakTool
    Inherits StandardAbiatharLevelTool

    Public Sub New(ByVal UseSwappedShortcut As Boolean)
        MyBase.New(True, True, False, False, True)
        SwapKeys = UseSwappedShortcut
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolTweak
        End Get
    End Property

    ''' <summary>
    ''' A right click acts as an eyedropper for writable planes only; locked planes keep their
    ''' selected tile.
    ''' </summary>
    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        If RightClick Then
            'Grab set of selection tiles
            For n As Integer = 0 To 2
                If Response.PlaneStates(n) = 0 Then
                    Response.SelTiles(n) = CurLevel.Data(X, Y, CByte(n))
                    Response.NotifySelTileChange(CByte(n))
                End If
            Next
            Response.ViewState.RerenderSelTiles()
        Else
            'Set that tile!
            Dim Undo As New TileUndo(Response.CurLevelID)
            Dim CurTile As UShort
            ' Unlike the pencil, this writes and records an undo entry even when the tile already
            ' equals the selection.
            For n As Integer = 0 To 2
                CurTile = CurLevel.Data(X, Y, CByte(n))
                If Response.PlaneStates(n) = 0 Then
                    CurLevel.Data(X, Y, CByte(n)) = Response.SelTiles(n)
                    Response.ViewState.MarkTileDirty(Response.CurLevelID, CByte(n), X, Y, Response.SelTiles(n), CurTile)
                    Undo.ModdedTiles.Add(Tuple.Create(X, Y, CByte(n), Response.SelTiles(n), CurTile))
                End If
            Next
            Response.MarkChangesMade()
            Response.ViewState.RerenderViewer()
            ' The undo is pushed after the edit, so it holds every plane changed by this click.
            Response.PushUndoStack(Undo)
        End If
    End Sub

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Tile Tweaker"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Interop.ToolShortcutKeys
        Get
            ' The same SwapKeys value gives PencilTool the opposite key, so the two tools always
            ' split Esc and ~ between them.
            Return New Interop.ToolShortcutKeys(CInt(IIf(SwapKeys, Keys.OemTilde, Keys.Escape)), False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            ' Must agree with ShortcutKey: "~" pairs with OemTilde and "Esc" with Escape.
            Return If(SwapKeys, "~", "Esc")
        End Get
    End Property

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        InitPastePlane(Response)
        ' Whether the one-tile preview shows is taken from the Core/Preview/SingleTile setting
        ' each time the tool starts.
        ShowPastePlane(CBool(ConfigHelper.Element(Response.ViewState.Config, "Core/Preview/SingleTile")))
    End Sub

    Public Overrides Sub InLevelMouseMove(ByVal X As UShort, ByVal Y As UShort, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As Interop.IAbiatharState)
        ' The stamp is rebuilt on every mouse move, so the preview follows any change to the
        ' selected tiles or plane states before the base class handles the move.
        CopyStamp(Response)
        MyBase.InLevelMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
    End Sub

    ''' <summary>
    ''' Builds a 1 by 1 stamp holding the selected tile for each writable plane and Nothing for the
    ''' others, so the preview shows only planes a click would change.
    ''' </summary>
    Public Sub CopyStamp(ByVal State As Interop.IAbiatharState)
        Dim Stamp()(,) As UShort = {Nothing, Nothing, Nothing}
        For n As Integer = 0 To 2
            If State.PlaneStates(n) = 0 Then
                Stamp(n) = New UShort(0, 0) {{State.SelTiles(n)}}
            End If
        Next
        SetPastePreviewTiles(Stamp)
    End Sub

End Class

''' <summary>
''' A freehand painting tool. While the left button is held, each mouse move writes the selected
''' tiles under the cursor. One PencilTileUndo collects every tile of a stroke.
''' </summary>
Public Class PencilTool
    Inherits StandardAbiatharLevelTool

    Public Sub New(ByVal UseSwappedShortcut As Boolean)
        MyBase.New(True, True, False, False, True)
        SwapKeys = UseSwappedShortcut
    End Sub

    ''' <summary>
    ''' When the action passed in is the stroke in progress, it is forgotten, so further drawing
    ''' starts a fresh undo instead of appending to one already undone.
    ''' </summary>
    Public Sub ActionUndone(ByVal Action As PencilTileUndo)
        If Action Is UndoAction Then UndoAction = Nothing
    End Sub

    Public Overrides Sub Canceled(ByVal Voluntary As Boolean, ByVal Response As Interop.IAbiatharState)
        MyBase.Canceled(Voluntary, Response)
        ' Canceling the tool ends the current stroke, so a new stroke after reactivation gets its
        ' own undo.
        UndoAction = Nothing
    End Sub

    ''' <summary>
    ''' Left clicks do nothing here; painting happens in InLevelMouseMove while the button is held.
    ''' </summary>
    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        If RightClick Then
            'Grab set of selection tiles
            For n As Integer = 0 To 2
                If Response.PlaneStates(n) = 0 Then
                    Response.SelTiles(n) = CurLevel.Data(X, Y, CByte(n))
                    Response.NotifySelTileChange(CByte(n))
                End If
            Next
            Response.ViewState.RerenderSelTiles()
            UndoAction = Nothing 'this clears any undos which were started if the user clicks and holds then right clicks

        End If
    End Sub

    Public Overrides Sub InLevelMouseMove(ByVal X As UShort, ByVal Y As UShort, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As Interop.IAbiatharState)
        If HoldingLeft Then
            ' The undo is pushed as soon as a stroke begins, before it holds any tiles, and later
            ' PutTile calls add to that same pushed object.
            If UndoAction Is Nothing Then
                UndoAction = New PencilTileUndo(Response.CurLevelID, Me)
                Response.PushUndoStack(UndoAction) 'add the undo to the level's stack
            End If
            'Set the tile and add that action to the undo log
            PutTile(X, Y, Response)
        Else
            ' Releasing the button ends the stroke, so the next press creates a new undo.
            UndoAction = Nothing
        End If
        MyBase.InLevelMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
    End Sub

    'Places the tile
    Private Sub PutTile(ByVal X As UShort, ByVal Y As UShort, ByVal State As Interop.IAbiatharState)
        Dim CurTile As UShort
        For n As Integer = 0 To 2
            If State.PlaneStates(n) = 0 Then 'only work on unlocked layers
                CurTile = CurLevel.Data(X, Y, CByte(n))
                ' Skipping unchanged tiles keeps repeated moves over the same spot from filling
                ' the undo with no-op entries. Note the argument order here is old tile, then new
                ' tile.
                If CurTile <> State.SelTiles(n) Then 'only work if the tile actually changes
                    CurLevel.Data(X, Y, CByte(n)) = State.SelTiles(n)
                    State.ViewState.MarkTileDirty(State.CurLevelID, CByte(n), X, Y, State.SelTiles(n), CurTile)
                    UndoAction.AddModTile(X, Y, CByte(n), CurTile, State.SelTiles(n))
                End If
            End If
        Next
        ' Changes are flagged and the viewer rerendered even when no tile actually changed on this
        ' move.
        State.MarkChangesMade()
        State.ViewState.RerenderViewer()
    End Sub

    Public Sub CopyStamp(ByVal State As Interop.IAbiatharState)
        Dim Stamp()(,) As UShort = {Nothing, Nothing, Nothing}
        For n As Integer = 0 To 2
            If State.PlaneStates(n) = 0 Then
                Stamp(n) = New UShort(0, 0) {{State.SelTiles(n)}}
            End If
        Next
        SetPastePreviewTiles(Stamp)
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        InitPastePlane(Response)
        ShowPastePlane(CBool(ConfigHelper.Element(Response.ViewState.Config, "Core/Preview/SingleTile")))
        ' Starting the tool always begins with no open stroke.
        UndoAction = Nothing
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolPencil
        End Get
    End Property

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Freeform Tile Placer"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Interop.ToolShortcutKeys
        Get
            ' Opposite of TileTweakTool: without swapping, the pencil takes ~.
            Return New Interop.ToolShortcutKeys(CInt(IIf(SwapKeys, Keys.Escape, Keys.OemTilde)), False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return If(SwapKeys, "Esc", "~")
        End Get
    End Property

End Class

''' <summary>
''' A tool that only supplies its icon, name and K shortcut, with only the first base flag set.
''' </summary>
Public Class LinkerTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, False, False, False, False)
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolLinker
        End Get
    End Property

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Linker"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(CInt(Keys.K), False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "K"
        End Get
    End Property

End Class

''' <summary>
''' Keeps the shared StandardTools controller and the paste tool, and starts a rectangle selection
''' when used.
''' </summary>
Public Class CopyTool
    Inherits StandardAbiatharLevelTool

    Public Sub New(ByVal Controller As StandardTools, ByVal PasteTool As PasteTool)
        MyBase.New(True, True, False, True, False)
        Control = Controller
        Paster = PasteTool
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolCopy
        End Get
    End Property

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Copier"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(CInt(Keys.C), False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "C"
        End Get
    End Property

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        ' The rectangle selection plane is created afresh each time the tool starts.
        InitSelectPlane(SelPlaneType.RectSelect, Response)
    End Sub

End Class

''' <summary>
''' Stamps the shared clipboard, Control.CopiedBlock, with its upper-left corner at the clicked
''' tile. Tiles that would fall outside the level are dropped, and the tool cancels itself after one
''' paste.
''' </summary>
Public Class PasteTool
    Inherits StandardAbiatharLevelTool

    Public Sub New(ByVal Controller As StandardTools)
        MyBase.New(True, True, False, False, True)
        Control = Controller
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolPaste
        End Get
    End Property

    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        ' With an empty clipboard a click does nothing and the tool stays active.
        If Control.CopiedBlock IsNot Nothing Then
            Dim Undo As New TileUndo(Response.CurLevelID)
            'Place each layer in the appropriate places
            For n As Integer = 0 To 2
                If Control.CopiedBlock(n) IsNot Nothing Then
                    For xc As Integer = 1 To Control.CopiedBlock(n).GetLength(0)
                        For yc As Integer = 1 To Control.CopiedBlock(n).GetLength(1)
                            'don't store empty tiles if transparent
                            If Control.CopiedBlock(n)(xc - 1, yc - 1) <> 0 Or Not RightClick Then
                                ' Clipping: on a level 20 tiles wide, pasting a 4-wide block at X
                                ' = 18 writes columns 18 and 19 and drops the other two.
                                If (CurLevel.Width > X + (xc - 1)) And (CurLevel.Height > Y + (yc - 1)) Then
                                    'If the tile we're looking at is in bounds, then
                                    Undo.ModdedTiles.Add(New Tuple(Of UShort, UShort, Byte, UShort, UShort)(CUShort(X + (xc - 1)), CUShort(Y + (yc - 1)), CByte(n), Control.CopiedBlock(n)(xc - 1, yc - 1), CurLevel.Data(CUShort(X + (xc - 1)), CUShort(Y + (yc - 1)), CByte(n))))
                                    CurLevel.Data(CUShort(X + (xc - 1)), CUShort(Y + (yc - 1)), CByte(n)) = Control.CopiedBlock(n)(xc - 1, yc - 1)
                                End If
                            End If
                        Next
                    Next
                    ' The whole plane is marked dirty once per pasted layer rather than tile by
                    ' tile.
                    Response.ViewState.MarkPlaneDirty(Response.CurLevelID, CByte(n))
                End If
            Next
            Response.MarkChangesMade()
            Response.ViewState.RerenderViewer()
            Response.PushUndoStack(Undo) 'This pushes the new undo onto the undo stack
            ' The tool ends after a single paste.
            Response.CancelTool(False, False)
        End If
    End Sub

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Paster"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(CInt(Keys.V), False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "V"
        End Get
    End Property

    ''' <summary>
    ''' Shows the clipboard size and the layers it holds, then turns on the preview with the
    ''' clipboard as the stamp.
    ''' </summary>
    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        'Check if the clipboard is empty or not.  If not, then set the info_text
        If Control.CopiedBlock Is Nothing Then
            Response.ViewState.SetInfoText("Clipboard contains nothing", False)
        Else
            ' Width and Height come from the last non-null layer. If every layer is Nothing they
            ' stay 0, and the text reads "0 by 0" with empty braces.
            Dim Width, Height As UShort
            Dim LayerExists(2) As Boolean
            For n As Integer = 0 To 2
                If Control.CopiedBlock(n) IsNot Nothing Then
                    LayerExists(n) = True
                    Width = CUShort(Control.CopiedBlock(n).GetLength(0))
                    Height = CUShort(Control.CopiedBlock(n).GetLength(1))
                End If
            Next
            ' Example: layers 0 and 2 at 4 by 3 give "Clipboard is 4 by 3, containing { background
            ' infoplane }".
            Response.ViewState.SetInfoText("Clipboard is " & Width & " by " & Height & ", containing { " & _
                                           If(LayerExists(0), "background ", "") & If(LayerExists(1), "foreground ", "") & If(LayerExists(2), "infoplane ", "") & "}", False)
        End If
        'Need to active the preview too

        'preview mode will use the clipboard as the stamp
        InitPastePlane(Response)
        ' The clipboard itself becomes the preview stamp, even when it is Nothing.
        SetPastePreviewTiles(Control.CopiedBlock)

        ' Unlike the single-tile tools, the paste preview is shown regardless of the SingleTile
        ' setting.
        ShowPastePlane(True)

    End Sub

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        Return False
    End Function

End Class

''' <summary>
''' A fill tool that only starts a rectangle selection plane and supplies its metadata.
''' </summary>
Public Class RectFillTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, True, False, True, False)
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        InitSelectPlane(SelPlaneType.RectSelect, Response)
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolRect
        End Get
    End Property

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Rectangle Filler"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(CInt(Keys.R), False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "R"
        End Get
    End Property

End Class

''' <summary>
''' Fills the 4-connected region around the clicked tile with the selected tiles. A tile joins the
''' region when every bounding layer holds the same value there as at the click point. The fill is
''' written only to the fill layers, and the tool ends after one fill.
''' </summary>
Public Class FloodFillTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, False, True, False, False)
    End Sub

    ''' <summary>
    ''' Per-plane flags, indexed 0 to 2. They are set from the plane states each time the tool
    ''' starts and can be changed in the dialog opened with Space.
    ''' </summary>
    Public BoundLayers(2) As Boolean
    Public FillLayers(2) As Boolean

    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        'Store base tiles
        Dim BaseTile(2) As UShort
        For n As Integer = 0 To 2
            ' The base tiles are captured before any write, so the fill cannot change what counts
            ' as inside the region.
            BaseTile(n) = CurLevel.Data(X, Y, CByte(n))
        Next

        'Create an undo element
        Dim Undo As New TileUndo(Response.CurLevelID)

        'Recursively walk out from here
        'Keep a list of filled items
        Dim Fill As New List(Of Long)
        'Keep a function which determines if a tile falls within bounds
        Dim IsInBounds As New Func(Of Integer, Integer, Boolean) _
        (Function(XPos As Integer, YPos As Integer) As Boolean
             'Insta-bound if we go out of the level range
             If XPos >= CurLevel.Width Or XPos < 0 Then Return False
             ' Tiles outside the level are never in the region. A layer with BoundLayers off is
             ' ignored, so with no bounding layers the whole level fills.
             If YPos >= CurLevel.Height Or YPos < 0 Then Return False
             'Otherwise, test the layers individually
             For n As Integer = 0 To 2
                 If Me.BoundLayers(n) Then
                     If CurLevel.Data(CUShort(XPos), CUShort(YPos), CByte(n)) <> BaseTile(n) Then Return False
                 End If
             Next
             Return True
         End Function)

        'Try 4-connected flood filling
        Dim SearchTiles(3, 1) As Short
        SearchTiles(0, 0) = 0 : SearchTiles(0, 1) = 1
        SearchTiles(1, 0) = 1 : SearchTiles(1, 1) = 0
        SearchTiles(2, 0) = 0 : SearchTiles(2, 1) = -1
        SearchTiles(3, 0) = -1 : SearchTiles(3, 1) = 0

        ' Walk keeps its own stack of pending tiles rather than calling itself, so large regions
        ' do not deepen the call stack.
        Dim Walk As New Action(Of UShort, UShort)(
            Sub(StartX As UShort, StartY As UShort)
                Dim Pending As New Stack(Of Long)
                ' Y is a UShort, so it is always below 65536 and the key decodes back exactly.
                Pending.Push(CLng(StartX) * 65536 + StartY)
                Do While Pending.Count > 0
                    Dim Cur As Long = Pending.Pop()
                    Dim XPos As Integer = CInt(Cur \ 65536)
                    Dim YPos As Integer = CInt(Cur Mod 65536)
                    'Search out from here
                    Dim TX, TY As Integer
                    For k As Integer = 1 To SearchTiles.GetLength(0)
                        TX = XPos + SearchTiles(k - 1, 0)
                        TY = YPos + SearchTiles(k - 1, 1)
                        ' Tiles are keyed as X * 65536 + Y. For example, (3, 5) becomes 196613, and
                        ' decoding with \ 65536 and Mod 65536 gives back (3, 5).
                        If IsInBounds(TX, TY) AndAlso Not Fill.Contains(CLng(TX) * 65536 + TY) Then
                            Fill.Add(CLng(TX) * 65536 + TY)
                            Pending.Push(CLng(TX) * 65536 + TY)
                        End If
                    Next
                Loop
            End Sub)

        ' The start tile goes into Fill before the walk, so it is filled even if no neighbour
        ' matches. It is also never pushed again when a neighbour is visited.
        Fill.Add(CLng(X) * 65536 + Y) 'Append the starting tile
        Walk(X, Y)

        For n As Integer = 0 To 2
            If FillLayers(n) Then 'This layer is filled, so go through the tiles and set it
                For Each T As Long In Fill
                    ' The undo argument order is old tile, then new tile, with the old tile read
                    ' before the overwrite.
                    Undo.AddModTile(CUShort(T \ 65536), CUShort(T Mod 65536), CByte(n), CurLevel.Data(CUShort(T \ 65536), CUShort(T Mod 65536), CByte(n)), Response.SelTiles(n))
                    CurLevel.Data(CUShort(T \ 65536), CUShort(T Mod 65536), CByte(n)) = Response.SelTiles(n)
                Next
                ' Each filled layer is marked dirty as a whole plane.
                Response.ViewState.MarkPlaneDirty(Response.CurLevelID, CByte(n))
            End If
        Next
        Response.MarkChangesMade()
        Response.ViewState.RerenderViewer()
        Response.PushUndoStack(Undo)
        Response.CancelTool(False, False)

    End Sub

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        For n As Integer = 0 To 2
            ' State 0 both bounds and fills, state 1 only bounds, and higher states do neither.
            ' Example: states (0, 1, 2) flood background, bounded by background and foreground.
            BoundLayers(n) = Response.PlaneStates(n) < 2
            FillLayers(n) = Response.PlaneStates(n) = 0
        Next
        UpdateInfo(Response)
    End Sub

    Public Sub UpdateInfo(ByVal State As Interop.IAbiatharState)
        ' Turns three flags into a brace list of layer names. For example, (True, False, True)
        ' gives "{ background infoplane }".
        Dim LayerListMaker As New Func(Of Boolean(), String)(
            Function(Array() As Boolean) As String
                Dim BuiltString As String = "{ "
                Dim LayerName As String
                For n As Integer = 0 To 2
                    If Array(n) Then
                        Select Case n
                            Case 0
                                LayerName = "background"
                            Case 1
                                LayerName = "foreground"
                            Case 2
                                LayerName = "infoplane"
                            Case Else
                                LayerName = ""
                        End Select
                        BuiltString = BuiltString & LayerName & " "
                    End If
                Next
                Return BuiltString & "}"
            End Function)
        ' Example text: "Flooding { background }, bounded by { background foreground }".
        State.ViewState.SetInfoText("Flooding " & LayerListMaker(FillLayers) & ", bounded by " & LayerListMaker(BoundLayers), False)
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolFill
        End Get
    End Property

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        ' Space opens the FloodInfo dialog filled in with the current flags. Only OK copies the
        ' checkboxes back. Space returns True whether or not OK is pressed, and every other key
        ' returns False.
        If Key = Keys.Space Then
            'Prompt
            For n As Integer = 0 To 2
                FloodInfo.ChecklistBound.SetItemChecked(n, BoundLayers(n))
                FloodInfo.ChecklistFill.SetItemChecked(n, FillLayers(n))
            Next
            If FloodInfo.ShowDialog = Windows.Forms.DialogResult.OK Then
                'Set the settings
                For n As Integer = 0 To 2
                    BoundLayers(n) = FloodInfo.ChecklistBound.GetItemChecked(n)
                    FillLayers(n) = FloodInfo.ChecklistFill.GetItemChecked(n)
                Next
                UpdateInfo(Response)
            End If
            Return True
        Else : Return False
        End If
    End Function

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Flood Filler"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(CInt(Keys.F), False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "F"
        End Get
    End Property

End Class

''' <summary>
''' A fill tool that starts a circle selection plane and supplies its metadata, using the 0 key as
''' its shortcut.
''' </summary>
Public Class CircleFillTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, True, False, True, False)
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        InitSelectPlane(SelPlaneType.CircleSelect, Response)
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolCircle
        End Get
    End Property

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Circle Filler"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(CInt(Keys.D0), False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "0"
        End Get
    End Property

End Class
