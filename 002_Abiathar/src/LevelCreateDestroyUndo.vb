' Records the adding or deleting of one level for undo and redo. Both directions run through
' Perform, which then refreshes the level list, moves to a level that exists and redraws.
Imports Abiathar.Interop

Public Class LevelCreateDestroyUndo
    Implements IUndoableAction

    Private LevelID As Byte
    Private InitCreate As Boolean
    ''' <summary>
    ''' The constructor leaves this unset, so it must hold the level's wrapper before any step
    ''' re-adds the level.
    ''' </summary>
    Public Level As IAbiatharLevelWrapper

    ReadOnly Property Description As String Implements IUndoableAction.Description
        Get
            If InitCreate Then
                Return "Add level " & LevelID
            Else
                Return "Delete level " & LevelID
            End If
        End Get
    End Property

    Public Sub New(ByVal ID As Byte, ByVal Created As Boolean)
        InitCreate = Created
        LevelID = ID
    End Sub

    Sub Redo(ByVal State As IAbiatharState) Implements IUndoableAction.Redo
        Perform(State, True)
    End Sub

    Sub Undo(ByVal State As IAbiatharState) Implements IUndoableAction.Undo
        Perform(State, False)
    End Sub

    Public Sub Perform(ByVal State As IAbiatharState, ByVal IsRedo As Boolean)
        ' Xor with the inverted creation flag means a creation adds on redo and deletes on undo,
        ' and a deletion does the opposite. For example, undoing a delete gives False Xor True,
        ' which is True, so Level is added back.
        If IsRedo Xor (Not InitCreate) Then
            State.Levels.Add(LevelID, Level)
            State.InitializeLevelViewState(LevelID)
        Else
            State.Levels.Delete(LevelID)
            State.DestroyLevelViewState(LevelID)
        End If

        State.ViewState.RefreshLevelList()
        State.ViewState.MoveToExtantLevel()
        State.ViewState.RerenderViewer()
    End Sub
End Class
