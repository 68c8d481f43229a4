Public Class BufferedPanel
    Inherits Panel
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Public wrapper, since DoubleBuffered is protected and cannot be set from outside the panel.
    ''' </summary>
    Property UseDoubleBuffering As Boolean
        Get
            Return DoubleBuffered
        End Get
        Set(value As Boolean)
            DoubleBuffered = value
        End Set
    End Property

    '   This should never be needed but Graphics.Abiathar.vb refuses to send mouse events to the text tool when they aren't being properly handled by the SplitContainer, which tells them to go here.
    '   So I force them in manually. WHY MICROSOFT
    Friend Sub FireMouseover(Args As MouseEventArgs)
        ' Raises MouseMove so handlers attached to this panel run.
        OnMouseMove(Args)
    End Sub

End Class
