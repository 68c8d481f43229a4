' Undo records for three kinds of tile edit: single tiles, whole-level replacement and rectangular
' fills. Each class sends Redo and Undo into one Perform with a direction flag. Perform writes
' into the level fetched from State by ID, reports what became dirty, then asks the viewer to
' rerender. PencilTileUndo also tells its tool after either direction.
Imports Abiathar.Interop

Public Class TileUndo
    Implements IUndoableAction
    Public LevelID As Byte

    'X, Y, Plane, NewValue, OldValue
    Public ModdedTiles As New List(Of Tuple(Of UShort, UShort, Byte, UShort, UShort))
    Private ToolUsed As String

    ReadOnly Property Description As String Implements IUndoableAction.Description
        Get
            ' Chooses singular or plural, giving for example "Place 1 tile in level 3 using"
            ' followed by the tool name.
            Dim DStr As String = If(ModdedTiles.Count = 1, " tile ", " tiles ")
            Return "Place " & ModdedTiles.Count & DStr & "in level " & LevelID & " using " & ToolUsed
        End Get
    End Property

    Public Sub New(ByVal ID As Byte)
        LevelID = ID
        ' The tool name is captured at creation for Description, so Main.CurTool must be set when
        ' the record is made.
        ToolUsed = Main.CurTool.Name
    End Sub

    Sub Redo(ByVal State As IAbiatharState) Implements IUndoableAction.Redo
        Perform(State, True)
    End Sub

    Sub Undo(ByVal State As IAbiatharState) Implements IUndoableAction.Undo
        Perform(State, False)
    End Sub

    ''' <summary>
    ''' Performs the undo
    ''' </summary>
    ''' <param name="State">The abiathar state</param>
    ''' <param name="IsRedo">Whether this is being redone, if not it's undone</param>
    ''' <remarks></remarks>
    Public Overridable Sub Perform(ByVal State As IAbiatharState, ByVal IsRedo As Boolean)
        Dim Level As IAbiatharLevelWrapper = State.Levels.At(LevelID)

        ' Undo walks the list backwards so that a cell edited several times ends at its earliest
        ' old value. If a cell went 5 to 7, then 7 to 9, undo writes 7 then 5, while redo writes 7
        ' then 9. An empty list runs the loop in neither direction.
        Dim StartI As Integer, EndI As Integer, Increment As Integer
        'If we're performing a redo we don't want to undo last to first.
        If Not IsRedo Then
            StartI = ModdedTiles.Count - 1
            EndI = 0
            Increment = -1
        Else
            StartI = 0
            EndI = ModdedTiles.Count - 1
            Increment = 1
        End If

        For I = StartI To EndI Step Increment
            With ModdedTiles(I)
                ' The written value is the new one on redo and the old one on undo. MarkTileDirty
                ' gets the value just written first and the value it replaced second.
                Level.Data(.Item1, .Item2, .Item3) = IIf(IsRedo, .Item4, .Item5)
                'The new value gets set if the undo is being done with a redo, else old
                State.ViewState.MarkTileDirty(LevelID, .Item3, .Item1, .Item2, IIf(IsRedo, .Item4, .Item5), IIf(IsRedo, .Item5, .Item4))
            End With
        Next

        State.ViewState.RerenderViewer()
    End Sub

    ''' <summary>
    ''' The arguments come old then new, but the tuple stores new before old, matching the layout of
    ''' ModdedTiles.
    ''' </summary>
    Public Sub AddModTile(ByVal X As UShort, ByVal Y As UShort, ByVal Plane As Byte, ByVal OldTile As UShort, ByVal NewTile As UShort)
        'Adds a modded tile
        ModdedTiles.Add(New Tuple(Of UShort, UShort, Byte, UShort, UShort)(X, Y, Plane, NewTile, OldTile))
    End Sub
End Class

''' <summary>
''' PencilTileUndo, which notifies its current tool when being undone
''' </summary>
''' <remarks></remarks>
Public Class PencilTileUndo
    Inherits TileUndo
    Public Tool As IUndoNotificationReceiver

    Public Sub New(ByVal CurID As Byte, ByVal NotifyTool As IUndoNotificationReceiver)
        MyBase.New(CurID)
        Tool = NotifyTool
    End Sub

    Public Overrides Sub Perform(State As IAbiatharState, IsRedo As Boolean)
        MyBase.Perform(State, IsRedo)
        ' The tool is told after the tiles are written, on undo and redo alike, so Tool must not
        ' be Nothing.
        Tool.ActionUndone(Me)
    End Sub
End Class

Public Class LevelReplaceUndo
    Implements IUndoableAction
    Public LevelID As Byte
    ''' <summary>
    ''' The creator sets both wrappers and Desc after construction; Perform swaps in whichever one
    ''' matches the direction.
    ''' </summary>
    Public OldLevel, NewLevel As IAbiatharLevelWrapper
    Public Desc As String

    ReadOnly Property Description As String Implements IUndoableAction.Description
        Get
            Return Desc
        End Get
    End Property

    Public Sub New(ByVal ID As Byte)
        LevelID = ID
    End Sub

    Sub Perform(ByVal State As IAbiatharState, ByVal IsRedo As Boolean)
        State.ReplaceLevel(LevelID, If(IsRedo, NewLevel, OldLevel))
        State.ViewState.RerenderViewer()
    End Sub

    Sub Redo(ByVal State As IAbiatharState) Implements IUndoableAction.Redo
        Perform(State, True)
    End Sub

    Sub Undo(ByVal State As IAbiatharState) Implements IUndoableAction.Undo
        Perform(State, False)
    End Sub
End Class

Public Class TileRectUndo
    Implements IUndoableAction
    Public LevelID As Byte
    ''' <summary>
    ''' The rectangle counts as inclusive at both ends: the fill loops run Left to Right and Top to
    ''' Bottom, and Description adds one. For example, X=2 with Width=4 covers columns 2 through 6,
    ''' five tiles, shown as "Fill 5 by".
    ''' </summary>
    Public Rect As Rectangle
    Public OldRect(2)(,) As UShort
    ''' <summary>
    ''' Holds one optional fill value for each of planes 0 to 2, and OldRect(B) holds that plane's
    ''' prior tiles, zero-based from the rectangle's corner. If either is Nothing, that plane is
    ''' skipped in that direction.
    ''' </summary>
    Public FilledTiles(2) As UShort?

    ReadOnly Property Description As String Implements IUndoableAction.Description
        Get
            Return "Fill " & (Rect.Width + 1) & " by " & (Rect.Height + 1) & " rectangle in level " & LevelID
        End Get
    End Property

    Public Sub New(ByVal ID As Byte)
        LevelID = ID
    End Sub

    Public Sub Perform(State As IAbiatharState, IsRedo As Boolean)
        Dim Level As IAbiatharLevelWrapper = State.Levels.At(LevelID)

        If IsRedo Then
            For B = 0 To 2
                If FilledTiles(B) Is Nothing Then
                    Continue For
                End If
                For X = Rect.Left To Rect.Right
                    For Y = Rect.Top To Rect.Bottom
                        Level.Data(X, Y, B) = FilledTiles(B).Value
                    Next
                Next
                ' The whole plane is marked dirty rather than each tile.
                State.ViewState.MarkPlaneDirty(LevelID, B)
            Next
        Else
            For B = 0 To 2
                If OldRect(B) Is Nothing Then
                    Continue For
                End If
                ' Undo takes its size from the saved array, not from Rect, and shifts the
                ' zero-based indices by Rect's top-left corner.
                For X = 1 To OldRect(B).GetLength(0)
                    For Y = 1 To OldRect(B).GetLength(1)
                        Level.Data(X + Rect.Left - 1, Y + Rect.Top - 1, B) = OldRect(B)(X - 1, Y - 1)
                    Next
                Next
                State.ViewState.MarkPlaneDirty(LevelID, B)
            Next
        End If

        State.ViewState.RerenderViewer()
    End Sub

    Public Sub Redo(ByVal State As IAbiatharState) Implements IUndoableAction.Redo
        Perform(State, True)
    End Sub

    Public Sub Undo(ByVal State As IAbiatharState) Implements IUndoableAction.Undo
        Perform(State, False)
    End Sub
End Class
