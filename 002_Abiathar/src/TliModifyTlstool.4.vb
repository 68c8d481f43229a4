' Lets the user view and edit the per-tile property values (tileinfo) of the foreground or
' background palette, working alongside the TileProperty form. StartUse connects the form to this
' tool and picks the active tile; TileClick then acts on clicks according to CurMode, and KeyPress
' switches modes, copies properties or runs a tileset inspection. UpdateText rewrites the status
' and help text after every key. CopiedProps, CurMode, the active tile and the InUse and
' RemovingForm flags are shared between these methods. Canceled and FormClosed rely on
' RemovingForm so that closing the form and cancelling the tool do not trigger each other again.
Imports Abiathar.Interop

Partial Public Class TliModifyTlstool
    Inherits StandardAbiatharTilesetTool




    Public Sub New()
        MyBase.New(True, False, True, True)
        Disabled = False
    End Sub

    ''' <summary>
    ''' Runs when the property form closes. If the close did not come from Canceled (which sets
    ''' RemovingForm first), the tool is cancelled too, so the form and the tool always end
    ''' together.
    ''' </summary>
    Public Sub FormClosed()
        If Not RemovingForm Then StateAcc.CancelTool(True, True)
    End Sub

    Public Overrides ReadOnly Property Icon() As Image
        Get
            Return My.Resources.TlstoolTileinfo
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Tile Property Modifier"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As ToolShortcutKeys
        Get
            Return New ToolShortcutKeys(Keys.P, True, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "Ctrl+P"
        End Get
    End Property


    ''' <summary>
    ''' Read-only access to the active tile's palette position, kept by the base class.
    ''' </summary>
    Public ReadOnly Property SelectedPos() As Point
        Get
            Return CurTilePos
        End Get
    End Property

    ''' <summary>
    ''' Read-only access to the active tile's ID, kept by the base class.
    ''' </summary>
    Public ReadOnly Property SelectedTile As UShort
        Get
            Return CurTile
        End Get
    End Property

    Public Overrides Sub StartUse(ByVal Palette As Interop.IAbiatharTilesetViewWrapper, ByVal Response As Interop.IAbiatharState)

        ' Cleared on each start so a later form close is again treated as a reason to cancel the
        ' tool.
        RemovingForm = False


        ' The infoplane has no tileinfo of its own, so the tool cancels itself at once and never
        ' marks itself in use.
        If Response.CurTileset.ID = Tileset.Infoplane Then
            MsgBox("The Tile Property Modifier is not applicable to the infoplane tileset." & vbCrLf & vbCrLf & _
                   "To modify the properties of the foreground tiles that hold infoplane icon images, enable Assimilate Infoplane and use this tool on the foreground palette.", MsgBoxStyle.Information)
            Response.CancelTool(True, True)
            Exit Sub
        End If

        Me.InUse = True

        ' Both warnings are shown only while the tool is not yet Initialized, so they do not come
        ' back on every activation.
        If Not Initialized And Not Response.TileinfoAccessor.EditableTileinfo Then MsgBox("This dependency file is not linked to an editable tileinfo resource. Changes to tileinfo will not be saved.", MsgBoxStyle.Exclamation, "Tile Property Modifier")

        If Not Initialized AndAlso Not My.Forms.Main.ContextualToolStripMenuItem.Checked Then
            Response.ViewState.ShowTip("This tool is very complicated; you may want to activate contextual assistance (Help | Contextual).")
        End If

        MyBase.StartUse(Palette, Response)


        ' The controller is set before the lists are loaded and the first tile is selected, so
        ' form callbacks reach this instance.
        My.Forms.TileProperty.Controller = Me

        My.Forms.TileProperty.LoadPropertyLists(Response.FileConfig("Core"))

        Me.InitSelectPlane(Response)
        Me.CurMode = Mode.Scan
        ' The selected tile is read from SelTiles index 1 for any palette other than background,
        ' and index 0 for the background one. If that tile has no position on the palette, the
        ' tool falls back to the tile at (0,0).
        Dim CurTilePos As Point? = Me.CurPalette.TilePos(Response.SelTiles(IIf(Not Me.CurPalette.ID = Tileset.Background, 1, 0)))
        If CurTilePos.HasValue = True Then
            Me.SetActiveTile(CurTilePos.Value.X, CurTilePos.Value.Y, True, False)
        Else
            Me.SetActiveTile(0, 0, True, False)
        End If
    End Sub

    ''' <summary>
    ''' Flags the tool as disabled and passes the state on to the form only while the form is shown.
    ''' </summary>
    Public Sub Disable()

        Me.Disabled = True
        If My.Forms.TileProperty.Visible Then My.Forms.TileProperty.Disable()


    End Sub

    ''' <summary>
    ''' Builds an undo caption with both tile numbers in four-digit display form, e.g. "Create
    ''' foreground animation link from &lt;start&gt; to &lt;target&gt;".
    ''' </summary>
    Private Function GetLinkUndoText(ByVal Foreground As Boolean, ByVal Start As Integer, ByVal Target As Integer) As String
        Return "Create " & IIf(Foreground, "foreground", "background") & " animation link from " & Me.StateAcc.ViewState.GetNumberDisplay(Start, 4) & " to " & Me.StateAcc.ViewState.GetNumberDisplay(Target, 4)
    End Function

    Public Overrides Sub TileClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)


        ' The click is ignored when no tile ID exists at the clicked palette position.
        Dim NewTile As UShort? = Response.CurTileset.TileIDAt(X, Y)

        If Not NewTile.HasValue Then Exit Sub

        Select Case Me.CurMode

            Case Mode.Scan
                ' A right-click links only when the tileinfo is editable. Otherwise, and for
                ' left-clicks, the click just selects the tile.
                If RightClick And Me.StateAcc.TileinfoAccessor.EditableTileinfo Then

                    Me.CreateLinkToClicked(Response, X, Y, False)

                    ' With Shift held, the active tile is reselected in place, so a link is made
                    ' without moving the selection to its target.
                    If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                        SetActiveTile(CInt(Me.CurTilePos.X), CInt(Me.CurTilePos.Y), True, False)
                    Else
                        Me.SetActiveTile(X, Y, True, False)
                    End If


                Else
                    Me.SetActiveTile(X, Y, False, False)
                End If
            Case Mode.Paste

                Dim ClickedTile As UShort = Me.CurPalette.TileIDAt(X, Y)
                Dim PasteUndo As TileinfoUndo

                If Me.CurPalette.ID <> Tileset.Background Then

                    ' The cached overlay of the target tile is dropped so the property overlay is
                    ' redrawn from the new value.
                    PropertyRenderPlane.DeleteCacheOverlay(ClickedTile)

                    Dim OldFgAbiathar As ULong = Response.TileinfoAccessor.ForegroundTileProp(ClickedTile)

                    Dim NewFgAbiathar As ULong

                    ' A right-click keeps the target's own animation offset and time and takes
                    ' every other field from the copied value. A left-click replaces the whole
                    ' value.
                    If RightClick Then
                        NewFgAbiathar = PropertyAssemblyHelper.AssembleForegroundProperty(TileinfoHelper.SolidRight(Me.CopiedProps), TileinfoHelper.SolidLeft(Me.CopiedProps), TileinfoHelper.TopProperty(Me.CopiedProps), TileinfoHelper.BottomProperty(Me.CopiedProps), TileinfoHelper.SpecialEffect(Me.CopiedProps), TileinfoHelper.IsForeground(Me.CopiedProps), TileinfoHelper.AnimOffset(OldFgAbiathar), TileinfoHelper.AnimTime(OldFgAbiathar))
                    Else
                        NewFgAbiathar = Me.CopiedProps
                    End If


                    ' The undo entry holds both the old and the new value, so undo and redo can
                    ' restore either one. It is pushed only after the change has been written.
                    PasteUndo = New TileinfoUndo(True, OldFgAbiathar, NewFgAbiathar, ClickedTile, "Paste foreground tile properties onto tile " & CUInt(ClickedTile))

                    Response.TileinfoAccessor.ForegroundTileProp(ClickedTile) = NewFgAbiathar

                    ' The argument passed to the change notice selects the plane: 1 after
                    ' foreground edits and 0 after background ones.
                    Response.NotifyTileinfoChange(1)

                Else
                    ' Background pastes always copy the whole value; a right-click makes no
                    ' difference here.
                    PasteUndo = New TileinfoUndo(False, CUInt(Response.TileinfoAccessor.BackgroundTileProp(ClickedTile)), Me.CopiedProps, ClickedTile, "Paste background tile properties onto tile " & CUInt(ClickedTile))
                    Response.TileinfoAccessor.BackgroundTileProp(ClickedTile) = Me.CopiedProps
                    Response.NotifyTileinfoChange(0)


                End If
                Me.SetActiveTile(X, Y, False, False)
                Response.PushUndoStack(PasteUndo)
                Response.MarkChangesMade()
            Case Mode.Link

                ' In Link mode, every click passes True as the last argument to
                ' CreateLinkToClicked, where the Scan-mode right-click passes False.
                Me.CreateLinkToClicked(Response, X, Y, True)


        End Select

    End Sub

    ''' <summary>
    ''' Returns True when the key was handled. Returns False for unmapped keys and for every key
    ''' when the tileinfo is not editable. The status text is refreshed either way.
    ''' </summary>
    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean

        Dim TargetKey As Keys = Key
        KeyPress = True

        If Not Me.StateAcc.TileinfoAccessor.EditableTileinfo Then
            KeyPress = False
        Else

            Select Case TargetKey
                Case Keys.C
                    ' Copies the whole property value of the active tile and switches to Paste
                    ' mode until X is pressed.
                    Me.CopiedProps = Me.GetCurProp
                    Me.CurMode = Mode.Paste
                Case Keys.I

                    ' Reselects the active tile before scanning so the display matches the current
                    ' value.
                    Me.SetActiveTile(Me.CurTilePos.X, Me.CurTilePos.Y, False, False)

                    Dim FoundCrash As Boolean = False

                    Dim CheckNonzero As Boolean = CType(Response.ViewState.Config, AbiatharCoreConfig).CheckNonzeroAnimOffset
                    Dim CheckCrash As Boolean = True

                    ' Records that a problem was found and returns True to stop the scan. For a
                    ' tile on the palette: Yes selects it and suppresses the closing summary, No
                    ' continues the scan, and Cancel stops it. For a tile off the palette:
                    ' answering No to "continue" stops the scan.
                    Dim ReportError As New Func(Of UShort, String, Boolean)(Function(TileID As UShort, ByVal [Message] As String) As Boolean

                                                                                FoundCrash = True

                                                                                Dim ReportPos As Point? = Me.CurPalette.TilePos(TileID)

                                                                                If ReportPos.HasValue Then

                                                                                    Select Case MsgBox(Message & vbCrLf & vbCrLf & "Would you like to modify the properties of tile " & CUInt(TileID) & " now?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNoCancel)
                                                                                        Case MsgBoxResult.Yes
                                                                                            CheckCrash = False
                                                                                            Me.SetActiveTile(ReportPos.Value.X, ReportPos.Value.Y, False, False)
                                                                                            Return True
                                                                                        Case MsgBoxResult.No
                                                                                            Return False
                                                                                        Case Else
                                                                                            Return True
                                                                                    End Select

                                                                                Else
                                                                                    If MsgBox(Message & vbCrLf & vbCrLf & "Would you like to continue the inspection?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                                                                                        Return True
                                                                                    Else
                                                                                        Return False
                                                                                    End If
                                                                                End If

                                                                            End Function)


                    ' Indexed by target tile; each entry holds the first tile found animating into
                    ' that target, so a second source can be reported.
                    Dim AnimGoal(Me.CurPalette.TechnicalCount - 1) As UShort?

                    Dim ScanTarget As Integer
                    Dim AnimTime As Integer

                    For I As Integer = 0 To Me.CurPalette.TechnicalCount - 1

                        If Me.CurPalette.ID <> Tileset.Background Then
                            ' The target is the tile's own index plus its signed offset. For
                            ' example, tile 10 with offset -3 animates to tile 7, and an offset of
                            ' 0 makes the target the tile itself.
                            ScanTarget = TileinfoHelper.AnimOffset(Response.TileinfoAccessor.ForegroundTileProp(I)) + I
                            AnimTime = Abiathar.Interop.TileinfoHelper.AnimTime(Response.TileinfoAccessor.ForegroundTileProp(I))

                        Else
                            ScanTarget = BackgroundAnimHelper.AnimOffset(Response.TileinfoAccessor.BackgroundTileProp(I)) + I
                            AnimTime = BackgroundAnimHelper.AnimTime(Response.TileinfoAccessor.BackgroundTileProp(I))
                        End If

                        ' An out-of-range target is reported and then skipped, so the later checks
                        ' never index AnimGoal outside its bounds.
                        If ScanTarget < 0 Or ScanTarget >= Me.CurPalette.TechnicalCount Then
                            If ReportError(I, "Tile " & I & " animates to outside the tileset.") Then Exit For
                            Continue For
                        End If
                        If ScanTarget = 0 And I <> 0 AndAlso ReportError(I, "Tile " & I & " animates to the null tile.") Then Exit For
                        ' This check runs only when the configuration enables it. It flags a
                        ' nonzero animation time whose offset is zero.
                        If CheckNonzero AndAlso AnimTime <> 0 And ScanTarget = I AndAlso ReportError(I, "Tile " & I & " has an animation time but no offset!") Then Exit For
                        ' Example: tiles 5 and 8 both target 6. At I=5, AnimGoal(6) becomes 5; at
                        ' I=8 the scan reports "Tiles 8 and 5 both animate to 6". Self-targets are
                        ' never recorded.
                        If AnimGoal(ScanTarget).HasValue And I <> ScanTarget Then
                            If ReportError(I, "Tiles " & I & " and " & CUInt(AnimGoal(ScanTarget).Value) & " both animate to " & ScanTarget & ".") Then Exit For
                        ElseIf ScanTarget <> I Then
                            AnimGoal(ScanTarget) = I
                        End If

                    Next

                    ' The summary is skipped only when the user chose to jump to a reported tile.
                    ' Stopping by Cancel or No still shows it.
                    If CheckCrash Then

                        If FoundCrash Then
                            MsgBox("The inspection is complete. Issues were detected that will cause a crash in-game.", MsgBoxStyle.Exclamation)
                        Else
                            MsgBox("The inspection is complete. No crash-causing issues were detected.", MsgBoxStyle.Information)
                        End If

                    End If


                ' K and L both enter Link mode and clear any pending animation time. ContLink
                ' False means a single link, and True means a continuous link, which the help text
                ' describes as an animation loop.
                Case Keys.K
                    Me.CurMode = Mode.Link
                    Me.LinkingAnimTime = Nothing
                    Me.ContLink = False
                Case Keys.L
                    Me.CurMode = Mode.Link
                    Me.LinkingAnimTime = Nothing
                    Me.ContLink = True
                Case Keys.X
                    ' Leaves Paste or Link mode and returns to plain selection.
                    Me.CurMode = Mode.Scan
                Case Else
                    KeyPress = False
            End Select

        End If

        Me.UpdateText()

    End Function

    Public Sub UpdateText()


        ' When tileinfo cannot be saved, only the disabled notice is shown, whatever the mode.
        If Not Me.StateAcc.TileinfoAccessor.EditableTileinfo Then
            Me.StateAcc.ViewState.SetInfoText("Tileinfo modification and resaving are disabled", True)
            Me.StateAcc.ViewState.SetContextHelpText("This dependency file has not been linked to an editable tileinfo resource.", True)
            Exit Sub
        End If

        ' Tile number formatted to four digits by the view's number display setting.
        Dim CurDisp As String = Me.StateAcc.ViewState.GetNumberDisplay(CInt(Me.CurTile), 4)


        Select Case Me.CurMode
            Case Mode.Scan
                Dim CurProp As ULong = Me.GetCurProp

                Me.StateAcc.ViewState.SetInfoText("ATP ID of tile " & CurDisp & " is " & CurProp, True)
                Me.StateAcc.ViewState.SetContextHelpText("Click a tile to open its properties. Changes in the properties dialog take effect automatically; press Revert to cancel any changes." & vbCrLf & vbCrLf & "Press I to inspect the tileset for errors that may cause crashes or strange behavior in-game." & vbCrLf & vbCrLf & "Press C to copy the active tile's properties and prepare to paste them onto other tiles." & vbCrLf & vbCrLf & "Press K to start creating a single (non-looping) animation link from the active tile." & vbCrLf & vbCrLf & "Right-click a tile to establish a single animation link from the active tile to it and then select it. Hold Shift while right-clicking to only establish a link to it." & vbCrLf & vbCrLf & "Press L to start creating an animation loop at the active tile.", True)
            Case Mode.Link
                Me.StateAcc.ViewState.SetInfoText("Ready to perform " & IIf(Me.ContLink, "continuous ", "") & "animation link from " & CurDisp, True)
                Me.StateAcc.ViewState.SetContextHelpText("Click the tile to establish an animation link towards it." & vbCrLf & vbCrLf & "Press X to cancel animation linking.", True)
            Case Mode.Paste
                Me.StateAcc.ViewState.SetInfoText("Ready to paste ATP ID " & Me.CopiedProps, True)
                Me.StateAcc.ViewState.SetContextHelpText("Click a tile to paste these properties onto it." & vbCrLf & vbCrLf & "Right-click a tile to paste all these properties except animation onto it." & vbCrLf & vbCrLf & "Press X to stop pasting properties.", True)

        End Select


    End Sub

    ''' <summary>
    ''' Returns the raw property value of the active tile.
    ''' </summary>
    Public Function GetCurProp() As ULong
        Return GetCurProp(Me.CurTile)
    End Function

    ''' <summary>
    ''' Reads from the foreground table on any palette other than background, and from the
    ''' background table otherwise. Background values are widened to ULong.
    ''' </summary>
    Public Function GetCurProp(ByVal TileID As UShort) As ULong
        If Me.CurPalette.ID <> Tileset.Background Then
            Return Me.StateAcc.TileinfoAccessor.ForegroundTileProp(TileID)
        Else
            Return Me.StateAcc.TileinfoAccessor.BackgroundTileProp(TileID)
        End If
    End Function

    Public Overrides Sub Canceled(ByVal Voluntary As Boolean, ByVal Response As Interop.IAbiatharState)

        ' Repeated cancels after the tool has stopped are ignored.
        If Not Me.InUse Then Exit Sub

        Me.SetActiveTile(Me.CurTilePos.X, Me.CurTilePos.Y, False, True)

        If Not Me.RemovingForm Then
            ' Set before closing so that FormClosed does not cancel the tool a second time.
            Me.RemovingForm = True
            If My.Forms.TileProperty.Visible Then My.Forms.TileProperty.Close()
        End If

        Me.InUse = False

        MyBase.Canceled(Voluntary, Response)

    End Sub

    Public Sub ResetForm()
        ' Reloads the form with the active tile's stored value, telling it whether that value is a
        ' foreground property.
        My.Forms.TileProperty.Setup(Me.GetCurProp, Me.CurPalette.ID <> Abiathar.Interop.Tileset.Background)
    End Sub

    ''' <summary>
    ''' Scan selects tiles and makes right-click links, Link makes an animation link on each click,
    ''' and Paste writes CopiedProps onto clicked tiles.
    ''' </summary>
    Private Enum Mode
        Scan
        Link
        Paste
    End Enum


End Class
