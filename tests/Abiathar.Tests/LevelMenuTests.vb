Imports System.Windows.Forms
Imports Abiathar
Imports FMod

''' <summary>
''' The Level menu on a project with level 0, 6 by 5, whose background tiles are X + 10 * Y
''' </summary>
<Collection("Editor")>
Public Class LevelMenuTests
    ''' <summary>
    ''' Each test gets a new editor from the constructor, with the 6 by 5 level 0 already open.
    ''' </summary>
    Private Editor As Main

    Public Sub New()
        Editor = LevelToolTests.OpenProject()
    End Sub

    Private Sub Finish()
        Main.ChangesMade = False
        Editor.Close()
    End Sub

    ''' <summary>
    ''' Clicks the item with the Level Properties dialog answered by Fill and OK, and message boxes by the button named
    ''' Reply
    ''' </summary>
    Private Shared Sub Answer(Item As ToolStripMenuItem, Fill As Action(Of NewLevel), Optional Reply As String = "Yes")
        ' Replies are in the order the windows appear: the Level Properties dialog first, when
        ' Fill is given, then the message box.
        Dim Replies As New List(Of Object)
        If Fill IsNot Nothing Then Replies.Add(New Action(Of Form)(Sub(Dialog)
                                                                       Fill(DirectCast(Dialog, NewLevel))
                                                                       ' OK is clicked only after Fill has set the fields,
                                                                       ' so the dialog reads the new values.
                                                                       DirectCast(Dialog, NewLevel).ButtonOK.PerformClick()
                                                                   End Sub))
        ' The message box reply is always added; if no message box appears, Dialogs.Answer simply
        ' leaves it unused.
        Replies.Add(Reply)
        Dialogs.Answer(AddressOf Item.PerformClick, Replies.ToArray())
    End Sub

    <Fact>
    Public Sub AddWithAnEdgeAndUndo()
        Try
            Answer(Editor.AddToolStripMenuItem, Sub(Dialog)
                                                     Dialog.NumWidth.Value = 8
                                                     Dialog.NumHeight.Value = 6
                                                     Dialog.TextName.Text = "Added"
                                                     Dialog.TextSig.Text = "Test"
                                                 End Sub)
            ' The new level takes number 1 and becomes the current level.
            Assert.Equal(1, Main.CurLevelID)
            Assert.Equal("Added", Main.CurLevel.Name)
            Assert.Equal("Test", Main.CurLevel.Sig)
            Assert.Equal(8, CInt(Main.CurLevel.Width))
            ' In plane 1 of the 8 by 6 level, the bottom row (Y = 5) holds 973 while the inner
            ' tile at (2, 2) stays 0.
            Assert.Equal(973, CInt(Main.CurLevel.Data(1, 5, 1)))
            Assert.Equal(0, CInt(Main.CurLevel.Data(2, 2, 1)))
            Assert.Contains("Added", Editor.LabelLevelName.Text)
            Assert.True(Main.ChangesMade)
            ' A single undo removes the added level and makes level 0 current again.
            Editor.UndoToolStripMenuItem.PerformClick()
            Assert.False(Main.Levels.Levels.ContainsKey(1))
            Assert.Equal(0, Main.CurLevelID)
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub AddingOverAnExistingNumberWithoutConfirmingKeepsTheOldLevel()
        Try
            ' Number 0 is already taken; answering "No" to the overwrite question must leave the
            ' level untouched (width 6, tile (1, 1) = 1 + 10 = 11) and add nothing to undo.
            Answer(Editor.AddToolStripMenuItem, Sub(Dialog) Dialog.NumID.Value = 0, "No")
            Assert.Equal(6, CInt(Main.Levels.Levels(0).Width))
            Assert.Equal(11, CInt(Main.Levels.Levels(0).Data(1, 1, 0)))
            Assert.Empty(Main.UndoStack)
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub PropertiesOpenOnALevelUnderTheDialogsLeastSize()
        Try
            ' Level 0 is replaced with a 4 by 3 level; its size must come back unchanged from the
            ' dialog even though the dialog's own limits are larger.
            Main.Levels.Levels(0) = New GalaxyLevel(4, 3)
            Main.SetCurLevel(0)
            Answer(Editor.PropertiesToolStripMenuItem, Sub(Dialog) Dialog.TextName.Text = "Small")
            Assert.Equal("Small", Main.CurLevel.Name)
            Assert.Equal({4, 3}, {CInt(Main.CurLevel.Width), CInt(Main.CurLevel.Height)})
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub PropertiesResizeKeepingTheTilesThatFitAndUndo()
        Try
            ' Resizing to 4 by 7 keeps tiles that fit: (3, 4) stays 3 + 40 = 43, and the new row Y
            ' = 6 is 0. After undo, (5, 4) = 45 is back in the 6-wide level.
            Answer(Editor.PropertiesToolStripMenuItem, Sub(Dialog)
                                                            Dialog.NumWidth.Value = 4
                                                            Dialog.NumHeight.Value = 7
                                                        End Sub)
            Assert.Equal(4, CInt(Main.CurLevel.Width))
            Assert.Equal(7, CInt(Main.CurLevel.Height))
            Assert.Equal(43, CInt(Main.CurLevel.Data(3, 4, 0)))
            Assert.Equal(0, CInt(Main.CurLevel.Data(3, 6, 0)))
            Editor.UndoToolStripMenuItem.PerformClick()
            Assert.Equal(6, CInt(Main.CurLevel.Width))
            Assert.Equal(45, CInt(Main.CurLevel.Data(5, 4, 0)))
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub CopyAndDeleteAreUndone()
        Try
            ' The copy becomes level 5 and is made current; (3, 2) holds 3 + 20 = 23, the same as
            ' the original.
            Answer(Editor.CopyToolStripMenuItem, Sub(Dialog) Dialog.NumID.Value = 5)
            Assert.Equal(5, Main.CurLevelID)
            Assert.Equal(23, CInt(Main.CurLevel.Data(3, 2, 0)))
            ' Delete opens no Level Properties dialog, so Fill is Nothing and only "Yes" answers
            ' the confirmation.
            Answer(Editor.DeleteToolStripMenuItem, Nothing)
            Assert.False(Main.Levels.Levels.ContainsKey(5))
            Assert.Equal(0, Main.CurLevelID)
            ' Undo works backward: the first undo brings level 5 back, and the second removes the
            ' copy.
            Editor.UndoToolStripMenuItem.PerformClick()
            Assert.Equal(23, CInt(Main.Levels.Levels(5).Data(3, 2, 0)))
            Editor.UndoToolStripMenuItem.PerformClick()
            Assert.False(Main.Levels.Levels.ContainsKey(5))
        Finally
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub ExportThenImportGivesTheSameLevel()
        Try
            Main.CurLevel.Name = "Exported"
            Main.CurLevel.Sig = "Sig!"
            Main.CurLevel.Data(2, 3, 2) = 777
            ' A unique name in the temp folder keeps exported files from colliding.
            Dim FileName = Path.Combine(Path.GetTempPath(), "abilv" & Guid.NewGuid().ToString("N") & ".aslev")
            Editor.ExportLevel(Main.CurLevel, FileName)
            Dim Imported As GalaxyLevel = Editor.ImportLevel(FileName)
            Assert.Equal("Exported", Imported.Name)
            Assert.Equal("Sig!", Imported.Sig)
            Assert.Equal(Main.CurLevel.Width, Imported.Width)
            For Each Plane In {0, 1, 2}
                For Y = 0 To 4
                    ' Every row of all three planes must match, not only the tile changed at (2,
                    ' 3) in plane 2.
                    Assert.Equal(Enumerable.Range(0, 6).Select(Function(X) Main.CurLevel.Data(X, Y, Plane)), Enumerable.Range(0, 6).Select(Function(X) Imported.Data(X, Y, Plane)))
                Next
            Next
            ' A file that is not a level makes ImportLevel return Nothing rather than throw.
            File.WriteAllText(FileName, "Not a level")
            Assert.Null(Editor.ImportLevel(FileName))
        Finally
            Finish()
        End Try
    End Sub
End Class
