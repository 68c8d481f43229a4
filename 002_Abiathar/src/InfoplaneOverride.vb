''' <summary>
''' Dialog for choosing between no override and an override bitmap; the browse button and text box
''' are enabled only while override is selected. Path, set before showing, seeds the file dialog and
''' is the current directory for the existence check on OK. Chosen files must pass Main's
''' project-directory check and are stored in relative form.
''' </summary>
Public Class InfoplaneOverride
    Friend Path As String
    Private Sub OptOverride_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptOverride.CheckedChanged, OptNoOverride.CheckedChanged
        TextBitmap.Enabled = OptOverride.Checked
        BtnBrowse.Enabled = OptOverride.Checked
    End Sub

    Private Sub BtnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnBrowse.Click
        Using dlg As IAbiatharFileDialog = Main.CreateFileDialog(False)
            dlg.InitialDirectory = Path
            dlg.Filter = "Bitmap files|*.bmp"
            If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Files failing this check are rejected with a message, and the text box keeps its
                ' old value.
                If Main.IsInProjectDir(dlg.FileName, "") Then
                    TextBitmap.Text = Main.GetRelativeFilename(dlg.FileName, "")
                Else
                    MsgBox("File does not reside in resource directory!", MsgBoxStyle.Exclamation)
                End If
            End If
        End Using
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        ' Relative names in the text box resolve against Path only after this process-wide
        ' directory change.
        My.Computer.FileSystem.CurrentDirectory = Path
        If OptOverride.Checked And Not System.IO.File.Exists(TextBitmap.Text) Then
            MsgBox("Can't find " & TextBitmap.Text & "!", MsgBoxStyle.Exclamation)
        Else
            DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub
End Class
