''' <summary>
''' Bundles several undoable actions into one step that redoes them in list order and undoes them
''' from last to first, borrowing its only child's description when Desc is empty.
''' </summary>
Public Class CompoundUndo
    Inherits Interop.SimpleUndoableAction

    Public Desc As String
    Public Actions As New List(Of Interop.IUndoableAction)

    Public Overrides ReadOnly Property Description As String
        Get
            If Desc = "" And Actions.Count = 1 Then
                Return Actions(0).Description
            End If
            Return Desc
        End Get
    End Property

    Public Overrides Sub Perform(State As Interop.IAbiatharState, IsRedo As Boolean)
        If IsRedo Then
            Actions.ForEach(Sub(ByVal a As Interop.IUndoableAction) a.Redo(State))
        Else
            ' Reverse order means each action is reverted only after every action applied after it
            ' has been reverted.
            For Each a As Interop.IUndoableAction In Enumerable.Reverse(Actions)
                a.Undo(State)
            Next
        End If
    End Sub
End Class
