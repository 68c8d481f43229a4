''' <summary>
''' Freehand tile placer: a left click or drag writes the selected tile of each plane in state 0 at
''' every spot the cursor passes, and a right click or drag picks the tiles there into the
''' selection. A stroke gathers into one PencilTileUndo in UndoAction, pushed when the stroke starts
''' and extended as it goes. Releasing, cancelling, restarting or undoing that action makes the next
''' stroke start a new one. A one-tile preview of the selection follows the cursor.
''' </summary>
Public Class PencilTool : Inherits StandardAbiatharLevelTool

    Public Sub New(UseSwappedShortcut As Boolean, Response As Interop.IAbiatharState)
        MyBase.New(True, True, False, False, True)
        SwapKeys = UseSwappedShortcut
    End Sub

    ''' <summary>
    ''' Dropping the open stroke when it is the undone action keeps later tiles out of an undone
    ''' entry.
    ''' </summary>
    Public Sub ActionUndone(Action As PencilTileUndo)
        If Action Is UndoAction Then
            UndoAction = Nothing
        End If
    End Sub

    Public Overrides Sub Canceled(Voluntary As Boolean, Response As Interop.IAbiatharState)
        MyBase.Canceled(Voluntary, Response)
        UndoAction = Nothing
    End Sub

    Public Overrides Sub InLevelClick(X As UShort, Y As UShort, RightClick As Boolean, Response As Interop.IAbiatharState)
        If RightClick Then
            ' A click is handled as a move with the matching button held, so one click paints or
            ' picks a single spot.
            InLevelMouseMove(X, Y, False, True, Response)
        Else
            InLevelMouseMove(X, Y, True, False, Response)
        End If
    End Sub

    ''' <summary>
    ''' The last undoable that we created. It gets cleared when the pencil tool is finished.
    ''' </summary>
    Private UndoAction As PencilTileUndo

    Public Overrides Sub InLevelMouseMove(X As UShort, Y As UShort, HoldingLeft As Boolean, HoldingRight As Boolean, Response As Interop.IAbiatharState)
        If HoldingLeft Then
            If UndoAction Is Nothing Then
                ' The undo goes on the stack when the stroke begins and PutTile fills it in
                ' afterwards.
                UndoAction = New PencilTileUndo(Response.CurLevelID, Me)
                Response.PushUndoStack(UndoAction)
            End If

            PutTile(X, Y, Response)
        ElseIf HoldingRight Then
            For count = 0 To 2
                ' Only planes in state 0 take the picked tile, and the open stroke is closed so a
                ' later left drag starts a new undo.
                If Response.PlaneStates(count) = 0 Then
                    Response.SelTiles(count) = CurLevel(X, Y, CByte(count))
                    Response.NotifySelTileChange(CByte(count))
                End If
            Next
            Response.ViewState.RerenderSelTiles()
            UndoAction = Nothing
        Else
            UndoAction = Nothing
        End If
        ' The preview is rebuilt on every move, so it shows tiles just picked with a right-click.
        CopyStamp(Response)
        MyBase.InLevelMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
    End Sub

    ''' <summary>
    ''' Needs UndoAction set, which InLevelMouseMove ensures for left-held moves. Tiles already
    ''' equal to the selection are skipped, so dragging over painted spots adds no undo entries.
    ''' </summary>
    Private Sub PutTile(X As UShort, Y As UShort, State As Interop.IAbiatharState)
        For count = 0 To 2
            If State.PlaneStates(count) = 0 Then
                Dim oldTile = CurLevel(X, Y, CByte(count))
                If oldTile <> State.SelTiles(count) Then
                    CurLevel(X, Y, CByte(count)) = State.SelTiles(count)
                    State.ViewState.MarkTileDirty(State.CurLevelID, CByte(count), X, Y, State.SelTiles(count), oldTile)
                    UndoAction.AddModTile(X, Y, CByte(count), oldTile, State.SelTiles(count))
                End If
            End If
        Next
        State.MarkChangesMade()
        State.ViewState.RerenderViewer()
    End Sub



    Public Sub CopyStamp(State As Interop.IAbiatharState)
        ' Planes not in state 0 stay Nothing, so the preview shows only the planes that would be
        ' painted.
        Dim CopiedBlock()(,) As UShort = {Nothing, Nothing, Nothing}
        For count = 0 To 2
            If State.PlaneStates(count) = 0 Then
                CopiedBlock(count) = New UShort(0, 0) {{State.SelTiles(count)}}
            End If
        Next
        SetPastePreviewTiles(CopiedBlock)
    End Sub

    Public Overrides Sub StartUse(Level As Interop.IAbiatharLevelWrapper, Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        InitPastePlane(Response)
        ShowPastePlane(DirectCast(Response.ViewState.Config, AbiatharCoreConfig).KeenNextNostalgia.SingleTileBrush)
        UndoAction = Nothing
        Response.ViewState.SetContextHelpText("Click or drag to place the selected tiles for each active plane into the level." + vbNewLine + vbNewLine + _
                                              "Right-click to copy the tiles in each active plane to the selected tile bay.", False)
    End Sub

    Public Overrides ReadOnly Property Icon As Image
        Get
            Return My.Resources.ToolPencil
        End Get
    End Property

    Public Overrides Function KeyPress(Key As Integer, Control As Boolean, Alt As Boolean, Shift As Boolean, Response As Interop.IAbiatharState) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Freeform Tile Placer"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            ' SwapKeys picks Escape over the tilde key; TileTweakTool makes the opposite choice
            ' for the same flag, so the two tools trade shortcuts.
            Return New Interop.ToolShortcutKeys(IIf(SwapKeys, Keys.Escape, Keys.Oemtilde), False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return IIf(SwapKeys, "Esc", "~")
        End Get
    End Property
End Class
