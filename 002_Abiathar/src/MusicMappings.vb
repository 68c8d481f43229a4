' A dialog for editing the project's level-to-song mapping and its IMF song chunks. When shown, it
' loads the game audio files, then works on a duplicate of the project's audio config, so list and
' button edits touch only that copy and the in-memory audio. Each edit refreshes the list views
' through UpdateMusicList, which also rebuilds the level list. Save swaps the copy into the
' project and rewrites the audio files only when song data changed; Cancel leaves the project's
' config as it was.
Imports System.IO

Public Class MusicMappings
    ''' <summary>
    ''' Audio data loaded in the Shown handler; every chunk lookup and song edit goes through it, so
    ''' no other handler may run before the load succeeds.
    ''' </summary>
    Dim Audio As FMod.GalaxyAudio
    ''' <summary>
    ''' Set by song add, edit, delete and rename so that Save knows to write the audio files back to
    ''' disk.
    ''' </summary>
    Dim AudioEdited As Boolean

    ''' <summary>
    ''' Must be assigned by the caller before the dialog is shown, because the Shown handler reads
    ''' it at once.
    ''' </summary>
    Friend DepsFile As AbiatharFileConfig
    ''' <summary>
    ''' Working copy of DepsFile.AudioFiles that all edits go to; it replaces the project's copy
    ''' only in ButtonSave_Click.
    ''' </summary>
    Dim EditSettings As AbiatharFileConfig.AudioFilesConfig

    ''' <summary>
    ''' Setting DialogResult on a modal form closes it, so each failure path here ends the dialog
    ''' before the edit state exists.
    ''' </summary>
    Private Sub MusicMappings_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' Migration writes straight into DepsFile.AudioFiles before it is duplicated, so the moved
        ' names show up in the copy and stay in memory even if the dialog is later cancelled.
        If DepsFile.AudioFiles.SongNamesInImfTags Then
            Try
                MigrateSongNamesToAdeps(DepsFile)
            Catch ex As Exception
                MsgBox("Error migrating song names to ADEPS: " & ex.ToString(), MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly)
                Me.DialogResult = Windows.Forms.DialogResult.Cancel
                Return
            End Try
        End If

        Try
            Audio = FMod.GalaxyAudio.FromFiles(Main.InProject(DepsFile.AudioFiles.Audio), Main.InProject(DepsFile.AudioFiles.AudioHed), DefaultResxLookup.AudioSettings(DepsFile), Main.InProject(DepsFile.AudioFiles.AudioDct))
        Catch ex As Exception
            MsgBox("Error loading audio files: " & ex.ToString(), MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly)
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Return
        End Try
        ' A fresh load means nothing needs writing back yet.
        AudioEdited = False

        ' Duplicating keeps the project's own config untouched until Save.
        EditSettings = CType(DepsFile.AudioFiles.Duplicate(), AbiatharFileConfig.AudioFilesConfig)
        If EditSettings.LevelChunkMappings Is Nothing OrElse EditSettings.LevelChunkMappings.Count = 0 Then
            If MsgBox("The music mapping list contains zero items. Generate new level-song mapping?" & vbNewLine & vbNewLine &
              "If you choose Yes, the game's song list will be patched over; levels will have no music unless you assign them a song.", vbQuestion Or vbYesNo Or vbDefaultButton1) = vbYes Then
                EditSettings.LevelChunkMappings = New List(Of Integer)
                ' One slot per level index up to the highest level key, so levels keyed 0 to 18
                ' give 19 entries, all 0, which means no song.
                Dim MaxInGame As Integer = Main.Levels.Levels.Max(Function(kv) CInt(kv.Key) + 1)
                For i As Integer = 1 To MaxInGame
                    EditSettings.LevelChunkMappings.Add(0)
                Next
            ElseIf EditSettings.LevelChunkMappings Is Nothing Then
                ' Declining still needs an empty list so that later code can read Count without a
                ' null check.
                EditSettings.LevelChunkMappings = New List(Of Integer)
            End If
        End If
        UpdateMusicList()

        ' With mappings disallowed, the level list shows only a placeholder row and its buttons
        ' stay disabled.
        Dim MappingsEnabled As Boolean = DepsFile.AudioSettings.AllowMappings
        LsvLevels.Enabled = MappingsEnabled
        ButtonClearSong.Enabled = MappingsEnabled
        ButtonLevelListLength.Enabled = MappingsEnabled
        ButtonSetSong.Enabled = MappingsEnabled
    End Sub

    ''' <summary>
    ''' Each row's text is its mapping index, which ButtonSetSong_Click and ButtonClearSong_Click
    ''' parse back into the list index.
    ''' </summary>
    Public Overloads Sub UpdateLevelsList()
        LsvLevels.Items.Clear()
        If DepsFile.AudioSettings.AllowMappings = False Then
            Dim lvi As ListViewItem = LsvLevels.Items.Add("")
            lvi.SubItems.Add("Unsupported")
            Return
        End If

        For MID As Integer = 0 To EditSettings.LevelChunkMappings.Count - 1
            Dim li As ListViewItem = LsvLevels.Items.Add(MID)
            ' Turned off so the gray ForeColor set on single subitems below actually shows.
            li.UseItemStyleForSubItems = False

            ' Indexes with no matching level still get a row, marked as phantom, so over-long
            ' mapping lists stay visible and editable.
            If Main.Levels.Levels.ContainsKey(CByte(MID)) Then
                li.SubItems.Add(Main.Levels.Levels(CByte(MID)).Name)
            Else
                Dim s As System.Windows.Forms.ListViewItem.ListViewSubItem = li.SubItems.Add("<Phantom " & MID & ">")
                s.ForeColor = Color.Gray
            End If

            ' Chunk 0 is the "no song" value; a nonzero ID whose chunk is absent from the audio
            ' appears as a phantom rather than being dropped.
            Dim ChunkID As Integer = EditSettings.LevelChunkMappings.Item(MID)
            If ChunkID = 0 Then
                Dim s As System.Windows.Forms.ListViewItem.ListViewSubItem = li.SubItems.Add("<None>")
                s.ForeColor = Color.Gray
            Else
                If Audio.HasChunk(ChunkID) Then
                    li.SubItems.Add(GetSongName(ChunkID))
                Else
                    Dim s As System.Windows.Forms.ListViewItem.ListViewSubItem = li.SubItems.Add("<Phantom " & ChunkID & ">")
                    s.ForeColor = Color.Gray
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Always rebuilds the level list first, because song names shown there may have changed too.
    ''' </summary>
    Public Overloads Sub UpdateMusicList()
        UpdateLevelsList()
        LsvMusic.Items.Clear()
        ' Starts from the working copy's ImfStart, which can sit below the configured start once
        ' songs are added into extended slots.
        For MID As Integer = EditSettings.ImfStart To DepsFile.AudioSettings.ImfEnd
            Dim li As ListViewItem = LsvMusic.Items.Add(MID)
            li.UseItemStyleForSubItems = False

            ' Italic marks extended slots below the configured IMF start.
            If MID < DepsFile.AudioSettings.ImfStart Then
                li.Font = New Font(li.Font.FontFamily, li.Font.SizeInPoints, FontStyle.Italic)
            End If

            If Audio.HasChunk(MID) Then
                li.SubItems.Add(GetSongName(MID))
            Else
                Dim s As System.Windows.Forms.ListViewItem.ListViewSubItem = li.SubItems.Add("<None>")
                s.ForeColor = Color.Gray
            End If
        Next
    End Sub

    ''' <summary>
    ''' GetOrCreateChunkInfo means even a plain lookup adds an info entry for the chunk to the
    ''' working config.
    ''' </summary>
    Public Function GetSongName(ByVal Chunk As Integer) As String
        Dim ChunkInfo = EditSettings.GetOrCreateChunkInfo(Chunk)
        ' Unnamed chunks fall back to a label built from the ID, such as "Chunk 12".
        If ChunkInfo.Name = "" Then
            Return "Chunk " & Chunk
        Else
            Return ChunkInfo.Name
        End If
    End Function

    Public Sub WriteSongName(ByVal Chunk As Integer, ByVal Name As String)
        EditSettings.GetOrCreateChunkInfo(Chunk).Name = Name
    End Sub

    ''' <summary>
    ''' The level's list index is read back from the selected row's text and its mapping is reset to
    ''' 0, meaning no song.
    ''' </summary>
    Private Sub ButtonClearSong_Click(sender As Object, e As System.EventArgs) Handles ButtonClearSong.Click
        If LsvLevels.SelectedItems.Count = 0 Then Return

        Dim Index As Integer = CInt(LsvLevels.SelectedItems(0).Text)
        EditSettings.LevelChunkMappings(Index) = 0
        UpdateLevelsList()
    End Sub

    ''' <summary>
    ''' Reuses the shared SetTileID number dialog for the new length; its Maximum is changed for
    ''' this use and put back afterwards.
    ''' </summary>
    Private Sub ButtonLevelListLength_Click(sender As Object, e As System.EventArgs) Handles ButtonLevelListLength.Click
        ' Saved so the shared dialog's own limit can be restored whatever the user chooses.
        Dim SourceMax = SetTileID.NumValue.Maximum

        ' Determine new length
        SetTileID.NumValue.Value = CDec(Main.Levels.Levels.Max(Function(kv) CInt(kv.Key) + 1))
        ' Caps the mapping list at 100 entries.
        SetTileID.NumValue.Maximum = 100
        SetTileID.OptionDec.Checked = True
        If SetTileID.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim Length As Integer = CInt(SetTileID.NumValue.Value)


            ' Change the length
            Dim Difference As Integer = Length - EditSettings.LevelChunkMappings.Count
            ' Growing pads with 0 (no song); shrinking keeps the first Length entries, so mappings
            ' past the new end are lost.
            If Difference > 0 Then
                ' Resize up
                For i As Integer = 1 To Difference
                    EditSettings.LevelChunkMappings.Add(0)
                Next
            ElseIf Difference < 0 Then
                ' Resize down
                EditSettings.LevelChunkMappings = EditSettings.LevelChunkMappings.Take(Length).ToList()
            End If
        End If

        SetTileID.NumValue.Maximum = SourceMax
        UpdateLevelsList()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As System.EventArgs) Handles ButtonCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' The working copy is swapped in first so that audio chunk settings and file paths are read
    ''' from the edited config.
    ''' </summary>
    Private Sub ButtonSave_Click(sender As Object, e As System.EventArgs) Handles ButtonSave.Click
        Dim OldConfig = DepsFile.AudioFiles
        DepsFile.AudioFiles = EditSettings
        Try
            ' Songs that were never touched are not rewritten.
            If AudioEdited Then
                Audio.ChunkSettings = DefaultResxLookup.AudioSettings(DepsFile)
                Audio.ToFiles(Main.InProject(DepsFile.AudioFiles.Audio), Main.InProject(DepsFile.AudioFiles.AudioHed), Main.InProject(DepsFile.AudioFiles.AudioDct))
            End If
        Catch ex As Exception
            ' OkCancel combined with AbortRetryIgnore yields the YesNoCancel button set. Yes falls
            ' through and keeps the new mappings; Cancel restores the old config and leaves the
            ' dialog open; No restores it and closes the dialog.
            Select Case MsgBox("Saving the modified audio files failed. Save song mappings anyway?", _
               MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.DefaultButton2)
                Case MsgBoxResult.Cancel
                    DepsFile.AudioFiles = OldConfig
                    Return
                Case MsgBoxResult.No
                    DepsFile.AudioFiles = OldConfig
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                    Me.Close()
                    Return
            End Select
        End Try

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' Both selections are needed; the chunk ID comes from the music row's text, and the level
    ''' index from the level row's text.
    ''' </summary>
    Private Sub ButtonSetSong_Click(sender As Object, e As System.EventArgs) Handles ButtonSetSong.Click
        If LsvLevels.SelectedItems.Count = 0 Or LsvMusic.SelectedItems.Count = 0 Then Return

        Dim LevelIndex As Integer = CInt(LsvLevels.SelectedItems(0).Text)
        Dim ChunkIndex As Integer = CInt(LsvMusic.SelectedItems(0).Text)
        EditSettings.LevelChunkMappings(LevelIndex) = ChunkIndex
        UpdateLevelsList()
    End Sub

    ''' <summary>
    ''' Levels mapped to a deleted chunk keep its ID and then show as phantom entries.
    ''' </summary>
    Private Sub ButtonDeleteSong_Click(sender As Object, e As System.EventArgs) Handles ButtonDeleteSong.Click
        If LsvMusic.SelectedItems.Count = 0 Then Return
        Dim ID As Integer = CInt(LsvMusic.SelectedItems(0).Text)

        Audio.ImfSong(ID) = Nothing
        EditSettings.RemoveChunk(ID)

        ' Walks up from the lowest extended slot and raises the working ImfStart past each empty
        ' one, stopping at the first slot still in use or at the configured start. If slots 48 and
        ' 49 are empty and 50 holds a song, ImfStart moves from 48 to 50.
        For Slot As Integer = EditSettings.ImfStart To DepsFile.AudioSettings.ImfStart - 1
            If Audio.HasChunk(Slot) = False Then
                EditSettings.ImfStart += 1
            Else
                Exit For
            End If
        Next

        AudioEdited = True
        UpdateMusicList()
    End Sub

    ''' <summary>
    ''' Replaces the selected chunk's data with an imported IMF; if the import is cancelled, audio
    ''' and config stay unchanged.
    ''' </summary>
    Private Sub ButtonEditSong_Click(sender As Object, e As System.EventArgs) Handles ButtonEditSong.Click
        If LsvMusic.SelectedItems.Count = 0 Then Return
        Dim ID As Integer = CInt(LsvMusic.SelectedItems(0).Text)

        Dim ImportedData() As Byte = ImportIMF(ID)
        If ImportedData IsNot Nothing Then
            Audio.RawData(ID) = ImportedData
            ' Records the replacement time in UTC Windows file-time ticks.
            EditSettings.GetOrCreateChunkInfo(ID).ModifiedTime = DateTime.UtcNow.ToFileTimeUtc
            UpdateMusicList()
            AudioEdited = True
        End If
    End Sub

    ''' <summary>
    ''' Returns the chunk bytes to store, or Nothing if the user cancels any step or the file can't
    ''' be read. The song name is written to the working config only once all prompts have passed.
    ''' </summary>
    Function ImportIMF(ByVal ChunkID As Integer) As Byte()
        Using ofd = Main.CreateFileDialog(False)

            ofd.Filter = "IMF songs|*.imf|All files|*.*"
            ofd.Title = "Import IMF"
            ofd.InitialDirectory = CurDir()
            If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim fs As FileStream
                Try
                    fs = New FileStream(ofd.FileName, FileMode.Open)
                Catch ex As Exception
                    MsgBox("Failed to open file!", MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical)
                    Return Nothing
                End Try

                Dim IsFullChunkIMF As Boolean = True
                ' Unless the settings ask to query the type, the file is assumed to already be a
                ' full chunk.
                If Main.GeneralConfig.QueryImfType Then
                    IsFullChunkIMF = MsgBox("Does this file contain a full chunk (IMF type 1)?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes
                End If

                Dim DataIMF As Byte()
                ' A full chunk is stored byte for byte, without parsing.
                If IsFullChunkIMF Then
                    DataIMF = Array.CreateInstance(GetType(Byte), fs.Length)
                    fs.Read(DataIMF, 0, DataIMF.Length)
                    fs.Close()
                Else
                    ' Parse the IMF and save it out (to standardize it to the correct type,
                    ' add any defined loop point, and get rid of any unknown data)
                    Dim TheIMF As FMod.ImfSound
                    Try
                        ' IsFullChunkIMF is always False on this path, so the file is parsed as
                        ' the other IMF type.
                        TheIMF = FMod.ImfSound.Load(fs, IsFullChunkIMF)
                    Catch ex As Exception
                        MsgBox("The IMF could not be loaded. It may be corrupt or the wrong type may have been specified.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation)
                        Return Nothing
                    Finally
                        fs.Close()
                    End Try
                    If TheIMF.Instructions.Count = 0 Then
                        If MsgBox("There do not appear to be any IMF notes/instructions in the file. It is possible that the incorrect IMF type was specified." & vbNewLine & vbNewLine & _
                               "Save the empty song?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton1) = MsgBoxResult.No Then
                            Return Nothing
                        End If
                    End If
                    Dim OutIMF As New MemoryStream()
                    ' Saving with True writes the parsed song back out as a full chunk, the form
                    ' the raw path stores directly.
                    TheIMF.Save(OutIMF, True)
                    DataIMF = OutIMF.ToArray()
                End If

                Dim SName As String = InputBox("Enter the name of this song:", , "Chunk " & ChunkID, -1, -1)
                ' An empty name, which is also what InputBox returns on Cancel, abandons the whole
                ' import.
                If SName = "" Then Return Nothing

                ' Save the name of the song
                WriteSongName(ChunkID, SName)

                Return DataIMF
            End If
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Picks the slot for a new song: first a free chunk from the configured IMF start upward, then
    ''' a free extended slot from just below that start down to the working ImfStart, and last a new
    ''' extended slot one below the working ImfStart.
    ''' </summary>
    Private Sub ButtonAddSong_Click(sender As Object, e As System.EventArgs) Handles ButtonAddSong.Click
        Dim WriteChunk As Integer

        For ChunkID As Integer = DepsFile.AudioSettings.ImfStart To DepsFile.AudioSettings.ImfEnd
            If Audio.HasChunk(ChunkID) = False Then
                WriteChunk = ChunkID
                Exit For
            End If
        Next
        ' WriteChunk starts at 0, so 0 means no free slot was found.
        If WriteChunk = 0 Then
            ' Try looking down if one cannot be found the other way
            For ChunkID As Integer = DepsFile.AudioSettings.ImfStart - 1 To EditSettings.ImfStart Step -1
                If Audio.HasChunk(ChunkID) = False Then
                    WriteChunk = ChunkID
                    Exit For
                End If
            Next
        End If

        Dim IsExpandingSlot As Boolean = False
        ' Extended slots grow down toward the AdLib range; once the working ImfStart sits right
        ' after AdlibEnd, no room is left.
        If WriteChunk = 0 Then
            If EditSettings.ImfStart = 1 + DepsFile.AudioSettings.AdlibEnd Then
                MsgBox("Out of extended song space!", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly)
                Return
            End If
            WriteChunk = EditSettings.ImfStart - 1
            IsExpandingSlot = True
        End If

        Dim ImportedData() As Byte = ImportIMF(WriteChunk)
        If ImportedData IsNot Nothing Then
            Audio.RawData(WriteChunk) = ImportedData

            ' The working ImfStart drops only after a successful import, so a cancelled import
            ' doesn't leave an empty extended slot.
            If IsExpandingSlot Then
                EditSettings.ImfStart -= 1
            End If

            UpdateMusicList()
            AudioEdited = True
            EditSettings.GetOrCreateChunkInfo(WriteChunk).ModifiedTime = DateTime.UtcNow.ToFileTimeUtc
        End If
    End Sub

    ''' <summary>
    ''' Renaming changes only the working config's name entry, yet it still marks the audio as
    ''' edited, so Save rewrites the audio files.
    ''' </summary>
    Private Sub ButtonRenameSong_Click(sender As Object, e As System.EventArgs) Handles ButtonRenameSong.Click
        If LsvMusic.SelectedItems.Count = 0 Then Return
        Dim ID As Integer = CInt(LsvMusic.SelectedItems(0).Text)
        If Audio.HasChunk(ID) = False Then Return

        Dim MusicName As String = InputBox("Enter the new name of the song:", , GetSongName(ID), -1, -1)
        If MusicName = "" Then Return

        WriteSongName(ID, MusicName)
        UpdateMusicList()
        AudioEdited = True
    End Sub

    ' Copies the names of IMF songs out of their tag blocks and into the .adeps file
    Friend Shared Sub MigrateSongNamesToAdeps(ByVal Project As AbiatharFileConfig)
        ' Chunk ranges come straight from the project's settings, with the possibly extended
        ' ImfStart, because this runs before the dialog's own audio load.
        Dim Chunks As New FMod.GalaxyAudioChunkSettings
        With Project.AudioFiles
            ' Inside the inner With block, the leading-dot names refer to AudioSettings, while
            ' ImfStart is read from AudioFiles explicitly.
            With Project.AudioSettings
                Chunks.ImfStart = Project.AudioFiles.ImfStart
                Chunks.ImfEnd = .ImfEnd
                Chunks.AdlibStart = .AdlibStart
                Chunks.AdlibEnd = .AdlibEnd
            End With
        End With
        Dim Audio As FMod.GalaxyAudio = FMod.GalaxyAudio.FromFiles(Main.InProject(Project.AudioFiles.Audio), Main.InProject(Project.AudioFiles.AudioHed), Chunks, Main.InProject(Project.AudioFiles.AudioDct))

        For i As Integer = Project.AudioFiles.ImfStart To Project.AudioSettings.ImfEnd
            If Audio.HasChunk(i) = False Then Continue For
            Dim CnkI = Project.AudioFiles.GetOrCreateChunkInfo(i)

            Dim IMF As FMod.ImfSound = Audio.ImfSong(i)
            ' Only tag blocks that start with the byte 0xFA are read as names, and the rest of the
            ' block is decoded as UTF-8.
            If IMF.TagBlock IsNot Nothing AndAlso IMF.TagBlock.Length > 0 AndAlso IMF.TagBlock(0) = &HFA Then
                CnkI.Name = System.Text.Encoding.UTF8.GetString(IMF.TagBlock, 1, IMF.TagBlock.Length - 1)
            End If
        Next i

        ' Clearing the flag stops the Shown handler from migrating again; the change stays in
        ' memory until the project is saved.
        Project.AudioFiles.SongNamesInImfTags = False
    End Sub
End Class
