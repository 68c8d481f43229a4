Imports System.Drawing
Imports System.Windows.Forms
Imports Abiathar
Imports Abiathar.Interop
Imports FMod

''' <summary>
''' Projects made, opened, saved and closed as the File menu does it
''' </summary>
<Collection("Editor")>
Public Class ProjectTests
    ''' <summary>
    ''' Starts an editor whose settings live in a fresh temporary folder, so no test sees a
    ''' configuration file written by another.
    ''' </summary>
    Private Shared Function StartEditor() As Main
        Dim Folder = Path.Combine(Path.GetTempPath(), "abipr" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        ' The configuration turns ShowDidYouKnow off before the editor starts, so no tip window
        ' opens over the test.
        File.WriteAllText(Path.Combine(Folder, "editor.aconf"), "<AbiatharCoreConfig><ShowDidYouKnow>False</ShowDidYouKnow></AbiatharCoreConfig>")
        Return EditorTests.StartEditor(Folder, Function() True)
    End Function

    ''' <summary>
    ''' Fills in the New Project dialog as a user does (an episode, the game folder, Auto-Detect, what to dump, where the
    ''' tile info is) and returns the settings its OK gives
    ''' </summary>
    Friend Shared Function Gather(Folder As String, Episode As String, DumpMaps As Boolean, DumpGraphics As Boolean, TileinfoChoice As Integer) As AbiatharFileConfig
        ' My.Forms hands out one default instance of the dialog. The same form therefore serves
        ' every call and keeps whatever earlier callers set on it.
        Dim Dialog = Global.Abiathar.My.MyProject.Forms.DependencyGatherer
        ' Show is non-modal, so the code can set the controls and click the buttons itself instead
        ' of waiting on a dialog loop.
        Dialog.Show()
        Dialog.ComboEpisode.SelectedItem = Episode
        Dialog.TextFolder.Text = Folder
        Dialog.CheckDumpMaps.Checked = DumpMaps
        Dialog.CheckDumpGraphics.Checked = DumpGraphics
        Dialog.ComboMetamap.SelectedIndex = TileinfoChoice
        ' Auto-Detect works from the folder and episode, so it has to run after both are set and
        ' before OK builds the settings.
        Dialog.ButtonFind.PerformClick()
        Dialog.ButtonOK.PerformClick()
        Return Dialog.DepsFile
    End Function

    ''' <summary>
    ''' Writes the sample game into Folder and makes a project over it, Sample.adeps, with the tile info in its own file
    ''' </summary>
    Friend Shared Function SampleProject(Editor As Main, Folder As String) As String
        SampleGame.Write(Folder)
        SampleProject = Path.Combine(Folder, "Sample.adeps")
        ' CreateProject writes the project file and leaves it open, so callers can change the
        ' sample levels straight away. Tile info choice 1 keeps the tile info in its own file.
        Assert.True(Editor.CreateProject(Gather(Folder, "Keen 4", False, False, 1), SampleProject))
    End Function

    Private Shared Sub Finish(Editor As Main)
        ' ChangesMade is shared state. Clearing it lets Close finish without the unsaved-changes
        ' prompt, which otherwise stops the close.
        Main.ChangesMade = False
        Editor.Close()
    End Sub

    <Fact>
    Public Sub NewProjectFromDumpedDefaultsOpens()
        Dim Editor = StartEditor()
        Try
            Dim Folder = Path.Combine(Path.GetTempPath(), "abinew" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(Folder)
            Dim Gatherer = Global.Abiathar.My.MyProject.Forms.DependencyGatherer
            Gatherer.Show()
            ' The folder box points at a directory that doesn't exist. Cancelling the browse
            ' dialog must leave the typed path as it was.
            Gatherer.TextFolder.Text = Path.Combine(Folder, "missing")
            Dialogs.Answer(Sub() Gatherer.ButtonDirectory.PerformClick(), "Cancel")
            Assert.Equal(Path.Combine(Folder, "missing"), Gatherer.TextFolder.Text)
            ' With both dump boxes checked on an empty folder, the editor writes default game
            ' files there for the asserts below to find.
            Dim Config = Gather(Folder, "Keen 4", True, True, 4)
            Assert.True(Editor.CreateProject(Config, Path.Combine(Folder, "New.adeps")))
            Assert.True(File.Exists(Path.Combine(Folder, "GAMEMAPS.CK4")))
            ' 23004 is 1296 × 2 + 2916 × 7: two bytes per background tile and seven per foreground
            ' tile, the same layout SampleGame gives TILEINFO.
            Assert.Equal(23004, CInt(New FileInfo(Path.Combine(Folder, "KEEN4.TLI")).Length))
            Assert.Equal("Level 1", Main.CurLevel.Name)
            Assert.Equal(973, CInt(Main.CurLevel.Data(0, 0, 1)))
            Assert.Equal(2916, Main.TileInfo.ForeTiles.Count)
            Assert.Contains("New.adeps", Editor.Text)
        Finally
            Finish(Editor)
        End Try
    End Sub

    ''' <summary>
    ''' Also leaves the sample game and its project beside the tests (SampleGame/Sample.adeps) for trying the editor on
    ''' </summary>
    <Fact>
    Public Sub SampleGameProjectOpensWithLevelsTilesAndProperties()
        Dim Editor = StartEditor()
        Try
            Dim Folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SampleGame")
            ' The folder sits beside the test binaries and is kept afterwards, so a copy from an
            ' earlier run is removed and the game is written from scratch.
            If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
            Dim Project = SampleProject(Editor, Folder)
            ' Closing without saving and then opening the .adeps file tests loading from disk, not
            ' the state CreateProject left behind.
            Editor.CloseWorkingSet(False)
            Assert.True(Editor.OpenProject(Project))
            Assert.Equal({CByte(0), CByte(3)}, Main.Levels.Levels.Keys.OrderBy(Function(k) k).ToArray())
            Assert.Equal(0, Main.CurLevelID)
            Assert.False(Editor.PictAuthor.Visible)
            ' LevelTile(0, 2, 1, 1) is 1 × 100 + 1 × 16 + 2 + 0 = 118, which must be at x 2, y 1
            ' of plane 1.
            Assert.Equal(CInt(SampleGame.LevelTile(0, 2, 1, 1)), CInt(Main.CurLevel.Data(2, 1, 1)))
            Dim Tile = Main.GetCachedTile(0, 2)
            ' Pixel (5, 3) is in the left half, so TileColor gives 2 Mod 16 = 2, and the drawn
            ' pixel must be palette entry 2.
            Dim Expected = SixteenColorBitmap.DefaultPalette()(SampleGame.TileColor(2, 5, 3))
            Assert.Equal(Color.FromArgb(Expected.Item1, Expected.Item2, Expected.Item3).ToArgb(), Tile.GetPixel(5, 3).ToArgb())
            Dim Masked = Main.GetCachedTile(1, 1)
            ' In masked tile 1, pixel (0, 0) is transparent because 0 + 0 is even. Pixel (1, 0) is
            ' opaque and has colour TileColor(1, 1, 0) = 1.
            Assert.True(Masked.GetPixel(0, 0).A < 255)
            Expected = SixteenColorBitmap.DefaultPalette()(SampleGame.TileColor(1, 1, 0))
            Assert.Equal(Color.FromArgb(Expected.Item1, Expected.Item2, Expected.Item3).ToArgb(), Masked.GetPixel(1, 0).ToArgb())
            Assert.Equal(3, CInt(Main.TileInfo.BackTiles(0).AnimTime))
            ' Foreground tile 1 is the only one SampleGame gives properties, and it must read back
            ' as a foreground door.
            Assert.Equal(GalaxyTileProps.Door, Main.TileInfo.ForeTiles(1).Special)
            Assert.True(Main.TileInfo.ForeTiles(1).IsForeground)
        Finally
            Finish(Editor)
        End Try
    End Sub

    <Fact>
    Public Sub SavedChangeSurvivesCloseAndReopen()
        Dim Editor = StartEditor()
        Try
            Dim Project = SampleProject(Editor, Path.Combine(Path.GetTempPath(), "abisave" & Guid.NewGuid().ToString("N")))
            ' Changes the level directly and sets the flags an edit would, including an undo
            ' entry, so the save can be seen clearing both.
            Main.CurLevel.Data(1, 1, 0) = 1234
            Main.ChangesMade = True
            Main.UndoStack.Push(Tuple.Create(Now, CType(Nothing, IUndoableAction)))
            ' OnKeyDown is protected on Form, so it is called through reflection. The checks that
            ' follow show the S key saved the project.
            GetType(Form).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Editor, {New KeyEventArgs(Keys.S)})
            Assert.False(Main.ChangesMade)
            Assert.Empty(Main.UndoStack)
            Editor.CloseToolStripMenuItem.PerformClick()
            Assert.Null(Main.AbiatharFile)
            Assert.Equal("No level", Editor.LabelLevelName.Text)
            Assert.True(Editor.OpenProject(Project))
            Assert.Equal(1234, CInt(Main.CurLevel.Data(1, 1, 0)))
        Finally
            Finish(Editor)
        End Try
    End Sub

    <Fact>
    Public Sub CloseWithUnsavedChangesAnsweredCancelKeepsTheProject()
        Dim Editor = StartEditor()
        Try
            SampleProject(Editor, Path.Combine(Path.GetTempPath(), "abicls" & Guid.NewGuid().ToString("N")))
            Main.ChangesMade = True
            ' With ChangesMade set, closing asks about the unsaved work. ToolTests.WithDialogs
            ' deals with the prompt, and the project must stay open.
            ToolTests.WithDialogs(Sub() Editor.CloseToolStripMenuItem.PerformClick())
            Assert.NotNull(Main.AbiatharFile)
            Assert.NotNull(Main.CurLevel)
            Dim Closing As New FormClosingEventArgs(CloseReason.UserClosing, False)
            ' OnFormClosing is protected too. The editor refuses to shut down by setting Cancel on
            ' the event arguments.
            ToolTests.WithDialogs(Sub() GetType(Form).GetMethod("OnFormClosing", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Editor, {Closing}))
            Assert.True(Closing.Cancel)
        Finally
            Finish(Editor)
        End Try
    End Sub

    <Fact>
    Public Sub ProjectSettingsReplaceTheFilesAndAreSaved()
        Dim Editor = StartEditor()
        Try
            Dim Folder = Path.Combine(Path.GetTempPath(), "abiset" & Guid.NewGuid().ToString("N"))
            Dim Project = SampleProject(Editor, Folder)
            Dim Custom As New GalaxyLevelSet
            Custom.Levels.Add(5, New GalaxyLevel(3, 3) With {.Name = "Custom"})
            Custom.ToFiles(Path.Combine(Folder, "CUSTMAPS.CK4"), Path.Combine(Folder, "CUSTHEAD.CK4"), "Carmack")
            ' The menu click does not return while the settings dialog is open, so the answers
            ' come from a timer. It checks every 100 ms whether the dialog has appeared.
            Dim Answer As New Timer With {.Interval = 100}
            AddHandler Answer.Tick, Sub()
                                        Dim Dialog = Global.Abiathar.My.MyProject.Forms.DependencyGatherer
                                        ' Ticks before the dialog shows do nothing. The first tick
                                        ' after it shows stops the timer, so the dialog is filled
                                        ' in only once.
                                        If Not Dialog.Visible Then Return
                                        Answer.Stop()
                                        Assert.Equal("GAMEMAPS.CK4", Dialog.ComboGamemaps.Text)
                                        Dialog.ComboGamemaps.Text = "CUSTMAPS.CK4"
                                        Dialog.ComboMaphead.Text = "CUSTHEAD.CK4"
                                        Dialog.ButtonOK.PerformClick()
                                    End Sub
            Answer.Start()
            Editor.ReconfigToolStripMenuItem.PerformClick()
            ' Only level 5 of the custom set is loaded, while the 2916 foreground tiles of the
            ' first settings stay.
            Assert.Equal({CByte(5)}, Main.Levels.Levels.Keys.ToArray())
            Assert.Equal(2916, Main.TileInfo.ForeTiles.Count)
            Assert.Contains("<GameMaps>CUSTMAPS.CK4</GameMaps>", File.ReadAllText(Project))
        Finally
            Finish(Editor)
        End Try
    End Sub

    <Fact>
    Public Sub ProjectNamingAMissingFileFailsAndLeavesNoProject()
        Dim Editor = StartEditor()
        Try
            Dim Folder = Path.Combine(Path.GetTempPath(), "abimis" & Guid.NewGuid().ToString("N"))
            Dim Project = SampleProject(Editor, Folder)
            Editor.CloseWorkingSet(False)
            ' EGAHEAD.CK4 is one of the files the project names, so the open must fail.
            File.Delete(Path.Combine(Folder, "EGAHEAD.CK4"))
            Dim Opened As Boolean = True
            ToolTests.WithDialogs(Sub() Opened = Editor.OpenProject(Project))
            Assert.False(Opened)
            Assert.Null(Main.AbiatharFile)
            Assert.Null(Main.Levels)
            ' When the open fails, no project is left loaded and the title falls back to the bare
            ' program name.
            Assert.Equal("Abiathar", Editor.Text)
        Finally
            Finish(Editor)
        End Try
    End Sub
End Class
