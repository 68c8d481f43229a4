Imports System.Windows.Forms
Imports Abiathar

''' <summary>
''' Answers the modal windows an action opens, one reply each in the order they appear, as a user would: a file dialog
''' takes a file name and its Save or Open button, an input box its text and OK, a message box the button named by
''' the reply; an Action(Of Form) reply does what it says with the window. Windows beyond the replies are closed.
''' </summary>
Friend Module Dialogs
    Private Function AllControls(Parent As Control) As IEnumerable(Of Control)
        Return Parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Private Sub Reply(Dialog As Form, Answer As Object)
        Dim Act = TryCast(Answer, Action(Of Form))
        If Act IsNot Nothing Then
            Act(Dialog)
            Return
        End If
        Dim Text As String = CStr(Answer)
        Dim Controls = AllControls(Dialog).ToList()
        Dim Buttons = Controls.OfType(Of Button)().ToList()
        Dim FileName = Controls.OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
        Dim Input = Controls.OfType(Of TextBox)().FirstOrDefault()
        If FileName IsNot Nothing Then
            FileName.Text = Text
            Buttons.First(Function(b) b.Text = "Save" Or b.Text = "Open").PerformClick()
        ElseIf Input IsNot Nothing Then
            Input.Text = Text
            Buttons.First(Function(b) b.Text = "OK").PerformClick()
        Else
            Buttons.First(Function(b) b.Text.Replace("&", "") = Text).PerformClick()
        End If
    End Sub

    Friend Sub Answer(Action As Action, ParamArray Replies As Object())
        Dim Pending As New Queue(Of Object)(Replies)
        Dim Answered As New List(Of Form), Seen As Form = Nothing
        Dim Answerer As New Timer With {.Interval = 100}
        AddHandler Answerer.Tick, Sub()
                                      ' Wait windows close themselves when their work is done
                                      Dim Dialog = Application.OpenForms.OfType(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso Not TypeOf f Is Wait)
                                      ' A window is answered once it has stayed on top for a tick, after what its showing opens
                                      Dim Settled As Boolean = Dialog Is Seen
                                      Seen = Dialog
                                      If Dialog Is Nothing Or Not Settled Then Return
                                      If Answered.Contains(Dialog) Or Pending.Count = 0 Then
                                          Dialog.Close()
                                          Return
                                      End If
                                      Answered.Add(Dialog)
                                      Dim Next_ = Pending.Dequeue()
                                      ' Answered once the timer is free again, so the window may open others
                                      Dialog.BeginInvoke(New Action(Sub() Reply(Dialog, Next_)))
                                  End Sub
        Answerer.Start()
        Try
            Action()
        Finally
            Answerer.Stop()
        End Try
    End Sub
End Module
