''' <summary>
''' Stores one tile property change, with old and new value, for either the foreground or the
''' background tileinfo table. Perform writes back the value that matches the direction, signals the
''' change and calls both ViewState rerender methods.
''' </summary>
Public Class TileinfoUndo
    Implements Interop.IUndoableAction

    Dim IsFore As Boolean
    Dim OldP, NewP As ULong
    Dim TileID As UInt16
    Dim Desc As String
    ReadOnly Property Description As String Implements Interop.IUndoableAction.Description
        Get
            Return Desc
        End Get
    End Property

    Public Sub New(ByVal Foreground As Boolean, ByVal OldProp As ULong, ByVal NewProp As ULong, ByVal Tile As UInt16, ByVal Description As String)
        IsFore = Foreground
        OldP = OldProp
        NewP = NewProp
        TileID = Tile
        Desc = Description
    End Sub

    Public Sub Redo(State As Interop.IAbiatharState) Implements Interop.IUndoableAction.Redo
        Perform(State, True)
    End Sub

    Public Sub Undo(State As Interop.IAbiatharState) Implements Interop.IUndoableAction.Undo
        Perform(State, False)
    End Sub

    Public Sub Perform(State As Interop.IAbiatharState, IsRedo As Boolean)
        If IsFore Then
            ' IIf evaluates both arguments and returns Object, which is converted to the
            ' property's type on assignment; redo writes NewP, undo writes OldP.
            State.TileinfoAccessor.ForegroundTileProp(TileID) = IIf(IsRedo, NewP, OldP)
        Else
            State.TileinfoAccessor.BackgroundTileProp(TileID) = IIf(IsRedo, NewP, OldP)
        End If

        ' The plane number sent is 1 for foreground and 0 for background.
        State.NotifyTileinfoChange(IIf(IsFore, 1, 0))

        State.ViewState.RerenderViewer()
        State.ViewState.RerenderSelTiles()
    End Sub

End Class
