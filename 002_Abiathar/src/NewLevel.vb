''' <summary>
''' A dialog that takes a new level's width, height and ID. It refuses areas above MaximumArea and,
''' when CheckOverwrite is set, asks before reusing an ID already in Main.Levels; DialogResult
''' becomes OK only after both checks pass.
''' </summary>
Public Class NewLevel

    Public CheckOverwrite As Boolean = True
    Public MaximumArea As UInteger

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' MaximumArea stays 0 unless a caller assigns it, so every positive area would be refused.
        ' With 10000, a 101×100 area is refused.
        If NumWidth.Value * NumHeight.Value > MaximumArea Then
            MsgBox(String.Format("The specified area of {0} tiles is larger than the maximum of {1}.", NumWidth.Value * NumHeight.Value, MaximumArea), MsgBoxStyle.Exclamation)
            Return
        End If

        If CheckOverwrite Then
            If Main.Levels.Levels.ContainsKey(CByte(NumID.Value)) Then
                If MsgBox("Level ID occupied! Overwrite?", CType(MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, MsgBoxStyle), "Creating Level") = MsgBoxResult.No Then Return
            End If
        End If
        Me.DialogResult = DialogResult.OK

    End Sub

End Class
