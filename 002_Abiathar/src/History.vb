''' <summary>
''' The Time Machine: lists the undo history, newest first, and undoes everything after the chosen entry
''' </summary>
Public Class History
    Private Sub History_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ListHistory.Items.Clear()
        For Each Entry In Main.UndoStack
            ListHistory.Items.Add(Entry.Item1.ToLongTimeString() & "  " & Entry.Item2.Description)
        Next
    End Sub

    Private Sub ButtonGo_Click(sender As Object, e As EventArgs) Handles ButtonGo.Click
        If ListHistory.SelectedIndex < 0 Then Return
        ' Entries above the chosen one are newer: each is undone and kept for redo
        For i = 1 To ListHistory.SelectedIndex
            Dim Entry = Main.UndoStack.Pop()
            Entry.Item2.Undo(Main.WireupStateWrapper)
            Main.RedoStack.Push(Entry)
        Next
        Main.WireupStateWrapper.MarkChangesMade()
        Close()
    End Sub
End Class
