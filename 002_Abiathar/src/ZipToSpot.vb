''' <summary>
''' Dialog that reads a coordinate pair typed as "X, Y", accepting decimal or h-suffixed hex
''' numbers. A valid entry sets ResultPoint and closes with OK; Escape closes with Cancel.
''' </summary>
Public Class ZipToSpot
    ''' <summary>
    ''' Meaningful only after the dialog returns OK.
    ''' </summary>
    Public ResultPoint As Point
    Private Sub ZipToSpot_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape Then DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ZipToSpot_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        TextCoords.Focus()
        TextCoords.SelectAll()
    End Sub

    Private Sub ButtonGo_Click(sender As System.Object, e As System.EventArgs) Handles ButtonGo.Click
        ' With fewer than two comma-separated parts, reading XY(1) throws and is reported as a
        ' parse failure. Parts after the second are ignored.
        Dim XY() = Split(TextCoords.Text, ",")
        Dim ParseNum = Function(Text As String) As Integer
                           Text = Trim(Text)
                           ' A trailing h (either case) selects hexadecimal; for example, "1Ah"
                           ' gives 26. Otherwise, Int32.Parse reads decimal.
                           If Text.EndsWith("h", StringComparison.InvariantCultureIgnoreCase) Then
                               Return Convert.ToInt32(Text.Substring(0, Text.Length - 1), 16)
                           Else
                               Return Int32.Parse(Text)
                           End If
                       End Function
        Try
            Dim TheX = ParseNum(XY(0))
            Dim TheY = ParseNum(XY(1))
            ' Only negative values are rejected here; there is no upper bound check.
            If TheX < 0 Or TheY < 0 Then
                MsgBox("Coordinates must be positive.", MsgBoxStyle.Exclamation)
            Else
                ResultPoint = New Point(TheX, TheY)
                DialogResult = Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            MsgBox("Could not parse coordinates.", MsgBoxStyle.Exclamation)
        End Try
    End Sub
End Class
