''' <summary>
''' Tile placement tool. A left click or drag writes the selected tile of each active plane
''' (PlaneStates 0) into the level. A right click picks up the tiles under the cursor into the tile
''' bays and refreshes the preview stamp. All tiles placed in one continuous stroke share one
''' PencilTileUndo, held in UndoAction. It is created and pushed on the first left click, then
''' filled as tiles change. UndoAction is cleared when the mouse moves with no button held, on a
''' right click, on cancel, on restart, or when that same action is undone, so the next click starts
''' a new record.
''' </summary>
Public Class PencilTool
    Inherits StandardAbiatharLevelTool
    Implements IUndoNotificationReceiver

    Public Sub New(ByVal Response As Interop.IAbiatharState)
        MyBase.New(True, True, False, False, True)
    End Sub
    ''' <summary>
    ''' Receives undo notifications. Dropping the stroke's action here stops further drawing from
    ''' appending to an entry that has already been undone.
    ''' </summary>
    Public Sub ActionUndone(Action As PencilTileUndo) Implements IUndoNotificationReceiver.ActionUndone
        If Action Is UndoAction Then UndoAction = Nothing
    End Sub

    Public Overrides Sub Canceled(ByVal Voluntary As Boolean, ByVal Response As Interop.IAbiatharState)
        MyBase.Canceled(Voluntary, Response)

        UndoAction = Nothing
    End Sub
    Public Overrides Sub InLevelClick(ByVal X As System.UInt16, ByVal Y As System.UInt16, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)

        If Not RightClick Then
            ' The undo entry is pushed before any tile changes and then grows in place as PutTile
            ' adds modifications during the drag.
            If UndoAction Is Nothing Then
                UndoAction = New PencilTileUndo(Response.CurLevelID, Me)
                Response.PushUndoStack(UndoAction)
            End If
            PutTile(X, Y, Response)
        Else
            Abiathar.Help.PickUpTiles(Response, X, Y, CurLevel)
            Response.ViewState.RefreshMouse()
            UndoAction = Nothing
            CopyStamp(Response)
        End If
    End Sub
    Public Overrides Sub InLevelMouseMove(ByVal X As System.UInt16, ByVal Y As System.UInt16, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As Interop.IAbiatharState)
        ' Moving with neither button held ends the current stroke, so the next press gets its own
        ' undo entry.
        If Not (HoldingLeft Or HoldingRight) Then
            UndoAction = Nothing
        End If
        MyBase.InLevelMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
    End Sub

    Private Sub PutTile(ByVal X As System.UInt16, ByVal Y As System.UInt16, State As Interop.IAbiatharState)
        For Plane1 = 0 To 2
            ' Only planes whose state is 0 are written; others are left untouched.
            If State.PlaneStates(Plane1) = 0 Then
                Dim oldTile = CurLevel.Data(X, Y, CByte(Plane1))
                ' Tiles that already hold the selected value are skipped, so undo entries and
                ' dirty marks contain only real changes. For example, painting tile 5 over tile 5
                ' records nothing.
                If Not oldTile = State.SelTiles(Plane1) Then
                    CurLevel.Data(X, Y, CByte(Plane1)) = State.SelTiles(Plane1)
                    State.ViewState.MarkTileDirty(State.CurLevelID, CByte(Plane1), X, Y, State.SelTiles(Plane1), oldTile)
                    UndoAction.AddModTile(X, Y, CByte(Plane1), oldTile, State.SelTiles(Plane1))
                End If
            End If
        Next
        ' Changes are flagged and the viewer rerendered after every call, even when no plane was
        ' modified.
        State.MarkChangesMade()
        State.ViewState.RerenderViewer()
    End Sub

    Sub CopyStamp(State As Interop.IAbiatharState)
        ' Stamp data for three planes. Each active plane gets a 1x1 array holding its selected
        ' tile, and inactive planes stay Nothing.
        Dim bleh(2)(,) As UInt16
        For Plane = 0 To 2
            If State.PlaneStates(Plane) = 0 Then
                bleh(Plane) = {{State.SelTiles(Plane)}}
            End If
        Next
        SetPastePreviewTiles(bleh, False)
    End Sub

    Public Overrides Sub StartUse(Level As Interop.IAbiatharLevelWrapper, Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        InitPastePlane(Response)

        ' SingleTileBrush chooses between showing the stamp preview and highlighting the mouse
        ' location; exactly one of the two is enabled.
        Dim Choice = CType(Response.ViewState.Config, AbiatharCoreConfig).KeenNextNostalgia.SingleTileBrush
        ShowPastePlane(Choice)
        Response.ViewState.SetMouseLocHighlight(Not Choice, False)

        If Choice Then CopyStamp(Response)

        UndoAction = Nothing
        ' SingleTile drag mode delivers clicks tile by tile while dragging, which is how a drag
        ' paints a continuous line.
        Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.SingleTile, False)
        Response.ViewState.RefreshMouse()

        Response.ViewState.SetContextHelpText("Click or drag to place the selected tiles for each active plane into the level." + vbCrLf + vbCrLf +
"Right-click to copy the tiles in each active plane to the selected tile bay.", False)
    End Sub
    ''' <summary>
    ''' The tool handles no keys and reports every key press as unhandled.
    ''' </summary>
    Public Overrides Function KeyPress(Key As Integer, Control As Boolean, Alt As Boolean, Shift As Boolean, Response As Interop.IAbiatharState) As Boolean
        Return False
    End Function
    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolPencil
        End Get
    End Property
    Public Overrides ReadOnly Property Name As String
        Get
            Return "Tile Placer"
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.Oemtilde, False, False, False)
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "~"
        End Get
    End Property
End Class
