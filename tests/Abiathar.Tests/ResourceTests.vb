Imports System.Drawing
Imports System.Windows.Forms
Imports Abiathar
Imports FMod

''' <summary>
''' The project's files and resources on the sample project: patches, templates, emitted files, unpacked executables,
''' infoplane icons, colour mappings, sounds, song mappings and signatures
''' </summary>
<Collection("Editor")>
Public Class ResourceTests
    ''' <summary>
    ''' xUnit builds a new instance of this class for every test, so each test gets its own editor
    ''' with the sample project open.
    ''' </summary>
    Private Editor As Main

    Public Sub New()
        Editor = ViewTests.OpenSample()
    End Sub

    Private Sub Finish()
        Main.ChangesMade = False
        Editor.Close()
    End Sub

    ''' <summary>
    ''' Resolves a file name against Main.OpenedLocation, the folder of the project that is open.
    ''' </summary>
    Private Shared Function InProject(Name As String) As String
        Return Path.Combine(Main.OpenedLocation, Name)
    End Function

    <Fact>
    Public Sub GeneratePatchesWritesTheProjectsPatchesAndKeepsUnmanagedOnes()
        Try
            Main.FileConfig.CustomPatchLines.Add("%patch $1234 $00")
            Main.FileConfig.EmitPlayBat = True
            Dim PatchFile = Editor.WritePatches()
            ' Managed lines come first, then the custom line from the configuration, then the
            ' marker, and %end closes the file.
            Assert.Equal({"%ext CK4", "%maphead MAPHEAD.CK4", "%egahead EGAHEAD.CK4", "%patchfile $249C2 TILEINFO.CK4", "%patch $1234 $00", Main.UnmanagedPatchesMarker, "%end"}, File.ReadAllLines(PatchFile))
            ' EmitPlayBat adds a PLAY.BAT beside the patch file that runs CK4PATCH on Sample.pat.
            Assert.Equal("CK4PATCH Sample.pat", File.ReadAllText(InProject("PLAY.BAT")).Trim())
            ' Take(6) keeps everything up to and including the marker. The new line below the
            ' marker is unmanaged, so WritePatches asks about it, and answering Yes moves it into
            ' CustomPatchLines.
            File.WriteAllLines(PatchFile, File.ReadAllLines(PatchFile).Take(6).Concat({"%patch $5678 $01", "%end"}))
            Dialogs.Answer(Sub() Editor.WritePatches(), "Yes")
            Assert.Contains("%patch $5678 $01", Main.FileConfig.CustomPatchLines)
            File.WriteAllLines(PatchFile, File.ReadAllLines(PatchFile).Take(7).Concat({"%patch $9ABC $02", "%end"}))
            ' Answering No leaves the line unmanaged. The warning setting stays on, and the line
            ' is kept below the marker on the next write, as the Skip(6) check shows.
            Dialogs.Answer(Sub() Editor.WritePatches(), "No")
            Assert.True(Main.FileConfig.WarnUnmanagedPatches)
            Assert.Equal({Main.UnmanagedPatchesMarker, "%patch $9ABC $02", "%end"}, File.ReadAllLines(PatchFile).Skip(6))
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub TemplateAddedExportedAndImportedIsOfferedByNewProject()
        Try
            Dim Exported = InProject("Mine.atemp")
            ' Adds the current settings as a profile and selects it as the last entry. It then
            ' exports the profile, deletes it and imports it back, so the profile that remains is
            ' the one read from the file.
            Dim UseTemplates As Action(Of Form) = Sub(Dialog)
                                                      Dim Window = DirectCast(Dialog, Templates)
                                                      Window.ButtonAddCurrent.PerformClick()
                                                      Window.ListProfiles.SelectedIndex = Window.ListProfiles.Items.Count - 1
                                                      Window.ButtonExport.PerformClick()
                                                      Window.ButtonDelete.PerformClick()
                                                      Window.ButtonImport.PerformClick()
                                                      Window.ButtonDone.PerformClick()
                                                  End Sub
            ' The values after the dialog script answer the prompts those clicks raise, one after
            ' another: the profile name, the export path, OK, the delete confirmation and the
            ' import path.
            Dialogs.Answer(Sub() Editor.TemplatesToolStripMenuItem.PerformClick(), UseTemplates, "Mine", Exported, "OK", "Yes", Exported)
            Assert.True(File.Exists(Exported))
            Dim Gatherer = Global.Abiathar.My.MyProject.Forms.DependencyGatherer
            Gatherer.Show()
            ' The imported profile is offered as an episode in the New Project dialog.
            Assert.Contains("Mine", Gatherer.ComboEpisode.Items.Cast(Of String)())
            Gatherer.ComboEpisode.SelectedItem = "Mine"
            Gatherer.ButtonFind.PerformClick()
            Assert.Equal("", Gatherer.ComboGamemaps.Text)
            Gatherer.Close()
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub FileEmitterWritesTheBundledFiles()
        Try
            Dim Folder = InProject("emitted")
            Directory.CreateDirectory(Folder)
            Dim Emit As Action(Of Form) = Sub(Dialog)
                                              Dim Window = DirectCast(Dialog, FileManager)
                                              Window.TextPath.Text = Folder
                                              ' Selecting every listed item makes Save write all
                                              ' the bundled files into the folder.
                                              For Each Item As ListViewItem In Window.ListFiles.Items
                                                  Item.Selected = True
                                              Next
                                              Window.ButtonSave.PerformClick()
                                              Window.Close()
                                          End Sub
            Dialogs.Answer(Sub() Editor.FileEmitterToolStripMenuItem.PerformClick(), Emit, "OK")
            Assert.StartsWith("Stand-in for CK4PATCH.EXE", File.ReadAllText(Path.Combine(Folder, "CK4PATCH.EXE")))
            ' AUPDATE.EXE must be a byte-for-byte copy of AbiatharUpdater.exe from the test output
            ' folder.
            Assert.Equal(File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AbiatharUpdater.exe")), File.ReadAllBytes(Path.Combine(Folder, "AUPDATE.EXE")))
            Assert.Equal(SampleGame.NullDictionary(), File.ReadAllBytes(Path.Combine(Folder, "NULL.DCT")))
        Finally
            Finish()
        End Try
    End Sub

    ''' <summary>
    ''' Image packed as LZEXE 0.91 packs a program, every byte a literal, with no relocations and the entry point
    ''' 1234:0010
    ''' </summary>
    Private Shared Function LzExePacked(Image As Byte()) As Byte()
        ' Packed opens with a two-byte slot for the first 16-bit flag word. Every byte of the
        ' image takes one flag bit set to 1, followed by the byte as a literal.
        Dim Packed As New List(Of Byte)({0, 0})
        Dim Flags As Integer = 0, Count As Integer = 0, Slot As Integer = 0
        ' Flag bits fill the word lowest bit first. When the 16th bit arrives, the word goes into
        ' its slot and a new slot is reserved at once, ahead of the literal whose bit filled the
        ' old word. For 40 bytes the slots are at 0, 17 and 35.
        Dim Bit = Sub(Value As Integer)
                      Flags = Flags Or (Value << Count)
                      Count += 1
                      If Count = 16 Then
                          Packed(Slot) = CByte(Flags And 255) : Packed(Slot + 1) = CByte(Flags >> 8)
                          Flags = 0 : Count = 0 : Slot = Packed.Count
                          Packed.AddRange({0, 0})
                      End If
                  End Sub
        For Each Value In Image
            Bit(1)
            Packed.Add(Value)
        Next
        ' Flag bits 0 and 1 followed by three zero bytes end the stream.
        Bit(0) : Bit(1)
        Packed.AddRange({0, 0, 0})
        ' Flushes the last, partly filled flag word into its slot.
        Packed(Slot) = CByte(Flags And 255) : Packed(Slot + 1) = CByte(Flags >> 8)
        ' The packed length is rounded up to whole 16-byte paragraphs. For 40 image bytes there
        ' are 40 literals, three flag slots and 3 closing bytes, 49 in all, which makes 4
        ' paragraphs.
        Dim Paragraphs As Integer = (Packed.Count + 15) \ 16
        ' The file is a 32-byte header, then the packed paragraphs, then an area of &H15B bytes
        ' for the unpacker.
        Dim Exe(32 + Paragraphs * 16 + &H15B - 1) As Byte
        Dim Word = Sub(At As Integer, Value As Integer) BitConverter.GetBytes(CUShort(Value)).CopyTo(Exe, At)
        ' "MZ" goes at offset 0 and a header size of 2 paragraphs at offset 8. Setting the initial
        ' CS at &H16 to Paragraphs makes the program start in the unpacker area right after the
        ' packed data.
        Word(0, &H5A4D) : Word(8, 2) : Word(&H16, Paragraphs)
        System.Text.Encoding.ASCII.GetBytes("LZ91").CopyTo(Exe, &H1C)
        Packed.CopyTo(Exe, 32)
        Dim Unpacker As Integer = 32 + Paragraphs * 16
        ' The first two words of the unpacker area hold the original entry point, IP &H10 and CS
        ' &H1234. The test later reads the CS back from the unpacked header.
        Word(Unpacker, &H10) : Word(Unpacker + 2, &H1234) : Word(Unpacker + 4, &H200) : Word(Unpacker + 6, 0) : Word(Unpacker + 8, Paragraphs)
        Word(Unpacker + &H159, 1)
        Return Exe
    End Function

    <Fact>
    Public Sub UnLzExeUnpacksBesideThePackedFileAndRefusesOthers()
        Try
            ' 40 bytes of i × 7 Mod 256 give the image distinct bytes to compare after unpacking.
            Dim Program = Enumerable.Range(0, 40).Select(Function(i) CByte(i * 7 Mod 256)).ToArray()
            Dim Packed = InProject("GAME.EXE")
            File.WriteAllBytes(Packed, LzExePacked(Program))
            Dim Unpacked As String = ""
            Dialogs.Answer(Sub() Unpacked = Editor.UnLzExe(Packed), "OK")
            ' The unpacked copy is written beside the input, with .UNLZ inserted before the
            ' extension.
            Assert.Equal(InProject("GAME.UNLZ.EXE"), Unpacked)
            Dim Result = File.ReadAllBytes(Unpacked)
            ' The unpacked file has its own 32-byte header, and the program bytes must follow it
            ' unchanged.
            Assert.Equal(Program, Result.Skip(32).ToArray())
            Assert.Equal(&H1234, CInt(BitConverter.ToUInt16(Result, &H16)))
            Dim Plain = InProject("PLAIN.EXE")
            File.WriteAllBytes(Plain, Program)
            ' A file without the packed layout is refused: after its message is answered, UnLzExe
            ' returns an empty string.
            Dialogs.Answer(Sub() Unpacked = Editor.UnLzExe(Plain), "OK")
            Assert.Equal("", Unpacked)
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub InfoplaneOverrideDrawsTheInfoplaneFromItsBitmap()
        Try
            ' The icon strip is 288 × 16, one 16-pixel cell per infoplane icon. Cell 1 (x 16 to
            ' 31) is red and the rest is pale green.
            Using Icons As New Bitmap(288, 16)
                Using G = Graphics.FromImage(Icons)
                    G.Clear(Color.FromArgb(204, 255, 204))
                    G.FillRectangle(Brushes.Red, 16, 0, 16, 16)
                End Using
                Icons.Save(InProject("icons.bmp"), Imaging.ImageFormat.Bmp)
            End Using
            Dim Choose = Function(Bitmap As String) New Action(Of Form)(Sub(Dialog)
                                                                            Dim Window = DirectCast(Dialog, InfoplaneOverride)
                                                                            ' The two option buttons follow the argument, so an
                                                                            ' empty name turns the override off.
                                                                            Window.OptOverride.Checked = Bitmap <> ""
                                                                            Window.OptNoOverride.Checked = Bitmap = ""
                                                                            Window.TextBitmap.Text = Bitmap
                                                                            Window.BtnOK.PerformClick()
                                                                        End Sub)
            Dialogs.Answer(Sub() Editor.InfoplaneOverrideToolStripMenuItem.PerformClick(), Choose("icons.bmp"))
            Assert.Equal("icons.bmp", Main.FileConfig.InfoplaneBitmap)
            ' Infoplane tile 1 is drawn from cell 1 of the bitmap, so it is red.
            Assert.Equal(Color.Red.ToArgb(), Main.GetCachedTile(2, 1).GetPixel(3, 3).ToArgb())
            ' Cell 2 holds only the background colour, which is drawn fully transparent.
            Assert.Equal(0, CInt(Main.GetCachedTile(2, 2).GetPixel(3, 3).A))
            Dialogs.Answer(Sub() Editor.InfoplaneOverrideToolStripMenuItem.PerformClick(), Choose(""))
            ' With the override turned off again, tile 1 no longer comes from the red cell.
            Assert.NotEqual(Color.Red.ToArgb(), Main.GetCachedTile(2, 1).GetPixel(3, 4).ToArgb())
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub ColorMappingsRecolourTheDrawnTiles()
        Try
            ' All 16 palette entries are mapped to green except entry 2, which is red. They are
            ' given to the dialog as one space-separated line.
            Dim Colours = Enumerable.Repeat("00FF00", 16).ToArray()
            Colours(2) = "FF0000"
            Dialogs.Answer(Sub() Editor.ColorMappingsToolStripMenuItem.PerformClick(), String.Join(" ", Colours))
            ' Pixel (3, 3) of background tile 2 has TileColor 2, so after remapping it must be
            ' red.
            Assert.Equal(Color.FromArgb(255, 0, 0).ToArgb(), Main.GetCachedTile(0, 2).GetPixel(3, 3).ToArgb())
            Assert.Equal(Colours, Main.FileConfig.ColorMappings)
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub SoundFilesAreTheProjectsAndTheirListsExportedAndImportedBackLeaveTheSoundsUnchanged()
        Try
            ' The prompt is answered No, then the three paths set which audio, header and
            ' dictionary files the project uses.
            Dialogs.Answer(Sub() Editor.ResourcesToolStripMenuItem.PerformClick(), "No", InProject("AUDIO.CK4"), InProject("AUDIOHED.CK4"), InProject("AUDIODCT.CK4"))
            Assert.Equal("AUDIOHED.CK4", Main.FileConfig.AudioFiles.AudioHed)
            Dim Patches = File.ReadAllLines(Editor.WritePatches())
            ' Once the audio header and dictionary belong to the project, WritePatches adds a
            ' %patchfile line for each.
            Assert.Contains("%patchfile $20DF0 AUDIOHED.CK4", Patches)
            Assert.Contains("%patchfile $354F6 AUDIODCT.CK4", Patches)
            ' The sounds are read before the round trip, with the same settings used afterwards,
            ' so both reads decode the files the same way.
            Dim Settings = DefaultResxLookup.AudioSettings(Main.FileConfig)
            Dim Before = GalaxyAudio.FromFiles(InProject("AUDIO.CK4"), InProject("AUDIOHED.CK4"), Settings, InProject("AUDIODCT.CK4"))
            Dim List = InProject("sounds.asnds")
            Dim Export = Sub(Type1 As String) Dialogs.Answer(Sub() Editor.ExportToolStripMenuItem1.PerformClick(), Type1, List, "OK")
            Dim Import = Sub() Dialogs.Answer(Sub() Editor.ImportToolStripMenuItem1.PerformClick(), List, "OK")
            Export("Yes")
            Import()
            Dim After = GalaxyAudio.FromFiles(InProject("AUDIO.CK4"), InProject("AUDIOHED.CK4"), Settings, InProject("AUDIODCT.CK4"))
            ' Every chunk from 0 to SampleGame.LastChunk, 162 in all, must have the same raw bytes
            ' after export and import.
            For Chunk = 0 To SampleGame.LastChunk
                Assert.Equal(Before.RawData(Chunk), After.RawData(Chunk))
            Next
            ' Type-0 files leave the sounds' headers to the list's "=" lines: exported again, the list is the same
            Dim Entries = Function() File.ReadAllLines(List).Where(Function(l) Not l.StartsWith("'")).ToArray()
            Export("No")
            ' Lines starting with an apostrophe are comments and are left out of the comparison.
            Dim Listed = Entries()
            Assert.Contains("=000|PC|sounds000PC.SND|7", Listed)
            Import()
            Export("No")
            Assert.Equal(Listed, Entries())
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub SongMappingIsKept()
        Try
            ' Sets the audio files directly, with music chunks starting at SampleGame.ImfChunk.
            ' This gives the song dialog the sample song to list.
            Main.FileConfig.AudioFiles = New AbiatharFileConfig.AudioFilesConfig With {.Audio = "AUDIO.CK4", .AudioHed = "AUDIOHED.CK4", .AudioDct = "AUDIODCT.CK4", .ImfStart = SampleGame.ImfChunk}
            Dim Assign As Action(Of Form) = Sub(Dialog)
                                                Dim Window = DirectCast(Dialog, MusicMappings)
                                                Window.LsvLevels.Items(0).Selected = True
                                                ' Selects the first level and the song row whose
                                                ' text is the IMF chunk number, then assigns the
                                                ' song to the level and saves.
                                                Window.LsvMusic.Items.Cast(Of ListViewItem)().First(Function(i) i.Text = CStr(SampleGame.ImfChunk)).Selected = True
                                                Window.ButtonSetSong.PerformClick()
                                                Window.ButtonSave.PerformClick()
                                            End Sub
            Dialogs.Answer(Sub() Editor.SongMappingsToolStripMenuItem.PerformClick(), "Yes", Assign)
            ' Level 0 must now map to chunk 156.
            Assert.Equal(SampleGame.ImfChunk, Main.FileConfig.AudioFiles.LevelChunkMappings(0))
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub SignedLevelsVerifyUntilTheyChange()
        Try
            ' The certificate sits beside the test binaries. Signing is switched on from the menu,
            ' and the signature is written when the project is saved.
            Main.GeneralConfig.VeriMapsCertPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "signer.pfx")
            Editor.VeriMapsSignatureToolStripMenuItem.PerformClick()
            Editor.SaveToolStripMenuItem.PerformClick()
            Assert.Equal("Self-signed by VeriMaps Test Signer", Editor.LabelVeriMaps.Text)
            Editor.CloseToolStripMenuItem.PerformClick()
            Dim Signed = File.ReadAllBytes(InProject("GAMEMAPS.CK4"))
            ' Flipping the lowest bit of the last byte changes the saved levels without altering
            ' the file's length.
            Signed(Signed.Length - 1) = CByte(Signed(Signed.Length - 1) Xor 1)
            File.WriteAllBytes(InProject("GAMEMAPS.CK4"), Signed)
            Editor.OpenProject(InProject("Sample.adeps"))
            Assert.Equal("The levels don't match their VeriMaps signature", Editor.LabelVeriMaps.Text)
        Finally
            ' GeneralConfig is shared by later tests, so the certificate path is cleared even when
            ' an assertion fails.
            Main.GeneralConfig.VeriMapsCertPath = ""
            Finish()
        End Try
    End Sub
End Class
