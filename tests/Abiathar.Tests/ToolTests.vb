Imports System.Reflection
Imports System.Windows.Forms
Imports Abiathar
Imports Abiathar.Interop
Imports FMod

''' <summary>
''' The registered tools used through the program's state on a level whose background tiles are X + 10 * Y, with Undo
''' and Redo from the Edit menu
''' </summary>
<Collection("Editor")>
Public Class ToolTests
    ''' <summary>
    ''' The main window for the current test; each test closes it again through Finish.
    ''' </summary>
    Private Editor As Main

    ''' <summary>
    ''' xUnit builds a new instance for every test, so each test starts on a freshly opened project.
    ''' </summary>
    Public Sub New()
        Editor = LevelToolTests.OpenProject()
        ' In the six columns the tests read, the background value X + 10 * Y is never 9, so a 9 in
        ' a row marks a tile the tools placed.
        Main.SelTile(0) = 9 : Main.SelTile(1) = 8 : Main.SelTile(2) = 7
    End Sub

    ''' <summary>
    ''' Takes the first loaded tool of type T, makes it the current tool and returns it, so later
    ''' clicks reach that tool.
    ''' </summary>
    Private Shared Function Use(Of T As IAbiatharLevelTool)() As T
        Use = Main.LoadedTools.OfType(Of T)().First()
        Main.SetCurTool(Use, False)
    End Function

    ''' <summary>
    ''' Sends a click straight to the current tool. CUShort throws OverflowException for coordinates
    ''' outside 0 to 65535.
    ''' </summary>
    Private Shared Sub Click(X As Integer, Y As Integer, Optional RightClick As Boolean = False)
        Main.CurTool.InLevelClick(CUShort(X), CUShort(Y), RightClick, Main.WireupStateWrapper)
    End Sub

    ''' <summary>
    ''' Reads columns 0 to 5 of row Y on one plane. Plane 0 is the background, and plane 2 is the
    ''' one the linker tests use for the infoplane.
    ''' </summary>
    Private Shared Function Row(Y As Integer, Optional Plane As Integer = 0) As Integer()
        Return Enumerable.Range(0, 6).Select(Function(X) CInt(Main.CurLevel.Data(X, Y, Plane))).ToArray()
    End Function

    ''' <summary>
    ''' The untouched background row. For example, Original(2) is {20, 21, 22, 23, 24, 25}.
    ''' </summary>
    Private Shared Function Original(Y As Integer) As Integer()
        Return Enumerable.Range(0, 6).Select(Function(X) X + 10 * Y).ToArray()
    End Function

    ''' <summary>
    ''' Runs Action while a timer hands each open modal window to Answer, then closes what is left open
    ''' </summary>
    Friend Shared Sub WithDialogs(Action As Action, Optional Answer As Action(Of Form) = Nothing)
        ' A Windows Forms timer ticks on the UI thread. A modal dialog's message loop still pumps
        ' its ticks, so they arrive while Action is blocked showing the dialog.
        Dim Closer As New Timer With {.Interval = 100}
        AddHandler Closer.Tick, Sub()
                                    ' ToList copies the open forms first, because closing a dialog
                                    ' changes Application.OpenForms while it is being enumerated.
                                    For Each Dialog In Application.OpenForms.OfType(Of Form)().Where(Function(f) f.Modal).ToList()
                                        If Answer IsNot Nothing Then Answer(Dialog)
                                        ' Answer may already have closed the dialog itself, so
                                        ' only a dialog that is still visible gets closed here.
                                        If Dialog.Visible Then Dialog.Close()
                                    Next
                                End Sub
        Closer.Start()
        Try
            Action()
        Finally
            ' Stopping in Finally keeps the timer from ticking into later tests, even when Action
            ' throws.
            Closer.Stop()
        End Try
    End Sub

    ''' <summary>The text of a message box, read from the form that shows it</summary>
    Private Shared Function MessageText(Box As Form) As String
        ' Joins every private string field declared on the box's runtime type with line feeds. The
        ' message text is among them, so callers only search the result with Contains.
        Return String.Join(vbLf, Box.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(f) f.FieldType Is GetType(String)).Select(Function(f) CStr(f.GetValue(Box))))
    End Function

    ''' <summary>
    ''' Clears the changes flag set by the test's edits before the window closes.
    ''' </summary>
    Private Sub Finish()
        Main.ChangesMade = False
        Editor.Close()
    End Sub

    <Fact>
    Public Sub PencilPlacesAndUndoRedoTakeItBackAndForth()
        Try
            Use(Of PencilTool)()
            Click(1, 1)
            ' The pencil writes the selected tile of all three planes at (1, 1), giving 9, 8 and
            ' 7.
            Assert.Equal({9, 8, 7}, {0, 1, 2}.Select(Function(p) CInt(Main.CurLevel.Data(1, 1, p))).ToArray())
            Editor.UndoToolStripMenuItem.PerformClick()
            Assert.Equal(Original(1), Row(1))
            Assert.Equal(0, CInt(Main.CurLevel.Data(1, 1, 1)))
            Editor.RedoToolStripMenuItem.PerformClick()
            Assert.Equal(9, CInt(Main.CurLevel.Data(1, 1, 0)))
            Editor.UndoToolStripMenuItem.PerformClick()
            Main.CurTool.InLevelMouseMove(0, 0, False, False, Main.WireupStateWrapper)
            Click(2, 2)
            ' A new edit made after an Undo empties the redo stack. Redo then has nothing to
            ' replay, and (1, 1) keeps its original 1 + 10 * 1 = 11.
            Assert.Empty(Main.RedoStack)
            Editor.RedoToolStripMenuItem.PerformClick()
            Assert.Equal(11, CInt(Main.CurLevel.Data(1, 1, 0)))
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub RectangleAndCircleFillBetweenTheirTwoClicks()
        Try
            Use(Of RectFillTool)()
            ' The corners are given bottom-right first. The fill still covers columns 1 to 3 of
            ' rows 1 and 2, so the order of the clicks does not matter.
            Click(3, 2)
            Click(1, 1)
            Assert.Equal({10, 9, 9, 9, 14, 15}, Row(1))
            Assert.Equal({20, 9, 9, 9, 24, 25}, Row(2))
            Editor.UndoToolStripMenuItem.PerformClick()
            Assert.Equal(Original(1), Row(1))
            Use(Of CircleFillTool)()
            ' The rows match a circle of radius 1 around the first click (2, 2). Row 1 changes
            ' only at column 2, row 2 changes at columns 1 to 3, and row 4, two rows away, is
            ' untouched.
            Click(2, 2)
            Click(2, 3)
            Assert.Equal({10, 11, 9, 13, 14, 15}, Row(1))
            Assert.Equal({20, 9, 9, 9, 24, 25}, Row(2))
            Assert.Equal({40, 41, 42, 43, 44, 45}, Row(4))
            Editor.UndoToolStripMenuItem.PerformClick()
            Assert.Equal(Original(2), Row(2))
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub FloodFillStopsAtItsBounds()
        Try
            For X = 0 To 2
                ' Builds a 3-by-2 region of background value 50 that the fill can enter.
                Main.CurLevel.Data(X, 3, 0) = 50
                Main.CurLevel.Data(X, 4, 0) = 50
            Next
            ' A foreground tile at (1, 4) is the only thing that sets it apart. The fill leaves
            ' that tile at 50 yet still reaches (2, 4) through (2, 3).
            Main.CurLevel.Data(1, 4, 1) = 3
            Use(Of FloodFillTool)()
            Click(0, 3)
            Assert.Equal({9, 9, 9, 33, 34, 35}, Row(3))
            Assert.Equal({9, 50, 9, 43, 44, 45}, Row(4))
            Editor.UndoToolStripMenuItem.PerformClick()
            Assert.Equal({50, 50, 50, 33, 34, 35}, Row(3))
            ' A level wider than 255 tiles is filled to its last column
            Main.Levels.Levels.Add(1, New GalaxyLevel(257, 2))
            Main.SetCurLevel(1)
            Use(Of FloodFillTool)()
            Click(0, 0)
            Assert.Equal(9, CInt(Main.CurLevel.Data(256, 1, 0)))
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub CopierHandsTheBlockToThePaster()
        Try
            Use(Of CopyTool)()
            ' The two clicks take the 2-by-2 block {11, 12; 21, 22}. After the copy the current
            ' tool is the paste tool.
            Click(1, 1)
            Click(2, 2)
            Assert.IsType(Of PasteTool)(Main.CurTool)
            ' The block's top-left lands on the click, so columns 4 and 5 of rows 3 and 4 take 11,
            ' 12 and 21, 22.
            Click(4, 3)
            Assert.Equal({30, 31, 32, 33, 11, 12}, Row(3))
            Assert.Equal({40, 41, 42, 43, 21, 22}, Row(4))
            Editor.UndoToolStripMenuItem.PerformClick()
            Assert.Equal(Original(3), Row(3))
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub LinkerAndPathPlotterWriteTheInfoplane()
        Try
            Use(Of LinkerTool)()
            Click(1, 1)
            Click(4, 3)
            ' The link target is stored in the source tile's infoplane as X * 256 + Y. For (4, 3)
            ' that is 1027.
            Assert.Equal(4 * 256 + 3, CInt(Main.CurLevel.Data(1, 1, 2)))
            Editor.UndoToolStripMenuItem.PerformClick()
            Assert.Equal(0, CInt(Main.CurLevel.Data(1, 1, 2)))
            ' Only the three directions the path uses are given values, so each asserted value
            ' shows which direction was chosen.
            Main.FileConfig.Paths = New AbiatharFileConfig.PathConfig With {.R = 92, .D = 93, .DR = 96}
            Use(Of PathCreatorTool)()
            Click(0, 0)
            Click(3, 0)
            ' The right-click ends the path. The straight leg writes R (92) at columns 0 to 2. The
            ' diagonal leg writes DR (96) at (3, 0) and (4, 1), and D (93) appears nowhere.
            Click(5, 2, True)
            Assert.Equal({92, 92, 92, 96, 0, 0}, Row(0, 2))
            Assert.Equal({0, 0, 0, 0, 96, 0}, Row(1, 2))
            Editor.UndoToolStripMenuItem.PerformClick()
            Assert.Equal({0, 0, 0, 0, 0, 0}, Row(0, 2))
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub EssentialManipulatorCopiesWithARightClickAndPastesWithALeftClick()
        Try
            Use(Of EssentialsTool)()
            ' A right-click picks the background tile under it, 2 + 10 * 1 = 12, as the selected
            ' tile. A later left-click pastes it.
            Click(2, 1, True)
            Assert.Equal(12, CInt(Main.SelTile(0)))
            Click(5, 4)
            Assert.Equal(12, CInt(Main.CurLevel.Data(5, 4, 0)))
            Editor.UndoToolStripMenuItem.PerformClick()
            Assert.Equal(45, CInt(Main.CurLevel.Data(5, 4, 0)))
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub InspectorAndAccountantReportOnTheLevel()
        Try
            ' The foreground tile 1 at (1, 1) is the one that tile info below marks with special
            ' value 21.
            Main.CurLevel.Data(1, 1, 1) = 1
            Dim Report As String = ""
            WithDialogs(Sub() Use(Of LevelInspectorTool)())
            Dim Results = Global.Abiathar.My.MyProject.Forms.InspectorResults
            Assert.Contains(Results.Warnings, Function(n) n.Text = "Level's width is less than 24")
            ' The missing-Keen report is accepted as either a warning or an error.
            Assert.Contains(Results.Warnings.Concat(Results.Errors), Function(n) n.Text = "Keen is not present")
            Main.TileInfo = New GalaxyTiles
            For i = 0 To 9
                ' Ten foreground tiles, where only tile 1 has special 21, so the counter finds
                ' exactly the tile placed above.
                Main.TileInfo.ForeTiles.Add(New GalaxyForeTile With {.Special = If(i = 1, CType(21, GalaxyTileProps), 0)})
            Next
            ' The counter reports in a message box. Its text is collected into Report before
            ' WithDialogs closes it.
            WithDialogs(Sub() Use(Of PointCounterTool)(), Sub(Box) Report &= MessageText(Box))
            ' The counter does not stay the current tool after reporting.
            Assert.IsNotType(Of PointCounterTool)(Main.CurTool)
            Dim Entry = Main.FileConfig.ResourceCounter.GetEntry(21)
            Assert.Contains(Entry.Data.ResType & ": " & Entry.Data.Value, Report)
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub TilePropertyModifierChangesATileAndUndoRestoresIt()
        ' Closes the project the constructor opened, because this test needs the sample game's
        ' tile sheet instead.
        Finish()
        Editor = ViewTests.OpenSample()
        Try
            ViewTests.Press(Editor, Keys.D8)
            ViewTests.Press(Editor, Keys.Control Or Keys.P)
            Assert.IsType(Of TliModifyTlstool)(Main.CurTileTool)
            Dim Window = Global.Abiathar.My.MyProject.Forms.TileProperty
            Window.CheckFore.Checked = True
            Main.CurTileTool.TileClick(1, 0, False, Main.WireupStateWrapper)
            ' Clicking sheet cell (1, 0) with the foreground box checked makes foreground tile 108
            ' a foreground tile and selects tile 109.
            Assert.True(TileinfoHelper.IsForeground(Main.WireupStateWrapper.TileinfoAccessor.ForegroundTileProp(108)))
            Assert.Equal(109, CInt(Main.SelTile(1)))
            Editor.UndoToolStripMenuItem.PerformClick()
            Assert.False(Main.TileInfo.ForeTiles(108).IsForeground)
            ' The copy key takes the sheet's edit of the active tile 109 to the tile pasted on
            Window.CheckFore.Checked = True
            ' The copy key carries the sheet's edit of the active tile 109 to the tile clicked
            ' next, tile 110.
            Main.CurTileTool.KeyPress(Keys.C, False, False, False, Main.WireupStateWrapper)
            Main.CurTileTool.TileClick(2, 0, False, Main.WireupStateWrapper)
            Assert.True(Main.TileInfo.ForeTiles(110).IsForeground)
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub ClipboardSlotKeepsABlock()
        Try
            ' Slot 0 holds a 2-by-2 block, and slots 1 and 2 are empty.
            Main.WireupStateWrapper.Clipboard = {New UShort(,) {{1, 2}, {3, 4}}, Nothing, Nothing}
            ' When the clipboard picker dialog opens, this presses 3 in it to choose slot 3.
            Dim PickSlot3 As Action(Of Form) = Sub(Dialog) If TypeOf Dialog Is Clipboards Then ViewTests.Raise(Dialog, "OnKeyDown", New KeyEventArgs(Keys.D3))
            WithDialogs(Sub() ViewTests.Press(Editor, Keys.Control Or Keys.Alt Or Keys.Up), PickSlot3)
            Main.WireupStateWrapper.Clipboard = Nothing
            ' The clipboard is cleared before Ctrl+Alt+Down, so the asserted block can only have
            ' come back from slot 3.
            WithDialogs(Sub() ViewTests.Press(Editor, Keys.Control Or Keys.Alt Or Keys.Down), PickSlot3)
            Assert.Equal(New UShort(,) {{1, 2}, {3, 4}}, Main.WireupStateWrapper.Clipboard(0))
            Assert.Null(Main.WireupStateWrapper.Clipboard(1))
        Finally
            Finish()
        End Try
    End Sub
End Class
