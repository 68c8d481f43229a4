' Combines pasting and copying on the level. A left click stamps the controller's shared
' CopiedBlock at the clicked tile, while a right click starts a rectangle whose tiles are copied
' from every plane ordered before Invisible into CopiedBlock. Stamps made during one drag share a
' single PencilTileUndo and are tracked in AlreadyPasted so overlapping stamps are skipped, giving
' a tessellated rather than smeared fill. ClearDrag resets both when the left button is released,
' when an undo is reported, or when the tool starts. Clipboard change events refresh the paste
' preview while this tool is current, and UpdateText keeps the info and help text in step with
' FirstCorner.
Imports Abiathar.Interop

Public Class EssentialsTool : Inherits StandardAbiatharLevelTool : Implements IUndoNotificationReceiver
    Public Sub New(ByVal Controller As StandardTools, ByVal ClipboardNotifier As ClipboardChangeNotifier)
        MyBase.New(True, True, False, True, True)
        Control = Controller
        Me.ClipNotify = ClipboardNotifier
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
            Return New ToolShortcutKeys(Keys.Home, False, False, False)
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "Home"
        End Get
    End Property
#Disable Warning IDE1006 ' Naming Styles
    Private WithEvents ClipNotify As ClipboardChangeNotifier
#Enable Warning IDE1006 ' Naming Styles
    Private Sub ClipNotify_ClipboardChanged() Handles ClipNotify.ClipboardChanged
        ' StateAcc and CurTool gate the refresh, so a clipboard change made while another tool is
        ' active does not touch this tool's planes or text.
        If Not (StateAcc Is Nothing) Then
            If StateAcc.CurTool Is Me Then
                'Ensure the paste preview refreshes to account for the new clipboard contents.
                Me.SetPastePreviewTiles(Control.CopiedBlock, True)
                Me.UpdateText()
                StateAcc.ViewState.RefreshMouse()
            End If
        End If
    End Sub
    Public Control As StandardTools
    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As IAbiatharState)
        'If the player is initiating a region, this needs to be set up differently.
        If RightClick Or FirstCorner <> NoPoint Then
            ' A drag's start point becomes the first corner, which sends this same call straight
            ' into the copy branch below.
            If FirstCorner = NoPoint And Response.UiProcessingState.DragTranslationActive(False) And Not Response.UiProcessingState.TranslatedClick Then
                'This is the beginning of a drag, so initiate the copy selection process.
                FirstCorner = New Point(X, Y)
            End If
            If FirstCorner = NoPoint Then
                'We're waiting for a copy selection corner.
                'Hide the paste plane, since what's on it is out of date.
                ShowPastePlane(False)
                ShowSelectPlane(True)
                ' ClearAutoRepeat is used while selecting; the copy branch switches back to
                ' ActAtOrigin, the mode StartUse sets for pasting.
                Response.SetDragTranslationMode(ClickDragTranslationMode.ClearAutoRepeat, False)
                FirstCorner = New Point(X, Y)
                LastMousePoint = NoPoint
                Response.ViewState.RefreshMouse()
                Response.ViewState.RerenderViewer()
            Else
                'We've got both corners; time to copy the selection rectangle.
                Dim FirstCornRef As Point = New Point(Math.Min(CInt(X), FirstCorner.X), Math.Min(CInt(Y), FirstCorner.Y))
                ' Together with the line above, this normalizes the corners: a pending (8, 3) and
                ' a click at (6, 5) give (6, 3) to (8, 5), a 3 by 3 block per plane.
                Dim SecondCornRef As Point = New Point(Math.Max(CInt(X), FirstCorner.X), Math.Max(CInt(Y), FirstCorner.Y))
                'Get the tiles.
                Dim Tiles(2)(,) As UShort
                Dim SomethingCopied As Boolean = False
                For J As Integer = 0 To 2
                    ' Only planes whose PlaneStates value orders before Invisible are copied; each
                    ' copied plane gets its own array of the same size.
                    If Response.PlaneStates(J) < PlaneSelectability.Invisible Then
                        SomethingCopied = True
                        Dim Tls(SecondCornRef.X - FirstCornRef.X, SecondCornRef.Y - FirstCornRef.Y) As UShort
                        Tiles(J) = Tls
                        For I As Integer = FirstCornRef.X To SecondCornRef.X
                            For B As Integer = FirstCornRef.Y To SecondCornRef.Y
                                ' Level data is indexed (x, y, plane), so block index (0, 0) holds
                                ' the top-left tile of the rectangle.
                                Tls(I - FirstCornRef.X, B - FirstCornRef.Y) = CurLevel.Data(I, B, J)
                            Next
                        Next
                    End If
                Next J
                If Not SomethingCopied Then
                    ' With no plane copied the clipboard becomes Nothing, which the paste code
                    ' below treats as nothing to place.
                    Tiles = Nothing
                End If
                'Package those into the instance-wide copied block property.
                Me.Control.CopiedBlock = Tiles
                Me.SetPastePreviewTiles(Tiles, True)
                FirstCorner = NoPoint
                Response.SetDragTranslationMode(ClickDragTranslationMode.ActAtOrigin, False)
                ShowSelectPlane(False)
                ShowPastePlane(True)
                ' The SomethingCopied test keeps the body, which indexes Tiles, from running when
                ' Tiles is Nothing.
                If SomethingCopied And SecondCornRef.X = FirstCornRef.X And SecondCornRef.Y = FirstCornRef.Y Then
                    'Copying a single tile should change your selected tiles.
                    For J As Integer = 0 To 2
                        If Not (Tiles(J) Is Nothing) Then
                            Response.SelTiles(J) = Tiles(J)(0, 0)
                            Response.NotifySelTileChange(J)
                        End If
                    Next
                    Response.ViewState.RerenderSelTiles()
                End If
            End If
            Me.UpdateText()
            Return
        Else
            ' A plain left click with no pending corner drops any selection display and shows the
            ' paste preview before stamping.
            FirstCorner = NoPoint
            Me.ShowSelectPlane(False)
            Me.ShowPastePlane(True)
        End If
        'Regular tile placement.
        If (Not (Me.Control.CopiedBlock Is Nothing)) Then
            Dim Rec As Rectangle
            Dim Height As Integer
            Dim Width As Integer
            Dim Anything As Boolean = False
            For I As Integer = 0 To 2
                If Not Me.Control.CopiedBlock(I) Is Nothing Then
                    Anything = True
                    ' Height takes dimension 0 (the x extent) and Width dimension 1 (the y extent)
                    ' from the first non-Nothing plane; every block built in this document uses
                    ' one size for all its planes.
                    Height = Me.Control.CopiedBlock(I).GetLength(0)
                    Width = Me.Control.CopiedBlock(I).GetLength(1)
                    Exit For
                End If
            Next
            If Anything Then
                ' The rectangle's width is the x extent, so a 3 by 2 block stamped at (10, 4)
                ' covers x 10 to 12 and y 4 to 5.
                Rec = New Rectangle(X, Y, Height, Width)
                ' One undo entry is created on the first stamp of a drag and reused until
                ' ClearDrag sets it back to Nothing, so a whole drag undoes in one step.
                If UndoAction Is Nothing Then
                    UndoAction = New PencilTileUndo(Response.CurLevelID, Me)
                    Response.PushUndoStack(UndoAction)
                End If
                ' Stamps overlapping any earlier stamp of this drag are skipped: with a 2 by 2
                ' block first placed at (4, 4), moving to (5, 4) overlaps and is ignored, while
                ' (6, 4) is placed right beside it.
                If (Not (AlreadyPasted.Any(Function(r) r.IntersectsWith(Rec)))) Then
                    'We haven't pasted this spot yet.
                    For I As Integer = 0 To 2
                        If Not Me.Control.CopiedBlock(I) Is Nothing Then
                            ' Only planes that are Selectable are written, even when the block
                            ' holds tiles for other planes.
                            If Response.PlaneStates(I) <> PlaneSelectability.Selectable Then
                                Continue For
                            End If
                            For X2 As Integer = 1 To Height
                                ' Tiles falling past the level's right or bottom edge are skipped,
                                ' so a stamp near the edge is clipped rather than rejected.
                                If X + X2 - 1 >= Me.CurLevel.Width Then
                                    Continue For
                                End If
                                For Y2 As Integer = 1 To Width
                                    If Y + Y2 - 1 >= Me.CurLevel.Height Then
                                        Continue For
                                    End If
                                    Dim TileVal As UShort = IIf(RightClick, 0, Me.Control.CopiedBlock(I)(X2 - 1, Y2 - 1))
                                    Dim PrevContents As UShort = Me.CurLevel.Data(X + X2 - 1, Y + Y2 - 1, I)
                                    ' Each change records x, y, plane, new value and previous
                                    ' value so the undo entry can restore the old tile.
                                    UndoAction.ModdedTiles.Add(New Tuple(Of UShort, UShort, Byte, UShort, UShort)(X + X2 - 1, Y + Y2 - 1, I, TileVal, PrevContents))
                                    Me.CurLevel.Data(X + X2 - 1, Y + Y2 - 1, I) = TileVal
                                    Response.ViewState.MarkTileDirty(Response.CurLevelID, I, X + X2 - 1, Y + Y2 - 1, TileVal, PrevContents)
                                Next
                            Next X2
                        End If
                    Next
                    ' The rectangle is recorded even where parts were clipped or planes skipped.
                    AlreadyPasted.Add(Rec)
                    Response.MarkChangesMade()
                    Response.ViewState.RerenderViewer()
                End If
            End If
        End If
        Return
    End Sub
    ''' <summary>
    ''' Stamp rectangles placed during the current drag; emptied by ClearDrag.
    ''' </summary>
    Public AlreadyPasted As New List(Of Rectangle)
    Public Sub UpdateText()
        If FirstCorner = NoPoint Then
            ' With no pending corner the text comes from PasteTool's shared UpdateText; otherwise
            ' it reports where the copy started.
            PasteTool.UpdateText(StateAcc, Control, False)
            StateAcc.ViewState.SetContextHelpText("Click to place the selected tiles in the level. (To smear rather than tessellate, switch to the Paster.)" & vbCrLf & vbCrLf & "Right-click or right-drag to copy a block of tiles from the level. (Hold Ctrl to remove paste preview.)", False)
        Else
            StateAcc.ViewState.SetInfoText("Started copy at (" & StateAcc.ViewState.GetNumberDisplay(FirstCorner.X, 2, AbiatharNumberType.Coordinate) & ", " & StateAcc.ViewState.GetNumberDisplay(FirstCorner.Y, 2, AbiatharNumberType.Coordinate) & ")", False)
            StateAcc.ViewState.SetContextHelpText("Click or right-click again on the other corner to define the copy rectangle. If you use a dragging motion, release the mouse at the other corner.", False)
        End If
    End Sub
    Public Overrides Sub StartUse(ByVal Level As IAbiatharLevelWrapper, ByVal Response As IAbiatharState)
        MyBase.StartUse(Level, Response)
        Response.ViewState.SetMouseLocHighlight(False, False)
        Response.SetDragTranslationMode(ClickDragTranslationMode.ActAtOrigin, False)
        ' On first use with an empty clipboard, a 1 by 1 block per plane is built from the
        ' selected tiles so a left click can paste immediately.
        If Control.CopiedBlock Is Nothing Then
            Dim LoadBlock(2)(,) As UShort
            For I As Integer = 0 To 2
                LoadBlock(I) = {{Response.SelTiles(I)}}
            Next
            Control.CopiedBlock = LoadBlock
        End If
        InitSelectPlane(SelPlaneType.RectSelect, Response)
        InitPastePlane(Response)
        Me.SetPastePreviewTiles(Control.CopiedBlock, True)
        ShowSelectPlane(False)
        ClearPastePreview()
        ShowPastePlane(True)
        UpdateText()
        ' Starts with no drag in progress, so an undo entry from an earlier use is not extended.
        ClearDrag()
    End Sub
    Public Overrides Sub InLevelMouseMove(ByVal X As UShort, ByVal Y As UShort, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As IAbiatharState)
        MyBase.InLevelMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
        ' Releasing the left button ends the drag, so the next stamp starts a new undo entry and a
        ' fresh overlap list.
        If Not HoldingLeft Then
            Me.ClearDrag()
        End If
    End Sub
    Public Sub ActionUndone(ByVal Action As PencilTileUndo) Implements IUndoNotificationReceiver.ActionUndone
        ' After an undo the current undo entry must not be extended further, so the drag state is
        ' reset.
        Me.ClearDrag()
    End Sub
    Public Sub ClearDrag()
        UndoAction = Nothing
        AlreadyPasted.Clear()
    End Sub
    ''' <summary>
    ''' Undo entry for the current drag; Nothing between drags.
    ''' </summary>
    Private UndoAction As PencilTileUndo
End Class
