''' <summary>
''' Copies a rectangle of level tiles into a shared clipboard and stamps that clipboard back into
''' the level. InLevelClick decides the path: a right-click, or any click while a first corner is
''' pending, runs the two-click copy, and a plain left click pastes at the tile under the cursor.
''' Pastes made during one drag share a single PencilTileUndo, and AlreadyPasted holds the
''' rectangles stamped so far so that overlapping stamps are skipped. ClearDrag resets both when the
''' left button is up, after an undo, and in StartUse. Clipboard-change events refresh the paste
''' preview, but only while this tool is current.
''' </summary>
Public Class EssentialsTool
    Inherits StandardAbiatharLevelTool
    Implements IUndoNotificationReceiver

    Private WithEvents ClipNotify As ClipboardChangeNotifier
    Public Sub New(ByVal Controller As StandardTools, ByVal ClipboardNotifier As ClipboardChangeNotifier)
        MyBase.New(True, True, False, True, True)
        Control = Controller
        ClipNotify = ClipboardNotifier
    End Sub
    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolEssentials
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Essential Manipulator"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Windows.Forms.Keys.Home, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "Home"
        End Get
    End Property

    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        ' A left click with no pending corner goes to the paste branch, so RightClick is always
        ' False there.
        If (RightClick Or FirstCorner <> NoPoint) Then 'If it's set, there's been a right-click.
            ' During an untranslated drag with no corner yet, this point becomes the first corner.
            ' The same call then falls into the second-click branch with both corners equal, which
            ' copies one tile.
            If ((FirstCorner = NoPoint) And (Response.UiProcessingState.DragTranslationActive(False) And Not Response.UiProcessingState.TranslatedClick)) Then
                FirstCorner = New Drawing.Point(CInt(X), CInt(Y))
            End If
            If FirstCorner = NoPoint Then 'FIRST CLICK
                'Set initial corner
                ShowPastePlane(False)
                ShowSelectPlane(True)
                Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.SetSelection, False)
                FirstCorner = New Drawing.Point(CInt(X), CInt(Y))
                LastMousePoint = NoPoint
                Response.ViewState.RefreshMouse()
                Response.ViewState.RerenderViewer()
            Else 'SECOND CLICK
                ' Normalizes the corners so the loops run upward. For example, a first corner
                ' (5,8) and a click at (2,10) give NewFC (2,8) and NewSC (5,10), a 4x3 block.
                Dim NewFC As New Drawing.Point(Math.Min(CInt(X), FirstCorner.X), Math.Min(CInt(Y), FirstCorner.Y))
                Dim NewSC As New Drawing.Point(Math.Max(CInt(X), FirstCorner.X), Math.Max(CInt(Y), FirstCorner.Y))
                'Copy the region
                Dim CopiedTiles(2)(,) As UShort
                Dim bHasTilesToCopy As Boolean = False
                Dim CurPlane As Integer = 0
                Do
                    ' Only planes whose PlaneStates value is below 2 are copied. The others stay
                    ' Nothing in CopiedTiles.
                    If Response.PlaneStates(CurPlane) < 2 Then
                        bHasTilesToCopy = True
                        ' VB array bounds are inclusive upper bounds, so these bounds give exactly
                        ' width by height. In the example above that is (3,2), which is 4x3.
                        Dim CopiedTilesForCurPlane(NewSC.X - NewFC.X, NewSC.Y - NewFC.Y) As UShort
                        CopiedTiles(CurPlane) = CopiedTilesForCurPlane
                        For copyCol = NewFC.X To NewSC.X
                            ' copyX walks the Y range despite its name. The first index of each
                            ' copied array is always the column.
                            For copyX = NewFC.Y To NewSC.Y
                                CopiedTilesForCurPlane(copyCol - NewFC.X, copyX - NewFC.Y) = CurLevel.Data(CUShort(copyCol), CUShort(copyX), CByte(CurPlane))
                            Next
                        Next
                    End If
                    CurPlane += 1
                Loop While CurPlane <= 2
                ' With no copyable plane the clipboard becomes Nothing, and a later paste then
                ' does nothing.
                If bHasTilesToCopy = False Then CopiedTiles = Nothing
                StateAcc.Clipboard = CopiedTiles
                SetPastePreviewTiles(CopiedTiles, True)
                FirstCorner = NoPoint
                Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.TranslateTiles, False)
                ShowSelectPlane(False)
                ShowPastePlane(True)
                ' A single-tile copy also loads that tile into the selected-tile slot of each
                ' copied plane.
                If ((bHasTilesToCopy AndAlso (NewSC.X = NewFC.X)) And NewSC.Y = NewFC.Y) Then
                    For CurPlane = 0 To 2
                        If CopiedTiles(CurPlane) IsNot Nothing Then
                            Response.SelTiles(CurPlane) = CopiedTiles(CurPlane)(0, 0)
                            Response.NotifySelTileChange(CByte(CurPlane))
                        End If
                    Next
                    Response.ViewState.RerenderSelTiles()
                End If
            End If
            UpdateText()
        Else 'PASTE
            'Reset selection
            FirstCorner = NoPoint
            ShowSelectPlane(False)
            ShowPastePlane(True)
            'Peform a paste operation
            Dim PasteData As UShort()(,) = StateAcc.Clipboard
            If PasteData IsNot Nothing Then
                ' The rectangle starts at the clicked tile. Its size comes from the first
                ' non-Nothing plane, and copies made here give every plane the same size.
                Dim PasteSize As New Drawing.Rectangle(CInt(X), CInt(Y), 0, 0)
                Dim bPasteSizeCalculated As Boolean = False
                For CurPlane = 0 To 2
                    If PasteData(CurPlane) IsNot Nothing Then
                        bPasteSizeCalculated = True
                        PasteSize.Width = PasteData(CurPlane).GetLength(0)
                        PasteSize.Height = PasteData(CurPlane).GetLength(1)
                        Exit For
                    End If
                Next
                If Not bPasteSizeCalculated Then Return
                ' The first paste of a drag creates and pushes the undo action. Later pastes
                ' append to it until ClearDrag runs.
                If UndoAction Is Nothing Then
                    UndoAction = New PencilTileUndo(Response.CurLevelID, Me)
                    Response.PushUndoStack(UndoAction)
                End If
                ' A 3x2 stamp at (10,4) covers x 10..12 and y 4..5. A click at (12,5) intersects
                ' it and is skipped, while (13,4) does not, so dragging tiles a grid rather than
                ' smearing.
                If AlreadyPasted.Any(Function(r) r.IntersectsWith(PasteSize)) Then Return
                For CurPlane = 0 To 2
                    If PasteData(CurPlane) IsNot Nothing Then
                        ' Pasting writes only planes whose state is exactly 0, which is stricter
                        ' than the copy rule.
                        If Response.PlaneStates(CurPlane) = 0 Then
                            For TileX = 1 To PasteSize.Width
                                ' The loops are 1-based, so the offset is TileX - 1. Tiles past
                                ' the right or bottom edge are dropped.
                                If X + TileX - 1 < CurLevel.Width Then
                                    For TileY = 1 To PasteSize.Height
                                        If Y + TileY - 1 < CurLevel.Height Then
                                            Dim NewTile As UShort = If(RightClick, 0US, PasteData(CurPlane)(TileX - 1, TileY - 1))
                                            Dim OldTile As UShort = CurLevel.Data(CUShort(X + TileX - 1), CUShort(Y + TileY - 1), CByte(CurPlane))
                                            ' Each entry records x, y, plane, the new tile and the
                                            ' old tile, so the undo action can restore the old
                                            ' tile.
                                            UndoAction.ModdedTiles.Add(New Tuple(Of UShort, UShort, Byte, UShort, UShort)(CUShort(X + TileX - 1), CUShort(Y + TileY - 1), CByte(CurPlane), NewTile, OldTile))
                                            CurLevel.Data(CUShort(X + TileX - 1), CUShort(Y + TileY - 1), CByte(CurPlane)) = NewTile
                                            Response.ViewState.MarkTileDirty(Response.CurLevelID, CByte(CurPlane), CUShort(X + TileX - 1), CUShort(Y + TileY - 1), NewTile, OldTile)
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    End If
                Next
                AlreadyPasted.Add(PasteSize)
                Response.MarkChangesMade()
                Response.ViewState.RerenderViewer()
            End If
        End If
    End Sub

    Public Sub UpdateText()
        ' With no pending corner this shows the paste text. During a copy it shows the first
        ' corner, formatted by GetNumberDisplay as zero-padded hex.
        If FirstCorner = NoPoint Then
            PasteTool.UpdateText(StateAcc, False)
            StateAcc.ViewState.SetContextHelpText("Click to place the selected tiles in the level. (To smear rather than tessellate, switch to the Paster.)" & vbCrLf & vbCrLf & "Right-click or right-drag to copy a block of tiles from the level. (Hold Ctrl to remove paste preview.)", False)
        Else
            Dim strLastClickLoc As String = "Started copy at (" & StateAcc.ViewState.GetNumberDisplay(FirstCorner.X, 2, Interop.AbiatharNumberType.HexZeroPad) & ", " & StateAcc.ViewState.GetNumberDisplay(FirstCorner.Y, 2, Interop.AbiatharNumberType.HexZeroPad) & ")"
            StateAcc.ViewState.SetInfoText(strLastClickLoc, False)
            StateAcc.ViewState.SetContextHelpText("Click or right-click again on the other corner to define the copy rectangle. If you use a dragging motion, release the mouse at the other corner.", False)
        End If
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        Response.ViewState.SetMouseLocHighlight(False, False)
        Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.TranslateTiles, False)
        ' An empty clipboard is replaced by a 1x1 block per plane built from the selected tiles,
        ' so a paste works immediately.
        Dim ToCopy As UShort()(,) = Response.Clipboard
        If ToCopy Is Nothing Then
            ToCopy = New UShort(2)(,) {}
            For CurPlane = 0 To 2
                ToCopy(CurPlane) = New UShort(0, 0) {}
                ToCopy(CurPlane)(0, 0) = Response.SelTiles(CurPlane)
            Next
            Response.Clipboard = ToCopy
        End If
        InitSelectPlane(SelPlaneType.RectSelect, Response)
        InitPastePlane(Response)
        SetPastePreviewTiles(ToCopy, True)
        ShowSelectPlane(False)
        ClearPastePreview()
        ShowPastePlane(True)
        UpdateText()
        ' Starting fresh means the first paste after switching to this tool opens a new undo
        ' action.
        ClearDrag()
    End Sub

    Private Sub ClipNotify_ClipboardChanged() Handles ClipNotify.ClipboardChanged
        ' The event can arrive while another tool is active or before the preview plane exists,
        ' and those cases are ignored.
        If (StateAcc Is Nothing OrElse StateAcc.CurTool IsNot Me) Or (PreviewPlane Is Nothing) Then Return
        SetPastePreviewTiles(StateAcc.Clipboard, True)
        UpdateText()
        StateAcc.ViewState.RefreshMouse()
    End Sub

    Public Overrides Sub InLevelMouseMove(ByVal X As UShort, ByVal Y As UShort, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As Interop.IAbiatharState)
        MyBase.InLevelMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
        ' Releasing the left button ends the drag, so the next paste starts a new undo entry and a
        ' clean overlap list.
        If Not HoldingLeft Then
            ClearDrag()
        End If
    End Sub

    Public Sub ActionUndone(ByVal Action As PencilTileUndo) Implements IUndoNotificationReceiver.ActionUndone
        ' Dropping the action keeps later pastes from appending to an entry that has already been
        ' undone.
        ClearDrag()
    End Sub

    ''' <summary>
    ''' This is the undo entry shared by every paste in the current drag. It is Nothing between
    ''' drags.
    ''' </summary>
    Private UndoAction As PencilTileUndo
    ''' <summary>
    ''' These are the rectangles stamped during the current drag, used to reject overlapping pastes.
    ''' </summary>
    Private AlreadyPasted As New List(Of Rectangle)
    Public Sub ClearDrag()
        UndoAction = Nothing
        AlreadyPasted.Clear()
    End Sub

End Class
