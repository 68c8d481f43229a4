' Places the selected tile of each active plane at clicked or dragged cells; a right click picks
' up tiles from the level instead. Left-click edits during one drag are gathered into a single
' PencilTileUndo, pushed on the first click. That action is dropped when the mouse moves with no
' button held, after a right click, when the tool is cancelled or restarted, or when the action is
' undone. With the single-tile brush setting, CopyStamp shows the selected tiles as a one-cell
' paste preview.
Option Explicit On
Option Strict On

Public Class PencilTool
    Inherits StandardAbiatharLevelTool
    Implements IUndoNotificationReceiver

    Public Sub New(ByVal Response As Abiathar.Interop.IAbiatharState)
        MyBase.New(True, True, False, False, True)
    End Sub

    Public Sub ActionUndone(ByVal Action As PencilTileUndo) Implements IUndoNotificationReceiver.ActionUndone
        If Action Is UndoAction Then UndoAction = Nothing
    End Sub

    Public Overrides Sub Canceled(ByVal Voluntary As Boolean, ByVal Response As Abiathar.Interop.IAbiatharState)
        MyBase.Canceled(Voluntary, Response)
        UndoAction = Nothing
    End Sub

    Public Overrides Sub InLevelClick(ByVal X As System.UInt16, ByVal Y As System.UInt16, ByVal RightClick As Boolean, ByVal Response As Abiathar.Interop.IAbiatharState)
        If Not RightClick Then
            ' Later cells in the same drag add to this action, so one undo reverts the whole
            ' stroke.
            If UndoAction Is Nothing Then
                UndoAction = New PencilTileUndo(Response.CurLevelID, Me)
                Response.PushUndoStack(UndoAction)
            End If

            PutTile(X, Y, Response)
        Else
            Help.PickUpTiles(Response, X, Y, CurLevel)
            Response.ViewState.RefreshMouse()
            ' Picking up ends the current undo group, and the preview is then rebuilt from the
            ' newly selected tiles.
            UndoAction = Nothing

            CopyStamp(Response)
        End If
    End Sub

    Public Overrides Sub InLevelMouseMove(ByVal X As System.UInt16, ByVal Y As System.UInt16, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As Abiathar.Interop.IAbiatharState)
        ' A move with no button held ends the stroke, so the next click starts a new undo group.
        If Not (HoldingLeft Or HoldingRight) Then UndoAction = Nothing
        MyBase.InLevelMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
    End Sub

    Private Sub PutTile(ByVal X As System.UInt16, ByVal Y As System.UInt16, ByVal State As Abiathar.Interop.IAbiatharState)
        For I = 0 To 2
            ' Only planes with state 0 are written. A cell that already holds the selected tile is
            ' skipped, so it adds no undo entry or dirty mark.
            If State.PlaneStates(I) = 0 Then
                Dim PriorTile As System.UInt16 = CurLevel.Data(X, Y, CByte(I))
                If PriorTile <> State.SelTiles(I) Then
                    CurLevel.Data(X, Y, CByte(I)) = State.SelTiles(I)
                    State.ViewState.MarkTileDirty(State.CurLevelID, CByte(I), X, Y, State.SelTiles(I), PriorTile)
                    UndoAction.AddModTile(X, Y, CByte(I), PriorTile, State.SelTiles(I))
                End If
            End If
        Next
        ' The level is flagged as changed and redrawn even when no tile differed.
        State.MarkChangesMade()
        State.ViewState.RerenderViewer()
    End Sub

    Public Sub CopyStamp(ByVal State As Abiathar.Interop.IAbiatharState)
        ' CopiedBlock holds three 2D arrays. Each active plane gets a 1 by 1 block holding its
        ' selected tile, and the other planes stay Nothing.
        Dim CopiedBlock(2)(,) As System.UInt16
        For I = 0 To 2
            If State.PlaneStates(I) = 0 Then CopiedBlock(I) = New System.UInt16(,) {{State.SelTiles(I)}}
        Next

        SetPastePreviewTiles(CopiedBlock, False)
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolPencil
        End Get
    End Property

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Abiathar.Interop.IAbiatharState) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Tile Placer"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Abiathar.Interop.ToolShortcutKeys
        Get
            Return New Abiathar.Interop.ToolShortcutKeys(System.Windows.Forms.Keys.Oemtilde, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "~"
        End Get
    End Property

    Public Overrides Sub StartUse(ByVal Level As Abiathar.Interop.IAbiatharLevelWrapper, ByVal Response As Abiathar.Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)

        InitPastePlane(Response)

        ' The single-tile brush setting chooses between a one-cell preview and the plain mouse
        ' highlight.
        Dim SingleTile As Boolean = DirectCast(Response.ViewState.Config, AbiatharCoreConfig).KeenNextNostalgia.SingleTileBrush
        ShowPastePlane(SingleTile)
        Response.ViewState.SetMouseLocHighlight(Not SingleTile, False)
        If SingleTile Then CopyStamp(Response)

        UndoAction = Nothing
        Response.SetDragTranslationMode(Abiathar.Interop.ClickDragTranslationMode.SimpleCell, False)
        Response.ViewState.RefreshMouse()

        Response.ViewState.SetContextHelpText("Click or drag to place the selected tiles for each active plane into the level." & vbCrLf & vbCrLf & _
                    "Right-click to copy the tiles in each active plane to the selected tile bay.", False)
    End Sub
End Class
