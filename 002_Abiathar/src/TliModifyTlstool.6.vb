' Lets the user inspect and edit the tileinfo property (ATP ID) of palette tiles in one of three
' modes: Scan, Paste and Link. KeyPress switches between the modes, but only while tileinfo is
' editable. TileClick then acts on the clicked tile according to the current mode. Each edit
' pushes a TileinfoUndo and marks the level as changed. Whether the foreground or the background
' table is used depends on whether the palette ID is Tileset.Background. RemovingForm keeps
' Canceled and FormClosed from triggering each other in a loop.
Imports Abiathar.Interop

Partial Public Class TliModifyTlstool
    Inherits StandardAbiatharTilesetTool

    Public Sub New()
        MyBase.New(True, False, True, True)
    End Sub

    ''' <summary>
    ''' Canceled sets RemovingForm before it closes the property form, so a close that Canceled
    ''' started returns here without cancelling the tool a second time.
    ''' </summary>
    Public Sub FormClosed()
        If RemovingForm Then Exit Sub
        StateAcc.CancelTool(True, True)
    End Sub

    Public Overrides ReadOnly Property Icon As Image
        Get
            Return My.Resources.TlstoolTileinfo
        End Get
    End Property

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Tile Property Modifier"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.P, True, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "Ctrl+P"
        End Get
    End Property
    Public Overrides Sub StartUse(ByVal Palette As Interop.IAbiatharTilesetViewWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Palette, Response)
        ' Cleared on each start so that a later close of the form cancels the tool again.
        RemovingForm = False
        TileProperty.Controller = Me
        InitSelectPlane(Response)
        CurMode = Mode.Scan
        ' Looks up selection slot 1 for foreground palettes and slot 0 for the background palette.
        ' If that tile is not found in the palette, the tile at (0,0) is made active instead.
        Dim Pos = CurPalette.TilePos(Response.SelTiles(IIf(CurPalette.ID <> Tileset.Background, CByte(1), CByte(0))))
        If Pos.HasValue Then
            SetActiveTile(CUShort(Pos.Value.X), CUShort(Pos.Value.Y), False)
        Else
            SetActiveTile(0, 0, False)
        End If
    End Sub

    Public Overrides Sub TileClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        Select Case CurMode
            Case Mode.Scan
                SetActiveTile(X, Y, False)
            Case Mode.Paste
                Dim TileID = CUShort(CurPalette.TileIDAt(X, Y))
                Dim Act As TileinfoUndo
                If CurPalette.ID <> Tileset.Background Then
                    ' Drops this tile's cached overlay because its property is about to change.
                    PropertyRenderPlane.DeleteCacheOverlay(TileID)
                    Dim OldProp = Response.TileinfoAccessor.ForegroundTileProp(TileID)
                    Dim NewProp As ULong
                    ' A right-click paste keeps the target tile's own animation offset and
                    ' animation time and copies only the other fields from CopiedProps. A
                    ' left-click paste copies every field.
                    If RightClick Then
                        NewProp = Interop.PropertyAssemblyHelper.AssembleForegroundProperty(Interop.TileinfoHelper.SolidRight(CopiedProps),
                                                                                            Interop.TileinfoHelper.SolidLeft(CopiedProps),
                                                                                            Interop.TileinfoHelper.TopProperty(CopiedProps),
                                                                                            Interop.TileinfoHelper.BottomProperty(CopiedProps),
                                                                                            Interop.TileinfoHelper.SpecialEffect(CopiedProps),
                                                                                            Interop.TileinfoHelper.IsForeground(CopiedProps),
                                                                                            Interop.TileinfoHelper.AnimOffset(OldProp),
                                                                                            Interop.TileinfoHelper.AnimTime(OldProp))
                    Else
                        NewProp = CopiedProps
                    End If
                    ' The undo entry captures the old and the new value before the write. True
                    ' marks a foreground entry.
                    Act = New TileinfoUndo(True, OldProp, NewProp, TileID)
                    Response.TileinfoAccessor.ForegroundTileProp(TileID) = NewProp
                    Response.NotifyTileinfoChange(Tileset.Foreground)
                Else
                    ' Background properties are UShort. The old value is widened for the undo, and
                    ' CopiedProps is narrowed with CUShort, which throws OverflowException above
                    ' 65535.
                    Act = New TileinfoUndo(False, CUInt(Response.TileinfoAccessor.BackgroundTileProp(TileID)), CopiedProps, TileID)
                    Response.TileinfoAccessor.BackgroundTileProp(TileID) = CUShort(CopiedProps)
                    Response.NotifyTileinfoChange(Tileset.Background)
                End If
                SetActiveTile(X, Y, False)
                Response.PushUndoStack(Act)
                Response.MarkChangesMade()
            Case Mode.Link
                ' The active tile is the source of the link, and the clicked tile is the target.
                Dim CurTile = CUShort(CurPalette.TileIDAt(CUShort(CurTilePos.X), CUShort(CurTilePos.Y)))
                Dim NewTile = CUShort(CurPalette.TileIDAt(X, Y))
                ' For example, with active tile 10 and clicked tile 40, Offset is 30. Clicking
                ' tile 200 from tile 10 gives 190, which is rejected. Only -127 through 127 are
                ' accepted, so -128 is refused even though CSByte could hold it.
                Dim Offset = CInt(NewTile) - CInt(CurTile)
                If Offset > 127 Or Offset < -127 Then
                    MsgBox("Animation link too far! The maximum range is 127.", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
                Dim OldProperty As ULong
                Dim NewProperty As ULong
                Dim ModificationAction As TileinfoUndo
                If CurPalette.ID <> Tileset.Background Then
                    OldProperty = Response.TileinfoAccessor.ForegroundTileProp(CurTile)
                    ' Every field of the old property is kept except the animation offset, which
                    ' is replaced with the new link offset.
                    NewProperty = Interop.PropertyAssemblyHelper.AssembleForegroundProperty( _
                        Interop.TileinfoHelper.SolidRight(OldProperty), _
                        Interop.TileinfoHelper.SolidLeft(OldProperty), _
                        Interop.TileinfoHelper.TopProperty(OldProperty), _
                        Interop.TileinfoHelper.BottomProperty(OldProperty), _
                        Interop.TileinfoHelper.SpecialEffect(OldProperty), _
                        Interop.TileinfoHelper.IsForeground(OldProperty), _
                        CSByte(Offset), _
                        Interop.TileinfoHelper.AnimTime(OldProperty))
                    ModificationAction = New TileinfoUndo(True, OldProperty, NewProperty, CurTile)
                    Response.TileinfoAccessor.ForegroundTileProp(CurTile) = NewProperty
                Else
                    OldProperty = CUInt(Response.TileinfoAccessor.BackgroundTileProp(CurTile))
                    ' A background property carries only the offset and the existing animation
                    ' time.
                    NewProperty = CUInt(Interop.PropertyAssemblyHelper.AssembleBackgroundProperty(CSByte(Offset), Interop.BackgroundAnimHelper.AnimTime(CUShort(OldProperty))))
                    ModificationAction = New TileinfoUndo(False, OldProperty, NewProperty, CurTile)
                    Response.TileinfoAccessor.BackgroundTileProp(CurTile) = CUShort(NewProperty)
                End If
                ' With K, one link returns the tool to Scan. With L, the mode stays Link, and
                ' because the clicked tile becomes active next, the following click chains on from
                ' it.
                If Not ContLink Then CurMode = Mode.Scan
                SetActiveTile(X, Y, False)
                Response.MarkChangesMade()
                Response.PushUndoStack(ModificationAction)
        End Select
    End Sub

    Public Overloads Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        Dim KeyCode = CType(Key, Keys)
        ' True reports the key as handled. Every key is rejected while tileinfo is not editable,
        ' but the info text is refreshed in either case.
        KeyPress = True
        If StateAcc.TileinfoAccessor.EditableTileinfo Then
            Select Case KeyCode
                Case Keys.X
                    CurMode = Mode.Scan
                Case Keys.C
                    ' Captures the property of the active tile at the moment C is pressed, so
                    ' later changes to that tile do not affect what gets pasted.
                    CopiedProps = GetCurProp()
                    CurMode = Mode.Paste
                Case Keys.L
                    CurMode = Mode.Link
                    ContLink = True
                Case Keys.K
                    CurMode = Mode.Link
                    ContLink = False
                Case Else
                    KeyPress = False
            End Select
        Else
            KeyPress = False
        End If
        UpdateText()
    End Function

    ''' <summary>
    ''' Shows the message for the current mode. A disabled notice replaces all mode messages when
    ''' tileinfo cannot be edited.
    ''' </summary>
    Public Sub UpdateText()
        If Not StateAcc.TileinfoAccessor.EditableTileinfo Then
            StateAcc.ViewState.SetInfoText("Tileinfo modification and resaving are disabled", False)
            Exit Sub
        End If
        Select Case CurMode
            Case Mode.Scan
                Dim Prop = GetCurProp()
                StateAcc.ViewState.SetInfoText("ATP ID of tile " & CStr(CUInt(CurTile)) & " is " & CStr(Prop), True)
            Case Mode.Link
                StateAcc.ViewState.SetInfoText("Ready to perform " & IIf(ContLink, "continuous ", "") & "animation link from " & CStr(CUInt(CurTile)), True)
            Case Mode.Paste
                StateAcc.ViewState.SetInfoText("Ready to paste ATP ID " & CStr(CopiedProps), True)
        End Select
    End Sub

    Public Function GetCurProp() As ULong
        ' Reads the property of CurTile from the table that matches the current palette.
        Return GetCurProp(CurTile)
    End Function

    Public Function GetCurProp(ByVal TileID As UShort) As ULong
        If CurPalette.ID <> Tileset.Background Then
            Return StateAcc.TileinfoAccessor.ForegroundTileProp(TileID)
        Else
            ' The UShort background value is widened to ULong, so both tables return the same
            ' type.
            Return StateAcc.TileinfoAccessor.BackgroundTileProp(TileID)
        End If
    End Function

    Public Overloads Overrides Sub Canceled(ByVal Voluntary As Boolean, ByVal Response As Interop.IAbiatharState)
        ' Runs on every cancel, even when the form is already being removed.
        SetActiveTile(CUShort(CurTilePos.X), CUShort(CurTilePos.Y), False)
        If RemovingForm Then Exit Sub
        ' Set before Close so that FormClosed returns early instead of cancelling again.
        RemovingForm = True
        If TileProperty.Visible Then TileProperty.Close()
    End Sub

    Public Sub ResetForm()
        ' Reloads the form with the active tile's property. The flag is True for foreground
        ' palettes.
        TileProperty.Setup(GetCurProp(), CurPalette.ID <> Tileset.Background)
    End Sub
End Class
