''' <summary>
''' Single-click tile placer: each left click writes the selected tile of every plane in state 0 at
''' the clicked spot as its own undo step. A right click copies the tiles at that spot into the
''' selection. Mouse moves only refresh a one-tile preview of the selection, so unlike PencilTool
''' nothing is painted on drag.
''' </summary>
Public Class TileTweakTool : Inherits StandardAbiatharLevelTool

    Public Sub New(UseSwappedShortcut As Boolean, Response As Interop.IAbiatharState)
        ' The base constructor's second argument comes from the SingleTileBrush setting read at
        ' construction, the same setting StartUse uses to decide whether to show the preview.
        MyBase.New(True, DirectCast(Response.ViewState.Config, AbiatharCoreConfig).KeenNextNostalgia.SingleTileBrush, False, False, True)
        SwapKeys = UseSwappedShortcut
    End Sub

    Public Overrides ReadOnly Property Icon As Image
        Get
            Return My.Resources.ToolTweak
        End Get
    End Property

    Public Overrides Sub InLevelClick(X As UShort, Y As UShort, RightClick As Boolean, Response As Interop.IAbiatharState)
        If Not RightClick Then

            Dim Undo As New TileUndo(Response.CurLevelID)

            For count = 0 To 2
                Dim oldTile = CurLevel.Data(X, Y, CByte(count))
                ' Active planes are written even when the tile is unchanged, so each click yields
                ' an undo with one entry per active plane.
                If Response.PlaneStates(count) = 0 Then
                    CurLevel.Data(X, Y, CByte(count)) = Response.SelTiles(count)
                    Response.ViewState.MarkTileDirty(Response.CurLevelID, CByte(count), X, Y, Response.SelTiles(count), oldTile)
                    ' The tuple stores the new tile before the old one, the same order PasteTool
                    ' uses.
                    Undo.ModdedTiles.Add(Tuple.Create(X, Y, CByte(count), Response.SelTiles(count), oldTile))
                End If
            Next

            Response.MarkChangesMade()
            Response.ViewState.RerenderViewer()
            Response.PushUndoStack(Undo)

        Else
            ' Picking changes only the selection, not the level, so no undo or change mark is
            ' made.
            For count = 0 To 2
                If Response.PlaneStates(count) = 0 Then
                    Response.SelTiles(count) = CurLevel.Data(X, Y, CByte(count))
                    Response.NotifySelTileChange(CByte(count))
                End If
            Next
            Response.ViewState.RerenderSelTiles()
        End If

    End Sub

    Public Overrides Function KeyPress(Key As Integer, Control As Boolean, Alt As Boolean, Shift As Boolean, Response As Interop.IAbiatharState) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Tile Tweaker"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            ' SwapKeys selects tilde over Escape, the reverse of PencilTool.
            Return New Interop.ToolShortcutKeys(IIf(SwapKeys, Keys.Oemtilde, Keys.Escape), False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return IIf(SwapKeys, "~", "Esc")
        End Get
    End Property

    Public Overrides Sub StartUse(Level As Interop.IAbiatharLevelWrapper, Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        InitPastePlane(Response)
        ShowPastePlane(DirectCast(Response.ViewState.Config, AbiatharCoreConfig).KeenNextNostalgia.SingleTileBrush)
        Response.ViewState.SetContextHelpText("Click to place the selected tiles from all active planes into the level." + vbNewLine + vbNewLine + _
                                              "Right-click to copy the tiles for each active plane into the selected tile bay.", False)
    End Sub


    Public Overrides Sub InLevelMouseMove(X As UShort, Y As UShort, HoldingLeft As Boolean, HoldingRight As Boolean, Response As Interop.IAbiatharState)
        ' Rebuilt on every move so the preview follows any change to the selection.
        CopyStamp(Response)
        MyBase.InLevelMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
    End Sub

    Public Sub CopyStamp(State As Interop.IAbiatharState)
        Dim CopiedBlock()(,) As UShort = {Nothing, Nothing, Nothing}
        For count = 0 To 2
            If State.PlaneStates(count) = 0 Then
                CopiedBlock(count) = New UShort(0, 0) {{State.SelTiles(count)}}
            End If
        Next
        SetPastePreviewTiles(CopiedBlock)
    End Sub

End Class
