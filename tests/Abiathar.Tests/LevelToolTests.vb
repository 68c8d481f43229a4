Imports Abiathar
Imports Abiathar.Interop
Imports FMod

''' <summary>
''' Level tools used on a small project open in the editor
''' </summary>
<Collection("Editor")>
Public Class LevelToolTests
    ''' <summary>
    ''' Starts the editor with a Keen 4 project holding level 0, 6 by 5, whose background tiles are X + 10 * Y
    ''' </summary>
    Friend Shared Function OpenProject() As Main
        ' The settings file is written before start-up with ShowDidYouKnow off, so no tip window
        ' opens. Done returns True at once, so StartEditor only shows the window.
        Dim Folder = Path.Combine(Path.GetTempPath(), "abilt" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        File.WriteAllText(Path.Combine(Folder, "editor.aconf"), "<AbiatharCoreConfig><ShowDidYouKnow>False</ShowDidYouKnow></AbiatharCoreConfig>")
        Dim Editor = EditorTests.StartEditor(Folder, Function() True)
        ' The Keen 4 profile's defaults are duplicated, so changes made by tests do not reach the
        ' profile object itself.
        Dim Core As AbiatharFileConfig = New AbiatharProfilesConfig().Profiles.First(Function(p) p.Name = "Keen 4").Defaults.Duplicate()
        Main.AbiatharFile = New AbiatharDependencyFile With {.Config = New Dictionary(Of String, BriberiaConfig) From {{"Core", Core}}}
        Dim Maps As New GalaxyLevelSet
        Maps.Levels.Add(0, New GalaxyLevel(6, 5))
        For X = 0 To 5
            For Y = 0 To 4
                ' Each tile holds X + 10 * Y; for example (3, 2) holds 23. The asserts in these
                ' tests use these numbers to track where tiles moved.
                Maps.Levels(0).Data(X, Y, 0) = CUShort(X + 10 * Y)
            Next
        Next
        Main.Levels = Maps
        ' TileInfo is set before SetCurLevel makes level 0 current.
        Main.TileInfo = New GalaxyTiles
        Main.SetCurLevel(0)
        Return Editor
    End Function

    ''' <summary>
    ''' Use takes the first loaded tool of type T and makes it the current tool, so later clicks can
    ''' go through Main.CurTool.
    ''' </summary>
    Private Shared Function Use(Of T As IAbiatharLevelTool)() As T
        Use = Main.LoadedTools.OfType(Of T)().First()
        Main.SetCurTool(Use, False)
    End Function

    <Fact>
    Public Sub RowInserterMovesRowsAndLinks()
        Dim Editor = OpenProject()
        Try
            ' With RowColAffect at 2, one click at Y = 2 inserts two empty rows, so the height
            ' goes from 5 to 7 and tile 21 moves from (1, 2) to (1, 4).
            Main.CoreExtension.RowColAffect = 2
            Main.CoreExtension.RowColUpdateLinks = StandardTools.UpdateLinksOption.Legacy
            ' In plane 2, the link whose low byte is 4 lies at or past the inserted row 2, so
            ' Legacy adds 2 to it (3*256+4 becomes 3*256+6); the link with low byte 1 lies above
            ' and is unchanged.
            Main.CurLevel.Data(1, 0, 2) = CUShort(3 * 256 + 4)
            Main.CurLevel.Data(2, 0, 2) = CUShort(3 * 256 + 1)
            Use(Of RowInserterTool)().InLevelClick(0, 2, False, Main.WireupStateWrapper)
            Assert.Equal(7, CInt(Main.CurLevel.Height))
            Assert.Equal(21, CInt(Main.CurLevel.Data(1, 4, 0)))
            Assert.Equal(0, CInt(Main.CurLevel.Data(1, 2, 0)))
            Assert.Equal(3 * 256 + 6, CInt(Main.CurLevel.Data(1, 0, 2)))
            Assert.Equal(3 * 256 + 1, CInt(Main.CurLevel.Data(2, 0, 2)))

            ' True removes two rows at Y = 0, so the height drops from 7 to 5; the row that was 6
            ' (original row 4, tile 41) is now row 4.
            Main.CurTool.InLevelClick(0, 0, True, Main.WireupStateWrapper)
            Assert.Equal(5, CInt(Main.CurLevel.Height))
            Assert.Equal(0, CInt(Main.CurLevel.Data(1, 0, 0)))
            Assert.Equal(41, CInt(Main.CurLevel.Data(1, 4, 0)))

            ' Undo entries are popped newest first, undoing the removal and then the insertion;
            ' row 2 and the link are back as they were.
            Main.UndoStack.Pop().Item2.Undo(Main.WireupStateWrapper)
            Main.UndoStack.Pop().Item2.Undo(Main.WireupStateWrapper)
            Assert.Equal(5, CInt(Main.CurLevel.Height))
            Assert.Equal(21, CInt(Main.CurLevel.Data(1, 2, 0)))
            Assert.Equal(3 * 256 + 4, CInt(Main.CurLevel.Data(1, 0, 2)))
        Finally
            Main.ChangesMade = False
            Editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ColumnInserterKeepsOneColumnAndLeavesLinksWhenTold()
        Dim Editor = OpenProject()
        Try
            ' Sixteen columns are inserted at X = 1, so the width goes from 6 to 22 and tile 12
            ' moves from (2, 1) to (18, 1). With Never, the link at (0, 0) keeps its value.
            Main.CoreExtension.RowColAffect = 16
            Main.CoreExtension.RowColUpdateLinks = StandardTools.UpdateLinksOption.Never
            Main.CurLevel.Data(0, 0, 2) = CUShort(4 * 256 + 1)
            Use(Of ColumnInserterTool)().InLevelClick(1, 0, False, Main.WireupStateWrapper)
            Assert.Equal(22, CInt(Main.CurLevel.Width))
            Assert.Equal(4 * 256 + 1, CInt(Main.CurLevel.Data(0, 0, 2)))
            Assert.Equal(12, CInt(Main.CurLevel.Data(18, 1, 0)))
            ' Removing 16 columns at X = 0 brings the width back to 6.
            Main.CurTool.InLevelClick(0, 0, True, Main.WireupStateWrapper)
            Assert.Equal(6, CInt(Main.CurLevel.Width))
        Finally
            Main.ChangesMade = False
            Editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TileReplacerReplacesMatchingTilesOnActivePlanes()
        Dim Editor = OpenProject()
        Try
            ' The bottom row of plane 0 is all 7, the tile clicked at 705.
            For X = 0 To 5
                Main.CurLevel.Data(X, 4, 0) = 7
            Next
            Main.CurLevel.Data(0, 4, 1) = 5
            ' Plane 1 is locked, so its 5 at (0, 4) must survive the replace.
            Editor.SetPlaneState(1, Main.PlaneState.Locked)
            Main.SelTile(0) = 99
            Main.SelTile(1) = 98
            ' Every 7 in the active planes becomes SelTile(0) = 99; tile 13 at (3, 1) does not
            ' match and stays.
            Use(Of TileReplaceTool)().InLevelClick(2, 4, False, Main.WireupStateWrapper)
            For X = 0 To 5
                Assert.Equal(99, CInt(Main.CurLevel.Data(X, 4, 0)))
            Next
            Assert.Equal(13, CInt(Main.CurLevel.Data(3, 1, 0)))
            Assert.Equal(5, CInt(Main.CurLevel.Data(0, 4, 1)))
            ' Undo puts the 7s back.
            Main.UndoStack.Pop().Item2.Undo(Main.WireupStateWrapper)
            Assert.Equal(7, CInt(Main.CurLevel.Data(3, 4, 0)))
        Finally
            ' The plane's state is restored before the editor closes.
            Editor.SetPlaneState(1, Main.PlaneState.Active)
            Main.ChangesMade = False
            Editor.Close()
        End Try
    End Sub
End Class
