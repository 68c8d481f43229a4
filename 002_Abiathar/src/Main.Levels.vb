Imports FMod
Imports Abiathar.Interop

''' <summary>
''' The Level menu: levels added, changed, copied, deleted, exported to single-level files and imported from them
''' </summary>
Partial Public Class Main
    ''' <summary>The largest level area: a plane of the level files holds at most 65535 bytes</summary>
    Private Const MaximumLevelArea As UInteger = UShort.MaxValue \ 2

    ''' <summary>
    ''' The Level Properties dialog for a level number and, when From is given, that level's name, signature and size;
    ''' False when the user cancels
    ''' </summary>
    Private Function AskLevel(ByVal ID As Integer, ByVal From As GalaxyLevel, ByVal FixedID As Boolean, ByVal FixedSize As Boolean) As Boolean
        With NewLevel
            .NumID.Value = ID
            .NumID.Enabled = Not FixedID
            .CheckOverwrite = Not FixedID
            .MaximumArea = MaximumLevelArea
            .TextName.Text = If(From Is Nothing, "", From.Name)
            ' A level smaller than the dialog's least size (4 by 4) may keep its size
            .NumWidth.Minimum = Math.Min(4, If(From Is Nothing, 4, From.Width))
            .NumHeight.Minimum = Math.Min(4, If(From Is Nothing, 4, From.Height))
            If From IsNot Nothing Then
                .TextSig.Text = From.Sig
                .NumWidth.Value = From.Width
                .NumHeight.Value = From.Height
            End If
            .NumWidth.Enabled = Not FixedSize
            .NumHeight.Enabled = Not FixedSize
            .CheckEdge.Checked = From Is Nothing
            Return .ShowDialog(Me) = DialogResult.OK
        End With
    End Function

    ''' <summary>
    ''' The lowest level number not in use
    ''' </summary>
    Private Shared Function FreeLevelID() As Integer
        Dim Free As Integer = 0
        While Free < 99 AndAlso Levels.Levels.ContainsKey(CByte(Free))
            Free += 1
        End While
        Return Free
    End Function

    ''' <summary>
    ''' A new level of the dialog's size holding what fits of Source (nothing when Source is Nothing), named and signed
    ''' as the dialog says, with the project's edge tile around it when Automatic edge is ticked
    ''' </summary>
    Private Function LevelFromDialog(ByVal Source As GalaxyLevel) As GalaxyLevel
        Dim Width As Integer = CInt(NewLevel.NumWidth.Value), Height As Integer = CInt(NewLevel.NumHeight.Value)
        Dim Level As GalaxyLevel = NewLevelObject(Width, Height)
        Level.Name = NewLevel.TextName.Text
        Level.Sig = NewLevel.TextSig.Text
        For X = 0 To Width - 1
            For Y = 0 To Height - 1
                For Plane = 0 To 2
                    If Source IsNot Nothing AndAlso X < Source.Width AndAlso Y < Source.Height Then Level.Data(X, Y, Plane) = Source.Data(X, Y, Plane)
                Next
                ' The edge is two tiles wide, as the border of the games' levels
                If NewLevel.CheckEdge.Checked And (X < 2 Or Y < 2 Or X >= Width - 2 Or Y >= Height - 2) Then Level.Data(X, Y, 1) = CUShort(FileConfig.MapEdgeTile)
            Next
        Next
        Return Level
    End Function

    ''' <summary>
    ''' Puts a level at ID, adding it or replacing the level there, as one undoable action, and shows it
    ''' </summary>
    Public Sub PutLevel(ByVal ID As Byte, ByVal Level As GalaxyLevel, ByVal Description As String)
        Dim Wrapped As New LevelWrapper(Level)
        If Levels.Levels.ContainsKey(ID) Then
            If Not LevelViewStates.ContainsKey(ID) Then InitializeLevelDrawingSurfaces(Levels.Levels(ID), ID)
            Dim Replace As New LevelReplaceUndo(ID) With {.OldLevel = New LevelWrapper(Levels.Levels(ID)), .NewLevel = Wrapped, .Desc = Description}
            Replace.Redo(WireupStateWrapper)
            WireupStateWrapper.PushUndoStack(Replace)
        Else
            Dim Create As New LevelCreateDestroyUndo(ID, True) With {.Level = Wrapped}
            Create.Redo(WireupStateWrapper)
            WireupStateWrapper.PushUndoStack(Create)
        End If
        ChangesMade = True
        SetCurLevel(ID)
    End Sub

    Private Sub AddToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddToolStripMenuItem.Click
        If AbiatharFile Is Nothing OrElse Not AskLevel(FreeLevelID(), Nothing, False, False) Then Return
        PutLevel(CByte(NewLevel.NumID.Value), LevelFromDialog(Nothing), "Add level " & NewLevel.NumID.Value)
    End Sub

    ''' <summary>
    ''' The current level's name, signature and size; a resized level keeps the tiles that still fit
    ''' </summary>
    Private Sub PropertiesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PropertiesToolStripMenuItem.Click
        If CurLevel Is Nothing OrElse Not AskLevel(CurLevelID, CurLevel, True, False) Then Return
        PutLevel(CByte(CurLevelID), LevelFromDialog(CurLevel), "Change the properties of level " & CurLevelID)
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        If CurLevel Is Nothing OrElse Not AskLevel(FreeLevelID(), CurLevel, False, True) Then Return
        PutLevel(CByte(NewLevel.NumID.Value), LevelFromDialog(CurLevel), "Copy level " & CurLevelID & " to level " & NewLevel.NumID.Value)
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem.Click
        If CurLevel Is Nothing Then Return
        If MsgBox("Delete level " & CurLevelID & ", " & CurLevel.Name & "?", MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Return
        Dim Delete As New LevelCreateDestroyUndo(CByte(CurLevelID), False) With {.Level = New LevelWrapper(CurLevel)}
        Delete.Redo(WireupStateWrapper)
        WireupStateWrapper.PushUndoStack(Delete)
        ChangesMade = True
    End Sub

    Private Sub ExportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportToolStripMenuItem.Click
        If CurLevel Is Nothing Then Return
        Dim FileName As String = AskFile(True, "Export the level", "Abiathar single-level files|*.aslev", OpenedLocation)
        If FileName <> "" Then ExportLevel(CurLevel, FileName)
    End Sub

    Private Sub ImportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportToolStripMenuItem.Click
        If AbiatharFile Is Nothing Then Return
        Dim FileName As String = AskFile(False, "Import a level", "Abiathar single-level files|*.aslev", OpenedLocation)
        If FileName = "" Then Return
        Dim Level As GalaxyLevel = ImportLevel(FileName)
        If Level Is Nothing Then
            MsgBox(IO.Path.GetFileName(FileName) & " is not a single-level file.", MsgBoxStyle.Exclamation)
        ElseIf AskLevel(FreeLevelID(), Level, False, True) Then
            PutLevel(CByte(NewLevel.NumID.Value), LevelFromDialog(Level), "Import level " & NewLevel.NumID.Value)
        End If
    End Sub

    ''' <summary>
    ''' Writes a single-level file (.aslev): the level's name, its signature, and its planes as SerializeClipboard writes
    ''' them, a line each
    ''' </summary>
    Public Sub ExportLevel(ByVal Level As GalaxyLevel, ByVal FileName As String)
        Dim Planes(2)(,) As UShort
        For Plane = 0 To 2
            Planes(Plane) = New UShort(Level.Width - 1, Level.Height - 1) {}
            For X = 0 To Level.Width - 1
                For Y = 0 To Level.Height - 1
                    Planes(Plane)(X, Y) = Level.Data(X, Y, Plane)
                Next
            Next
        Next
        IO.File.WriteAllLines(FileName, {Level.Name, Level.Sig, SerializeClipboard(Planes)})
    End Sub

    ''' <summary>
    ''' The level of a single-level file, Nothing when the file is not one
    ''' </summary>
    Public Function ImportLevel(ByVal FileName As String) As GalaxyLevel
        Dim Lines As String() = IO.File.ReadAllLines(FileName)
        Dim Planes As UShort()(,) = If(Lines.Length = 3, DeserializeClipboard(Lines(2)), Nothing)
        If Planes Is Nothing OrElse Planes.Any(Function(p) p Is Nothing) Then Return Nothing
        Dim Level As GalaxyLevel = NewLevelObject(Planes(0).GetLength(0), Planes(0).GetLength(1))
        Level.Name = Lines(0)
        Level.Sig = Lines(1)
        For Plane = 0 To 2
            For X = 0 To Level.Width - 1
                For Y = 0 To Level.Height - 1
                    Level.Data(X, Y, Plane) = Planes(Plane)(X, Y)
                Next
            Next
        Next
        Return Level
    End Function
End Class
