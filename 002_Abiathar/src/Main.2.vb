' Exports the project's audio chunks to a pipe-separated sound list with one file per chunk, and
' imports such a list back into a new GalaxyAudio that replaces the project's audio files. Both
' paths need SetupAudio to succeed first, read and write through InProject paths from FileConfig,
' and open each per-chunk file inside a DirChanger block given the list's folder. Import can widen
' the chunk ranges in FileConfig.AudioSettings and sets ChangesMade. The rest of the form partial
' toggles configuration, shows tips, lays out the help panes, tests and trims project-relative
' paths, launches external programs, and picks the file dialog implementation.
Imports System.IO
Imports System.Runtime.InteropServices
Imports FMod

Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region "Export/Import Audio Stuff"
    Private Sub ExportToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToolStripMenuItem1.Click
        If Not SetupAudio() Then Return
        ' Yes exports each chunk through Save with the Type-1 flag set and marks lines with "?".
        ' No saves without it and marks lines with "=", the mode import reads as header-less data
        ' whose header comes from the list fields.
        Dim IncludePostHeader As Boolean = (MsgBox("Export full ripped chunks (Type-1)?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes)
        Dim PathPrefix As String = If(IncludePostHeader, "?", "=")
        Using dlgSave As IAbiatharFileDialog = CreateFileDialog(True)
            dlgSave.Filter = "Abiathar sound lists|*.asnds"
            dlgSave.InitialDirectory = OpenedLocation
            If dlgSave.ShowDialog(Me) <> DialogResult.OK Then Return
            ' Chunk ranges come from the default resource lookup for this dependency file. The
            ' loops below take their bounds from FileConfig.AudioSettings instead.
            Dim OriginalSettings As GalaxyAudioChunkSettings = DefaultResxLookup.AudioSettings(FileConfig)
            Dim snds As GalaxyAudio
            Try
                ' If the audio files cannot be loaded, the export stops before any list or sound
                ' file is created.
                snds = GalaxyAudio.FromFiles(InProject(FileConfig.AudioFiles.Audio), InProject(FileConfig.AudioFiles.AudioHed), OriginalSettings, InProject(FileConfig.AudioFiles.AudioDct))
            Catch ex As Exception
                MsgBox("Error opening audio resources!", MsgBoxStyle.Critical)
                Return
            End Try
            Try
                ' The list is overwritten (append = False). Any exception while writing it or a
                ' sound file lands in the single catch below, and files written before the failure
                ' are left in place.
                Using f As New StreamWriter(dlgSave.FileName, False)
                    ' The sound files are opened by bare names inside this block, given the list's
                    ' directory, and the same bare names go into the list, where import reads them
                    ' back inside the same kind of block.
                    Using New DirChanger(Path.GetDirectoryName(dlgSave.FileName))
                        f.WriteLine("VER ABIATHAR " & Versioning.CurrentVersionName)
                        f.WriteLine("' Abiathar exported sound list")
                        f.WriteLine("' This file is human-editable")
                        f.WriteLine("' Fields in sound entries are separated by pipes: |")
                        f.WriteLine("' Lines starting with ' are comments and will be ignored")
                        f.WriteLine("' Your comments and formatting will not be preserved if imported and exported again")
                        f.WriteLine("' You can specify + instead of a chunk ID to use the chunk after the previous")
                        f.WriteLine("' The BLANK directive advances the next chunk ID, leaving an empty chunk")
                        f.WriteLine("' Do not modify, move, or delete the VER line")
                        f.WriteLine()
                        f.WriteLine("' Character before line indicates import behavior")
                        f.WriteLine("' ? imports from Type-1 using file header data")
                        f.WriteLine("' ! imports from Type-1 replacing file header with data in this list")
                        f.WriteLine("' = imports from Type-0 filling in the header with data from this list")
                        f.WriteLine()
                        f.WriteLine("' PC Speaker sounds")
                        f.WriteLine("' Format: Chunk, ""PC"", filename, priority (0-65535)")
                        ' Spaces are removed from the base name, so "my sounds.asnds" yields sound
                        ' files such as "mysounds007PC.SND".
                        Dim BaseName As String = Path.GetFileNameWithoutExtension(dlgSave.FileName).Replace(" ", "")
                        ' Pads IDs to at least three digits: 7 becomes "007" and 42 becomes "042".
                        ' Longer IDs such as 1234 pass through unchanged.
                        Dim IdFormatter As Func(Of Integer, String) = _
                        Function(ID As Integer) As String
                            Dim sID As String = CStr(ID)
                            While sID.Length < 3
                                sID = "0" & sID
                            End While
                            Return sID
                        End Function
                        ' Prefixes the import-mode character, so chunk 7 in a Type-1 export is
                        ' written as "?007".
                        Dim DescribeID As Func(Of Integer, String) = Function(ID As Integer) PathPrefix & IdFormatter(ID)
                        For i As Integer = FileConfig.AudioSettings.PcStart To FileConfig.AudioSettings.PcEnd
                            Dim snd As PcSpeakerSound = snds.PcSpeakerSound(i)
                            ' Slots with no PC speaker sound are skipped entirely, so the list has
                            ' no line for them and import will leave them empty.
                            If snd Is Nothing Then Continue For
                            Dim fn As String = BaseName & IdFormatter(i) & "PC.SND"
                            Using fs As New FileStream(fn, FileMode.Create)
                                snd.Save(fs, IncludePostHeader)
                            End Using
                            ' Produces lines such as "?007|PC|mysounds007PC.SND|50", which match
                            ' the four fields the PC import branch requires.
                            f.WriteLine(DescribeID(i) & "|PC|" & fn & "|" & snd.Priority)
                        Next
                        f.WriteLine()
                        f.WriteLine("' AdLib sounds")
                        f.WriteLine("' Format: Chunk, ""AL"", filename, priority (0-65535), octave (0-255), instrument properties (13, each 0-255)")
                        For i As Integer = FileConfig.AudioSettings.AdlibStart To FileConfig.AudioSettings.AdlibEnd
                            Dim snd As AdlibSound = snds.AdlibSound(i)
                            If snd Is Nothing Then Continue For
                            Dim fn As String = BaseName & IdFormatter(i) & "AL.SND"
                            Using fs As New FileStream(fn, FileMode.Create)
                                snd.Save(fs, IncludePostHeader)
                            End Using
                            Dim inst As OplInstrument = snd.Instrument
                            ' The thirteen instrument bytes are written in this fixed order.
                            ' Import assigns SInstr(0) through SInstr(12) to the same properties
                            ' in the same order, so the two lists must change together.
                            Dim props() As Byte = {inst.ModulatorCharacteristics, inst.CarrierCharacteristics, inst.ModulatorScale, inst.CarrierScale, inst.ModulatorAttack, inst.CarrierAttack, inst.ModulatorSustain, inst.CarrierSustain, inst.ModulatorWaveform, inst.CarrierWaveform, inst.Feedback, inst.Voice, inst.Mode}
                            Dim sProps As String = ""
                            For j As Integer = 0 To props.Length - 1
                                sProps &= "," & props(j)
                            Next
                            ' Substring(1) drops the leading comma that the loop adds before every
                            ' value: ",32,1" becomes "32,1". This gives six fields: ID, type,
                            ' file, priority, octave and the comma list.
                            f.WriteLine(DescribeID(i) & "|AL|" & fn & "|" & snd.Priority & "|" & snd.Octave & "|" & sProps.Substring(1))
                        Next
                        f.WriteLine()
                        f.WriteLine("' IMF songs")
                        f.WriteLine("' Format: Chunk, ""IMF"", filename")
                        f.WriteLine("' As long as these are imported as raw Type 1 chunks (? mode), Abiathar will not parse them and you can use any format")
                        f.WriteLine("' These will not replace songs imported with Music Mappings unless their last-write time is newer than the time MM added them")
                        f.WriteLine("' To disable this behavior, uncomment the following line:")
                        f.WriteLine("' CONFIG FORCEIMF")
                        ' Chunks are skipped when HasChunk reports nothing stored. For Type-1
                        ' exports the raw chunk bytes are copied verbatim. Otherwise the song is
                        ' parsed and saved without the Type-1 flag.
                        For i As Integer = FileConfig.AudioFiles.ImfStart To FileConfig.AudioSettings.ImfEnd
                            If Not snds.HasChunk(i) Then Continue For
                            Dim fn As String = BaseName & IdFormatter(i) & ".IMF"
                            Using fs As New FileStream(fn, FileMode.Create)
                                If IncludePostHeader Then
                                    Dim dat() As Byte = snds.RawData(i)
                                    ' Continue For inside the Using still closes the stream, but
                                    ' the .IMF file has already been created empty and no list
                                    ' line is written for it.
                                    If dat Is Nothing Then Continue For
                                    fs.Write(dat, 0, dat.Length)
                                Else
                                    Dim song As ImfSound = snds.ImfSong(i)
                                    If song Is Nothing Then Continue For
                                    song.Save(fs, False)
                                End If
                            End Using
                            f.WriteLine(DescribeID(i) & "|IMF|" & fn)
                        Next
                        f.WriteLine()
                        ' The trailer uses the current local time and is a comment line, so import
                        ' ignores it.
                        f.WriteLine("' End of file - generated " & Now())
                    End Using
                End Using
                MsgBox("Exported sounds successfully.", MsgBoxStyle.Information)
            Catch ex As Exception
                MsgBox("Error writing exported sounds!", MsgBoxStyle.Critical)
            End Try
        End Using
    End Sub

    Private Sub ImportToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportToolStripMenuItem1.Click
        If Not SetupAudio() Then Return
        ' Song names kept in IMF tags are migrated before the import replaces the IMF chunks. If
        ' migration fails, the user may abort, and nothing has been written at that point.
        If FileConfig.AudioFiles.SongNamesInImfTags Then
            Try
                MusicMappings.MigrateSongNamesToAdeps(FileConfig)
            Catch ex As Exception
                If MsgBox("Song names could not be migrated from current IMF tags. Continue with import?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    Return
                End If
            End Try
        End If
        Using dlgOpen As IAbiatharFileDialog = CreateFileDialog(False)
            dlgOpen.InitialDirectory = OpenedLocation
            dlgOpen.Filter = "Abiathar sound lists|*.asnds"
            If dlgOpen.ShowDialog(Me) <> DialogResult.OK Then Return
            ' LineNum stays Nothing until the VER line is accepted, so errors raised before then,
            ' or after parsing has finished, carry no "Line n:" prefix.
            Dim LineNum As Integer? = Nothing
            Try
                ' The new set starts empty, so any chunk not named in the list is absent from the
                ' files written by ToFiles.
                Dim NewSnds As New GalaxyAudio() With {.ChunkSettings = DefaultResxLookup.AudioSettings(FileConfig)}
                Dim OldSnds As GalaxyAudio = Nothing
                Try
                    ' Failure to load the current audio is swallowed. OldSnds then stays Nothing,
                    ' and ForceImf below makes every IMF entry load from its file.
                    OldSnds = GalaxyAudio.FromFiles(InProject(FileConfig.AudioFiles.Audio), InProject(FileConfig.AudioFiles.AudioHed), DefaultResxLookup.AudioSettings(FileConfig), InProject(FileConfig.AudioFiles.AudioDct))
                Catch ex As Exception
                End Try
                ' The sentinels 100000 and -1 mark a type with nothing loaded. Later code tests
                ' Max >= 0 to mean at least one sound of that type was imported.
                Dim LoadedPcMin As Integer = 100000, LoadedPcMax As Integer = -1, LoadedAdlibMin As Integer = 100000, LoadedAdlibMax As Integer = -1, LoadedImfMin As Integer = 100000, LoadedImfMax As Integer = -1
                Using f As New StreamReader(dlgOpen.FileName)
                    Using New DirChanger(Path.GetDirectoryName(dlgOpen.FileName))
                        ' The first line must begin with the VER marker. Lines starting with ' are
                        ' skipped only after this check.
                        If Not f.ReadLine.StartsWith("VER ABIATHAR ") Then
                            Throw New Exception("Opened file is not an Abiathar sound list.")
                        Else
                            LineNum = 1
                        End If
                        ' NextID is the chunk that a "+" entry receives. Each explicit ID resets
                        ' it to ID + 1.
                        Dim NextID As Integer = 0
                        Dim ForceImf As Boolean = (OldSnds Is Nothing)
                        While Not f.EndOfStream
                            LineNum += 1
                            Dim Line As String = f.ReadLine()
                            If String.IsNullOrEmpty(Line) OrElse Line.StartsWith("'") Then Continue While
                            If Line = "CONFIG FORCEIMF" Then
                                ForceImf = True
                                Continue While
                            End If
                            If Line = "BLANK" Then
                                ' BLANK only skips an ID. For example, after "?007" NextID is 8,
                                ' BLANK makes it 9, and a following "+" entry lands in chunk 9 and
                                ' leaves NextID at 10.
                                NextID += 1
                                Continue While
                            End If
                            Dim Fields() As String = Split(Line, "|")
                            ' Three fields are the minimum for any type. Each branch below then
                            ' checks its exact count: PC 4, AL 6, IMF 3.
                            If Fields.Length < 3 Then Throw New Exception("Missing basic fields.")
                            ' Everything after the mode character is the ID, so "?007" yields
                            ' "007", which CInt reads as 7. A bare "+" after the mode character
                            ' means the next sequential chunk.
                            Dim sID As String = Fields(0).Substring(1)
                            Dim OldLoc As Integer = NextID
                            If sID = "+" Then
                                NextID += 1
                            Else
                                OldLoc = CInt(sID)
                                NextID = OldLoc + 1
                            End If
                            ' The first character of the first field is the import mode. Only "="
                            ' means the file lacks a header; any other character, even an unknown
                            ' one, is read as Type-1. "!" and "=" apply the header fields from this
                            ' list.
                            Dim BasicImportFlag As Char = Fields(0)(0)
                            Dim NoReplaceHeader As Boolean = (BasicImportFlag <> "="c)
                            Dim ReplaceHeader As Boolean = (BasicImportFlag = "!"c Or BasicImportFlag = "="c)
                            ' The file is opened before the type is checked, so a missing file
                            ' fails even on a line whose type is unrecognized. The path resolves
                            ' relative to the list's directory through the DirChanger block.
                            Using fs As New FileStream(Fields(2), FileMode.Open)
                                Select Case Fields(1)
                                    Case "PC"
                                        If Fields.Length <> 4 Then Throw New Exception("Wrong number of fields.")
                                        ' The same Type-1 flag that Save received on export is
                                        ' passed to Load. Priority is converted implicitly from
                                        ' the field's text and is only applied for "!" and "="
                                        ' lines.
                                        Dim Sound As PcSpeakerSound = PcSpeakerSound.Load(fs, NoReplaceHeader)
                                        If ReplaceHeader Then
                                            Sound.Priority = Fields(3)
                                        End If
                                        NewSnds.PcSpeakerSound(OldLoc) = Sound
                                        LoadedPcMin = Math.Min(LoadedPcMin, OldLoc)
                                        LoadedPcMax = Math.Max(LoadedPcMax, OldLoc)
                                    Case "AL"
                                        If Fields.Length <> 6 Then Throw New Exception("Wrong number of fields.")
                                        Dim Sound As AdlibSound = AdlibSound.Load(fs, NoReplaceHeader)
                                        If ReplaceHeader Then
                                            Sound.Priority = Fields(3)
                                            Dim SInstr() As String = Split(Fields(5), ",")
                                            If SInstr.Length <> 13 Then Throw New Exception("Wrong number of AdLib sound properties.")
                                            ' Each string field is converted implicitly to the
                                            ' property's type, so a non-numeric or out-of-range
                                            ' value throws and the error is reported with the
                                            ' current line number.
                                            Dim Inst As New OplInstrument() With {.ModulatorCharacteristics = SInstr(0), .CarrierCharacteristics = SInstr(1), .ModulatorScale = SInstr(2), .CarrierScale = SInstr(3), .ModulatorAttack = SInstr(4), .CarrierAttack = SInstr(5), .ModulatorSustain = SInstr(6), .CarrierSustain = SInstr(7), .ModulatorWaveform = SInstr(8), .CarrierWaveform = SInstr(9), .Feedback = SInstr(10), .Voice = SInstr(11), .Mode = SInstr(12)}
                                            Sound.Instrument = Inst
                                            Sound.Octave = Fields(4)
                                        End If
                                        NewSnds.AdlibSound(OldLoc) = Sound
                                        LoadedAdlibMin = Math.Min(LoadedAdlibMin, OldLoc)
                                        LoadedAdlibMax = Math.Max(LoadedAdlibMax, OldLoc)
                                    Case "IMF"
                                        If Fields.Length <> 3 Then Throw New Exception("Wrong number of fields.")
                                        Dim fi As New FileInfo(Fields(2))
                                        ' An IMF file is taken if it is forced or if its
                                        ' last-write time (UTC) is newer than the modification
                                        ' time recorded for that chunk. GetOrCreateChunkInfo is
                                        ' called with the chunk ID for this comparison.
                                        If ForceImf OrElse fi.LastWriteTimeUtc > DateTime.FromFileTimeUtc(FileConfig.AudioFiles.GetOrCreateChunkInfo(OldLoc).ModifiedTime) Then
                                            ' For "?" and "!" lines the file's bytes are stored as
                                            ' raw chunk data without parsing, which lets any song
                                            ' format pass through. Only "=" lines are parsed as
                                            ' IMF.
                                            If NoReplaceHeader Then
                                                Dim dat(CInt(fs.Length - 1)) As Byte
                                                fs.Read(dat, 0, dat.Length)
                                                NewSnds.RawData(OldLoc) = dat
                                            Else
                                                Dim Song As ImfSound = ImfSound.Load(fs, NoReplaceHeader)
                                                NewSnds.ImfSong(OldLoc) = Song
                                            End If
                                        Else
                                            ' An older file keeps the chunk bytes from the current
                                            ' audio. The range counters below still include the
                                            ' chunk either way.
                                            If OldSnds IsNot Nothing Then
                                                NewSnds.RawData(OldLoc) = OldSnds.RawData(OldLoc)
                                            End If
                                        End If
                                        LoadedImfMin = Math.Min(LoadedImfMin, OldLoc)
                                        LoadedImfMax = Math.Max(LoadedImfMax, OldLoc)
                                    Case Else
                                        Throw New Exception("Unrecognized sound type.")
                                End Select
                            End Using
                        End While
                    End Using
                End Using
                ' Parsing is done, so later errors are reported without a line number.
                LineNum = Nothing
                Dim Notices As New List(Of String)
                Dim WarnExpandedBounds As Boolean = False
                If LoadedPcMax >= 0 Then
                    If (LoadedPcMin < FileConfig.AudioSettings.PcStart) Or (LoadedPcMax > FileConfig.AudioSettings.PcEnd) Then
                        WarnExpandedBounds = True
                    End If
                    Notices.Add(String.Format("- PC speaker sounds: {0}-{1}", LoadedPcMin, LoadedPcMax))
                End If
                If LoadedAdlibMax >= 0 Then
                    If (LoadedAdlibMin < FileConfig.AudioSettings.AdlibStart) Or (LoadedAdlibMax > FileConfig.AudioSettings.AdlibEnd) Then
                        WarnExpandedBounds = True
                    End If
                    Notices.Add(String.Format("- AdLib sounds: {0}-{1}", LoadedAdlibMin, LoadedAdlibMax))
                End If
                If LoadedImfMax >= 0 Then
                    ' Songs count as out of range when they start at or below the last AdLib chunk
                    ' or run past ImfEnd. ImfStart is not consulted here.
                    If (LoadedImfMin <= FileConfig.AudioSettings.AdlibEnd) Or (LoadedImfMax > FileConfig.AudioSettings.ImfEnd) Then
                        WarnExpandedBounds = True
                    End If
                    Notices.Add(String.Format("- Songs: {0}-{1}", LoadedImfMin, LoadedImfMax))
                End If
                ' This is the highest chunk any type now uses. For example, with ImfEnd 80 and IMF
                ' loaded up to 85 it is 85, which triggers the overflow prompt and raises the new
                ' set's ImfEnd before the files are written.
                Dim MaxExtendedChunk As Integer = {NewSnds.ChunkSettings.ImfEnd, LoadedPcMax, LoadedAdlibMax, LoadedImfMax}.Max
                Dim UpdateLocalBounds As Boolean = False
                If MaxExtendedChunk <> NewSnds.ChunkSettings.ImfEnd Then
                    ' Cancel here, and at the next prompt, returns before ToFiles, so the
                    ' project's audio files and settings stay untouched.
                    If MsgBox("Extra chunks have been added. This will cause buffer overflow in the game unless it has been recompiled. The Abiathar project's audio settings will be updated.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                        Return
                    Else
                        UpdateLocalBounds = True
                        NewSnds.ChunkSettings.ImfEnd = MaxExtendedChunk
                    End If
                ElseIf WarnExpandedBounds Then
                    Select Case MsgBox("Chunks have been added outside the configured ranges for their types. Would you like to update the project's audio settings?" & vbNewLine & vbNewLine & "Note that continuing with import may permanently make generated song mapping patches incorrect for this project.", MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel)
                        Case MsgBoxResult.Cancel
                            Return
                        Case MsgBoxResult.Yes
                            UpdateLocalBounds = True
                    End Select
                End If
                ' The audio files are written before the settings are updated. If writing throws,
                ' the catch reports it and no bounds change.
                NewSnds.ToFiles(InProject(FileConfig.AudioFiles.Audio), InProject(FileConfig.AudioFiles.AudioHed), InProject(FileConfig.AudioFiles.AudioDct))
                If UpdateLocalBounds Then
                    ' NewHighest is the top of the PC and AdLib chunks combined. It decides where
                    ' the IMF range may begin.
                    Dim NewHighest As Integer = Math.Max(LoadedPcMax, LoadedAdlibMax)
                    Dim LowestLowest As Integer = {LoadedPcMin, LoadedAdlibMin, LoadedImfMin}.Min
                    If LoadedPcMax >= 0 Then
                        FileConfig.AudioSettings.PcStart = LoadedPcMin
                        FileConfig.AudioSettings.PcEnd = LoadedPcMax
                    Else
                        FileConfig.AudioSettings.PcStart = 0
                        ' Without PC sounds the PC range ends just below the lowest other chunk.
                        ' For example, with AdLib starting at 5 and songs at 30, PcEnd becomes 4.
                        ' If the lowest loaded chunk is 0, or nothing was loaded, PcEnd is -1, an
                        ' empty range.
                        FileConfig.AudioSettings.PcEnd = If((LowestLowest > 0) And (LowestLowest < 100000), Math.Min(LoadedAdlibMin, LoadedImfMin) - 1, -1)
                    End If
                    If LoadedAdlibMax >= 0 Then
                        FileConfig.AudioSettings.AdlibStart = LoadedAdlibMin
                        FileConfig.AudioSettings.AdlibEnd = LoadedAdlibMax
                    Else
                        FileConfig.AudioSettings.AdlibStart = 0
                        FileConfig.AudioSettings.AdlibEnd = -1
                    End If
                    If LoadedImfMax >= 0 Then
                        ' ImfStart is only moved when PC/AdLib chunks now reach past it or all
                        ' songs lie below it. AudioFiles.ImfStart always follows the lowest song
                        ' loaded.
                        If (NewHighest > FileConfig.AudioSettings.ImfStart) Or (LoadedImfMax < FileConfig.AudioSettings.ImfStart) Then
                            FileConfig.AudioSettings.ImfStart = LoadedImfMin
                        End If
                        FileConfig.AudioFiles.ImfStart = LoadedImfMin
                        ' With PC 0-20, AdLib 21-40 and songs 41-60, NewHighest 40 is not above
                        ' 60, so ImfEnd becomes MaxExtendedChunk, here 60.
                        FileConfig.AudioSettings.ImfEnd = If(NewHighest > LoadedImfMax, LoadedImfMax, MaxExtendedChunk)
                    Else
                        ' With no songs imported, the IMF range becomes the gap above the other
                        ' types: NewHighest 40 and MaxExtendedChunk 60 give 41-60. With no gap, it
                        ' is the empty range 0 to -1.
                        If NewHighest < MaxExtendedChunk Then
                            FileConfig.AudioFiles.ImfStart = NewHighest + 1
                            FileConfig.AudioSettings.ImfStart = FileConfig.AudioFiles.ImfStart
                            FileConfig.AudioSettings.ImfEnd = MaxExtendedChunk
                        Else
                            FileConfig.AudioFiles.ImfStart = 0
                            FileConfig.AudioSettings.ImfStart = 0
                            FileConfig.AudioSettings.ImfEnd = -1
                        End If
                    End If
                    ' ChangesMade is set only when bounds were rewritten. The audio files
                    ' themselves are already saved by ToFiles.
                    ChangesMade = True
                End If
                MsgBox("Sounds imported successfully." & vbNewLine & vbNewLine & "Chunk ranges:" & vbNewLine & String.Join(vbNewLine, Notices), MsgBoxStyle.Information)
            Catch ex As Exception
                Dim ErrorPrefix As String = ""
                If LineNum.HasValue Then
                    ' The line prefix appears only for failures while reading list entries.
                    ErrorPrefix = "Line " & LineNum.Value & ":" & vbNewLine
                End If
                MsgBox("Error importing sounds!" & vbNewLine & vbNewLine & ErrorPrefix & ex.Message, MsgBoxStyle.Critical)
            End Try
        End Using
    End Sub
#End Region

#Region "Patching"
    Private Sub PatchesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PatchesToolStripMenuItem.Click
        If FileConfig.PatchGenerator Is Nothing Then
            MsgBox("This dependency file does not support Abiathar patch integration!", MsgBoxStyle.Exclamation)
        Else
            ' The dependency file is handed to the dialog before it is shown. ChangesMade is set
            ' only when the dialog returns OK.
            Patches.DepsFile = FileConfig
            If Patches.ShowDialog(Me) = DialogResult.OK Then
                ChangesMade = True
            End If
        End If
    End Sub
#End Region

#Region "Configuration"
    Private Sub VeriMapsSignatureToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VeriMapsSignatureToolStripMenuItem.Click
        ' The menu check is refreshed from the flag after flipping it, so the two cannot drift
        ' apart.
        FileConfig.UseVeriMaps = Not FileConfig.UseVeriMaps
        VeriMapsSignatureToolStripMenuItem.Checked = FileConfig.UseVeriMaps
    End Sub
#End Region

#Region "Settings"
#Region "Did You Know"
    Private Sub TimerTip_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerTip.Tick
        ' One tip is chosen at random on each tick. Stopping the timer means each start of
        ' TimerTip shows a single tip.
        Dim Tips() As String = {"Clicking a selected tile picture brings up the appropriate tile palette", "Right-clicking the selected infoplane picture produces the Infoplane Helper dialog", "Holding down the middle mouse button and dragging in-level pans the viewport", "Clicking the plane state label (e.g. ""Active"" or ""Locked"") makes it more interactive; right-clicking makes it less interactive", "Pressing PageUp and PageDown moves between levels", "Dragging LZEXE-compressed executables onto the Abiathar executable file will decompress them", "Pressing a number key (1-3) while viewing a tile palette will switch to the palette with that number", "The editor.aconf configuration file can change many editor preferences", "The Configuration window can easily change common settings", "Right-clicking a selected tile picture produces a dialog where you can enter a tile ID for that slot", "Lone Editing mode helps with detail editing by changing the plane states when you view different tile palettes", "Assimilate Infoplane mode allows you to place the infoplane symbols in the foreground", "Levels can be exported, shared, and imported as single-level files (*.aslev)", "Holding Ctrl or Shift while pressing an arrow key scrolls farther than if just the arrow key was pressed", "A bitmap image of the level can be created with Export Image; an automatic naming pattern can be set in editor.aconf", "Pressing the question mark key produces contextual help for the current tool", "Pressing Backspace moves the viewport to the upper-left of the level"}
        ShowTip(Tips(New Random().Next(Tips.Length)), False)
        TimerTip.Stop()
    End Sub

    ''' <summary>
    ''' Does nothing when the Did You Know setting is off. Otherwise it resets the tip window's
    ''' opacity, places it 100 pixels above the viewer's bottom edge, at the left edge or 200 pixels
    ''' from the right edge for tool tips, and starts its fade timer.
    ''' </summary>
    Public Sub ShowTip(ByVal Tip As String, ByVal FromTool As Boolean)
        If GeneralConfig.ShowDidYouKnow Then
            DidYouKnow.LabelTip.Text = Tip
            DidYouKnow.Opacity = 100
            DidYouKnow.DesktopLocation = StdViewer.PointToScreen(New Point(If(FromTool, StdViewer.Width - 200, 0), StdViewer.Height - 100))
            DidYouKnow.Show()
            DidYouKnow.TimerFadeTips.Start()
        End If
    End Sub
#End Region

#Region "Conditional Help Panes"
    Private Sub ContextualToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextualToolStripMenuItem.Click
        ContextualToolStripMenuItem.Checked = Not ContextualToolStripMenuItem.Checked
        ' The panel's Enabled flag records whether it is wanted. UpdateHelpTable turns that flag
        ' into visibility and layout.
        PanelContextHelp.Enabled = ContextualToolStripMenuItem.Checked
        UpdateHelpTable()
    End Sub

    ''' <summary>
    ''' The table shows when either panel is enabled. One enabled panel takes the whole height (1
    ''' and 0), and both enabled share it equally (0.5 each).
    ''' </summary>
    Public Sub UpdateHelpTable()
        Dim WasShowing As Boolean = TableHelp.Visible
        Dim ShowNow As Boolean = PanelContextHelp.Enabled Or PanelTour.Enabled
        TableHelp.Visible = ShowNow
        PanelContextHelp.Visible = PanelContextHelp.Enabled
        PanelTour.Visible = PanelTour.Enabled
        If TableHelp.Visible Then
            If PanelContextHelp.Visible And (Not PanelTour.Visible) Then
                TableHelp.RowStyles(0).Height = 1
                TableHelp.RowStyles(1).Height = 0
            ElseIf PanelTour.Visible And (Not PanelContextHelp.Visible) Then
                TableHelp.RowStyles(0).Height = 0
                TableHelp.RowStyles(1).Height = 1
            Else
                TableHelp.RowStyles(0).Height = 0.5
                TableHelp.RowStyles(1).Height = 0.5
            End If
        End If
        ' The viewer and level panel shift by 143 pixels only when the table's visibility changes,
        ' so repeated calls in the same state do not move them further.
        If ShowNow And (Not WasShowing) Then
            StdViewer.Left += 143
            StdViewer.Width -= 143
            PanelLevelView.Left += 143
            PanelLevelView.Width -= 143
        ElseIf WasShowing And (Not ShowNow) Then
            StdViewer.Left -= 143
            StdViewer.Width += 143
            PanelLevelView.Left -= 143
            PanelLevelView.Width += 143
        End If
    End Sub
#End Region

#End Region

#Region "Directory Related Crap"
    ''' <summary>
    ''' Walks from the file's folder up through each parent and compares full names in upper case.
    ''' For example, C:\proj\maps\a.map matches project C:\Proj on the second step. An empty
    ''' ProjectDir means the opened location.
    ''' </summary>
    Public Function IsInProjectDir(ByVal FilePath As String, Optional ByVal ProjectDir As String = "") As Boolean
        If ProjectDir = "" Then ProjectDir = OpenedLocation
        Dim fi As New FileInfo(FilePath)
        Dim dirProject As New DirectoryInfo(ProjectDir)
        Dim dirCurrent As DirectoryInfo = fi.Directory
        While dirCurrent IsNot Nothing
            If UCase(dirCurrent.FullName) = UCase(dirProject.FullName) Then Return True
            dirCurrent = dirCurrent.Parent
        End While
        Return False
    End Function

    Public Function GetRelativeFilename(ByVal FilePath As String, Optional ByVal ProjectDir As String = "") As String
        If ProjectDir = "" Then ProjectDir = OpenedLocation
        ' Removes every case-insensitive occurrence of the project path, then drops one leading
        ' slash, so C:\Proj\Sub\x.ck with c:\proj becomes Sub\x.ck.
        Dim relFilePath As String = Replace(FilePath, ProjectDir, "", 1, -1, CompareMethod.Text)
        If (relFilePath(0) = "\"c) Or (relFilePath(0) = "/"c) Then Return relFilePath.Substring(1)
        Return relFilePath
    End Function

    ''' <summary>
    ''' Empty counts as a valid sub-path. Rooted paths, paths with a leading slash, and any ".."
    ''' anywhere in the text are rejected.
    ''' </summary>
    Public Function IsRelativeSubPath(ByVal ShortPath As String) As Boolean
        If ShortPath = "" Then Return True
        If Path.IsPathRooted(ShortPath) Then Return False
        If (ShortPath(0) = "\"c) Or (ShortPath(0) = "/"c) Then Return False
        If ShortPath.Contains("..") Then Return False
        Return True
    End Function
#End Region

    Private Sub CommandPromptToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandPromptToolStripMenuItem.Click
        System.Diagnostics.Process.Start("cmd.exe")
    End Sub

    Private Sub ShutDownToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShutDownToolStripMenuItem.Click
        ' The command runs through Shell with a minimized, focused window, and the call does not
        ' wait for it to finish.
        Shell("wpeutil Shutdown", AppWinStyle.MinimizedFocus)
    End Sub

    Private Sub DOSBoxToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DOSBoxToolStripMenuItem.Click
        ' The executable is located under the folder named by the SYSTEMROOT environment variable
        ' and is started with the -noconsole argument.
        System.Diagnostics.Process.Start(Environment.GetEnvironmentVariable("SYSTEMROOT") & "\DOSBoxPortable\DOSBoxPortable.exe", "-noconsole")
    End Sub

    ''' <summary>
    ''' The IsPEOS flag decides which dialog implementation is created. Both are used through
    ''' IAbiatharFileDialog, and callers dispose them with Using.
    ''' </summary>
    Public Shared Function CreateFileDialog(ByVal IsSave As Boolean) As IAbiatharFileDialog
        If IsPEOS Then
            Return New PeosFileDialog(IsSave)
        Else
            Return New WindowsFileDialog(IsSave)
        End If
    End Function

End Class
