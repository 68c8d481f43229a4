' Lets the user plot a path of direction tiles on plane 2 of the current level by clicking its
' turning points. StartUse clears the click list. When the configuration defines path tiles, it
' builds tables that map each direction to its tile and to its per-step offset; otherwise it sets
' DisallowPath, which turns both the click and the mouse-move handlers into no-ops. Clicks are
' stored packed as X*256+Y, and GetHypotheticalChanges turns them, plus any extra points, into a
' list of tile writes. Mouse moves use that list for a preview, and a finishing click applies it
' to the level with an undo record before ending the tool.
Partial Public Class PathCreatorTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, True, False, True, True)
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

    Public Overrides ReadOnly Property ShortcutKey As Abiathar.Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.A, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "A"
        End Get
    End Property

    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        If DisallowPath Then Return

        InitPastePlane(Response)

        Dim ShouldEnd As Boolean

        ' A right-click, or a click on a cell already in the path, finishes the path, but only
        ' when at least one point exists; a right-click as the first click just starts the path.
        If (RightClick Or Points.Contains(X * 256US + Y)) And Points.Count > 0 Then ' End the current path
            ShouldEnd = True
        End If

        ' The finishing point is appended too, so clicking an earlier point draws the last segment
        ' back to it and closes the loop. Packing example: X=3, Y=5 gives 773, which is later
        ' split by 773>>8=3 and 773 Mod 256=5.
        Points.Add(X * 256US + Y)

        If ShouldEnd Then
            Dim NewAct As New TileUndo(Response.CurLevelID)

            ' Each change holds X, Y, plane 2, the new tile and the tile read before any write, so
            ' the undo record and the dirty marking both get old and new values.
            For Each RChg As Tuple(Of UShort, UShort, Byte, UShort, UShort) In GetHypotheticalChanges(New UShort() {})
                NewAct.ModdedTiles.Add(RChg)

                CurLevel.Data(RChg.Item1, RChg.Item2, 2) = RChg.Item4

                Response.ViewState.MarkTileDirty(Response.CurLevelID, 2, RChg.Item1, RChg.Item2, RChg.Item4, RChg.Item5)
            Next

            Response.PushUndoStack(NewAct)
            Response.MarkChangesMade()

            Response.ViewState.RerenderViewer()

            ShowSelectPlane(False)
            ShowPastePlane(False)

            Response.CancelTool(False, False) ' Just stop using the tool
        Else
            ' RenderPoints is the select plane's PointSet, so adding here draws a marker at the
            ' new turning point.
            RenderPoints.Add(New Point(X, Y))

            ShowSelectPlane(True)
            ShowPastePlane(True)

            Response.ViewState.SetInfoText("Pathing along " & Points.Count & " points", False)
            Response.ViewState.SetContextHelpText("Click a new point to add it as a turning point." & vbNewLine & vbNewLine & _
                "Click a point already on the path to finish the path." & vbNewLine & vbNewLine & _
                "Right-click a new point to finish a non-circuitous path.", False)
        End If
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)

        ' The click list is reset on every use, so a path left unfinished by an earlier use is
        ' dropped.
        Points = New List(Of UShort)

        If Help.Config(Response).Paths Is Nothing Then
            DisallowPath = True

            Response.ViewState.SetInfoText("Pathing is disabled", False)
            Response.ViewState.SetContextHelpText("Paths cannot be plotted because this dependency file does not have the path tiles configured.", False)
        Else
            Response.ViewState.SetContextHelpText("Click a point on the path to start defining it.", False)

            InitSelectPlane(StandardAbiatharLevelTool.SelPlaneType.MultiPointSelect, Response)

            RenderPoints = New List(Of Point)

            SelectPlane.PointSet = RenderPoints

            DirTiles = New Dictionary(Of StandardTools.ArrowDirections, UShort)
            DirAdj = New Dictionary(Of StandardTools.ArrowDirections, Short())
            ' Direction values 0 to 8 index both the configured tiles and StandardTools.ArrowDirs,
            ' whose third and fourth items become the per-step X and Y offsets that
            ' GetHypotheticalChanges adds for each cell of a run.
            For J As Integer = 0 To 8
                DirTiles.Add(CByte(J), Help.Config(Response).Paths.GetDirTile(CByte(J)))
                DirAdj.Add(CByte(J), {StandardTools.ArrowDirs(J).Item3, StandardTools.ArrowDirs(J).Item4})
            Next
        End If
    End Sub

    Public Overrides Sub InLevelMouseMove(ByVal X As UShort, ByVal Y As UShort, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As Interop.IAbiatharState)
        If DisallowPath Or Response.FastMode Then Return

        If RenderPoints.Count > 0 And Main.GeneralConfig.PathPlotterPreview Then
            ClearPastePreview()

            ' The stamp covers the whole level and is anchored at 0,0, so array indices equal
            ' level coordinates; only the plane-2 slot is filled.
            Dim NewData As UShort(,) = New UShort(CurLevel.Width - 1, CurLevel.Height - 1) {}
            PreviewPlane.Stamp = {Nothing, Nothing, NewData}

            ' The hovered cell is packed like a click and treated as the next point, so the
            ' preview shows the path as it would be if the user clicked there.
            For Each RChg As Tuple(Of UShort, UShort, Byte, UShort, UShort) In GetHypotheticalChanges({(X << 8) + Y})
                NewData(RChg.Item1, RChg.Item2) = RChg.Item4
            Next

            PreviewPlane.ULCorner = New Point(0, 0)
            PreviewPlane.RenderCacheStamp()

            Response.ViewState.RerenderViewer()
        End If
    End Sub

    ''' <summary>
    ''' Nothing is written to the level; Orig is read from the current plane-2 data so callers can
    ''' undo or mark the change.
    ''' </summary>
    Public Function GetHypotheticalChanges(ByVal ExtraClicks As IEnumerable(Of UShort)) As List(Of Tuple(Of UShort, UShort, Byte, UShort, UShort))
        Dim FinalData As New List(Of Tuple(Of UShort, UShort, Byte, UShort, UShort))

        Dim LinearDirs As New List(Of Tuple(Of Point, StandardTools.ArrowDirections, Byte))

        Dim P1 As New Point, P2 As Point, HasP1 As Boolean
        ' Points are taken as consecutive pairs; the first one only sets P1, and each pair's end
        ' becomes the next pair's start.
        For Each Click In Points.Concat(ExtraClicks)
            If Not HasP1 Then
                P1 = New Point(Click >> 8, Click Mod 256)
                HasP1 = True
                Continue For
            Else
                P2 = New Point(Click >> 8, Click Mod 256)
            End If

            Dim XDist As Short = P2.X - P1.X
            Dim YDist As Short = P2.Y - P1.Y
            Dim XDistA As UShort = Math.Abs(XDist)
            Dim YDistA As UShort = Math.Abs(YDist)

            Dim Dir As StandardTools.ArrowDirections
            Dim Mult As Short = 1
            Dim DoLinear As Boolean = True

            Dim Combers As UShort
            Dim LinerEnd As Point

            ' Each segment is a straight run along the longer axis followed by a diagonal.
            ' Example: P1=(2,3), P2=(9,5) gives XDist 7 and YDist 2, so the path runs Right for 5
            ' cells to LinerEnd=(7,3), then diagonally for the remaining 2.
            If XDistA > YDistA Then
                If XDist > 0 Then
                    Dir = StandardTools.ArrowDirections.Right
                Else
                    Dir = StandardTools.ArrowDirections.Left
                    Mult = -1
                End If

                Combers = XDistA - YDistA
                LinerEnd = New Point(P1.X + Combers * Mult, P1.Y)
            ElseIf YDistA > XDistA Then
                If YDist > 0 Then
                    Dir = StandardTools.ArrowDirections.Down
                Else
                    Dir = StandardTools.ArrowDirections.Up
                    Mult = -1
                End If

                Combers = YDistA - XDistA
                LinerEnd = New Point(P1.X, P1.Y + Combers * Mult)
            Else
                DoLinear = False
                LinerEnd = P1
            End If

            ' Coordinates come from a byte each, so run lengths fit in a Byte.
            If DoLinear Then LinearDirs.Add(New Tuple(Of Point, StandardTools.ArrowDirections, Byte)(P1, Dir, CByte(Combers)))

            Dim DDir As StandardTools.ArrowDirections

            ' The diagonal direction comes from which side of LinerEnd the target lies on; if
            ' LinerEnd already equals P2, none of these branches match.
            If LinerEnd.X > P2.X And LinerEnd.Y > P2.Y Then
                DDir = StandardTools.ArrowDirections.UpLeft
            ElseIf LinerEnd.X < P2.X And LinerEnd.Y > P2.Y Then
                DDir = StandardTools.ArrowDirections.UpRight
            ElseIf LinerEnd.X > P2.X And LinerEnd.Y < P2.Y Then
                DDir = StandardTools.ArrowDirections.DownLeft
            ElseIf LinerEnd.X < P2.X And LinerEnd.Y < P2.Y Then
                DDir = StandardTools.ArrowDirections.DownRight
            End If

            ' The direction is tested as a number, so a zero value skips the diagonal run.
            If DDir Then
                ' After the straight part the remaining X and Y distances are equal, so the X
                ' distance alone gives the diagonal length.
                Dim Diagers As UShort = Math.Abs(LinerEnd.X - P2.X)
                LinearDirs.Add(New Tuple(Of Point, StandardTools.ArrowDirections, Byte)(LinerEnd, DDir, CByte(Diagers)))
            End If

            P1 = P2
        Next

        For Each LDir In LinearDirs
            Dim Tile As UShort = DirTiles(LDir.Item2)
            Dim Adjs As Short() = DirAdj(LDir.Item2)

            ' Cells start at the run's origin and take I-1 steps, so a run stops one short of its
            ' end point. That end point is painted as the start of the next run, which leaves the
            ' final point of an open path unpainted.
            For I As Integer = 1 To LDir.Item3
                Dim X As Short = LDir.Item1.X + (I - 1) * Adjs(0)
                Dim Y As Short = LDir.Item1.Y + (I - 1) * Adjs(1)

                Dim Orig As UShort = CurLevel.Data(X, Y, 2)

                FinalData.Add(Tuple.Create(Of UShort, UShort, Byte, UShort, UShort)(X, Y, 2, Tile, Orig))
            Next
        Next

        Return FinalData
    End Function
End Class
