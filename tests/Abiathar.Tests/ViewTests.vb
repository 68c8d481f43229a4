Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports Abiathar
Imports Abiathar.Interop
Imports FMod

''' <summary>
''' The level view and its input on the sample project: drawing, the mouse and keys, plane states and image export
''' </summary>
<Collection("Editor")>
Public Class ViewTests
    ''' <summary>
    ''' Writes a core config that turns off the startup tips, starts the editor in a new temporary
    ''' folder and builds the sample project in its Game subfolder.
    ''' </summary>
    Friend Shared Function OpenSample() As Main
        Dim Folder = Path.Combine(Path.GetTempPath(), "abivw" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        File.WriteAllText(Path.Combine(Folder, "editor.aconf"), "<AbiatharCoreConfig><ShowDidYouKnow>False</ShowDidYouKnow></AbiatharCoreConfig>")
        Dim Editor = EditorTests.StartEditor(Folder, Function() True)
        ProjectTests.SampleProject(Editor, Path.Combine(Folder, "Game"))
        Return Editor
    End Function

    ''' <summary>
    ''' Clears the changes flag before the window closes.
    ''' </summary>
    Private Shared Sub Finish(Editor As Main)
        Main.ChangesMade = False
        Editor.Close()
    End Sub

    ''' <summary>Calls a protected On... method of a control, as the window system does</summary>
    Friend Shared Sub Raise(Target As Control, Name As String, Args As EventArgs)
        Target.GetType().GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Target, {Args})
    End Sub

    Friend Shared Sub Press(Editor As Main, Key As Keys)
        ' Keys go to the main window's KeyDown handling, where the editor's shortcuts live.
        Raise(Editor, "OnKeyDown", New KeyEventArgs(Key))
    End Sub

    Private Shared Function PaletteColor(Index As Integer) As Integer
        ' Turns a default 16-colour palette entry into an opaque ARGB value. This makes it
        ' comparable with Bitmap.GetPixel(...).ToArgb().
        Dim Entry = SixteenColorBitmap.DefaultPalette()(CByte(Index))
        Return Color.FromArgb(Entry.Item1, Entry.Item2, Entry.Item3).ToArgb()
    End Function

    <Fact>
    Public Sub LevelIsDrawnWithItsTilesAndWithoutHiddenPlanes()
        Dim Editor = OpenSample()
        Try
            Press(Editor, Keys.F7)
            Press(Editor, Keys.F11)
            ' LevelPicture draws at 16 px per tile, so 64 by 48 is four tiles by three.
            Using Picture = Main.LevelPicture(0)
                Assert.Equal(New Size(64, 48), Picture.Size)
                ' An unmasked pixel of the foreground and infoplane tiles there, hidden, shows the background tile's
                Assert.Equal(PaletteColor(SampleGame.TileColor(SampleGame.LevelTile(0, 2, 1, 0), 5, 4)), Picture.GetPixel(2 * 16 + 5, 16 + 4).ToArgb())
            End Using
            ' After F3 and F5, pixel (1, 0) of the same tile shows the tile from plane 1.
            Press(Editor, Keys.F3)
            Press(Editor, Keys.F5)
            Using Picture = Main.LevelPicture(0)
                Assert.Equal(PaletteColor(SampleGame.TileColor(SampleGame.LevelTile(0, 2, 1, 1), 1, 0)), Picture.GetPixel(2 * 16 + 1, 16).ToArgb())
            End Using
        Finally
            ' Plane states are kept on Main rather than on this window, so they are set back for
            ' the tests that follow.
            Press(Editor, Keys.F1)
            Press(Editor, Keys.F9)
            Finish(Editor)
        End Try
    End Sub

    <Fact>
    Public Sub PlacedTileIsDrawnOnlyAtItsPlace()
        Dim Editor = OpenSample()
        Try
            Press(Editor, Keys.F7)
            Press(Editor, Keys.F11)
            Main.SelTile(0) = 5
            Using Before = Main.LevelPicture(0)
                ' The viewer is at 32 px per tile, so the click at (37, 37) hits tile (1, 1). In
                ' the 16-px picture that tile starts at pixel 16.
                Raise(Editor.StdViewer, "OnClick", New MouseEventArgs(MouseButtons.Left, 1, 32 + 5, 32 + 5, 0))
                Using After = Main.LevelPicture(0)
                    Assert.Equal(PaletteColor(SampleGame.TileColor(5, 1, 1)), After.GetPixel(16 + 1, 16 + 1).ToArgb())
                    ' The 256 pixels of tile (0, 0) must be unchanged, so the placement redraws no
                    ' tile beyond its own.
                    Assert.All(Enumerable.Range(0, 256), Sub(i) Assert.Equal(Before.GetPixel(i Mod 16, i \ 16), After.GetPixel(i Mod 16, i \ 16)))
                End Using
            End Using
        Finally
            Press(Editor, Keys.F1)
            Press(Editor, Keys.F9)
            Finish(Editor)
        End Try
    End Sub

    <Fact>
    Public Sub ClicksAndDragsReachTheToolAtTheTileUnderTheMouse()
        Dim Editor = OpenSample()
        Try
            Press(Editor, Keys.OemMinus)
            Assert.Equal(24, Main.PixelsPerTile)
            ' One press of Right scrolls by one tile, making OffsetX -1. Screen column 2 then
            ' shows level column 3.
            Press(Editor, Keys.Right)
            Assert.Equal(-1, CInt(Main.LevelViewStates(0).OffsetX))
            Main.SelTile(0) = 5 : Main.SelTile(1) = 6 : Main.SelTile(2) = 7
            ' At 24 px per tile the click at (53, 44) falls in screen tile (2, 1), which is level
            ' tile (3, 1) after the scroll. Level tile (2, 1) must keep its original tile.
            Raise(Editor.StdViewer, "OnClick", New MouseEventArgs(MouseButtons.Left, 1, 2 * 24 + 5, 24 + 20, 0))
            Assert.Equal({5, 6, 7}, Enumerable.Range(0, 3).Select(Function(p) CInt(Main.CurLevel.Data(3, 1, p))).ToArray())
            Assert.Equal(CInt(SampleGame.LevelTile(0, 2, 1, 0)), CInt(Main.CurLevel.Data(2, 1, 0)))
            ' A drag from the first to the third column of row 2 places a tile in each, even the one the mouse skipped
            Raise(Editor.StdViewer, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 0 * 24 + 3, 2 * 24 + 3, 0))
            ' Screen columns 0 and 2 are level columns 1 and 3. Level column 2 is filled although
            ' the mouse never reported it, and level column 0 is untouched.
            Raise(Editor.StdViewer, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 2 * 24 + 3, 2 * 24 + 3, 0))
            Assert.Equal({CInt(SampleGame.LevelTile(0, 0, 2, 0)), 5, 5, 5}, Enumerable.Range(0, 4).Select(Function(x) CInt(Main.CurLevel.Data(x, 2, 0))).ToArray())
            Assert.True(Editor.LabelCoords.Visible)
        Finally
            Finish(Editor)
        End Try
    End Sub

    <Fact>
    Public Sub DraggedAreasReachTheToolsAsTheirTwoCorners()
        Dim Editor = OpenSample()
        Try
            ' Pressed on one tile, moved to another and released there, as the window system sends it
            Dim Drag = Sub(Button As MouseButtons, FromX As Integer, FromY As Integer, ToX As Integer, ToY As Integer)
                           ' Each point is 3 px inside its tile, at whatever zoom is current.
                           Dim At = Function(X As Integer, Y As Integer) New MouseEventArgs(Button, 1, X * Main.PixelsPerTile + 3, Y * Main.PixelsPerTile + 3, 0)
                           Raise(Editor.StdViewer, "OnMouseDown", At(FromX, FromY))
                           Raise(Editor.StdViewer, "OnMouseMove", At(ToX, ToY))
                           Raise(Editor.StdViewer, "OnClick", At(ToX, ToY))
                           Raise(Editor.StdViewer, "OnMouseUp", At(ToX, ToY))
                       End Sub
            ' After C the drag is read as a copy. Its release hands the block to the paste tool.
            Press(Editor, Keys.C)
            Drag(MouseButtons.Left, 1, 0, 3, 1)
            Assert.IsType(Of PasteTool)(Main.CurTool)
            ' GetLength(0) is the width. Columns 1 to 3 and rows 0 to 1 make a block 3 wide and 2
            ' tall.
            Assert.Equal({3, 2}, {Main.WireupStateWrapper.Clipboard(0).GetLength(0), Main.WireupStateWrapper.Clipboard(0).GetLength(1)})
            ' The Essential Manipulator's first corner ends its tile-by-tile drag, so the release is the other corner
            Press(Editor, Keys.Escape)
            Press(Editor, Keys.Home)
            Drag(MouseButtons.Right, 0, 0, 2, 2)
            Dim Block = Main.WireupStateWrapper.Clipboard(0)
            Assert.Equal({3, 3}, {Block.GetLength(0), Block.GetLength(1)})
            ' Block(2, 2) is the drag's far corner, level tile (2, 2).
            Assert.Equal(CInt(SampleGame.LevelTile(0, 2, 2, 0)), CInt(Block(2, 2)))
        Finally
            Finish(Editor)
        End Try
    End Sub

    <Fact>
    Public Sub MiniPaletteStoresAndRetrievesTheSelectedTileAndTheBayShowsIt()
        Dim Editor = OpenSample()
        Try
            Dim Digit3 = Function(StoreFirst As Boolean) As Form
                             ' A middle click on the tile bay opens the mini palette.
                             Raise(Editor.TileBackground, "OnMouseClick", New MouseEventArgs(MouseButtons.Middle, 1, 1, 1, 0))
                             Dim Palette As Form = Global.Abiathar.My.MyProject.Forms.MiniPalette
                             ' Up before a digit stores the selected tile in that slot, and a
                             ' digit alone loads it back. Storing also hides the palette.
                             If StoreFirst Then Raise(Palette, "OnKeyDown", New KeyEventArgs(Keys.Up))
                             Raise(Palette, "OnKeyDown", New KeyEventArgs(Keys.D3))
                             Return Palette
                         End Function
            Main.SelTile(0) = 5
            Assert.False(Digit3(True).Visible)
            Assert.Equal(5, CInt(Main.MiniPalettes(0, 3)))
            Main.SelTile(0) = 9
            Digit3(False)
            Assert.Equal(5, CInt(Main.SelTile(0)))
            Using Picture As New Bitmap(32, 32)
                Editor.TileBackground.DrawToBitmap(Picture, New Rectangle(0, 0, 32, 32))
                ' Bay pixel (2, 2) is compared with pixel (1, 1) of tile 5, the tile loaded back
                ' from slot 3.
                Assert.Equal(PaletteColor(SampleGame.TileColor(5, 1, 1)), Picture.GetPixel(2, 2).ToArgb())
            End Using
        Finally
            Finish(Editor)
        End Try
    End Sub

    <Fact>
    Public Sub FindHighlightFollowsTheSelectedTiles()
        Dim Editor = OpenSample()
        Try
            Dim PickAndDraw = Function(X As Integer, Y As Integer) As Bitmap
                                  ' At 32 px per tile the right-click picks the tile under it.
                                  ' Only the find highlight plane is then drawn, at 16 px per
                                  ' tile.
                                  Raise(Editor.StdViewer, "OnClick", New MouseEventArgs(MouseButtons.Right, 1, X * 32 + 5, Y * 32 + 5, 0))
                                  Dim Picture As New Bitmap(64, 48)
                                  Using G = Graphics.FromImage(Picture)
                                      Main.RenderLevelInViewer(Nothing, G, Main.LevelViewStates(0), 16, False, False, Function(p) TypeOf p Is FindRenderPlane)
                                  End Using
                                  Return Picture
                              End Function
            Press(Editor, Keys.H)
            Assert.NotEqual(0, PickAndDraw(1, 2).GetPixel(16 + 8, 2 * 16 + 8).A)
            Using Picture = PickAndDraw(0, 1)
                Assert.NotEqual(0, Picture.GetPixel(8, 16 + 8).A)
                ' After tile (0, 1) is picked, tile (1, 2) is no longer highlighted, so the
                ' highlight follows the latest pick.
                Assert.Equal(0, Picture.GetPixel(16 + 8, 2 * 16 + 8).A)
            End Using
        Finally
            ' A second H turns the highlight off again for later tests.
            Press(Editor, Keys.H)
            Finish(Editor)
        End Try
    End Sub

    <Fact>
    Public Sub TourGoesOnOnceTheViewIsScrolled()
        Dim Editor = OpenSample()
        Try
            Editor.StartTour()
            ' The project is reopened after the tour starts, so the tour's scrolling step starts
            ' with Continue disabled.
            Editor.OpenProject(Main.AbiatharPath)
            Assert.False(Editor.ButtonContinueTour.Enabled)
            For i = 1 To 10
                Press(Editor, Keys.Right)
                Press(Editor, Keys.Down)
            Next
            ' Drawing the viewer is what enables Continue. The key presses alone are not asserted
            ' to do so.
            Editor.StdViewer.DrawToBitmap(New Bitmap(Editor.StdViewer.Width, Editor.StdViewer.Height), Editor.StdViewer.ClientRectangle)
            Assert.True(Editor.ButtonContinueTour.Enabled)
        Finally
            Main.TourExtension.StopTour()
            Finish(Editor)
        End Try
    End Sub

    <Fact>
    Public Sub ScrollingAndZoomStayInTheirBounds()
        Dim Editor = OpenSample()
        Try
            ' FreeScroll is turned off so scrolling is clamped to the level. GeneralConfig is
            ' shared, so Finally turns it back on.
            Main.GeneralConfig.FreeScroll = False
            Main.Levels.Levels(9) = New GalaxyLevel(100, 50)
            Main.SetCurLevel(9)
            For i = 1 To 10
                Press(Editor, Keys.Right Or Keys.Control Or Keys.Shift)
            Next
            ' Fully scrolled right, the level's last column sits at the viewer's right edge. For
            ' example, a 640-px viewer at 32 px per tile shows 20 tiles, giving an offset of 20 -
            ' 100 = -80.
            Assert.Equal(Editor.StdViewer.Width \ Main.PixelsPerTile - 100, CInt(Main.LevelViewStates(9).OffsetX))
            Press(Editor, Keys.Up)
            Assert.Equal(0, CInt(Main.LevelViewStates(9).OffsetY))
            Press(Editor, Keys.Back)
            Assert.Equal(0, CInt(Main.LevelViewStates(9).OffsetX))
            For i = 1 To 10
                Press(Editor, Keys.Add)
            Next
            ' Zooming in stops at 64 px per tile and zooming out stops at 4, however many presses
            ' are made.
            Assert.Equal(64, Main.PixelsPerTile)
            For i = 1 To 10
                Press(Editor, Keys.Subtract)
            Next
            Assert.Equal(4, Main.PixelsPerTile)
            Assert.Equal("4 px/tile", Main.ZoomLabel.Text)
            Press(Editor, Keys.PageUp)
            Assert.Equal(3, Main.CurLevelID)
        Finally
            Main.GeneralConfig.FreeScroll = True
            Finish(Editor)
        End Try
    End Sub

    ''' <summary>Counts the plane state changes the event bus hands it</summary>
    Public Class PlaneWatcher
        Implements IAbiatharExtension
        Public Changes As Integer
        Public ReadOnly Property Metadata As AbiatharExtensionMetadata Implements IAbiatharExtension.Metadata
            Get
                Return New AbiatharExtensionMetadata With {.Name = "Watcher"}
            End Get
        End Property
        <AbiatharEventBus>
        Public Sub OnPlaneState(Change As AbiatharPlaneStateChangeEvent)
            Changes += 1
        End Sub
    End Class

    <Fact>
    Public Sub PlaneStateChangesReachTheLabelTheMenuAndTheExtensions()
        Dim Editor = OpenSample()
        Dim Watcher As New PlaneWatcher
        Editor.CacheEventBusStops(Watcher)
        Try
            Press(Editor, Keys.F2)
            Assert.Equal("Locked", Editor.LabelBackgroundStatus.Text)
            Assert.True(Editor.VisibleToolStripMenuItem.Checked)
            Assert.False(Editor.EditingToolStripMenuItem.Checked)
            ' Locking the background raises exactly one plane-state event to the watcher.
            Assert.Equal(1, Watcher.Changes)
            Raise(Editor.LabelBackgroundStatus, "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, 1, 1, 0))
            Assert.Equal("Hidden", Editor.LabelBackgroundStatus.Text)
            Raise(Editor.LabelForegroundStatus, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
            Assert.Equal("Active", Editor.LabelForegroundStatus.Text)
            Press(Editor, Keys.D2)
            Assert.Equal("Locked", Editor.LabelForegroundStatus.Text)
            Editor.HideLockedToolStripMenuItem.PerformClick()
            ' Hide Locked turns the locked background and foreground into the hidden state (2) and
            ' leaves the third plane at 0.
            Assert.Equal({2, 2, 0}, Main.PlaneStates.Select(Function(s) CInt(s)).ToArray())
        Finally
            ' Event bus stops are shared, so the watcher's entries are removed again. Item3 of
            ' each stop is the extension instance.
            Main.EventBusStops.RemoveAll(Function(s) s.Item3 Is Watcher)
            Editor.FullEditingToolStripMenuItem.PerformClick()
            Finish(Editor)
        End Try
    End Sub

    <Fact>
    Public Sub ExportImageAndRenderAllWriteTheLevelsByTheFileNamePattern()
        Dim Editor = OpenSample()
        Dim Folder = Path.Combine(Main.OpenedLocation, "pictures")
        Directory.CreateDirectory(Folder)
        Dim Settings = Main.GeneralConfig.BitmapExporter
        Try
            ' %d becomes the opened project folder, %n the level number and %l the level name.
            ' Level 3, "Bordered", is therefore written to pictures/3 Bordered.png.
            Settings.AutoFilename = Path.Combine("%d", "pictures", "%n %l.png")
            Settings.SuppressConfirm = True
            Settings.ClipLevelBorders = True
            Main.Levels.Levels(3) = New GalaxyLevel(6, 5) With {.Name = "Bordered"}
            Main.Levels.Levels(3).Data(2, 2, 0) = 1
            Main.SetCurLevel(3)
            Press(Editor, Keys.OemCloseBrackets)
            Using Picture As New Bitmap(Path.Combine(Folder, "3 Bordered.png"))
                ' Clipping the borders takes two tiles from each side of the 6-by-5 level. That
                ' leaves 2 by 1 tiles, which at 16 px per tile is 32 by 16.
                Assert.Equal(New Size(32, 16), Picture.Size)
                ' Level tile (2, 2) becomes the picture's first tile, so picture pixel (4, 4) is
                ' pixel (4, 4) of tile 1.
                Assert.Equal(PaletteColor(SampleGame.TileColor(1, 4, 4)), Picture.GetPixel(4, 4).ToArgb())
            End Using
            Editor.RenderAllToolStripMenuItem.PerformClick()
            Assert.True(File.Exists(Path.Combine(Folder, "0 Sample Level.png")))
        Finally
            ' The exporter settings are shared configuration, so they are set back for later
            ' tests.
            Settings.AutoFilename = ""
            Settings.SuppressConfirm = False
            Settings.ClipLevelBorders = False
            Finish(Editor)
        End Try
    End Sub
End Class
