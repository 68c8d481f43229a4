''' <summary>
''' Places single tiles by clicking. A left click writes the selected tile of every Normal plane at
''' that cell and records it as its own TileUndo, while a right click picks the tiles under the
''' pointer into the selection. Each mouse move rebuilds a 1-by-1 preview stamp from the current
''' selection before the base handler runs, so the preview follows picked or changed tiles. The
''' shortcut mirrors PencilTool: Esc by default, and ~ when SwapKeys is set.
''' </summary>
Public Class TileTweakTool
    Inherits StandardAbiatharLevelTool

    Public Sub New(ByVal UseSwappedShortcut As Boolean)
        MyBase.New(True, True, False, False, True)
        SwapKeys = UseSwappedShortcut
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolTweak
        End Get
    End Property

    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        If RightClick Then
            For i As Integer = 0 To 2
                If Response.PlaneStates(i) = PlaneState.Normal Then
                    Response.SelTiles(i) = CurLevel.Data(X, Y, i)
                    Response.NotifySelTileChange(i)
                End If
            Next
            Response.ViewState.RerenderSelTiles()
        Else
            Dim TilesMade As New TileUndo(Response.CurLevelID)
            Dim OldTile As UShort
            For i As Integer = 0 To 2
                ' The old tile is read for every plane but used only for Normal ones.
                OldTile = CurLevel.Data(X, Y, i)
                If Response.PlaneStates(i) = PlaneState.Normal Then
                    ' Unlike the pencil, this writes and records the tile even when it already
                    ' matches, so every left click pushes an undo entry.
                    CurLevel.Data(X, Y, i) = Response.SelTiles(i)
                    Response.ViewState.MarkTileDirty(Response.CurLevelID, i, X, Y, Response.SelTiles(i), OldTile)
                    ' Entry order is (x, y, plane, new tile, old tile), the same layout PasteTool
                    ' builds.
                    TilesMade.ModdedTiles.Add(Tuple.Create(X, Y, CByte(i), Response.SelTiles(i), OldTile))
                End If
            Next
            Response.MarkChangesMade()
            Response.ViewState.RerenderViewer()
            ' The tool stays active after the click, so repeated clicks give one undo entry each.
            Response.PushUndoStack(TilesMade)
        End If
    End Sub

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Tile Tweaker"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(IIf(Of Keys)(SwapKeys, Keys.Oemtilde, Keys.Escape), False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return IIf(Of String)(SwapKeys, "~", "Esc")
        End Get
    End Property

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        InitPastePlane(Response)
        ' The preview is shown only when the Core/Preview/SingleTile setting converts to True.
        ShowPastePlane(CBool(Interop.ConfigHelper.Element(Response.ViewState.Config, "Core/Preview/SingleTile")))
    End Sub

    Public Overrides Sub InLevelMouseMove(ByVal X As UShort, ByVal Y As UShort, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As Interop.IAbiatharState)
        CopyStamp(Response)
        MyBase.InLevelMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
    End Sub

    ''' <summary>
    ''' Set up preview stamp tiles
    ''' </summary>
    Public Sub CopyStamp(ByVal State As Interop.IAbiatharState)
        'Copy current block into preview stamp
        Dim StampFull As UShort()(,) = New UShort(2)(,) {Nothing, Nothing, Nothing}
        For i As Integer = 0 To 2
            If State.PlaneStates(i) = PlaneState.Normal Then
                StampFull(i) = New UShort(0, 0) {}
                StampFull(i)(0, 0) = State.SelTiles(i)
            End If
        Next
        SetPastePreviewTiles(StampFull)
    End Sub
End Class
