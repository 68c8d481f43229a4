' A tile undo step that, after the base Perform runs, reports itself to the stored pencil tool
' through ActionUndone.
Partial Public Class PencilTileUndo
    Inherits TileUndo
    Public Sub New(ByVal CurID As Byte, ByVal NotifyTool As PencilTool)
        MyBase.New(CurID)
        Me.Tool = NotifyTool
    End Sub

    Public Overloads Overrides Sub Perform(ByVal State As Interop.IAbiatharState, ByVal IsRedo As Boolean)
        MyBase.Perform(State, IsRedo)
        Tool.ActionUndone(Me)
    End Sub
End Class
