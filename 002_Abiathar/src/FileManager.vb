''' <summary>
''' Offers a list of bundled files and writes the selected ones into a chosen folder. Load fills the
''' list once, with each item's text as the output file name, a subitem as its description, and the
''' file's bytes in its Tag. The folder can be typed or picked through a dialog. Save makes that
''' folder the current directory while it writes, so each item's bare name lands there.
''' </summary>
Public Class FileManager
    ''' <summary>
    ''' Set after the first load so reopening the form neither adds duplicate entries nor resets the
    ''' chosen path.
    ''' </summary>
    Public Loaded As Boolean = False
    Public Sub AddEntry(ByVal Name As String, ByVal Desc As String, ByVal Resource() As Byte)
        Dim NewItem As ListViewItem = ListFiles.Items.Add(Name)
        NewItem.SubItems.Add(Desc)
        ' The Tag carries the raw bytes that ButtonSave_Click writes out unchanged.
        NewItem.Tag = Resource
    End Sub
    Private Sub FileManager_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ButtonChoose.Enabled = Not Main.IsPEOS
        If Not Loaded Then
            AddEntry("CK4PATCH.EXE", "CKPatch for Keen 4 by Tinkerbyte", My.Resources.CK4PATCH)
            AddEntry("CK5PATCH.EXE", "CKPatch for Keen 5 by Tinkerbyte", My.Resources.CK5PATCH)
            AddEntry("CK6PATCH.EXE", "CKPatch for Keen 6 by Tinkerbyte", My.Resources.CK6PATCH)
            AddEntry("KDRPATCH.EXE", "CKPatch for Keen Dreams (unofficial)", My.Resources.KDRPATCH)
            AddEntry("CWSDPMI.EXE", "DOS memory extender", My.Resources.CWSDPMI)
            AddEntry("KEENGRAPH.EXE", "KeenGraph by Pixelwright", My.Resources.KG)
            AddEntry("AUPDATE.EXE", "Abiathar update client", My.Resources.AbiatharUpdater)
            AddEntry("FXTOMDMH.EXE", "TOM K:D map header fixer by Norvara", My.Resources.FxTomDMh)
            AddEntry("MANTLIMH.EXE", "Combined maphead/tileinfo file manager by Norvara", My.Resources.ManTliMh)
            AddEntry("K5INFO.BMP", "Keen 5 infoplane icons", My.Resources.K5INFO)
            AddEntry("K5INFOGR.BMP", "Keen 5 infoplane icons with grouting", My.Resources.K5INFOGR)
            AddEntry("NULL.DCT", "Null-effect Huffman dictionary", My.Resources.NULLDICT)
            AddEntry("MSPAINT.EXE", "Microsoft Paint from Windows XP (safe for 4bpp BMP)", My.Resources.mspaint)
            ' The default destination is the process's current directory at the time of the first
            ' load.
            TextPath.Text = My.Computer.FileSystem.CurrentDirectory
        End If
        Loaded = True
    End Sub
    Private Sub ButtonChoose_Click(sender As System.Object, e As System.EventArgs) Handles ButtonChoose.Click
        Dim FDiag As New FolderBrowserDialog
        FDiag.Description = "Path to put emitted files"
        FDiag.ShowNewFolderButton = True
        If Not FDiag.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            TextPath.Text = FDiag.SelectedPath
        End If
        FDiag.Dispose()
    End Sub
    Private Sub ButtonSave_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSave.Click
        If ListFiles.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        ' A blank or whitespace-only path falls back to the current directory.
        If Trim(TextPath.Text) = "" Then
            TextPath.Text = My.Computer.FileSystem.CurrentDirectory
        End If
        Dim SuccessText As String
        Try
            ' DirChanger switches the current directory only for this block and restores the
            ' original on exit, including when an exception is thrown.
            Using ChangeDir As New DirChanger(TextPath.Text)
                For Each Entry As Integer In ListFiles.SelectedIndices
                    Dim CommitData() As Byte = ListFiles.Items(Entry).Tag
                    ' FileMode.Create overwrites any existing file with the same name.
                    Using FStream As New IO.FileStream(ListFiles.Items(Entry).Text, IO.FileMode.Create)
                        FStream.Write(CommitData, 0, CommitData.Length)
                    End Using
                Next
            End Using
            ' Chooses the singular or plural wording from the count.
            SuccessText = If(ListFiles.SelectedItems.Count > 1, " files.", " file.")
            MsgBox("Success, emitted " & ListFiles.SelectedItems.Count & SuccessText, MsgBoxStyle.Information)
        Catch ex As Exception
            ' Any error gets this one message, and files already written before it stay on disk.
            MsgBox("Failed to emit!", MsgBoxStyle.Critical)
        End Try
    End Sub
End Class
