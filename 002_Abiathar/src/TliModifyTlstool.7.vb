' Tile property editor for the tileset palette, driven by a three-mode state machine. In Scan mode
' a click makes a tile active, and Enter opens a property dialog for it. C copies the active
' tile's value and switches to Paste, where each click writes that value onto the clicked tile. L
' or K switch to Link, where a click stores the signed ID distance into the active tile's
' animation offset. Every write goes to the foreground or background store according to the
' palette, pushes a TileinfoUndo and marks changes made.
Imports Abiathar.Interop

Public Class TliModifyTlstool
    Inherits StandardAbiatharTilesetTool

    ''' <summary>
    ''' Reset to Scan on each StartUse and after a one-shot (K) link.
    ''' </summary>
    Private CurMode As Mode
    ''' <summary>
    ''' Value captured by C and written by Paste clicks, read from whichever store the palette used
    ''' at copy time.
    ''' </summary>
    Private CopiedProps As ULong
    ''' <summary>
    ''' Set by L and cleared by K; decides whether Link mode survives a completed link.
    ''' </summary>
    Private ContLink As Boolean

    Private Enum Mode
        Scan
        Paste
        Link
    End Enum

    Public Sub New()
        MyBase.New(True, False, True, True)
    End Sub

    Public Overloads Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.TlstoolTileinfo
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Tile Property Modifier"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Interop.ToolShortcutKeys
        Get
            Return New ToolShortcutKeys(Keys.P, True, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "Ctrl+P"
        End Get
    End Property

    Public Overrides Sub StartUse(ByVal Palette As Interop.IAbiatharTilesetViewWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Palette, Response)
        InitSelectPlane(Response)
        CurMode = Mode.Scan
        ' The starting active tile is the one in selection slot 1 for foreground palettes, or slot
        ' 0 for the background palette. If TilePos gives no position for it on this palette, no
        ' tile is activated.
        Dim DefaultPos As Point? = CurPalette.TilePos(Response.SelTiles(IIf(CurPalette.ID <> Tileset.Background, 1, 0)))
        If DefaultPos.HasValue Then
            SetActiveTile(DefaultPos.Value.X, DefaultPos.Value.Y)
        End If
    End Sub

    Public Overrides Sub TileClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        Select Case CurMode
            Case Mode.Scan
                SetActiveTile(X, Y)
            Case Mode.Paste
                If CurPalette.TileIDAt(X, Y) Is Nothing Then Exit Sub
                Dim Tile As UShort = CurPalette.TileIDAt(X, Y)
                Dim Undoer As TileinfoUndo
                If CurPalette.ID <> Tileset.Background Then
                    ' Drops the tile's cached overlay in PropertyRenderPlane before its foreground
                    ' value changes; the Enter dialog path does the same.
                    PropertyRenderPlane.DeleteCacheOverlay(Tile)
                    Dim NewProp As ULong
                    Dim OrigProp As ULong = Response.TileinfoAccessor.ForegroundTileProp(Tile)
                    ' Right-click pastes only the solidity, top, bottom, special effect and
                    ' foreground fields. It keeps the target's own animation offset and time.
                    ' Left-click replaces the whole value.
                    If RightClick Then
                        NewProp = PropertyAssemblyHelper.AssembleForegroundProperty(TileinfoHelper.SolidRight(CopiedProps), TileinfoHelper.SolidLeft(CopiedProps), TileinfoHelper.TopProperty(CopiedProps), TileinfoHelper.BottomProperty(CopiedProps), TileinfoHelper.SpecialEffect(CopiedProps), TileinfoHelper.IsForeground(CopiedProps), TileinfoHelper.AnimOffset(OrigProp), TileinfoHelper.AnimTime(OrigProp))
                    Else
                        NewProp = CopiedProps
                    End If
                    Undoer = New TileinfoUndo(True, OrigProp, NewProp, Tile)
                    Response.TileinfoAccessor.ForegroundTileProp(Tile) = NewProp
                    Response.NotifyTileinfoChange(Tileset.MainLeft)
                Else
                    Undoer = New TileinfoUndo(False, Response.TileinfoAccessor.BackgroundTileProp(Tile), CopiedProps, Tile)
                    Response.TileinfoAccessor.BackgroundTileProp(Tile) = CopiedProps
                    Response.NotifyTileinfoChange(Tileset.Background)
                End If
                SetActiveTile(X, Y)
                Response.PushUndoStack(Undoer)
                Response.MarkChangesMade()
            Case Mode.Link
                If CurPalette.TileIDAt(X, Y) Is Nothing Then Exit Sub
                ' The link source is the currently active tile; the clicked tile is only the
                ' target.
                Dim Tile As UShort = CUShort(CurPalette.TileIDAt(CUShort(CurTilePos.X), CUShort(CurTilePos.Y)))
                Dim TileB As UShort = CurPalette.TileIDAt(X, Y)
                ' Delta is the target minus the source. With source 40 and target 43, the stored
                ' offset is 3; linking 43 back to 40 stores -3. A distance beyond ±127 shows a
                ' message, and nothing is written.
                Dim Delta As Integer = CInt(TileB) - Tile
                If Delta > 127 Or Delta < -127 Then
                    MsgBox("Animation link too far! The maximum range is 127.", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
                Dim Undoer As TileinfoUndo
                If CurPalette.ID <> Tileset.Background Then
                    Dim OrigProp As ULong = Response.TileinfoAccessor.ForegroundTileProp(Tile)
                    ' Only the animation offset changes; every other field of the source's value
                    ' is reassembled as it was.
                    Dim NewProp As ULong = PropertyAssemblyHelper.AssembleForegroundProperty(TileinfoHelper.SolidRight(OrigProp), TileinfoHelper.SolidLeft(OrigProp), TileinfoHelper.TopProperty(OrigProp), TileinfoHelper.BottomProperty(OrigProp), TileinfoHelper.SpecialEffect(OrigProp), TileinfoHelper.IsForeground(OrigProp), Delta, TileinfoHelper.AnimTime(OrigProp))
                    Undoer = New TileinfoUndo(True, OrigProp, NewProp, Tile)
                    Response.TileinfoAccessor.ForegroundTileProp(Tile) = NewProp
                Else
                    Dim OrigProp As ULong = Response.TileinfoAccessor.BackgroundTileProp(Tile)
                    ' Background values hold just offset and time; the old time is read from the
                    ' old value converted to UShort.
                    Dim NewProp As ULong = PropertyAssemblyHelper.AssembleBackgroundProperty(Delta, BackgroundAnimHelper.AnimTime(CUShort(OrigProp)))
                    Undoer = New TileinfoUndo(False, OrigProp, NewProp, Tile)
                    Response.TileinfoAccessor.BackgroundTileProp(Tile) = NewProp
                End If
                ' K links once and returns to Scan. L stays in Link, and because the clicked tile
                ' becomes active below, the next click links onward from it.
                If Not ContLink Then CurMode = Mode.Scan
                SetActiveTile(X, Y)
                Response.MarkChangesMade()
                Response.PushUndoStack(Undoer)
        End Select
    End Sub

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        Dim K As Keys = CType(Key, Keys)
        Dim ReturnValue As Boolean = True
        ' Enter in Scan mode opens the dialog even for read-only tileinfo. A result is written
        ' only if the dialog is not cancelled and tileinfo is editable.
        If K = Keys.Return And CurMode = Mode.Scan Then
            ' The second argument passes whether the palette shows foreground tiles.
            TileProperty.Setup(GetCurProp(), (CurPalette.ID <> Tileset.Background))
            If TileProperty.ShowDialog <> Windows.Forms.DialogResult.Cancel And StateAcc.TileinfoAccessor.EditableTileinfo Then
                Dim NewProp As ULong = TileProperty.Final()
                Dim Undoer As TileinfoUndo
                If CurPalette.ID <> Tileset.Background Then
                    PropertyRenderPlane.DeleteCacheOverlay(CurTile)
                    Undoer = New TileinfoUndo(True, StateAcc.TileinfoAccessor.ForegroundTileProp(CurTile), NewProp, CurTile)
                    StateAcc.TileinfoAccessor.ForegroundTileProp(CurTile) = NewProp
                    StateAcc.NotifyTileinfoChange(Tileset.MainLeft)
                Else
                    Undoer = New TileinfoUndo(False, StateAcc.TileinfoAccessor.BackgroundTileProp(CurTile), NewProp, CurTile)
                    StateAcc.TileinfoAccessor.BackgroundTileProp(CurTile) = NewProp
                    StateAcc.NotifyTileinfoChange(Tileset.Background)
                End If
                SetActiveTile(CurTilePos.X, CurTilePos.Y)
                Response.MarkChangesMade()
                Response.PushUndoStack(Undoer)
            End If
        End If
        ' Mode keys act only when tileinfo is editable. Any other key, or any key when read-only,
        ' returns False; that includes Enter, since it is not X, C, L or K.
        If StateAcc.TileinfoAccessor.EditableTileinfo Then
            Select Case K
                Case Keys.X
                    CurMode = Mode.Scan
                Case Keys.C
                    ' The value is copied now, so later edits to this tile do not change what gets
                    ' pasted.
                    CopiedProps = GetCurProp()
                    CurMode = Mode.Paste
                Case Keys.L
                    CurMode = Mode.Link
                    ContLink = True
                Case Keys.K
                    CurMode = Mode.Link
                    ContLink = False
                Case Else
                    ReturnValue = False
            End Select
        Else
            ReturnValue = False
        End If
        UpdateText()
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Scan shows the active tile's value and whether Enter edits it or only shows details. Link
    ''' names the source tile, and Paste shows the copied value.
    ''' </summary>
    Public Sub UpdateText()
        Select Case CurMode
            Case Mode.Scan
                Dim TileID As ULong = GetCurProp()
                StateAcc.ViewState.SetInfoText("ATP ID of tile " & CurTile & " is " & TileID & "; press Enter to " & IIf(StateAcc.TileinfoAccessor.EditableTileinfo, "edit", "view details"), True)
            Case Mode.Link
                StateAcc.ViewState.SetInfoText("Ready to perform " & IIf(ContLink, "continuous ", "") & "animation link from " & CurTile, True)
            Case Mode.Paste
                StateAcc.ViewState.SetInfoText("Ready to paste ATP ID " & CopiedProps, True)
        End Select
    End Sub

    Public Function GetCurProp() As ULong
        Return GetCurProp(CurTile)
    End Function

    ''' <summary>
    ''' The store is picked from the palette being shown, so the same tile ID reads a different
    ''' value on foreground and background palettes.
    ''' </summary>
    Public Function GetCurProp(ByVal TileID As UShort) As ULong
        If CurPalette.ID <> Tileset.Background Then
            Return StateAcc.TileinfoAccessor.ForegroundTileProp(TileID)
        Else
            Return StateAcc.TileinfoAccessor.BackgroundTileProp(TileID)
        End If
    End Function
End Class
