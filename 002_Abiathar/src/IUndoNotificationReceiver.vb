''' <summary>
''' Is told about each PencilTileUndo action when it is undone.
''' </summary>
Public Interface IUndoNotificationReceiver
    Sub ActionUndone(ByVal Action As PencilTileUndo)
End Interface
