Imports Abiathar.Interop, System.Drawing, System.Windows.Forms

'A one-tile-at-a-time/brush tool, previously called simply the "Tile Placer" before I implemented drawing a rectangle
'of stuff with it and used it as the base for flood fill and rectangle-fill. It's pretty cool.
Public Class PencilTool
    Inherits StandardAbiatharLevelTool
    Implements IUndoNotificationReceiver

    ''' <summary>
    ''' The undo entry that later clicks in the same drag keep adding to. Nothing means the next
    ''' left click starts and pushes a new entry.
    ''' </summary>
    Dim UndoAction As PencilTileUndo

    Public Sub New(ByVal Response As IAbiatharState)
        MyBase.New(True, True, False, False, True)
    End Sub

    'If the user hits Ctrl-Z and undoes the action we're currently performing, disconnect from it.
    Public Sub ActionUndone(ByVal Action As PencilTileUndo) Implements IUndoNotificationReceiver.ActionUndone
        ' Without this, later clicks in the drag would keep adding tiles to an entry that has
        ' already been undone.
        If Action Is UndoAction Then
            UndoAction = Nothing
        End If
    End Sub

    'Disconnect from the currently built-up tile stack when the tool goes away, as well, so the user can Ctrl-Z it, et cetera.
    Public Overrides Sub Canceled(ByVal Voluntary As Boolean, ByVal Response As Interop.IAbiatharState)
        MyBase.Canceled(Voluntary, Response)
        ' Clearing the reference closes the entry, so a later use of the tool never adds to it.
        UndoAction = Nothing
    End Sub

    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        If Not RightClick Then
            ' The entry goes on the undo stack before any tile is placed, and PutTile fills it in
            ' place. One press-and-drag therefore becomes a single undo step.
            If UndoAction Is Nothing Then
                UndoAction = New PencilTileUndo(Response.CurLevelID, Me)
                Response.PushUndoStack(UndoAction)
            End If

            'Plop the selected tiles for each active plane.
            PutTile(X, Y, Response)
        Else
            'If hitting the right mouse button, pick up tiles instead of putting them.
            Help.PickUpTiles(Response, X, Y, CurLevel)
            Response.ViewState.RefreshMouse()
            'We've done it with the undo action already--terminate it. This prevents combo breaker issues.
            UndoAction = Nothing
            'Copy current mouse terrain
            CopyStamp(Response)
        End If
    End Sub

    Public Overrides Sub InLevelMouseMove(ByVal X As UShort, ByVal Y As UShort, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As Interop.IAbiatharState)
        'When we start moving the mouse without mashing a button, terminate the undo action. This creates a clean distinction between
        'actions.
        If Not (HoldingLeft Or HoldingRight) Then
            UndoAction = Nothing
        End If
        'Call the base
        MyBase.InLevelMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
    End Sub

    ''' <summary>
    ''' Writes the selected tile into every plane in state 0. It relies on InLevelClick having
    ''' created UndoAction first.
    ''' </summary>
    Private Sub PutTile(ByVal X As UShort, ByVal Y As UShort, ByVal State As Interop.IAbiatharState)
        For I As Integer = 0 To 2
            If State.PlaneStates(I) = 0 Then
                'For the background/foreground planes, simply place the tile and mark the spot on the screen for an update
                Dim OldTile As UShort = CurLevel.Data(X, Y, I)

                ' Tiles that already match are skipped, so dragging over them adds no undo entries
                ' and marks nothing dirty.
                If OldTile <> State.SelTiles(I) Then
                    CurLevel.Data(X, Y, I) = State.SelTiles(I)
                    State.ViewState.MarkTileDirty(State.CurLevelID, I, X, Y, State.SelTiles(I), OldTile)
                    UndoAction.AddModTile(X, Y, I, OldTile, State.SelTiles(I))
                End If
            End If
        Next

        ' This runs even when every tile already matched.
        State.MarkChangesMade()
        State.ViewState.RerenderViewer()
    End Sub

    Public Sub CopyStamp(ByVal State As Interop.IAbiatharState)
        ' Only planes in state 0 get a 1x1 stamp. The other slots stay Nothing, so the preview
        ' shows nothing for them.
        Dim Tiles As UShort()(,) = New UShort(2)(,) {}
        For I As Integer = 0 To 2
            If State.PlaneStates(I) = 0 Then
                Tiles(I) = New UShort(,) {{State.SelTiles(I)}}
            End If
        Next

        SetPastePreviewTiles(Tiles, False)
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)

        'Init paste plane
        InitPastePlane(Response)

        ' In single-tile brush mode the cursor shows the selected tiles instead of a plain
        ' location highlight.
        Dim [Single] As Boolean = CType(Response.ViewState.Config, AbiatharCoreConfig).KeenNextNostalgia.SingleTileBrush
        'Show the paste plane if the config mode calls for it. Set to copy single tile and show select plane if otherwise.
        ShowPastePlane([Single])
        Response.ViewState.SetMouseLocHighlight(Not [Single], False)
        If [Single] Then
            CopyStamp(Response)
        End If

        'Nothing to undo
        UndoAction = Nothing
        'Drag-draw on the level
        Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.InLevelClick, False)
        'Draw the plane to the screen
        Response.ViewState.RefreshMouse()
        'Document the tool
        Response.ViewState.SetContextHelpText("Click or drag to place the selected tiles for each active plane into the level." + vbCrLf + vbCrLf + _
                                              "Right-click to copy the tiles in each active plane to the selected tile bay.", False)
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolPencil
        End Get
    End Property

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Tile Placer"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New ToolShortcutKeys(Keys.Oemtilde, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "~"
        End Get
    End Property
End Class
