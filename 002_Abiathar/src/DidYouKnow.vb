''' <summary>
''' A tip shown over the viewer; it fades out once TimerFadeTips is started
''' </summary>
Public Class DidYouKnow
    Private Sub TimerFadeTips_Tick(sender As Object, e As EventArgs) Handles TimerFadeTips.Tick
        ' Opacity is a fraction: the first tick brings a freshly shown tip (Opacity 100) down to full opacity
        Opacity = Math.Min(1, Opacity) - 0.02
        If Opacity <= 0 Then
            TimerFadeTips.Stop()
            Close()
        End If
    End Sub

    Private Sub LabelTip_Click(sender As Object, e As EventArgs) Handles LabelTip.Click
        TimerFadeTips.Stop()
        Close()
    End Sub
End Class
