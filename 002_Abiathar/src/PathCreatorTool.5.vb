''' <summary>
''' Plots a path of direction tiles on plane 2 from a series of clicked turning points. StartUse
''' clears the point list. If the configuration has no path tiles, it disables the tool; otherwise
''' it sets up a multi-point selection plane that shares the RenderPoints list. Each left click on a
''' new point appends it. A right click, or a click on a point already listed, appends that point
''' and closes the path. Closing turns each consecutive pair of points into a straight run plus a
''' diagonal run, paints them with the configured tiles, pushes one undo step and cancels the tool.
''' </summary>
Public Class PathCreatorTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, False, False, True, False)
    End Sub


    ''' <summary>
    ''' Turning points in click order, each packed as X * 256 + Y: (3,7) becomes 775 and is unpacked
    ''' with \ 256 and Mod 256. Contains on this list is what detects a click on an existing point.
    ''' </summary>
    Dim Points As List(Of UShort)
    ''' <summary>
    ''' Set in StartUse when no path tiles are configured; while True every click is ignored.
    ''' </summary>
    Dim DisallowPath As Boolean
    ''' <summary>
    ''' StartUse hands this same list object to SelectPlane.PointSet, so points added here are
    ''' reachable through the selection plane without reassigning it.
    ''' </summary>
    Dim RenderPoints As List(Of Point)

    Public Overrides Sub InLevelClick(X As UShort, Y As UShort, RightClick As Boolean, Response As Interop.IAbiatharState)
        If Not DisallowPath Then
            Dim ClosePath As Boolean
            ' Closing needs at least one earlier point; a right click or repeated point on an
            ' empty list just starts the path.
            If (RightClick Or Points.Contains(X * 256US + Y)) And Points.Count > 0 Then ClosePath = True

            ' The closing point is appended too, so a repeated point makes the last segment run
            ' back to it, and a right-clicked point becomes the path's end.
            Points.Add(X * 256US + Y)

            If ClosePath Then
                ' Both tables are keyed by the nine direction values 0 to 8. PathTiles gives each
                ' direction's configured tile, and PathDirs gives its per-tile X and Y step from
                ' ArrowDirs.
                Dim PathTiles As New Dictionary(Of StandardTools.ArrowDirections, UShort)
                Dim PathDirs As New Dictionary(Of StandardTools.ArrowDirections, Short())
                For i As Integer = 0 To 8
                    PathTiles.Add(CType(i, StandardTools.ArrowDirections), Help.Config(Response).Paths.GetDirTile(i))
                    PathDirs.Add(CType(i, StandardTools.ArrowDirections), {StandardTools.ArrowDirs(i).Item3, StandardTools.ArrowDirs(i).Item4})
                Next

                ' Each step is (start tile, direction, tile count); the painting loop below walks
                ' that many tiles from the start by the direction's step.
                Dim PathSteps As New List(Of Tuple(Of Point, StandardTools.ArrowDirections, Byte))()
                Dim LastPoint As Point
                For Each Point As UShort In Points
                    ' On the first pass LastPoint is still the default Point, which matches Case
                    ' Nothing, so the first point only seeds LastPoint.
                    Select Case LastPoint
                        Case Nothing
                            If Points.Count = 1 Then
                                PathSteps.Add(New Tuple(Of Point, StandardTools.ArrowDirections, Byte)(New Point(X, Y), 0, 1))
                                Exit For
                            Else
                                LastPoint = New Point(Point \ 256, Point Mod 256)
                            End If

                        Case Else
                            Dim CurPoint As New Point(Point \ 256, Point Mod 256)

                            ' A segment becomes a straight run along the longer axis, as long as
                            ' the difference of the two distances, then a diagonal as long as the
                            ' shorter one. Example: (2,3) to (9,5) gives a Right run of 5 tiles
                            ' from (2,3), with NextTurn at (7,3).
                            Dim XDiff As Short = CShort(CurPoint.X - LastPoint.X)
                            Dim YDiff As Short = CShort(CurPoint.Y - LastPoint.Y)
                            Dim XDistance As UShort = CUShort(Math.Abs(XDiff))
                            Dim YDistance As UShort = CUShort(Math.Abs(YDiff))
                            Dim PathRemainder As UShort, Direction As StandardTools.ArrowDirections
                            Dim DirMult As Short = 1
                            Dim NextTurn As Point
                            Dim HasCorner As Boolean = True
                            If XDistance > YDistance Then
                                If XDiff > 0 Then
                                    Direction = StandardTools.ArrowDirections.Right
                                Else
                                    Direction = StandardTools.ArrowDirections.Left
                                    DirMult = -1
                                End If
                                PathRemainder = CUShort(XDistance - YDistance)
                                NextTurn = New Point(LastPoint.X + PathRemainder * DirMult, LastPoint.Y)
                            ElseIf YDistance > XDistance Then
                                ' A positive Y difference means Down, so Y grows downward in level
                                ' coordinates.
                                If YDiff > 0 Then
                                    Direction = StandardTools.ArrowDirections.Down
                                Else
                                    Direction = StandardTools.ArrowDirections.Up
                                    DirMult = -1
                                End If
                                PathRemainder = CUShort(YDistance - XDistance)
                                NextTurn = New Point(LastPoint.X, LastPoint.Y + PathRemainder * DirMult)
                            Else
                                ' Equal distances need no straight run, so the whole segment is
                                ' diagonal from LastPoint.
                                HasCorner = False
                                NextTurn = LastPoint
                            End If

                            If HasCorner Then PathSteps.Add(New Tuple(Of Point, StandardTools.ArrowDirections, Byte)(LastPoint, Direction, PathRemainder))

                            Dim UpDirection As StandardTools.ArrowDirections
                            ' The diagonal direction comes from where CurPoint lies relative to
                            ' NextTurn. In the example, (9,5) is right of and below (7,3), giving
                            ' DownRight. A purely straight segment puts NextTurn on CurPoint and
                            ' matches no case.
                            Select Case True
                                Case NextTurn.X > CurPoint.X And NextTurn.Y > CurPoint.Y
                                    UpDirection = StandardTools.ArrowDirections.UpLeft
                                Case NextTurn.X < CurPoint.X And NextTurn.Y > CurPoint.Y
                                    UpDirection = StandardTools.ArrowDirections.UpRight
                                Case NextTurn.X > CurPoint.X And NextTurn.Y < CurPoint.Y
                                    UpDirection = StandardTools.ArrowDirections.DownLeft
                                Case NextTurn.X < CurPoint.X And NextTurn.Y < CurPoint.Y
                                    UpDirection = StandardTools.ArrowDirections.DownRight
                            End Select
                            If UpDirection <> 0 Then
                                ' The diagonal length is the X gap, which equals the Y gap here:
                                ' |7 - 9| = 2 tiles from NextTurn. CurPoint itself is not in this
                                ' run; it starts the next segment.
                                Dim UpDistance As UShort = CUShort(Math.Abs(NextTurn.X - CurPoint.X))
                                PathSteps.Add(New Tuple(Of Point, StandardTools.ArrowDirections, Byte)(NextTurn, UpDirection, UpDistance))
                            End If

                            LastPoint = CurPoint
                    End Select
                Next

                ' One TileUndo collects every tile written across all steps, so the whole path
                ' undoes at once.
                Dim U As New TileUndo(Response.CurLevelID)

                For Each [Step] As Tuple(Of Point, StandardTools.ArrowDirections, Byte) In PathSteps
                    Dim TileToUse As UShort = PathTiles([Step].Item2)
                    Dim UserStep() As Short = PathDirs([Step].Item2)
                    ' Tile i lies i - 1 steps from the start, so the start tile is painted first.
                    For i As Integer = 1 To [Step].Item3
                        Dim TileX As Short = CShort([Step].Item1.X + (i - 1) * UserStep(0))
                        Dim TileY As Short = CShort([Step].Item1.Y + (i - 1) * UserStep(1))
                        ' Only plane 2 is written; its old value is read first for the undo entry
                        ' and the dirty mark.
                        Dim PreviousTile As UShort = CurLevel.Data(CUShort(TileX), CUShort(TileY), 2)

                        U.AddModTile(CUShort(TileX), CUShort(TileY), 2, PreviousTile, TileToUse)
                        CurLevel.Data(CUShort(TileX), CUShort(TileY), 2) = TileToUse
                        Response.ViewState.MarkTileDirty(Response.CurLevelID, 2, CUShort(TileX), CUShort(TileY), TileToUse, PreviousTile)
                    Next
                Next

                Response.PushUndoStack(U)
                Response.MarkChangesMade()

                Response.ViewState.RerenderViewer()

                ' The multi-point selection plane is hidden before the tool is cancelled.
                ShowSelectPlane(False)
                Response.CancelTool()

            Else
                ' When the path is not closing, the point joins the selection plane's list and the
                ' info text reports the pending point count.
                RenderPoints.Add(New Point(X, Y))
                ShowSelectPlane(True)
                Response.ViewState.SetInfoText("Pathing along " & Points.Count & " points")
                Response.ViewState.SetContextHelpText("Click a new point to add it as a turning point." & vbNewLine & vbNewLine & "Click a point already on the path to finish the path." & vbNewLine & vbNewLine & "Right-click a new point to finish a non-circuitous path.")
            End If
        End If
    End Sub

    Public Overrides Sub StartUse(Level As Interop.IAbiatharLevelWrapper, Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        ' A fresh list on each use drops turning points left from an earlier path.
        Points = New List(Of UShort)()
        If Help.Config(Response).Paths Is Nothing Then
            DisallowPath = True
            Response.ViewState.SetInfoText("Pathing is disabled")
            Response.ViewState.SetContextHelpText("Paths cannot be plotted because this dependency does not have the path tiles configured.")
        Else
            DisallowPath = False
            Response.ViewState.SetContextHelpText("Click a point on the path to start defining it.")
            ' The selection plane and RenderPoints are created only when paths are possible; while
            ' DisallowPath is True, no click reaches code that uses them.
            InitSelectPlane(SelPlaneType.MultiPointSelect, Response)
            RenderPoints = New List(Of Point)
            SelectPlane.PointSet = RenderPoints
        End If
    End Sub

    Public Overrides ReadOnly Property Icon As Image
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
            ' Key A matches the ShortcutText "A" below.
            Return New Interop.ToolShortcutKeys(Keys.A)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "A"
        End Get
    End Property
End Class
