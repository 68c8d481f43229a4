' Edits the per-tile property values (tileinfo) of the background or foreground palette through
' the TileProperty window, which shows the active tile. In Scan mode a click picks the active
' tile; in Link mode a click writes an animation link from it; in Paste mode a click writes copied
' properties onto a tile. Window edits reach tileinfo only when SetActiveTile runs with NoUpdate
' False: on picking another tile, before copying or inspecting, and on cancel. Each tileinfo write
' pushes a TileinfoUndo holding the old and new values. KeyPress switches modes and runs an
' inspection of all animation links.
Partial Public Class TliModifyTlstool
    Inherits StandardAbiatharTilesetTool

    Public Sub New()
        MyBase.New(True, False, True, True)
        Disabled = False
    End Sub

    Public Sub FormClosed()
        ' Canceled sets RemovingForm before it closes the window. A close that Canceled causes
        ' therefore does not cancel the tool a second time.
        If Not RemovingForm Then
            StateAcc.CancelTool(True, True)
        End If
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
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
            Return New Interop.ToolShortcutKeys(Keys.P, True, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "Ctrl+P"
        End Get
    End Property

    ''' <summary>
    ''' Palette position of the active tile, as last set by SetActiveTile.
    ''' </summary>
    Public ReadOnly Property SelectedPos As Point
        Get
            Return CurTilePos
        End Get
    End Property

    ''' <summary>
    ''' Tile ID of the active tile, as last set by SetActiveTile.
    ''' </summary>
    Public ReadOnly Property SelectedTile As UShort
        Get
            Return CurTile
        End Get
    End Property

    Public Overrides Sub StartUse(ByVal Palette As Interop.IAbiatharTilesetViewWrapper, ByVal Response As Interop.IAbiatharState)
        RemovingForm = False
        ' The infoplane palette is rejected before InUse is set. A cancel at this point therefore
        ' passes straight through Canceled.
        If Response.CurTileset.ID = Interop.Tileset.Infoplane Then
            MsgBox("The Tile Property Modifier is not applicable to the infoplane tileset." & vbCrLf & vbCrLf & "To modify the properties of the foreground tiles that hold infoplane icon images, enable Assimilate Infoplane and use this tool on the foreground palette.", MsgBoxStyle.Information)
            Response.CancelTool(True, True)
        Else
            InUse = True
            ' Both warnings are only shown while Initialized is False.
            If Not Initialized And Not Response.TileinfoAccessor.EditableTileinfo Then
                MsgBox("This dependency file is not linked to an editable tileinfo resource. Changes to tileinfo will not be saved.", MsgBoxStyle.Exclamation, "Tile Property Modifier")
            End If
            If Not Initialized AndAlso Not Main.ContextualToolStripMenuItem.Checked Then
                Response.ViewState.ShowTip("This tool is very complicated; you may want to activate contextual assistance (Help | Contextual).")
            End If
            MyBase.StartUse(Palette, Response)
            TileProperty.Controller = Me
            TileProperty.LoadPropertyLists(Response.FileConfig("Core"))
            InitSelectPlane(Response)
            CurMode = Mode.Scan
            ' Starts on the currently selected tile of the matching plane: slot 0 for the
            ' background, slot 1 otherwise. NoUpdate is True so that whatever the window still
            ' holds from an earlier use is not written over this tile.
            Dim NewTilePos As Nullable(Of Point) = CurPalette.TilePos(Response.SelTiles(If(CurPalette.ID = Interop.Tileset.Background, 0, 1)))
            If NewTilePos.HasValue Then
                SetActiveTile(NewTilePos.Value.X, NewTilePos.Value.Y, True, False)
            Else
                SetActiveTile(0, 0, True, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets Disabled, which makes the next SetActiveTile skip writing the window's value back.
    ''' SetActiveTile clears the flag again once it has selected a tile.
    ''' </summary>
    Public Sub Disable()
        Disabled = True
        If TileProperty.Visible Then TileProperty.Disable()
    End Sub

    Private Function GetLinkUndoText(ByVal Foreground As Boolean, ByVal Start As Integer, ByVal Target As Integer) As String
        Return "Create " & If(Foreground, "foreground", "background") & " animation link from " & StateAcc.ViewState.GetNumberDisplay(Start, 4, Interop.AbiatharNumberType.Tile) & " to " & StateAcc.ViewState.GetNumberDisplay(Target, 4, Interop.AbiatharNumberType.Tile)
    End Function

    ''' <summary>
    ''' Links the active tile to the tile at (X,Y) by storing their ID difference as its animation
    ''' offset. It returns False, and writes nothing, when the difference is out of range.
    ''' </summary>
    Public Function CreateLinkToClicked(ByVal Response As Interop.IAbiatharState, ByVal X As Integer, ByVal Y As Integer, ByVal MoveToTarget As Boolean) As Boolean
        Dim CurProp As ULong
        Dim TileID As UInt16 = CurPalette.TileIDAt(CurTilePos.X, CurTilePos.Y).Value
        Dim ClickedTile As UInt16 = CurPalette.TileIDAt(X, Y).Value
        ' For example, active tile 100 and clicked tile 40 give -60, which is accepted; clicked
        ' tile 230 gives 130, which is rejected below.
        Dim Offset As Integer = CInt(ClickedTile) - CInt(TileID)
        Dim LinkTime As Byte
        If Offset > 127 Or Offset < -127 Then
            MsgBox("Animation link too far! The maximum range is 127.", MsgBoxStyle.Exclamation)
            Return False
        Else
            ' During a continuous link, the time remembered from the first link is reused.
            ' Otherwise the time already stored on the active tile is kept.
            If ContLink And LinkingAnimTime.HasValue Then LinkTime = LinkingAnimTime.Value
            Dim NewUndo As TileinfoUndo
            If CurPalette.ID <> Interop.Tileset.Background Then
                CurProp = Response.TileinfoAccessor.ForegroundTileProp(TileID)
                If Not LinkingAnimTime.HasValue Then LinkTime = Interop.TileinfoHelper.AnimTime(CurProp)
                ' Every foreground field is rebuilt unchanged except the animation offset and
                ' time.
                Dim NewProp As ULong = Interop.PropertyAssemblyHelper.AssembleForegroundProperty(Interop.TileinfoHelper.RightProperty(CurProp), Interop.TileinfoHelper.LeftProperty(CurProp), Interop.TileinfoHelper.TopProperty(CurProp), Interop.TileinfoHelper.BottomProperty(CurProp), Interop.TileinfoHelper.SpecialEffect(CurProp), Interop.TileinfoHelper.IsForeground(CurProp), Offset, LinkTime)
                NewUndo = New TileinfoUndo(True, CurProp, NewProp, TileID, GetLinkUndoText(True, TileID, ClickedTile))
                Response.TileinfoAccessor.ForegroundTileProp(TileID) = NewProp
                Response.NotifyTileinfoChange(Interop.Tileset.Foreground)
            Else
                CurProp = Response.TileinfoAccessor.BackgroundTileProp(TileID)
                If Not LinkingAnimTime.HasValue Then LinkTime = Interop.BackgroundAnimHelper.AnimTime(CurProp)
                ' A background property holds only the animation offset and time, so nothing else
                ' needs to be carried over.
                Dim NewProp As ULong = Interop.PropertyAssemblyHelper.AssembleBackgroundProperty(Offset, LinkTime)
                NewUndo = New TileinfoUndo(False, CurProp, NewProp, TileID, GetLinkUndoText(False, TileID, ClickedTile))
                Response.TileinfoAccessor.BackgroundTileProp(TileID) = NewProp
                Response.NotifyTileinfoChange(Interop.Tileset.Background)
            End If
            ' A single link returns to Scan mode. A continuous link remembers the time and moves
            ' on to the target, so the next click links onward from there.
            If MoveToTarget Then
                If Not ContLink Then
                    CurMode = Mode.Scan
                Else
                    LinkingAnimTime = LinkTime
                End If
                ' NoUpdate is True because the window still shows the property from before the
                ' link. Writing it back would overwrite the link.
                SetActiveTile(X, Y, True, False)
            End If
            Response.MarkChangesMade()
            Response.PushUndoStack(NewUndo)
            Return True
        End If
    End Function

    Public Overrides Sub TileClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        ' Clicks on positions of the palette that hold no tile are ignored.
        If Response.CurTileset.TileIDAt(X, Y).HasValue Then
            Select Case CurMode
                Case Mode.Scan
                    ' In Scan mode a right-click links the active tile to the clicked one. This
                    ' only happens when tileinfo is editable; otherwise a right-click just selects
                    ' like a left-click.
                    If RightClick And StateAcc.TileinfoAccessor.EditableTileinfo Then
                        CreateLinkToClicked(Response, X, Y, False)
                        If CBool(System.Windows.Forms.Control.ModifierKeys And Keys.Shift) Then
                            ' With Shift held, the active tile stays selected and the window is
                            ' reloaded so it shows the new link. NoUpdate keeps the window's value
                            ' from before the link from being written back.
                            SetActiveTile(CurTilePos.X, CurTilePos.Y, True, False)
                        Else
                            SetActiveTile(X, Y, True, False)
                        End If
                    Else
                        ' NoUpdate is False, so window edits to the previously active tile are
                        ' written before the clicked tile becomes active.
                        SetActiveTile(X, Y, False)
                    End If
                Case Mode.Link
                    CreateLinkToClicked(Response, X, Y, True)
                Case Mode.Paste
                    Dim CurTile As UShort = CurPalette.TileIDAt(X, Y).Value
                    Dim NewUndo As TileinfoUndo
                    If CurPalette.ID <> Interop.Tileset.Background Then
                        ' The cached property overlay of this tile is dropped so the plane redraws
                        ' it with the pasted value.
                        PropertyRenderPlane.DeleteCacheOverlay(CurTile)
                        Dim CurProp As ULong = Response.TileinfoAccessor.ForegroundTileProp(CurTile)
                        Dim NewProp As ULong
                        ' A right-click pastes every field except animation: the target keeps its
                        ' own animation offset and time.
                        If RightClick Then
                            NewProp = Interop.PropertyAssemblyHelper.AssembleForegroundProperty(Interop.TileinfoHelper.RightProperty(CopiedProps), Interop.TileinfoHelper.LeftProperty(CopiedProps), Interop.TileinfoHelper.TopProperty(CopiedProps), Interop.TileinfoHelper.BottomProperty(CopiedProps), Interop.TileinfoHelper.SpecialEffect(CopiedProps), Interop.TileinfoHelper.IsForeground(CopiedProps), Interop.TileinfoHelper.AnimOffset(CurProp), Interop.TileinfoHelper.AnimTime(CurProp))
                        Else
                            NewProp = CopiedProps
                        End If
                        NewUndo = New TileinfoUndo(True, CurProp, NewProp, CurTile, "Paste foreground tile properties onto tile " & CType(CurTile, UInteger))
                        Response.TileinfoAccessor.ForegroundTileProp(CurTile) = NewProp
                        Response.NotifyTileinfoChange(Interop.Tileset.Foreground)
                    Else
                        ' On the background palette a right-click pastes the whole value, as a
                        ' left-click does.
                        NewUndo = New TileinfoUndo(False, Response.TileinfoAccessor.BackgroundTileProp(CurTile), CopiedProps, CurTile, "Paste background tile properties onto tile " & CType(CurTile, UInteger))
                        Response.TileinfoAccessor.BackgroundTileProp(CurTile) = CopiedProps
                        Response.NotifyTileinfoChange(Interop.Tileset.Background)
                    End If
                    ' Pasted onto the active tile, the sheet still holds its old value, which is not written back
                    SetActiveTile(X, Y, CurTile = Me.CurTile)
                    Response.PushUndoStack(NewUndo)
                    Response.MarkChangesMade()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Makes the tile at (X,Y) active. Unless NoUpdate is True, it first writes the window's value
    ''' to the previously active tile, if that value differs from the stored one. It then selects
    ''' the new tile in the matching plane and loads the window with the new tile's property. If the
    ''' tile animates, it also marks the tile it animates to. NoHighlight suppresses that mark.
    ''' </summary>
    Public Sub SetActiveTile(ByVal X As UInt16, ByVal Y As UInt16, Optional ByVal NoUpdate As Boolean = False, Optional ByVal NoHighlight As Boolean = False)
        If StateAcc.CurTileset.Id = Interop.Tileset.Infoplane Then Exit Sub
        ' Disabled forces NoUpdate, so the window's value is discarded rather than written.
        If Disabled Then NoUpdate = True
        If Not TileProperty.Visible Then TileProperty.Show()
        Dim FinalProp As ULong = 0

        If Not NoUpdate Then FinalProp = TileProperty.Final
        If Not NoUpdate AndAlso StateAcc.TileinfoAccessor.EditableTileinfo Then
            Dim CurProp As ULong = FinalProp
            ' An undo entry is only pushed when the window's value differs from the stored
            ' property of the tile that is being left.
            If CurProp <> GetCurProp() Then
                Dim NewUndo As TileinfoUndo
                If CurPalette.Id <> Interop.Tileset.Background Then
                    PropertyRenderPlane.DeleteCacheOverlay(CurTile)
                    NewUndo = New TileinfoUndo(True, StateAcc.TileinfoAccessor.ForegroundTileProp(CurTile), CurProp, CurTile, "Update foreground tile " & CType(CurTile, UInteger) & " properties")
                    StateAcc.TileinfoAccessor.ForegroundTileProp(CurTile) = CurProp
                    StateAcc.NotifyTileinfoChange(Interop.Tileset.Foreground)
                Else
                    NewUndo = New TileinfoUndo(False, StateAcc.TileinfoAccessor.BackgroundTileProp(CurTile), CurProp, CurTile, "Update background tile " & CType(CurTile, UInteger) & " properties")
                    StateAcc.TileinfoAccessor.BackgroundTileProp(CurTile) = CurProp
                    StateAcc.NotifyTileinfoChange(Interop.Tileset.Background)
                End If
                StateAcc.MarkChangesMade()
                StateAcc.PushUndoStack(NewUndo)
            End If
        End If
        Dim NewTileID As Nullable(Of UShort) = CurPalette.TileIDAt(X, Y)
        If NewTileID.HasValue Then
            CurTile = CurPalette.TileIDAt(X, Y).Value
        Else
            ' A position with no tile falls back to (0,0). The write-back in that call finds the
            ' value already stored, so no second undo entry is pushed when tileinfo is editable.
            SetActiveTile(0, 0, NoUpdate, NoHighlight)
            Exit Sub
        End If

        ' A tile is now selected, so a Disable no longer applies.
        Disabled = False
        ' SelTiles is indexed by the Tileset value: the background slot for the background
        ' palette, the foreground slot otherwise.
        Dim CurIndex As Byte = IIf(CurPalette.Id = Interop.Tileset.Background, Interop.Tileset.Background, Interop.Tileset.Foreground)
        StateAcc.SelTiles(CurIndex) = CurTile
        StateAcc.NotifySelTileChange(CurIndex)
        StateAcc.ViewState.RerenderSelTiles()
        CurTilePos = New Point(X, Y)
        Dim CurAnim As SByte
        If CurPalette.Id = Interop.Tileset.Background Then
            CurAnim = Interop.BackgroundAnimHelper.AnimOffset(GetCurProp())
        Else
            CurAnim = Interop.TileinfoHelper.AnimOffset(GetCurProp())
        End If
        ' The selection plane marks the animation target. It is hidden when the tile does not
        ' animate or when NoHighlight is set.
        ShowSelectPlane(CurAnim <> 0 And Not NoHighlight)
        If CurAnim <> 0 Then
            ' The target ID is the tile ID plus the signed offset. For example, tile 10 with
            ' offset -3 marks tile 7. Tile 2 with offset -5 would be negative, so no rectangle is
            ' set.
            Dim AnimPos As Nullable(Of Point) = If(CurTile + CurAnim < 0, Nothing, CurPalette.TilePos(CurTile + CurAnim))
            If AnimPos.HasValue Then
                SelectPlane.Rectangle = New Rectangle(AnimPos.Value, New Size(1, 1))
            Else
                SelectPlane.Rectangle = Nothing
            End If
        End If

        ' The window is loaded from the stored property of the new tile, not from what it showed
        ' before.
        TileProperty.Setup(GetCurProp(), CBool(CurPalette.ID))
        UpdateText()
    End Sub

    ''' <summary>
    ''' Handles the mode keys and the inspection key. It returns True only for a handled key while
    ''' tileinfo is editable, and refreshes the status text in every case.
    ''' </summary>
    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        Dim CurKey As Keys = CType(Key, Keys)
        Dim Result As Boolean = True

        If StateAcc.TileinfoAccessor.EditableTileinfo Then
            Select Case CurKey
                Case Keys.X
                    CurMode = Mode.Scan
                Case Keys.C
                    ' Dialog edits are written back first, so the copy holds them.
                    SetActiveTile(CurTilePos.X, CurTilePos.Y)
                    CopiedProps = GetCurProp()
                    CurMode = Mode.Paste
                Case Keys.L
                    CurMode = Mode.Link
                    ' L and K both clear the remembered animation time, so the first link of the
                    ' new session takes the active tile's own time. L keeps linking onward
                    ' (continuous); K makes one link.
                    LinkingAnimTime = New Nullable(Of Byte)
                    ContLink = True
                Case Keys.K
                    CurMode = Mode.Link
                    LinkingAnimTime = New Nullable(Of Byte)
                    ContLink = False
                Case Keys.I
                    Dim IssueFound As Boolean
                    ' Window edits are written first so the inspection sees them.
                    SetActiveTile(CurTilePos.X, CurTilePos.Y)
                    ' Controls whether a tile with an animation time but a zero offset is
                    ' reported.
                    Dim BadAnims As Boolean = CType(Response.ViewState.Config, AbiatharCoreConfig).CheckNonzeroAnimOffset
                    Dim ShowSummary As Boolean = True
                    ' Reports one issue and returns True when the inspection should stop. For a
                    ' tile on the palette: Yes jumps to the tile and stops without the summary, No
                    ' continues, and Cancel stops and still shows the summary. For a tile not on
                    ' the palette, the question is whether to continue.
                    Dim Inspector As New Func(Of UInt16, String, Boolean)(Function(TileID As UInt16, Message As String) As Boolean
                                                                                         IssueFound = True
                                                                                         Dim Pos As Nullable(Of Point) = CurPalette.TilePos(TileID)
                                                                                         If Pos.HasValue Then
                                                                                             Dim Answer As MsgBoxResult = MsgBox(Message & vbCrLf & vbCrLf & "Would you like to modify the properties of tile " & Response.ViewState.GetNumberDisplay(CInt(TileID), 4, Interop.AbiatharNumberType.Tile) & " now?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel)
                                                                                             If Answer = MsgBoxResult.Yes Then
                                                                                                 ShowSummary = False
                                                                                                 SetActiveTile(Pos.Value.X, Pos.Value.Y)
                                                                                                 Return True
                                                                                             ElseIf Answer = MsgBoxResult.No Then
                                                                                                 Return False
                                                                                             Else
                                                                                                 Return True
                                                                                             End If
                                                                                         Else
                                                                                             If MsgBox(Message & vbCrLf & vbCrLf & "Would you like to continue the inspection?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                                                                                                 Return True
                                                                                             Else
                                                                                                 Return False
                                                                                             End If
                                                                                         End If
                                                                                     End Function)
                    Dim GetTileOffset As New Func(Of Integer, SByte)(Function(TileID As Integer) As SByte
                                                                               Return If(CurPalette.ID <> Interop.Tileset.Background,
                                                                                         Interop.TileinfoHelper.AnimOffset(Response.TileinfoAccessor.ForegroundTileProp(TileID)),
                                                                                         Interop.BackgroundAnimHelper.AnimOffset(Response.TileinfoAccessor.BackgroundTileProp(TileID)))
                                                                           End Function)
                    Dim GetTileTime As New Func(Of Integer, Byte)(Function(TileID As Integer) As Byte
                                                                            Return If(CurPalette.ID <> Interop.Tileset.Background,
                                                                                      Interop.TileinfoHelper.AnimTime(Response.TileinfoAccessor.ForegroundTileProp(TileID)),
                                                                                      Interop.BackgroundAnimHelper.AnimTime(Response.TileinfoAccessor.BackgroundTileProp(TileID)))
                                                                        End Function)
                    ' For each target ID, records the first tile found animating to it, so a
                    ' second tile linking to the same target can be reported.
                    Dim Links(CurPalette.TechnicalCount - 1) As Nullable(Of UInt16)

                    For CurID As Integer = 0 To CurPalette.TechnicalCount - 1
                        Dim LinkTime As Integer = GetTileTime(CurID)
                        Dim LinkTarget As Integer = GetTileOffset(CurID) + CurID
                        Dim CurPos As String = Response.ViewState.GetNumberDisplay(CurID, 4, Interop.AbiatharNumberType.Tile)
                        ' An out-of-range target is reported and the remaining checks are skipped.
                        ' This also keeps the Links lookup inside the array bounds.
                        If LinkTarget < 0 Or LinkTarget >= CurPalette.TechnicalCount Then
                            If Inspector(CurID, "Tile " & CurPos & " animates to outside the tileset.") Then
                                Exit For
                            End If
                            Continue For
                        ElseIf LinkTarget <> CurID And LinkTime > 0 Then
                            Dim TargetOffset As SByte = GetTileOffset(LinkTarget)
                            If TargetOffset = 0 Then
                                If Inspector(CurID, "Tile " & CurPos & " animates to a tile that does not animate.") Then
                                    Exit For
                                End If
                            End If
                        End If
                        ' Tile 0 may point at itself, but any other tile whose link lands on tile
                        ' 0 is reported.
                        If LinkTarget = 0 And CurID <> 0 Then
                            If Inspector(CurID, "Tile " & CurPos & " animates to the null tile.") Then Exit For
                        End If
                        If BadAnims AndAlso LinkTime <> 0 And LinkTarget = CurID Then
                            If Inspector(CurID, "Tile " & CurPos & " has an animation time but no offset.") Then Exit For
                        End If
                        ' For example, tile 5 with offset +2 records Links(7) = 5. Tile 9 with
                        ' offset -2 then finds Links(7) set and is reported together with tile 5.
                        If Links(LinkTarget).HasValue And CurID <> LinkTarget Then
                            If Inspector(CurID, "Tiles " & CurPos & " and " & Response.ViewState.GetNumberDisplay(CInt(Links(LinkTarget).Value), 4, Interop.AbiatharNumberType.Tile) & " both animate to " & Response.ViewState.GetNumberDisplay(LinkTarget, 4, Interop.AbiatharNumberType.Tile) & ".") Then Exit For
                        ElseIf LinkTarget <> CurID Then
                            Links(LinkTarget) = CType(CurID, UInt16)
                        End If
                    Next
                    ' The summary is skipped only when the user chose to jump to a tile.
                    If ShowSummary Then
                        If IssueFound Then
                            MsgBox("The inspection is complete. Issues were detected that may cause crashes or unexpected behavior in-game.", MsgBoxStyle.Exclamation)
                        Else
                            MsgBox("The inspection is complete. No issues were detected.", MsgBoxStyle.Information)
                        End If
                    End If
                Case Else
                    Result = False
            End Select
        Else
            Result = False
        End If
        UpdateText()
        Return Result
    End Function

    Public Sub UpdateText()
        If Not StateAcc.TileinfoAccessor.EditableTileinfo Then
            StateAcc.ViewState.SetInfoText("Tileinfo modification and resaving are disabled", True)
            StateAcc.ViewState.SetContextHelpText("This dependency file has not been linked to an editable tileinfo resource.", True)
        Else
            Dim TileNumberDisplay As String = StateAcc.ViewState.GetNumberDisplay(CInt(CurTile), 4, Interop.AbiatharNumberType.Tile)
            Select Case CurMode
                Case Mode.Scan
                    ' The raw property value of the active tile, read from tileinfo and shown as
                    ' the decimal ATP ID.
                    Dim TileID As ULong = GetCurProp()
                    StateAcc.ViewState.SetInfoText("ATP ID of tile " & TileNumberDisplay & " is " & CType(TileID, String), True)
                    StateAcc.ViewState.SetContextHelpText("Click a tile to open its properties. Changes in the properties dialog take effect automatically; press Revert to cancel any changes." & vbCrLf & vbCrLf & "Press I to inspect the tileset for errors that may cause crashes or strange behavior in-game." & vbCrLf & vbCrLf & "Press C to copy the active tile's properties and prepare to paste them onto other tiles." & vbCrLf & vbCrLf & "Press K to start creating a single (non-looping) animation link from the active tile." & vbCrLf & vbCrLf & "Right-click a tile to establish a single animation link from the active tile to it and then select it. Hold Shift while right-clicking to only establish a link to it." & vbCrLf & vbCrLf & "Press L to start creating an animation loop at the active tile.", True)
                Case Mode.Link
                    StateAcc.ViewState.SetInfoText("Ready to perform " & If(ContLink, "continuous ", "") & "animation link from " & TileNumberDisplay, True)
                    StateAcc.ViewState.SetContextHelpText("Click the tile to establish an animation link towards it." & vbCrLf & vbCrLf & "Press X to cancel animation linking.", True)
                Case Mode.Paste
                    StateAcc.ViewState.SetInfoText("Ready to paste ATP ID " & CType(CopiedProps, String), True)
                    StateAcc.ViewState.SetContextHelpText("Click a tile to paste these properties onto it." & vbCrLf & vbCrLf & "Right-click a tile to paste all these properties except animation onto it." & vbCrLf & vbCrLf & "Press X to stop pasting properties.", True)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Returns the stored property of the active tile. Window edits that have not been written back
    ''' are not included.
    ''' </summary>
    Public Function GetCurProp() As ULong
        Return GetCurProp(CurTile)
    End Function

    Public Function GetCurProp(ByVal TileID As UInt16) As ULong
        ' Every palette other than the background reads the foreground properties.
        If CurPalette.ID <> Interop.Tileset.Background Then
            Return StateAcc.TileinfoAccessor.ForegroundTileProp(TileID)
        Else
            Return StateAcc.TileinfoAccessor.BackgroundTileProp(TileID)
        End If
    End Function

    Public Overrides Sub Canceled(ByVal Voluntary As Boolean, ByVal Response As Interop.IAbiatharState)
        ' Canceled does nothing while the tool is not in use, so a repeated cancel does not touch
        ' the window.
        If Not InUse Then Exit Sub
        ' Writes pending window edits to the active tile, without marking an animation target.
        SetActiveTile(CurTilePos.X, CurTilePos.Y, False, True)
        If Not RemovingForm Then
            ' Set before closing the window so that FormClosed does not cancel the tool again.
            RemovingForm = True
            If TileProperty.Visible Then TileProperty.Close()
        End If
        InUse = False
        MyBase.Canceled(Voluntary, Response)
    End Sub

    Public Sub ResetForm()
        ' Reloads the window from the stored property of the active tile, replacing any edits in
        ' it that were not written back.
        TileProperty.Setup(GetCurProp(), CBool(CurPalette.ID))
    End Sub

End Class
