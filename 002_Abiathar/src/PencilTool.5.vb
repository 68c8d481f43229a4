''' <summary>
''' Freeform tile drawing. While the left button is held, each mouse move writes the selected tile
''' of every plane in Normal state at the pointer; a right click instead picks up the tiles under
''' the pointer into the selection. All writes of one drag go into a single PencilTileUndo, which is
''' created and pushed on the first drawing move and then filled in as the drag goes on. UndoAction
''' is cleared on button release, right click, cancel and activation, and when ActionUndone reports
''' that action undone, so the next drag starts a fresh entry.
''' </summary>
Public Class PencilTool
    Inherits StandardAbiatharLevelTool

    ''' <summary>
    ''' Undo entry of the drag in progress; Nothing between drags.
    ''' </summary>
    Private UndoAction As PencilTileUndo

    Public Sub New(ByVal UseSwappedShortcut As Boolean)
        MyBase.New(True, True, False, False, True)
        SwapKeys = UseSwappedShortcut
    End Sub

    Public Overrides Sub Canceled(ByVal Voluntary As Boolean, ByVal Response As Interop.IAbiatharState)
        MyBase.Canceled(Voluntary, Response)
        UndoAction = Nothing
    End Sub

    Public Sub ActionUndone(ByVal Action As PencilTileUndo)
        ' Compared by reference, so later moves add no tiles to an entry that has been undone; the
        ' next drawing move makes a new one.
        If Action Is UndoAction Then UndoAction = Nothing
    End Sub

    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        If RightClick Then
            For i As Integer = 0 To 2
                ' Only planes in Normal state take the picked tile.
                If Response.PlaneStates(i) = PlaneState.Normal Then
                    Response.SelTiles(i) = CurLevel.Data(X, Y, i)
                    Response.NotifySelTileChange(i)
                End If
            Next
            Response.ViewState.RerenderSelTiles()
            UndoAction = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Respond to click-dragging
    ''' </summary>
    Public Overrides Sub InLevelMouseMove(ByVal X As UShort, ByVal Y As UShort, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As Interop.IAbiatharState)
        If HoldingLeft Then
            If UndoAction Is Nothing Then
                UndoAction = New PencilTileUndo(Response.CurLevelID, Me)
                ' Pushed before any tile is added; PutTile keeps adding to this same object for
                ' the rest of the drag.
                Response.PushUndoStack(UndoAction)
            End If
            PutTile(X, Y, Response)
        Else
            UndoAction = Nothing
        End If
        MyBase.InLevelMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
    End Sub

    ''' <summary>
    ''' Place tile, add undo, and mark as changed
    ''' </summary>
    Private Sub PutTile(ByVal X As UShort, ByVal Y As UShort, ByVal State As Interop.IAbiatharState)
        Dim OldTile As UShort
        For i As Integer = 0 To 2
            If State.PlaneStates(i) = PlaneState.Normal Then
                OldTile = CurLevel.Data(X, Y, i)
                ' Unchanged cells are neither written nor recorded, so dragging back over tiles
                ' already painted adds no repeated entries.
                If OldTile <> State.SelTiles(i) Then
                    CurLevel.Data(X, Y, i) = State.SelTiles(i)
                    State.ViewState.MarkTileDirty(State.CurLevelID, i, X, Y, State.SelTiles(i), OldTile)
                    UndoAction.AddModTile(X, Y, i, OldTile, State.SelTiles(i))
                End If
            End If
        Next
        ' Called on every drawing move, even when no tile changed.
        State.MarkChangesMade()
        State.ViewState.RerenderViewer()
    End Sub

    ''' <summary>
    ''' Set up preview stamp tiles
    ''' </summary>
    Public Sub CopyStamp(ByVal State As Interop.IAbiatharState)
        'Copy current tile into preview stamp
        Dim StampFull As UShort()(,) = New UShort(2)(,) {Nothing, Nothing, Nothing}
        ' Builds a 1-by-1 stamp for each Normal plane and leaves the other planes Nothing, then
        ' hands it to the paste preview.
        For i As Integer = 0 To 2
            If State.PlaneStates(i) = PlaneState.Normal Then
                StampFull(i) = New UShort(0, 0) {}
                StampFull(i)(0, 0) = State.SelTiles(i)
            End If
        Next
        SetPastePreviewTiles(StampFull)
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        InitPastePlane(Response)
        ' The preview is shown as the Core/Preview/SingleTile setting dictates.
        ShowPastePlane(Interop.ConfigHelper.Element(Response.ViewState.Config, "Core/Preview/SingleTile"))
        UndoAction = Nothing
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
            Return "Freeform Tile Placer"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            ' SwapKeys exchanges ~ and Esc with TileTweakTool, which uses the opposite mapping for
            ' the same flag.
            Return New Interop.ToolShortcutKeys(IIf(Of Keys)(SwapKeys, Keys.Escape, Keys.Oemtilde), False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return IIf(Of String)(SwapKeys, "Esc", "~")
        End Get
    End Property
End Class
