''' <summary>
''' Plots an arrow path into the infoplane from clicked turning points. Each click appends the spot
''' to Points, packed as X * 256 + Y, until a right-click or a click on a spot already in the list
''' ends the path. The finished list becomes runs (start spot, arrow direction, length), with each
''' leg split into a straight run and a diagonal run. The runs are written as the configured arrow
''' tiles under one TileUndo, and the tool ends. StartUse clears the points and turns plotting off
''' when no path tiles are configured.
''' </summary>
Public Class PathCreatorTool : Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, False, False, False, False)
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolPath
        End Get
    End Property

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Path Plotter"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.A, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "A"
        End Get
    End Property

    Public Overrides Sub InLevelClick(X As UShort, Y As UShort, RightClick As Boolean, Response As Interop.IAbiatharState)
        ' DisallowPath is set by StartUse when the config has no path tiles; every click is then
        ' ignored.
        If DisallowPath Then Exit Sub ' Can't draw the path

        Dim CompletePath As Boolean

        ' A path can only finish once a point exists. The finishing spot is still appended below,
        ' so clicking the first point again closes the loop back to it; (3,5), for example, packs
        ' to 3 * 256 + 5 = 773.
        If (RightClick Or Points.Contains(CUShort(X * 256 + Y))) And Points.Count > 0 Then
            CompletePath = True
        End If

        Points.Add(CUShort(X * 256 + Y))

        If CompletePath Then
            ' Put in each tile

            Dim ArrowTiles As New Dictionary(Of StandardTools.ArrowDirections, UShort)
            Dim DeltaRotation As New Dictionary(Of StandardTools.ArrowDirections, Short())
            ' Both tables are keyed by the nine ArrowDirections values 0 to 8: one gives the arrow
            ' tile to write, the other the per-step X and Y offsets from Item3 and Item4 of
            ' ArrowDirs.
            For direc = 0 To 8
                ArrowTiles.Add(CType(direc, StandardTools.ArrowDirections), Help.Config(Response).Paths.GetDirTile(CType(direc, StandardTools.ArrowDirections)))
                DeltaRotation.Add(CType(direc, StandardTools.ArrowDirections), {StandardTools.ArrowDirs(direc).Item3, StandardTools.ArrowDirs(direc).Item4})
            Next

            Dim Miniexplosions As New List(Of Tuple(Of Point, StandardTools.ArrowDirections, Byte))
            Dim LastPoint As New Point
            For Each Entry In Points
                ' A LastPoint still equal to the empty Point marks the first entry, which only
                ' sets the starting spot.
                If LastPoint = New Point Then
                    If Points.Count = 1 Then
                        Miniexplosions.Add(New Tuple(Of Point, StandardTools.ArrowDirections, Byte)(New Point(X, Y), StandardTools.ArrowDirections.Halt, 1))
                        Exit For
                    End If
                    LastPoint = New Point(Entry \ 256, Entry Mod 256)
                Else
                    Dim NewPoint As New Point(Entry \ 256, Entry Mod 256)
                    Dim DeltaX As Short = NewPoint.X - LastPoint.X, DeltaY As Short = NewPoint.Y - LastPoint.Y
                    Dim DistX As UShort = Math.Abs(DeltaX), DistY As UShort = Math.Abs(DeltaY)
                    ' Find what direction the gap is in
                    Dim Direc As StandardTools.ArrowDirections
                    ' Sign layer: 1 if positive direction, -1 if negative direction
                    Dim SignLayer As Short = 1
                    Dim LengthAlongPlane As UShort
                    Dim Diagonal As Boolean = True
                    Dim EndPosition As Point
                    ' From (2,3) to (8,5), DeltaX is 6 and DeltaY is 2, so the leg starts with a
                    ' Right run of 6 - 2 = 4 from (2,3), ending at EndPosition (6,3); the
                    ' remaining 2 by 2 gap is left for the diagonal.
                    If DistX > DistY Then
                        If DeltaX > 0 Then
                            Direc = StandardTools.ArrowDirections.Right
                        Else
                            Direc = StandardTools.ArrowDirections.Left
                            SignLayer = -1
                        End If
                        LengthAlongPlane = DistX - DistY
                        EndPosition = New Point(LastPoint.X + LengthAlongPlane * SignLayer, LastPoint.Y)
                    ElseIf DistY > DistX Then
                        If DeltaY > 0 Then
                            Direc = StandardTools.ArrowDirections.Down
                        Else
                            Direc = StandardTools.ArrowDirections.Up
                            SignLayer = -1
                        End If
                        LengthAlongPlane = DistY - DistX
                        EndPosition = New Point(LastPoint.X, LastPoint.Y + LengthAlongPlane * SignLayer)
                    Else
                        ' With equal distances there is no straight part, so the whole leg is
                        ' diagonal and starts at LastPoint.
                        Diagonal = False
                        EndPosition = LastPoint
                    End If
                    If Diagonal Then
                        Miniexplosions.Add(New Tuple(Of Point, StandardTools.ArrowDirections, Byte)(LastPoint, Direc, LengthAlongPlane))
                    End If
                    ' Diagonals
                    Dim DiagDirec As StandardTools.ArrowDirections
                    ' The diagonal direction follows the signs of the gap left after the straight
                    ' run; in the example, (6,3) to (8,5) gives DownRight.
                    Select Case True
                        Case EndPosition.X > NewPoint.X And EndPosition.Y > NewPoint.Y
                            DiagDirec = StandardTools.ArrowDirections.UpLeft
                        Case EndPosition.X < NewPoint.X And EndPosition.Y > NewPoint.Y
                            DiagDirec = StandardTools.ArrowDirections.UpRight
                        Case EndPosition.X > NewPoint.X And EndPosition.Y < NewPoint.Y
                            DiagDirec = StandardTools.ArrowDirections.DownLeft
                        Case EndPosition.X < NewPoint.X And EndPosition.Y < NewPoint.Y
                            DiagDirec = StandardTools.ArrowDirections.DownRight
                    End Select
                    If DiagDirec <> StandardTools.ArrowDirections.Halt Then
                        ' The remaining gap is equal on both axes, so the X distance alone gives
                        ' the diagonal's length, 2 in the example.
                        Dim DiagDistance As UShort = Math.Abs(EndPosition.X - NewPoint.X)
                        Miniexplosions.Add(New Tuple(Of Point, StandardTools.ArrowDirections, Byte)(EndPosition, DiagDirec, DiagDistance))
                    End If
                    LastPoint = NewPoint
                End If
            Next
            ' Time to explosionary activity
            Dim Undo As New TileUndo(Response.CurLevelID)
            For Each explosion In Miniexplosions
                Dim Arrow = ArrowTiles.Item(explosion.Item2), dRot() = DeltaRotation.Item(explosion.Item2)
                ' Step count - 1 is added to the run's start, so count 1 writes the start spot
                ' itself.
                For count = 1 To explosion.Item3
                    Dim NewX As Short = explosion.Item1.X + (count - 1) * dRot(0), NewY As Short = explosion.Item1.Y + (count - 1) * dRot(1)
                    ' Only plane 2 is written; the prior value is read first so both the undo and
                    ' the dirty-tile mark get the tile being replaced.
                    Dim Prev As UShort = CurLevel(CUShort(NewX), CUShort(NewY), 2)
                    Undo.AddModTile(CUShort(NewX), CUShort(NewY), 2, Prev, Arrow)
                    CurLevel(CUShort(NewX), CUShort(NewY), 2) = Arrow
                    Response.ViewState.MarkTileDirty(Response.CurLevelID, 2, CUShort(NewX), CUShort(NewY), Arrow, Prev)
                Next
            Next
            ' All runs share one undo, so a single undo removes the whole path.
            Response.PushUndoStack(Undo)
            Response.MarkChangesMade()
            Response.ViewState.RerenderViewer()
            Response.CancelTool(False, False)
        Else
            ' While points are still being collected, the info line shows how many are held.
            Response.ViewState.SetInfoText("Pathing along " + CStr(Points.Count) + " points", False)
            Response.ViewState.SetContextHelpText("Click a new point to add it as a turning point." + vbNewLine + vbNewLine + _
                                                   "Click a point already on the path to finish the path." + vbNewLine + vbNewLine + _
                                                   "Right-click a new point to finish a non-circuitous path.", False)
        End If
    End Sub

    Private Points As New List(Of UShort)
    Private DisallowPath As Boolean

    Public Overrides Sub StartUse(Level As Interop.IAbiatharLevelWrapper, Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        ' A fresh list on each activation drops the points of any abandoned path.
        Points = New List(Of UShort)
        If Help.Config(Response).Paths Is Nothing Then
            DisallowPath = True
            Response.ViewState.SetInfoText("Pathing is disabled", False)
            Response.ViewState.SetContextHelpText("Paths cannot be plotted because this dependency does not have the path tiles configured.", False)
        Else
            Response.ViewState.SetContextHelpText("Click a point on the path to start defining it.", False)
        End If
    End Sub
End Class
