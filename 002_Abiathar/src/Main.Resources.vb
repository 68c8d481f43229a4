Imports FMod

''' <summary>
''' The project's files and resources: the patch file, templates, emitted files, unpacked executables, the infoplane's
''' own icons, the colour mappings and the sound files
''' </summary>
Partial Public Class Main
    ''' <summary>The line of a patch file after which the patches Abiathar does not manage stand</summary>
    Public Const UnmanagedPatchesMarker As String = "# Unmanaged patches (Generate Patches keeps what follows)"

#Region "Patches"
    Private Sub WritePatchesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WritePatchesToolStripMenuItem.Click
        If AbiatharFile Is Nothing Then Return
        If FileConfig.PatchGenerator Is Nothing Then
            MsgBox("This dependency file does not support Abiathar patch integration!", MsgBoxStyle.Exclamation)
            Return
        End If
        MsgBox("The patches were written to " & WritePatches() & ".", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Writes the project's CKPatch file (the project file's name with .pat) beside its resources: the generated
    ''' patches, the project's own patches, and the unmanaged patches the file already held, then %end; and PLAY.BAT,
    ''' which runs CKPatch on it, when the project asks for one. Unmanaged patches found are offered to the project's own
    ''' patches once, until the Patches window's reset asks again.
    ''' </summary>
    Public Function WritePatches() As String
        Dim Config As AbiatharFileConfig = FileConfig
        Dim FileName As String = InProject(IO.Path.GetFileNameWithoutExtension(AbiatharPath) & ".pat")
        Dim Unmanaged As New List(Of String)
        If IO.File.Exists(FileName) Then
            Dim Old As String() = IO.File.ReadAllLines(FileName)
            Unmanaged.AddRange(Old.SkipWhile(Function(l) l <> UnmanagedPatchesMarker).Skip(1).TakeWhile(Function(l) l.Trim().ToLower() <> "%end"))
        End If
        If Unmanaged.Any(Function(l) l.Trim() <> "") And Not Config.WarnUnmanagedPatches Then
            If MsgBox("The patch file holds patches that are not part of the project. Add them to the project's patches (Edit | Patches)?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Config.CustomPatchLines.AddRange(Unmanaged)
                Unmanaged.Clear()
            Else
                Config.WarnUnmanagedPatches = True
            End If
            ChangesMade = True
        End If
        Dim Lines As List(Of String) = AutoGenPatches().Split({vbCrLf}, StringSplitOptions.None).ToList()
        ' The generated %end goes after the project's own and the unmanaged patches
        Lines.RemoveAt(Lines.Count - 1)
        Lines.AddRange(Config.CustomPatchLines)
        Lines.Add(UnmanagedPatchesMarker)
        Lines.AddRange(Unmanaged)
        Lines.Add("%end")
        IO.File.WriteAllLines(FileName, Lines)
        If Config.EmitPlayBat Then IO.File.WriteAllLines(InProject("PLAY.BAT"), {Config.PatchGenerator.CKPatchExtension & "PATCH " & IO.Path.GetFileName(FileName)})
        Return FileName
    End Function
#End Region

#Region "Files"
    Private Sub TemplatesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TemplatesToolStripMenuItem.Click
        Templates.ShowDialog(Me)
    End Sub

    Private Sub FileEmitterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FileEmitterToolStripMenuItem.Click
        FileManager.ShowDialog(Me)
    End Sub

    Private Sub UnLZEXEToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UnLZEXEToolStripMenuItem.Click
        Dim FileName As String = AskFile(False, "Un-LZ EXE", "DOS executables|*.exe|All files|*.*", OpenedLocation)
        If FileName <> "" Then UnLzExe(FileName)
    End Sub

    ''' <summary>
    ''' Unpacks an LZEXE-packed executable into a file beside it (GAME.EXE into GAME.UNLZ.EXE) and returns its name; a
    ''' file that is not packed gets a message, and "" is returned
    ''' </summary>
    Public Function UnLzExe(ByVal FileName As String) As String
        Dim Packed As Byte() = IO.File.ReadAllBytes(FileName)
        If Not LzExe.IsPacked(Packed) Then
            MsgBox(IO.Path.GetFileName(FileName) & " is not packed with LZEXE.", MsgBoxStyle.Exclamation)
            Return ""
        End If
        Dim Unpacked As String = IO.Path.ChangeExtension(FileName, ".UNLZ" & IO.Path.GetExtension(FileName))
        IO.File.WriteAllBytes(Unpacked, LzExe.Unpack(Packed))
        MsgBox(IO.Path.GetFileName(FileName) & " was unpacked to " & IO.Path.GetFileName(Unpacked) & ".", MsgBoxStyle.Information)
        Return Unpacked
    End Function
#End Region

#Region "Graphics"
    ''' <summary>
    ''' Loads the project's graphics again with its infoplane icons and colour mappings, and draws everything anew; graphics
    ''' that can't be loaded get a message
    ''' </summary>
    Private Sub ReloadGraphics()
        Dim Old As AbiatharGraphics = Graphics
        Try
            LoadGraphics(FileConfig)
        Catch Ex As Exception
            MsgBox("The graphics could not be loaded: " & Ex.Message, MsgBoxStyle.Critical)
            Return
        End Try
        If Old IsNot Nothing Then Old.Dispose()
        TileCache = Nothing
        ' The palettes' sizes depend on whether the infoplane has icons of its own
        TileViewStates.Clear()
        SetCurTileTool(CurTileTool, False)
        Repaint(True, True, True)
    End Sub

    ''' <summary>
    ''' A bitmap of the resource folder whose icons the infoplane shows instead of the graphics' own
    ''' </summary>
    Private Sub InfoplaneOverrideToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InfoplaneOverrideToolStripMenuItem.Click
        If AbiatharFile Is Nothing Then Return
        With InfoplaneOverride
            .Path = OpenedLocation
            .OptOverride.Checked = FileConfig.InfoplaneBitmap <> ""
            .OptNoOverride.Checked = FileConfig.InfoplaneBitmap = ""
            .TextBitmap.Text = FileConfig.InfoplaneBitmap
            If .ShowDialog(Me) <> DialogResult.OK Then Return
            FileConfig.InfoplaneBitmap = If(.OptOverride.Checked, .TextBitmap.Text, "")
        End With
        ChangesMade = True
        ReloadGraphics()
    End Sub

    ''' <summary>
    ''' The project's sixteen palette colours, as hex RRGGBB values; none for the game's own
    ''' </summary>
    Private Sub ColorMappingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ColorMappingsToolStripMenuItem.Click
        If AbiatharFile Is Nothing Then Return
        Dim Current As IEnumerable(Of String) = If(FileConfig.ColorMappings, SixteenColorBitmap.DefaultPalette().Values.Select(Function(c) Hex(c.Item1).PadLeft(2, "0"c) & Hex(c.Item2).PadLeft(2, "0"c) & Hex(c.Item3).PadLeft(2, "0"c)))
        Dim Answer As String = InputBox("16 hex RRGGBB colours; empty for the game's", "Color Mappings", String.Join(" ", Current))
        If Answer = String.Join(" ", Current) Then Return
        Dim Colors As List(Of String) = Answer.Split({" "c}, StringSplitOptions.RemoveEmptyEntries).ToList()
        If Colors.Count > 0 And (Colors.Count <> 16 Or Colors.Any(Function(c) Not System.Text.RegularExpressions.Regex.IsMatch(c, "^[0-9A-Fa-f]{6}$"))) Then
            MsgBox("Color Mappings needs sixteen hex RRGGBB values.", MsgBoxStyle.Exclamation)
            Return
        End If
        FileConfig.ColorMappings = If(Colors.Count = 0, Nothing, Colors)
        ChangesMade = True
        ReloadGraphics()
    End Sub
#End Region

#Region "Audio"
    ''' <summary>
    ''' The Audio menu's export and import need the project's sound files, and Resources an episode with sounds
    ''' </summary>
    Private Sub AudioFilesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AudioFilesToolStripMenuItem.Click, AudioFilesToolStripMenuItem.DropDownOpening
        Dim HasAudio As Boolean = AbiatharFile IsNot Nothing AndAlso FileConfig.AudioSettings IsNot Nothing
        ResourcesToolStripMenuItem.Enabled = HasAudio
        ExportToolStripMenuItem1.Enabled = HasAudio AndAlso FileConfig.AudioFiles IsNot Nothing
        ImportToolStripMenuItem1.Enabled = ExportToolStripMenuItem1.Enabled
    End Sub

    Private Sub ResourcesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ResourcesToolStripMenuItem.Click
        If AbiatharFile Is Nothing OrElse FileConfig.AudioSettings Is Nothing Then Return
        Dim Chosen As AbiatharFileConfig.AudioFilesConfig = AskAudioFiles()
        If Chosen Is Nothing Then Return
        If FileConfig.AudioFiles Is Nothing Then FileConfig.AudioFiles = Chosen
        FileConfig.AudioFiles.Audio = Chosen.Audio
        FileConfig.AudioFiles.AudioHed = Chosen.AudioHed
        FileConfig.AudioFiles.AudioDct = Chosen.AudioDct
        ChangesMade = True
    End Sub

    ''' <summary>
    ''' The sound files a user gives, named within the resource folder: the episode's default ones written into it, or
    ''' AUDIO, AUDIOHED and AUDIODCT chosen there one after another; Nothing when the user gives up
    ''' </summary>
    Private Function AskAudioFiles() As AbiatharFileConfig.AudioFilesConfig
        Dim Defaults As DefaultFileSet = DefaultResxLookup.GetFileSet(FileConfig.DefaultSet)
        Dim Names As String() = {"", "", ""}
        Dim Choice As MsgBoxResult = MsgBoxResult.No
        If Defaults IsNot Nothing Then Choice = MsgBox("Write the episode's default sound files into the project's folder? Choose No to pick the sound files.", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel)
        If Choice = MsgBoxResult.Cancel Then Return Nothing
        Dim Kinds As DefaultFile() = {DefaultFile.Audio, DefaultFile.Head_Audio, DefaultFile.Head_AudioDict}
        Dim Titles As String() = {"AUDIO", "AUDIOHED", "AUDIODCT"}
        For i = 0 To 2
            If Choice = MsgBoxResult.Yes Then
                Names(i) = Titles(i) & "." & If(FileConfig.PatchGenerator Is Nothing, "DAT", FileConfig.PatchGenerator.CKPatchExtension)
                IO.File.WriteAllBytes(InProject(Names(i)), DefaultData(FileConfig, Kinds(i)))
            Else
                Names(i) = AskFile(False, "Choose the " & Titles(i) & " file", "All files|*.*", OpenedLocation)
                If Names(i) = "" Then Return Nothing
                If Not IsInProjectDir(Names(i)) Then
                    MsgBox("File does not reside in resource directory!", MsgBoxStyle.Exclamation)
                    Return Nothing
                End If
                Names(i) = GetRelativeFilename(Names(i))
            End If
        Next
        Return New AbiatharFileConfig.AudioFilesConfig With {.Audio = Names(0), .AudioHed = Names(1), .AudioDct = Names(2), .ImfStart = FileConfig.AudioSettings.ImfStart}
    End Function

    Private Sub SongMappingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SongMappingsToolStripMenuItem.Click
        If Not SetupAudio() Then Return
        MusicMappings.DepsFile = FileConfig
        If MusicMappings.ShowDialog(Me) = DialogResult.OK Then ChangesMade = True
    End Sub
#End Region
End Class
