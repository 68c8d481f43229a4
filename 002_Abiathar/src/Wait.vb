''' <summary>
''' Runs an action on this form's BackgroundWorker while showing the form modally with a caption,
''' then rethrows on the calling thread any exception the action raised.
''' </summary>
Public Class Wait

    Private Shared OperationError As Exception

    Public Shared Sub DoOperation(ByVal Text As String, ByVal Operation As Action)
        OperationError = Nothing
        My.Forms.Wait.Operation.Text = Text & "..."
        My.Forms.Wait.Worker.RunWorkerAsync(Operation)
        My.Forms.Wait.ShowDialog()
        ' ShowDialog blocks until the completed handler closes the form, so OperationError is
        ' already set here.
        If OperationError IsNot Nothing Then Throw OperationError
    End Sub

    Private Sub Worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles Worker.DoWork
        DirectCast(e.Argument, Action).Invoke()
    End Sub

    Private Sub Worker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Worker.RunWorkerCompleted
        OperationError = e.Error
        Close()
    End Sub
End Class
