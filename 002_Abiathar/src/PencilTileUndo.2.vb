''' <summary>
''' Tile undo step that lets the base TileUndo replay the change, for undo or redo, and then reports
''' itself to the PencilTool that created it.
''' </summary>
Public Class PencilTileUndo
    Inherits TileUndo

    Dim Tool As PencilTool

    Public Sub New(ByVal CurID As Byte, ByVal NotifyTool As PencilTool)
        MyBase.New(CurID)
        Tool = NotifyTool
    End Sub

    Public Overrides Sub Perform(ByVal State As Interop.IAbiatharState, ByVal IsRedo As Boolean)
        MyBase.Perform(State, IsRedo)
        Tool.ActionUndone(Me)
    End Sub
End Class
