''' <summary>
''' A dialog for editing a dependency file's custom patch lines and its play-batch option, which
''' also shows which patch targets are generated automatically and handles the unmanaged-patch
''' warning. DepsFile must be assigned before the form is shown. Shown copies its values into the
''' controls, and OK writes them back. Clicking the reset button only sets a flag, so the warning is
''' cleared in the dependency file only if OK is then pressed.
''' </summary>
Public Class Patches

    Friend DepsFile As AbiatharFileConfig

    Private Sub Patches_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown, TextPatches.KeyDown
        ' Both the form and the patch box raise this handler, so Ctrl+A selects all patch text
        ' from either.
        If e.Control And e.KeyCode = Keys.A Then TextPatches.SelectAll()
    End Sub

    Private Sub Patches_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        If DepsFile.CustomPatchLines IsNot Nothing Then
            TextPatches.Lines = DepsFile.CustomPatchLines.ToArray()
        Else
            ' With no saved custom lines, the box starts empty instead of keeping designer text.
            TextPatches.Lines = New String(-1) {}
        End If

        Dim Options As New List(Of String)
        Options.Add("the header (%ext)")
        Options.Add("level files")
        If DepsFile.GraphicsFiles IsNot Nothing AndAlso Not DepsFile.GraphicsFiles.UseBitmap Then
            Options.Add("graphics files")
        End If
        If DepsFile.TileInfoLoader IsNot Nothing AndAlso DepsFile.TileInfoLoader.UseTileinfo AndAlso _
         Not DepsFile.TileInfoLoader.InMemory AndAlso Not DepsFile.TileInfoLoader.InMaphead Then
            Options.Add("tileinfo")
        End If
        If DepsFile.AudioFiles IsNot Nothing Then
            Options.Add("audio files")
            If DepsFile.AudioFiles.LevelChunkMappings IsNot Nothing AndAlso DepsFile.AudioFiles.LevelChunkMappings.Count > 0 Then
                Options.Add("song assignments")
            End If
        End If
        Options.Add("the footer (%end)")

        Dim HelpText As String = "Do not add patches for "
        ' The list always holds at least three items, so an "or" always comes before the last one,
        ' e.g. "the header (%ext), level files, or the footer (%end)".
        For i As Integer = 0 To Options.Count - 1
            If i = Options.Count - 1 Then HelpText &= "or "
            HelpText &= Options.Item(i)
            If i < Options.Count - 1 Then HelpText &= ", "
        Next
        HelpText &= "; they are automatically integrated."
        Help.Text = HelpText

        UpdateUnmanaged(DepsFile.WarnUnmanagedPatches)
        ' Cleared here so the flag reflects only a reset clicked during this showing.
        ResetUnmanaged = False
        CheckPlayBat.Checked = DepsFile.EmitPlayBat

        TextAutoPatch.Text = Main.AutoGenPatches()
        TextAutoPatch.Font = TextPatches.Font
    End Sub

    Public Sub UpdateUnmanaged(ByVal Warning As Boolean)
        ButtonResetUnmanaged.Enabled = Warning
        If Warning Then
            LabelUnmanagedWarning.Text = "Unmanaged patches were noticed in a patch file." & vbCrLf & _
             "These are not part of the dependency file and not visible in the Patches window." & _
             "To warn about unmanaged patches next time Generate Patches is used, click this button."
        Else
            LabelUnmanagedWarning.Text = "If external changes to the patch file are detected in the " & _
             "unmanaged section, Abiathar will offer to add them to the dependency file, making " & _
             "them visible in the Patches window."
        End If
    End Sub

    ''' <summary>
    ''' Set by the reset button and applied to DepsFile only in the OK handler.
    ''' </summary>
    Private ResetUnmanaged As Boolean

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        DepsFile.CustomPatchLines = TextPatches.Lines.ToList()
        DepsFile.EmitPlayBat = CheckPlayBat.Checked
        ' This can only turn the warning off; cancelling leaves DepsFile unchanged.
        If ResetUnmanaged Then DepsFile.WarnUnmanagedPatches = False
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ButtonResetUnmanaged_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonResetUnmanaged.Click
        ResetUnmanaged = True
        UpdateUnmanaged(False)
    End Sub

End Class
