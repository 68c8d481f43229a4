' Implements three tools that work on the tileset palette rather than the level. The picker writes
' a clicked tile ID into a selected-tile bay. The copier selects a rectangle on the palette and
' hides the selected-tile highlight until it is cancelled. The tile property modifier edits
' tileinfo values through a mode field set by keys: Scan opens a tile, Paste applies copied
' properties, and Link writes animation offsets. It also inspects animation links for problems.
' Every edit pushes an undo entry with the old and new values and notifies the change for plane 1
' (foreground) or 0 (background). The modifier shares a properties form with this class through
' RemovingForm so that closing one also ends the other.
Imports Abiathar.Interop

Public Class TileGetterTlstool : Inherits StandardAbiatharTilesetTool
    Public Sub New()
        MyBase.New(True, False, False, False)
    End Sub
    Public Overrides Sub TileClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As IAbiatharState)
        Dim ID As UShort? = CurPalette.TileIDAt(X, Y)
        If ID Is Nothing Then Exit Sub
        Dim UseBay As Byte
        ' Palettes that include the foreground always fill the foreground bay; any other palette
        ' fills the bay with its own ID.
        If CurPalette.Includes(Tileset.Foreground) Then
            Response.SelTiles(Tileset.Foreground) = ID
            UseBay = Tileset.Foreground
        Else
            Response.SelTiles(CurPalette.ID) = ID
            UseBay = CurPalette.ID
        End If
        ' The bay is notified before both views re-render, so they draw the new selection.
        Response.NotifySelTileChange(UseBay)
        Response.ViewState.RerenderViewer()
        Response.ViewState.RerenderSelTiles()
    End Sub
    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.TlstoolPicker
        End Get
    End Property
    Public Overrides ReadOnly Property Name As String
        Get
            Return "Tile Picker"
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutKey As ToolShortcutKeys
        Get
            Return New ToolShortcutKeys(Keys.OemPipe, False, False, False)
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "\"
        End Get
    End Property
    Public Overrides Sub StartUse(ByVal Palette As IAbiatharTilesetViewWrapper, ByVal Response As IAbiatharState)
        MyBase.StartUse(Palette, Response)
        Response.ViewState.SetContextHelpText("Click a tile to select it, placing it in the selected tile bay for this plane.", True)
    End Sub
End Class

Public Class CopierTlstool : Inherits StandardAbiatharTilesetTool
    Public Sub New(ByVal Controller As StandardTools, ByVal Notify As ClipboardChangeNotifier)
        MyBase.New(True, True, False, True)
        Control = Controller
        ClipboardNotify = Notify
    End Sub
    Public Overrides Sub StartUse(ByVal Palette As IAbiatharTilesetViewWrapper, ByVal Response As IAbiatharState)
        MyBase.StartUse(Palette, Response)
        InitSelectPlane(Response)
        ' MiniOverlay is taken from the core config and decides whether the selection plane is
        ' shown.
        MiniOverlay = CType(Response.ViewState.Config, AbiatharCoreConfig).KeenNextNostalgia.CopyToolMousePosition
        ' Hides this palette's selected-tile highlight while copying; Canceled sets it visible
        ' again before the base cleanup runs.
        CType(Response.ViewState.GetTilePlane("Abiathar:SelTile", CurPalette.ID), SelectedTileRenderTlsplane).Visible = False
        ShowSelectPlane(MiniOverlay)
        ' ClickOnDragEndpoints turns a drag into clicks at its two ends, so a drag defines the
        ' rectangle's corners just as two separate clicks do.
        Response.SetDragTranslationMode(ClickDragTranslationMode.ClickOnDragEndpoints, True)
        Response.ViewState.SetContextHelpText("Click to set one corner of the rectangular area to copy." & vbCrLf & vbCrLf & _
                                              "If you prefer, you can also define the rectangle with one dragging motion from corner to corner.", True)
    End Sub
    Public Overrides Sub Canceled(ByVal Voluntary As Boolean, ByVal Response As IAbiatharState)
        CType(Response.ViewState.GetTilePlane("Abiathar:SelTile", CurPalette.ID), SelectedTileRenderTlsplane).Visible = True
        MyBase.Canceled(Voluntary, Response)
    End Sub
    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolCopy
        End Get
    End Property
    Public Overrides ReadOnly Property Name As String
        Get
            Return "Palette Copier"
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutKey As ToolShortcutKeys
        Get
            Return New ToolShortcutKeys(Keys.C, False, False, False)
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "C"
        End Get
    End Property
End Class
#Region "TliModifyTlstool"
Partial Public Class TliModifyTlstool : Inherits StandardAbiatharTilesetTool
    Public Sub New()
        MyBase.New(True, False, True, True)
    End Sub
    ''' <summary>
    ''' Runs when the properties form closes. If the tool itself is closing the form, RemovingForm
    ''' is already set and the tool is not cancelled a second time; otherwise the user closed the
    ''' form, and the tool is cancelled.
    ''' </summary>
    Public Sub FormClosed()
        If Not RemovingForm Then StateAcc.CancelTool(True, True)
    End Sub
    Public Overrides ReadOnly Property Icon As System.Drawing.Image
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
            Return New ToolShortcutKeys(Keys.P, True, False, False)
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "Ctrl+P"
        End Get
    End Property
    Public Overrides Sub StartUse(ByVal Palette As IAbiatharTilesetViewWrapper, ByVal Response As IAbiatharState)
        ' The tip is considered only before the first initialisation, and only when contextual
        ' help is off.
        If Not Initialized Then
            If Not My.Forms.Main.ContextualToolStripMenuItem.Checked Then
                Response.ViewState.ShowTip("This tool is very complicated; you may want to activate contextual assistance (Help | Contextual).")
            End If
        End If
        MyBase.StartUse(Palette, Response)
        ' Cleared on every start so a later user close of the form cancels the tool again.
        RemovingForm = False
        TileProperty.Controller = Me
        InitSelectPlane(Response)
        CurMode = Mode.Scan
        ' Looks up the selected tile of the matching bay: background for a background palette,
        ' foreground otherwise. If that tile is not on this palette, the tile at (0, 0) becomes
        ' active.
        Dim pos As Point? = CurPalette.TilePos(Response.SelTiles(Versioning.IIf(Of Byte)(CurPalette.ID <> Tileset.Background, Tileset.Foreground, Tileset.Background)))
        If Not pos Is Nothing Then
            SetActiveTile(pos.Value.X, pos.Value.Y, True, False)
        Else
            SetActiveTile(0, 0, True, False)
        End If
    End Sub
    Public Overrides Sub TileClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As IAbiatharState)
        Select Case CurMode
            Case Mode.Scan
                SetActiveTile(X, Y, False, False)
            Case Mode.Paste
                Dim ClickedID As UShort? = CurPalette.TileIDAt(X, Y)
                If ClickedID Is Nothing Then Exit Sub
                Dim ID As UShort = ClickedID.Value
                Dim Change As TileinfoUndo
                If CurPalette.ID <> Tileset.Background Then
                    ' Only foreground tiles clear their cached property overlay before the value
                    ' changes.
                    PropertyRenderPlane.DeleteCacheOverlay(ID)
                    Dim InheritFrom As ULong = Response.TileinfoAccessor.ForegroundTileProp(ID)
                    ' A left-click applies CopiedProps unchanged. A right-click rebuilds the value
                    ' from the copied collision, effect and foreground fields but keeps the target
                    ' tile's own animation offset and time.
                    Dim AssembledProp As ULong = If(RightClick, PropertyAssemblyHelper.AssembleForegroundProperty(TileinfoHelper.SolidRight(CopiedProps), TileinfoHelper.SolidLeft(CopiedProps), _
                        TileinfoHelper.TopProperty(CopiedProps), TileinfoHelper.BottomProperty(CopiedProps), TileinfoHelper.SpecialEffect(CopiedProps), _
                        TileinfoHelper.IsForeground(CopiedProps), TileinfoHelper.AnimOffset(InheritFrom), TileinfoHelper.AnimTime(InheritFrom)), CopiedProps)
                    ' The old value is captured before the write so that undo can restore it.
                    Change = New TileinfoUndo(True, InheritFrom, AssembledProp, ID)
                    Response.TileinfoAccessor.ForegroundTileProp(ID) = AssembledProp
                    Response.NotifyTileinfoChange(1)
                Else
                    Change = New TileinfoUndo(False, Response.TileinfoAccessor.BackgroundTileProp(ID), CopiedProps, ID)
                    Response.TileinfoAccessor.BackgroundTileProp(ID) = CopiedProps
                    Response.NotifyTileinfoChange(0)
                End If
                SetActiveTile(X, Y, False, False)
                Response.PushUndoStack(Change)
                Response.MarkChangesMade()
            Case Mode.Link
                Dim ActiveID As UShort = CurPalette.TileIDAt(CurTilePos.X, CurTilePos.Y)
                Dim ClickedTarget As UShort? = CurPalette.TileIDAt(X, Y)
                If ClickedTarget Is Nothing Then Exit Sub
                Dim TargetID As UShort = ClickedTarget.Value
                ' The offset is signed and relative to the active tile and must fit between -127
                ' and 127. For example, active tile 10 linking to tile 140 gives 130, which is
                ' refused; tile 140 linking to 20 gives -120, which is accepted.
                Dim Offset As Integer = CInt(TargetID) - ActiveID
                If Offset > &H7F Or Offset < -&H7F Then
                    MsgBox("Animation link too far! The maximum range is 127.", vbExclamation)
                    Exit Sub
                End If
                Dim Change As TileinfoUndo
                If CurPalette.ID <> Tileset.Background Then
                    Dim LinkFrom As ULong = Response.TileinfoAccessor.ForegroundTileProp(ActiveID)
                    ' Every field of the active tile is kept except the animation offset, which is
                    ' replaced.
                    Dim AssembledProp As ULong = PropertyAssemblyHelper.AssembleForegroundProperty(TileinfoHelper.SolidRight(LinkFrom), TileinfoHelper.SolidLeft(LinkFrom), _
                    TileinfoHelper.TopProperty(LinkFrom), TileinfoHelper.BottomProperty(LinkFrom), TileinfoHelper.SpecialEffect(LinkFrom), _
                    TileinfoHelper.IsForeground(LinkFrom), Offset, TileinfoHelper.AnimTime(LinkFrom))
                    Change = New TileinfoUndo(True, LinkFrom, AssembledProp, ActiveID)
                    Response.TileinfoAccessor.ForegroundTileProp(ActiveID) = AssembledProp
                    Response.NotifyTileinfoChange(1)
                Else
                    Dim LinkFrom As ULong = Response.TileinfoAccessor.BackgroundTileProp(ActiveID)
                    ' Background properties keep only the animation time next to the new offset.
                    Dim AssembledProp As ULong = PropertyAssemblyHelper.AssembleBackgroundProperty(Offset, BackgroundAnimHelper.AnimTime(LinkFrom))
                    Change = New TileinfoUndo(False, LinkFrom, AssembledProp, ActiveID)
                    Response.TileinfoAccessor.BackgroundTileProp(ActiveID) = AssembledProp
                    Response.NotifyTileinfoChange(0)
                End If
                ' A single link (K) returns to Scan mode. A continuous link (L) stays in Link
                ' mode, and because the clicked tile becomes active, the next click links onward
                ' from it to build a chain or loop.
                If Not ContLink Then CurMode = Mode.Scan
                SetActiveTile(X, Y, True, False)
                Response.MarkChangesMade()
                Response.PushUndoStack(Change)
        End Select
    End Sub
    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As IAbiatharState) As Boolean
        Dim KeyCode As Keys = Key
        ' Returns True when the key was handled. Nothing is handled when tileinfo cannot be
        ' edited, and UpdateText still runs afterwards.
        KeyPress = True
        If StateAcc.TileinfoAccessor.EditableTileinfo Then
            Select Case KeyCode
                Case Keys.C
                    CopiedProps = GetCurProp()
                    CurMode = Mode.Paste
                Case Keys.I
                    SetActiveTile(CurTilePos.X, CurTilePos.Y, False, False)
                    Dim ContCrashTest As Boolean = CType(Response.ViewState.Config, AbiatharCoreConfig).CheckNonzeroAnimOffset
                    Dim ShowSummary As Boolean = True
                    Dim IsCrash As Boolean
                    ' Reports one problem and returns True to stop the inspection. Every call
                    ' marks a crash issue, even if the user goes on. When the tile is on the
                    ' palette: Yes jumps to it and suppresses the summary, No continues, and
                    ' Cancel stops. Otherwise the box has only OK, which falls to Case Else and
                    ' continues.
                    Dim ImproperTileTest As Func(Of UShort, String, Boolean) = Function(TileID As UShort, Message As String) As Boolean
                                                                                   IsCrash = True
                                                                                   Dim NewLoc As Point? = CurPalette.TilePos(TileID)
                                                                                   If Not NewLoc Is Nothing Then
                                                                                       Select Case MsgBox(Message & vbCrLf & vbCrLf & "Would you like to modify the properties of tile " & TileID & " now?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel + MsgBoxStyle.Critical)
                                                                                           Case MsgBoxResult.Yes
                                                                                               ShowSummary = False
                                                                                               SetActiveTile(NewLoc.Value.X, NewLoc.Value.Y, False, False)
                                                                                               Return True
                                                                                           Case MsgBoxResult.No
                                                                                               Return False
                                                                                           Case MsgBoxResult.Cancel
                                                                                               Return True
                                                                                           Case Else
                                                                                               Return True
                                                                                       End Select
                                                                                   Else
                                                                                       Select Case MsgBox(Message & vbCrLf & vbCrLf & "Would you like to continue the inspection?", MsgBoxStyle.Exclamation)
                                                                                           Case MsgBoxResult.No
                                                                                               Return True
                                                                                           Case Else
                                                                                               Return False
                                                                                       End Select
                                                                                   End If
                                                                               End Function
                    ' Maps each animation target to the first tile found animating into it, so a
                    ' second tile with the same target is reported.
                    Dim LinkList(0 To CurPalette.TechnicalCount - 1) As UShort?
                    For i As Integer = 0 To CurPalette.TechnicalCount - 1
                        Dim TargPos As Integer
                        Dim GivenAnimTime As Integer
                        If CurPalette.ID <> Tileset.Background Then
                            ' The target is the tile index plus its stored offset. For example,
                            ' tile 5 with offset 3 targets tile 8.
                            TargPos = TileinfoHelper.AnimOffset(Response.TileinfoAccessor.ForegroundTileProp(i)) + i
                            GivenAnimTime = TileinfoHelper.AnimTime(Response.TileinfoAccessor.ForegroundTileProp(i))
                        Else
                            TargPos = BackgroundAnimHelper.AnimOffset(Response.TileinfoAccessor.BackgroundTileProp(i)) + i
                            GivenAnimTime = BackgroundAnimHelper.AnimTime(Response.TileinfoAccessor.BackgroundTileProp(i))
                        End If
                        ' Out-of-range targets skip the remaining checks, because LinkList cannot
                        ' be indexed with them.
                        If TargPos < 0 Or TargPos >= CurPalette.TechnicalCount Then
                            If ImproperTileTest(i, "Tile " & i & " animates to outside the tileset.") Then Exit For
                            Continue For
                        End If
                        ' Tile 0 may point to itself, but no other tile may animate into tile 0.
                        If TargPos = 0 And i <> 0 AndAlso ImproperTileTest(i, "Tile " & i & " animates to the null tile.") Then Exit For
                        ' This check runs only if the CheckNonzeroAnimOffset config is on; a zero
                        ' offset makes the target equal to the tile itself.
                        If ContCrashTest AndAlso GivenAnimTime <> 0 And TargPos = i AndAlso ImproperTileTest(i, "Tile " & i & " has an animation time but no offset!") Then Exit For
                        ' Self-targets are never recorded, so tiles without animation never clash
                        ' with one another. For example, if tiles 5 and 8 both target 12, the
                        ' entry holds 5 when tile 8 is reached, and the clash is reported.
                        If LinkList(TargPos).HasValue And i <> TargPos Then
                            If ImproperTileTest(i, "Tiles " & i & " and " & CUInt(LinkList(TargPos).Value) & " both animate to " & TargPos & ".") Then Exit For
                        ElseIf TargPos <> i Then
                            LinkList(TargPos) = i
                        End If
                    Next
                    If ShowSummary Then
                        ' IsCrash is set by any reported problem, including ones the user chose to
                        ' continue past.
                        If IsCrash Then
                            MsgBox("The inspection is complete. Issues were detected that will cause a crash in-game.", vbExclamation)
                        Else
                            MsgBox("The inspection is complete. No crash-causing issues were detected.", vbInformation)
                        End If
                    End If
                Case Keys.K
                    CurMode = Mode.Link
                    ContLink = False
                Case Keys.L
                    CurMode = Mode.Link
                    ContLink = True
                Case Keys.X
                    CurMode = Mode.Scan
                Case Else
                    KeyPress = False
            End Select
        Else
            KeyPress = False
        End If
        UpdateText()
    End Function
    Public Sub UpdateText()
        If Not StateAcc.TileinfoAccessor.EditableTileinfo Then
            StateAcc.ViewState.SetInfoText("Tileinfo modification and resaving are disabled", True)
            StateAcc.ViewState.SetContextHelpText("This dependency file has not been linked to an editable tileinfo resource.", True)
            Exit Sub
        End If
        Select Case CurMode
            Case Mode.Scan
                Dim Prop As ULong = GetCurProp()
                ' Scan mode shows the active tile's raw property value.
                StateAcc.ViewState.SetInfoText("ATP ID of tile " & CUInt(CurTile) & " is " & Prop, True)
                StateAcc.ViewState.SetContextHelpText("Click a tile to open its properties. Changes in the properties dialog take effect automatically; press Revert to cancel any changes." & vbCrLf & vbCrLf & _
                                                      "Press I to inspect the tileset for errors that may cause crashes or strange behavior in-game." & vbCrLf & vbCrLf & _
                                                      "Press C to copy the active tile's properties and prepare to paste them onto other tiles." & vbCrLf & vbCrLf & _
                                                      "Press K to start creating a single (non-looping) animation link from the active tile." & vbCrLf & vbCrLf & _
                                                      "Press L to start creating an animation loop at the active tile.", True)
            Case Mode.Link
                StateAcc.ViewState.SetInfoText("Ready to perform " & Versioning.IIf(Of String)(ContLink, "continuous ", "") & "animation link from " & CUInt(CurTile), True)
                StateAcc.ViewState.SetContextHelpText("Click the tile to establish an animation link towards it." & vbCrLf & vbCrLf &
                                                      "Press X to cancel animation linking.", True)
            Case Mode.Paste
                StateAcc.ViewState.SetInfoText("Ready to paste ATP ID " & CopiedProps, True)
                StateAcc.ViewState.SetContextHelpText("Click a tile to paste these properties onto it." & vbCrLf & vbCrLf &
                                                      "Right-click a tile to paste all these properties except animation onto it." & vbCrLf & vbCrLf &
                                                      "Press X to stop pasting properties.", True)
        End Select
    End Sub
    Public Function GetCurProp() As ULong
        Return GetCurProp(CurTile)
    End Function
    ''' <summary>
    ''' Palettes other than the background read foreground tileinfo.
    ''' </summary>
    Public Function GetCurProp(ByVal TileID As UShort) As ULong
        If CurPalette.ID <> Tileset.Background Then
            Return StateAcc.TileinfoAccessor.ForegroundTileProp(TileID)
        Else
            Return StateAcc.TileinfoAccessor.BackgroundTileProp(TileID)
        End If
    End Function
    Public Overrides Sub Canceled(ByVal Voluntary As Boolean, ByVal Response As IAbiatharState)
        SetActiveTile(CurTilePos.X, CurTilePos.Y, False, True)
        If Not RemovingForm Then
            ' Set before Close so that FormClosed, running during the close, does not cancel the
            ' tool again.
            RemovingForm = True
            If TileProperty.Visible Then TileProperty.Close()
        End If
        MyBase.Canceled(Voluntary, Response)
    End Sub
    Public Sub ResetForm()
        ' Loads the active tile's value into the form and tells it whether that value is a
        ' foreground property.
        TileProperty.Setup(GetCurProp(), CurPalette.ID <> Tileset.Background)
    End Sub
End Class
#End Region
