''' <summary>
''' An undo step that first runs the inherited tile undo and then passes itself to the PencilTool
''' that created it.
''' </summary>
Public Class PencilTileUndo : Inherits TileUndo
    Public Sub New(ByVal CurID As Byte, ByVal NotifyTool As PencilTool)
        MyBase.New(CurID)
        Tool = NotifyTool
    End Sub

    Public Overrides Sub Perform(ByVal State As Interop.IAbiatharState, ByVal IsRedo As Boolean)
        MyBase.Perform(State, IsRedo)
        Tool.ActionUndone(Me)
    End Sub
End Class
