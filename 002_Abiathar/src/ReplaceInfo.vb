' Caps the probability input at the current range value whenever the range changes.
Option Strict On
Option Explicit On

Public Class ReplaceInfo

    Private Sub NumRange_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumRange.ValueChanged
        NumProb.Maximum = NumRange.Value
    End Sub


End Class
