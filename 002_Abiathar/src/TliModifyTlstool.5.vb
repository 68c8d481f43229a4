' Edits the per-tile property values (tileinfo) of the foreground or background palette, through a
' property sheet and three click modes: scanning, animation linking and property pasting. StartUse
' rejects the infoplane, binds the TileProperty sheet to this tool and picks a starting tile.
' TileClick acts according to CurMode, KeyPress switches modes or runs a crash inspection, and
' Canceled tears the tool down. SetActiveTile is the hub: it saves any pending sheet edit for the
' previous tile as an undoable change, then activates the new tile, updates the selection and link
' highlight, and reloads the sheet. Every property write notifies the state, marks changes and
' pushes a TileinfoUndo.
Option Strict On
Option Explicit On

Public Class TliModifyTlstool
    Inherits StandardAbiatharTilesetTool

    Public Sub New()
        MyBase.New(True, False, True, True)
        Disabled = False
    End Sub

    ''' <summary>
    ''' Handles the property sheet closing. If the user closed the sheet, the whole tool is
    ''' cancelled. If Canceled closed it, RemovingForm is already True, so the tool is not cancelled
    ''' a second time.
    ''' </summary>
    Public Sub FormClosed()
        If Not RemovingForm Then
            StateAcc.CancelTool(True, True)
        End If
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

    ''' <summary>
    ''' Position of the active tile on the current palette, as last stored by SetActiveTile.
    ''' </summary>
    Public ReadOnly Property SelectedPos As Point
        Get
            Return CurTilePos
        End Get
    End Property
    ''' <summary>
    ''' Tile ID of the active tile, as last stored by SetActiveTile.
    ''' </summary>
    Public ReadOnly Property SelectedTile As UShort
        Get
            Return CurTile
        End Get
    End Property

    Public Overrides Sub StartUse(ByVal Palette As Interop.IAbiatharTilesetViewWrapper, ByVal Response As Interop.IAbiatharState)
        ' Cleared at every start, so the sheet can again cancel the tool when the user closes it
        ' (see FormClosed).
        RemovingForm = False

        ' The infoplane has no tileinfo to edit, so the tool is refused there and cancelled before
        ' any state is set up.
        If Response.CurTileset.ID = Interop.Tileset.Infoplane Then
            MsgBox("The Tile Property Modifier is not applicable to the infoplane tileset." & vbCrLf & vbCrLf & _
                   "To modify the properties of the foreground tiles that hold infoplane icon images, enable Assimilate Infoplane and use this tool on the foreground palette.", _
                   MsgBoxStyle.Information)
            Response.CancelTool(True, True)
            Return

        End If

        ' InUse is what lets Canceled do its teardown, so it is set only once the infoplane case
        ' has been ruled out.
        InUse = True
        ' if tileinfo isn't editable, then we need to let the user know changes won't be saved
        If Not Initialized And Not Response.TileinfoAccessor.EditableTileinfo Then
            MsgBox("This dependency file is not linked to an editable tileinfo resource. Changes to tileinfo will not be saved.", MsgBoxStyle.Exclamation, "Tile Property Modifier")
        End If

        ' display a tip if this the first time the tool is used and contextual assistance have not been enabled
        If Not Initialized AndAlso Not Main.ContextualToolStripMenuItem.Checked Then
            Response.ViewState.ShowTip("This tool is very complicated; you may want to activate contextual assistance (Help | Contextual).")

        End If

        ' The base setup runs only after the infoplane rejection, so a refused start never reaches
        ' it.
        MyBase.StartUse(Palette, Response)

        ' assign the tlstool to the property sheet and give it its properties
        TileProperty.Controller = Me
        ' The "Core" file config is cast to AbiatharFileConfig; the sheet's property lists are
        ' built from it.
        TileProperty.LoadPropertyLists(CType(Response.FileConfig("Core"), AbiatharFileConfig))

        ' init the select plane
        InitSelectPlane(Response)

        ' set to tile property scanning mode
        CurMode = Mode.Scan
        ' set the initially active tile
        Dim NewActiveTile As System.Nullable(Of Point) = _
                CurPalette.TilePos(Response.SelTiles(CInt(IIf(CurPalette.ID <> Interop.Tileset.Background, 1, 0))))
        ' Starts on the tile already selected for this plane: index 1 for non-background palettes,
        ' 0 for the background, matching the index SetActiveTile writes. If that tile has no
        ' position on the palette, position (0,0) is used. NoUpdate is True so nothing left over
        ' in the sheet is written onto a tile.
        If Not NewActiveTile Is Nothing Then
            SetActiveTile(CUShort(NewActiveTile.Value.X), CUShort(NewActiveTile.Value.Y), True)
        Else
            SetActiveTile(&H0, &H0, True)
        End If
    End Sub

    ''' <summary>
    ''' While Disabled is set, SetActiveTile forces NoUpdate and so commits nothing from the sheet.
    ''' The flag is cleared again by the next successful tile selection.
    ''' </summary>
    Public Sub Disable()
        Disabled = True
        If TileProperty.Visible Then
            TileProperty.Disable()
        End If
    End Sub

    ''' <summary>
    ''' Builds the undo label; for example (True, 10, 12) gives "Create foreground animation link
    ''' from 10 to 12".
    ''' </summary>
    Private Function GetLinkUndoText(ByVal Foreground As Boolean, ByVal Start As Integer, ByVal Target As Integer) As String
        Return "Create " & IIf(Foreground, "foreground", "background") & " animation link from " & Start & _
               " to " & Target
    End Function

    Public Overrides Sub TileClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        ' test for the presence of a tile here
        If Response.CurTileset.TileIDAt(X, Y) IsNot Nothing Then
            ' what mode are we in?
            Select Case CurMode
                ' Scan mode just selects the clicked tile, saving any pending sheet edit for the
                ' previously active tile first.
                Case Mode.Scan
                    SetActiveTile(X, Y)
                Case Mode.Link


                    ' if we are establishing a link, test for an offset range (127 forwards or backwards) and then set the appropriate animation valuse
                    Dim StartTileID, TargetTileID As UShort
                    Dim Offset As Integer
                    StartTileID = CUShort(CurPalette.TileIDAt(CUShort(CurTilePos.X), CUShort(CurTilePos.Y)))
                    TargetTileID = CUShort(CurPalette.TileIDAt(X, Y))
                    Offset = CInt(TargetTileID) - CInt(StartTileID)
                    If (Offset > 127) Or (Offset < -127) Then
                        MsgBox("Animation link too far! The maximum range is 127.", MsgBoxStyle.Exclamation)
                    Else
                        Dim AnimTime As Byte

                        ' A continuous link reuses the animation time captured on its first link.
                        ' Otherwise the time comes from the start tile's existing property in the
                        ' branches below.
                        If ContLink And LinkingAnimTime.HasValue Then
                            AnimTime = LinkingAnimTime.Value
                        End If

                        Dim UndoCommand As TileinfoUndo
                        If CurPalette.ID <> Interop.Tileset.Background Then
                            Dim CurProp As ULong = Response.TileinfoAccessor.ForegroundTileProp(StartTileID)
                            If Not LinkingAnimTime.HasValue Then
                                AnimTime = Interop.TileinfoHelper.AnimTime(CurProp)
                            End If
                            ' Rebuilds the foreground property, keeping all non-animation fields
                            ' of the start tile and replacing only the offset and the time.
                            Dim NewFGProp As ULong = Interop.PropertyAssemblyHelper.AssembleForegroundProperty( _
                                Interop.TileinfoHelper.SolidRight(CurProp), _
                                Interop.TileinfoHelper.SolidLeft(CurProp), _
                                Interop.TileinfoHelper.TopProperty(CurProp), _
                                Interop.TileinfoHelper.BottomProperty(CurProp), _
                                Interop.TileinfoHelper.SpecialEffect(CurProp), _
                                Interop.TileinfoHelper.IsForeground(CurProp), _
                                CSByte(Offset), _
                                AnimTime)

                            UndoCommand = New TileinfoUndo(True, CurProp, NewFGProp, StartTileID, GetLinkUndoText(True, StartTileID, TargetTileID))

                            Response.TileinfoAccessor.ForegroundTileProp(StartTileID) = NewFGProp
                            Response.NotifyTileinfoChange(Interop.Tileset.Foreground)

                        Else
                            Dim CurProp As ULong = Response.TileinfoAccessor.BackgroundTileProp(StartTileID)
                            If Not LinkingAnimTime.HasValue Then
                                AnimTime = Interop.BackgroundAnimHelper.AnimTime(CUShort(CurProp))
                            End If
                            ' A background property holds only an animation offset and time, so it
                            ' is built from those two alone. It is stored narrowed to UShort.
                            Dim NewBGProp As ULong = Interop.PropertyAssemblyHelper.AssembleBackgroundProperty( _
                                CSByte(Offset), AnimTime)

                            UndoCommand = New TileinfoUndo(False, CurProp, NewBGProp, StartTileID, GetLinkUndoText(False, StartTileID, TargetTileID))

                            Response.TileinfoAccessor.BackgroundTileProp(StartTileID) = CUShort(NewBGProp)
                            Response.NotifyTileinfoChange(Interop.Tileset.Background)

                        End If

                        ' time to cancel link mode (if !ContLink) or keep it going (if ContLink)
                        If Not ContLink Then
                            CurMode = Mode.Scan
                        Else
                            LinkingAnimTime = AnimTime
                        End If

                        'don't forget to change the current property!
                        SetActiveTile(X, Y, True)

                        ' changes have been made
                        Response.MarkChangesMade()
                        Response.PushUndoStack(UndoCommand)

                    End If
                ' Paste writes CopiedProps, captured by the C key, onto the clicked tile. It does
                ' not change the active tile's own sheet values.
                Case Mode.Paste
                    ' get the palette ID, paste the copied properties into the desired tile
                    Dim PasteID = CUShort(CurPalette.TileIDAt(X, Y))
                    Dim UndoCommand As TileinfoUndo
                    If CurPalette.ID <> Interop.Tileset.Background Then
                        ' ok, foreground tile
                        PropertyRenderPlane.DeleteCacheOverlay(PasteID)

                        Dim CurProp As ULong = Response.TileinfoAccessor.ForegroundTileProp(PasteID)
                        Dim NewProp As ULong
                        ' Right-click keeps the target's own animation offset and time and takes
                        ' every other field from the copied value.
                        If RightClick Then
                            ' paste everything but animation
                            NewProp = Interop.PropertyAssemblyHelper.AssembleForegroundProperty( _
                                Interop.TileinfoHelper.SolidRight(CopiedProps), _
                                Interop.TileinfoHelper.SolidLeft(CopiedProps), _
                                Interop.TileinfoHelper.TopProperty(CopiedProps), _
                                Interop.TileinfoHelper.BottomProperty(CopiedProps), _
                                Interop.TileinfoHelper.SpecialEffect(CopiedProps), _
                                Interop.TileinfoHelper.IsForeground(CopiedProps), _
                                Interop.TileinfoHelper.AnimOffset(CurProp), _
                                Interop.TileinfoHelper.AnimTime(CurProp))
                        Else
                            ' paste everything
                            NewProp = CopiedProps
                        End If
                        UndoCommand = _
                            New TileinfoUndo(True, CurProp, NewProp, PasteID, "Paste foreground tile properties onto tile " & PasteID)

                        ' ok, make the change
                        Response.TileinfoAccessor.ForegroundTileProp(PasteID) = NewProp
                        Response.NotifyTileinfoChange(Interop.Tileset.Foreground)

                    Else
                        ' background tile
                        UndoCommand = _
                            New TileinfoUndo(False, Response.TileinfoAccessor.BackgroundTileProp(PasteID), _
                                             CopiedProps, PasteID, "Paste background tile properties onto tile " & _
                                             PasteID)
                        Response.TileinfoAccessor.BackgroundTileProp(PasteID) = CUShort(CopiedProps)
                        Response.NotifyTileinfoChange(Interop.Tileset.Background)

                    End If

                    ' let's reset the current property to prevent later madness
                    SetActiveTile(X, Y, PasteID = CurTile)

                    Response.PushUndoStack(UndoCommand)
                    Response.MarkChangesMade()
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Switches the active tile to (X, Y). First it commits the sheet's Final() value for the
    ''' outgoing CurTile, but only when updates are allowed, tileinfo is editable and the value
    ''' differs from what is stored. NoUpdate skips that commit. NoHighlight hides the link
    ''' highlight.
    ''' </summary>
    Public Sub SetActiveTile(ByVal X As UShort, ByVal Y As UShort, Optional ByVal NoUpdate As Boolean = False, Optional ByVal NoHighlight As Boolean = False)
        ' get the final property, if applicable
        If StateAcc.CurTileset.ID <> Interop.Tileset.Infoplane Then
            If Disabled Then
                NoUpdate = True

            End If

            ' auto-show the property sheet if it is not visible
            If Not TileProperty.Visible Then
                ' The sheet must be open before Final() is read from it or Setup is called on it.
                TileProperty.Show()

            End If

            ' Stays 0 when updating is skipped. The AndAlso chain below then never compares it, so
            ' no write happens.
            Dim NewFinal As ULong = 0
            If Not NoUpdate Then
                NewFinal = TileProperty.Final()

            End If

            ' Equal values produce no undo entry, so reselecting a tile without editing it leaves
            ' the undo stack unchanged.
            If Not NoUpdate AndAlso StateAcc.TileinfoAccessor.EditableTileinfo AndAlso NewFinal <> GetCurProp() Then
                ' changes have occurred! we need to create an undo action!
                Dim UndoCommand As TileinfoUndo
                If CurPalette.ID <> Interop.Tileset.Background Then
                    ' ok, foreground tile
                    PropertyRenderPlane.DeleteCacheOverlay(CurTile)

                    UndoCommand = _
                        New TileinfoUndo(True, StateAcc.TileinfoAccessor.ForegroundTileProp(CurTile), NewFinal, _
                                         CurTile, "Update foreground tile " & CurTile & " properties")

                    ' ok, make the change
                    StateAcc.TileinfoAccessor.ForegroundTileProp(CurTile) = NewFinal
                    StateAcc.NotifyTileinfoChange(Interop.Tileset.Foreground)

                Else
                    ' background tile
                    UndoCommand = _
                        New TileinfoUndo(False, StateAcc.TileinfoAccessor.BackgroundTileProp(CurTile), NewFinal, _
                                         CurTile, "Update background tile " & CurTile & " properties")
                    StateAcc.TileinfoAccessor.BackgroundTileProp(CurTile) = CUShort(NewFinal)
                    StateAcc.NotifyTileinfoChange(Interop.Tileset.Background)

                End If

                ' mark changes made and put the undo item on the stack
                StateAcc.MarkChangesMade()
                StateAcc.PushUndoStack(UndoCommand)
            End If

            ' set the current tile and property
            Dim CurTileID As System.Nullable(Of UShort) = CurPalette.TileIDAt(X, Y)
            ' When (X, Y) holds no tile, the call restarts at position (0,0) with the same flags.
            ' The outgoing tile was already committed above, and this time NoUpdate only governs
            ' re-comparing an unchanged sheet.
            If CurTileID IsNot Nothing Then
                CurTile = CUShort(CurPalette.TileIDAt(X, Y))
            Else
                SetActiveTile(&H0, &H0, NoUpdate, NoHighlight)
                Return
            End If

            ' Reached only after a valid tile was found, so a disabled sheet becomes live again on
            ' a real selection.
            Disabled = False
            Dim TileinfoPlaneID As Byte
            ' The plane index is 0 for the background and 1 otherwise, the same index StartUse
            ' reads from SelTiles.
            TileinfoPlaneID = CByte(IIf(CurPalette.ID = Interop.Tileset.Background, 0, 1))
            StateAcc.SelTiles(CInt(TileinfoPlaneID)) = CurTile
            StateAcc.NotifySelTileChange(TileinfoPlaneID)
            StateAcc.ViewState.RerenderSelTiles()
            CurTilePos = New Point(X, Y)
            ' The stored offset is relative. For example, tile 20 with offset -3 highlights tile
            ' 17 on the palette. A zero offset means no link, so no highlight is shown.
            Dim AnimOffset As SByte
            If CurPalette.ID = Interop.Tileset.Background Then
                AnimOffset = Interop.BackgroundAnimHelper.AnimOffset(CUShort(GetCurProp()))
            Else
                AnimOffset = Interop.TileinfoHelper.AnimOffset(GetCurProp())
            End If
            ShowSelectPlane(AnimOffset <> &H0 And Not NoHighlight)
            If AnimOffset <> &H0 Then
                Dim LinkedPos As System.Nullable(Of Point) = CurPalette.TilePos(CUShort(CurTile + AnimOffset))
                ' A target that cannot be placed on the palette clears the rectangle instead of
                ' pointing at a wrong cell.
                If LinkedPos Is Nothing Then
                    SelectPlane.Rectangle = Nothing
                Else
                    SelectPlane.Rectangle = New Rectangle(LinkedPos.Value, New Size(1, 1))
                End If
            End If
            ' The sheet is reloaded from the stored property of the new tile, so it starts with no
            ' pending change.
            TileProperty.Setup(GetCurProp, CurPalette.ID <> Interop.Tileset.Background)
            UpdateText()
        End If
    End Sub

    ''' <summary>
    ''' Mode keys work only when tileinfo is editable; otherwise nothing is handled. The status text
    ''' is refreshed after every key, handled or not.
    ''' </summary>
    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, _
                                       ByVal Alt As Boolean, ByVal Shift As Boolean, _
                                       ByVal Response As Interop.IAbiatharState) As Boolean
        Dim Handled As Boolean = True
        If StateAcc.TileinfoAccessor.EditableTileinfo Then
            ' what is the key?
            Select Case CType(Key, Keys)
                Case Keys.C
                    ' start copying
                    CopiedProps = GetCurProp()
                    CurMode = Mode.Paste
                Case Keys.L
                    ' start a continuous link
                    CurMode = Mode.Link
                    ' Clearing the remembered time makes the first link of a new chain take its
                    ' time from its start tile.
                    LinkingAnimTime = Nothing
                    ContLink = True
                Case Keys.K
                    ' start a single link
                    CurMode = Mode.Link
                    LinkingAnimTime = Nothing
                    ContLink = False
                Case Keys.I
                    ' inspect the active palette for crash-causing issues
                    SetActiveTile(CType(CurTilePos.X, UShort), CType(CurTilePos.Y, UShort))

                    Dim CheckBGAnimTime As Boolean = CType(Response.ViewState.Config, AbiatharCoreConfig).CheckNonzeroAnimOffset
                    Dim FoundIssue As Boolean
                    Dim ShowSummary As Boolean = True
                    ' Reports one issue and returns True to end the scan or False to let it go on.
                    ' For a tile on the palette, a Yes answer jumps to that tile and suppresses
                    ' the final summary. A No answer continues, and any other answer stops. For a
                    ' tile not on the palette, No stops and anything else continues.
                    Dim TileLoop = Function(TileID As UShort, Message As String) As Boolean
                                       FoundIssue = True
                                       Dim DesiredTilePos As System.Nullable(Of Point) = CurPalette.TilePos(TileID)

                                       If DesiredTilePos IsNot Nothing Then
                                           Dim ShutDown As MsgBoxResult = MsgBox(Message & vbCrLf & vbCrLf & _
                                                  "Would you like to modify the properties of tile " & TileID & " now?", _
                                                  CType((MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question), MsgBoxStyle), _
                                                  Nothing)
                                           If ShutDown = MsgBoxResult.Yes Then
                                               ShowSummary = False
                                               SetActiveTile(CType(DesiredTilePos.Value.X, UShort), CType(DesiredTilePos.Value.Y, UShort))
                                               Return True

                                           ElseIf ShutDown = MsgBoxResult.No Then
                                               Return False

                                           Else
                                               Return True

                                           End If
                                       Else
                                           Dim ShutDown As MsgBoxResult = MsgBox(Message & vbCrLf & vbCrLf & _
                                                  "Would you like to continue the inspection?", _
                                                  MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, _
                                                  Nothing)
                                           If ShutDown = MsgBoxResult.No Then
                                               Return True
                                           Else
                                               Return False
                                           End If
                                       End If
                                   End Function

                    ' AnimTargets(t) records the first tile found that animates into tile t. A
                    ' second tile with the same target is reported as a collision.
                    Dim AnimTargets(0 To CurPalette.TechnicalCount - 1) As System.Nullable(Of UShort)
                    For TileID As Integer = 0 To CurPalette.TechnicalCount - 1
                        Dim AnimOffset, AnimTime As Integer
                        If CurPalette.ID <> Interop.Tileset.Background Then
                            ' AnimOffset here holds the absolute target tile (offset plus TileID),
                            ' not the relative offset.
                            AnimOffset = Interop.TileinfoHelper.AnimOffset(Response.TileinfoAccessor.ForegroundTileProp(CUShort(TileID))) + TileID
                            AnimTime = Interop.TileinfoHelper.AnimTime(Response.TileinfoAccessor.ForegroundTileProp(CUShort(TileID)))

                        Else
                            AnimOffset = Interop.BackgroundAnimHelper.AnimOffset(Response.TileinfoAccessor.BackgroundTileProp(CUShort(TileID))) + TileID
                            AnimTime = Interop.BackgroundAnimHelper.AnimTime(Response.TileinfoAccessor.BackgroundTileProp(CUShort(TileID)))

                        End If

                        ' test for animation out of the tileset or to the null tile
                        If ((AnimOffset < 0) Or (AnimOffset >= CurPalette.TechnicalCount)) AndAlso _
                                TileLoop(CUShort(TileID), "Tile " & TileID & " animates to outside the tileset.") OrElse _
                           ((AnimOffset = 0) And (TileID <> 0)) AndAlso _
                                TileLoop(CUShort(TileID), "Tile " & TileID & " animates to the null tile.") Then
                            Exit For
                        End If

                        ' Out-of-range targets are skipped after being reported, because they
                        ' cannot index AnimTargets.
                        If (AnimOffset < 0) Or (AnimOffset >= CurPalette.TechnicalCount) Then
                            Continue For
                        End If

                        ' error, tile has an animation time but no animation
                        If CheckBGAnimTime AndAlso (AnimTime <> 0) And (AnimOffset = TileID) AndAlso _
                                TileLoop(CUShort(TileID), "Tile " & TileID & " has an animation time but no offset!") Then
                            Exit For
                        End If

                        ' For example, if tiles 5 and 9 both target 12, then AnimTargets(12) is 5
                        ' when tile 9 is reached, and the message reads "Tiles 9 and 5 both
                        ' animate to 12." Self-targets never count as collisions and are never
                        ' recorded.
                        If AnimTargets(AnimOffset) IsNot Nothing And Not (TileID = AnimOffset) Then
                            ' error, collided
                            If TileLoop(CUShort(TileID), "Tiles " & TileID & " and " & AnimTargets(AnimOffset).Value & _
                                        " both animate to " & AnimOffset & ".") Then
                                Exit For
                            End If

                        ElseIf AnimOffset <> TileID Then
                            ' no collison yet--mark
                            AnimTargets(AnimOffset) = CUShort(TileID)

                        End If
                    Next

                    ' The summary is skipped after the user jumps to a problem tile. Otherwise it
                    ' reports whether any issue was raised, including ones the user chose to pass
                    ' over.
                    If ShowSummary Then
                        If FoundIssue Then
                            MsgBox("The inspection is complete. Issues were detected that will cause a crash in-game.", _
                                   MsgBoxStyle.Exclamation, _
                                   Nothing)
                        Else
                            MsgBox("The inspection is complete. No crash-causing issues were detected.", _
                                   MsgBoxStyle.Information, _
                                   Nothing)
                        End If
                    End If

                Case Keys.X
                    ' cancel animation link mode/copy mode, but never the tool itself
                    CurMode = Mode.Scan
                Case Else
                    Handled = False
            End Select
        Else
            Handled = False
        End If

        UpdateText()
        Return Handled
    End Function

    ''' <summary>
    ''' Sets the status and context help to match the editability and the current mode. It is called
    ''' after key presses and tile selection.
    ''' </summary>
    Public Sub UpdateText()
        If Not StateAcc.TileinfoAccessor.EditableTileinfo Then
            ' no editing allowed! don't waste the user's time
            StateAcc.ViewState.SetInfoText("Tileinfo modification and resaving are disabled", True)
            StateAcc.ViewState.SetContextHelpText("This dependency file has not been linked to an editable tileinfo resource.", True)

        Else

            Select Case CurMode
                Case Mode.Scan
                    Dim CurProp As ULong = GetCurProp()

                    ' The ATP ID shown is the tile's raw stored property value, as read by
                    ' GetCurProp.
                    StateAcc.ViewState.SetInfoText("ATP ID of tile " & CurTile & " is " & CurProp, True)
                    StateAcc.ViewState.SetContextHelpText("Click a tile to open its properties. Changes in the " & _
                                                     "properties dialog take effect automatically; press " & _
                                                     "Revert to cancel any changes." & vbCrLf & vbCrLf & _
                                                     "Press I to inspect the tileset for errors that may cause " & _
                                                     "crashes or strange behavior in-game." & vbCrLf & vbCrLf & _
                                                     "Press C to copy the active tile's properties and prepare " & _
                                                     "to paste them onto other tiles." & vbCrLf & vbCrLf & _
                                                     "Press K to start creating a single (non-looping) animation link from the active tile." & vbCrLf & vbCrLf & _
                                                     "Press L to start creating an animation loop at the active tile.", _
                                                     True)
                Case Mode.Link
                    StateAcc.ViewState.SetInfoText("Ready to perform " & IIf(ContLink, "continuous ", "") & _
                        "animation link from " & CurTile, True)
                    StateAcc.ViewState.SetContextHelpText("Click the tile to establish an animation link " & _
                                                     "towards it." & vbCrLf & vbCrLf & "Press X to cancel " & _
                                                     "animation linking.", True)
                Case Mode.Paste
                    StateAcc.ViewState.SetInfoText("Ready to paste ATP ID " & CopiedProps, _
                                              True)

                    StateAcc.ViewState.SetContextHelpText("Click a tile to paste these properties onto it." & vbCrLf & _
                                              vbCrLf & "Right-click a tile to paste all these properties " & _
                        "except animation onto it." & vbCrLf & vbCrLf & _
                                              "Press X to stop pasting properties.", True)

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Reads the stored property of the active tile, not the sheet's possibly edited value.
    ''' </summary>
    Public Function GetCurProp() As ULong
        Return GetCurProp(CurTile)
    End Function
    ''' <summary>
    ''' Picks the foreground or background table from the current palette. Background values are
    ''' widened to ULong so both share one return type.
    ''' </summary>
    Public Function GetCurProp(ByVal TileID As UShort) As ULong
        If CurPalette.ID <> Interop.Tileset.Background Then
            Return StateAcc.TileinfoAccessor.ForegroundTileProp(TileID)
        Else
            Return StateAcc.TileinfoAccessor.BackgroundTileProp(TileID)
        End If
    End Function

    ''' <summary>
    ''' Runs only while the tool is in use, so a tool refused in StartUse skips this teardown.
    ''' </summary>
    Public Overrides Sub Canceled(ByVal Voluntary As Boolean, ByVal Response As Interop.IAbiatharState)
        If InUse Then
            ' first thing, remove the select plane if applicable
            SetActiveTile(CType(CurTilePos.X, UShort), CType(CurTilePos.Y, UShort), False, True)

            ' are we here from user input in the property sheet or from my setter?
            If Not RemovingForm Then
                ' from the setter
                RemovingForm = True
                If TileProperty.Visible Then
                    TileProperty.Close()
                End If

            End If
            ' continue the canceling process
            InUse = False
            MyBase.Canceled(Voluntary, Response)

        End If
    End Sub

    ''' <summary>
    ''' Reloads the sheet from the active tile's stored property, replacing any edits made in the
    ''' sheet and not yet committed.
    ''' </summary>
    Public Sub ResetForm()
        TileProperty.Setup(GetCurProp(), CurPalette.ID <> Interop.Tileset.Background)
    End Sub

End Class
