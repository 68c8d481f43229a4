''' <summary>
''' Plots a path of tiles on plane 2 from clicked turning points. StartUse clears the point list and
''' builds a tile and step table for each direction from the path configuration; if no path tiles
''' are configured it sets DisallowPath, and then the click and mouse-move handlers return at once.
''' Each left click on a new cell appends its packed coordinate to Points and its Point to
''' RenderPoints, which the select plane draws. A right click, or a click on a cell already in
''' Points, appends that cell and commits the path. Both the live preview and the commit call
''' GetHypotheticalChanges, which turns each pair of consecutive points into straight and diagonal
''' runs and lists the tile writes they imply.
''' </summary>
Public Class PathCreatorTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, True, False, True, True)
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

    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        If DisallowPath Then Exit Sub

        InitPastePlane(Response)

        Dim Finish As Boolean = False
        ' Finishing needs at least one earlier point. The clicked cell is still appended below
        ' even when it finishes the path, so clicking a stored cell draws the last leg back to
        ' that cell. Points are packed as X * 256 + Y, with X in the high byte and Y in the low
        ' byte, so (3, 5) becomes 773.
        If (RightClick Or Points.Contains(X * 256 + Y)) And Points.Count > 0 Then Finish = True
        Points.Add(X * 256 + Y)

        If Finish Then
            Dim Undo As New TileUndo(Response.CurLevelID)
            ' With no extra clicks, the changes cover only the stored points. Each tuple is (X, Y,
            ' plane, new tile, old tile). Entries are written in list order, so where legs cross
            ' the later tile stays, and every undo entry holds the tile that was read before any
            ' write.
            For Each Tile In GetHypotheticalChanges(New UShort() {})
                Undo.ModdedTiles.Add(Tile)
                CurLevel.Data(Tile.Item1, Tile.Item2, 2) = Tile.Item4
                Response.ViewState.MarkTileDirty(Response.CurLevelID, 2, Tile.Item1, Tile.Item2, Tile.Item4, Tile.Item5)
            Next
            ' The undo is pushed only after all the writes. Both planes are then hidden and the
            ' tool is cancelled, which ends this path.
            Response.PushUndoStack(Undo)
            Response.MarkChangesMade()
            Response.ViewState.RerenderViewer()
            ShowSelectPlane(False)
            ShowPastePlane(False)
            Response.CancelTool(False, False)
        Else
            ' RenderPoints was given to the select plane as its point set in StartUse, so the new
            ' turning point is drawn there once the plane is shown.
            RenderPoints.Add(New Point(X, Y))
            ShowSelectPlane(True)
            ShowPastePlane(True)
            Response.ViewState.SetInfoText("Pathing along " & Points.Count & " points", False)
            Response.ViewState.SetContextHelpText("Click a new point to add it as a turning point." & vbCrLf & vbCrLf & "Click a point already on the path to finish the path." & vbCrLf & vbCrLf & "Right-click a new point to finish a non-circuitous path.", False)
        End If
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        Points = New List(Of UShort)
        ' Without path tiles the tool stays inert, so the selection plane and the direction tables
        ' are never built.
        If Help.Config(Response).Paths Is Nothing Then
            DisallowPath = True
            Response.ViewState.SetInfoText("Pathing is disabled", False)
            Response.ViewState.SetContextHelpText("Paths cannot be plotted because this dependency file does not have the path tiles configured.", False)
        Else
            Response.ViewState.SetContextHelpText("Click a point on the path to start defining it.", False)
            InitSelectPlane(SelPlaneType.MultiPointSelect, Response)
            RenderPoints = New List(Of Point)
            SelectPlane.PointSet = RenderPoints
            DirTiles = New Dictionary(Of StandardTools.ArrowDirections, UInt16)
            DirAdj = New Dictionary(Of StandardTools.ArrowDirections, Short())
            ' Directions 0 through 8 each get the configured tile and an (X, Y) step taken from
            ' the ArrowDirs table. GetHypotheticalChanges looks up both by a segment's direction.
            For I As Integer = 0 To 8
                DirTiles.Add(CByte(I), Help.Config(Response).Paths.GetDirTile(CByte(I)))
                DirAdj.Add(CByte(I), {CShort(StandardTools.ArrowDirs(I).Item3), CShort(StandardTools.ArrowDirs(I).Item4)})
            Next
        End If
    End Sub

    Public Overrides Sub InLevelMouseMove(ByVal X As UShort, ByVal Y As UShort, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As Interop.IAbiatharState)
        If DisallowPath Or Response.FastMode Then Exit Sub
        ' The preview is skipped in fast mode, when the preview setting is off, or before the
        ' first turning point exists. It recomputes the whole path plus a leg to the cursor on
        ' each move.
        If RenderPoints.Count > 0 And Main.GeneralConfig.PathPlotterPreview Then
            ClearPastePreview()
            ' The stamp is a full-level array for plane 2 only, and the other two planes are
            ' Nothing. Cells that are not on the path stay 0 in it.
            Dim RenderData(CurLevel.Width - 1, CurLevel.Height - 1) As UInt16
            PreviewPlane.Stamp = {Nothing, Nothing, RenderData}
            ' The cursor is packed with (X << 8) + Y, which is the same value as X * 256 + Y.
            For Each Item In GetHypotheticalChanges({(X << 8) + Y})
                RenderData(Item.Item1, Item.Item2) = Item.Item4
            Next
            PreviewPlane.ULCorner = New Point(0, 0)
            PreviewPlane.RenderCacheStamp()
            Response.ViewState.RerenderViewer()
        End If
    End Sub

    ''' <summary>
    ''' Each pair of consecutive points becomes at most two segments: a straight run along the
    ''' longer axis for the difference of the two axis lengths, then a diagonal run for the shorter
    ''' axis length. For example, from (2, 3) to (7, 5) the straight run goes Right for 3 tiles from
    ''' (2, 3) and reaches (5, 3), and the diagonal then goes DownRight for 2 tiles. A segment
    ''' covers its start cell and stops before its end cell, which is where the next segment starts.
    ''' </summary>
    Public Function GetHypotheticalChanges(ByVal ExtraClicks As IEnumerable(Of UInt16)) As List(Of Tuple(Of UInt16, UInt16, Byte, UInt16, UInt16))
        Dim Ret As New List(Of Tuple(Of UInt16, UInt16, Byte, UInt16, UInt16))

        Dim PathSegments As New List(Of Tuple(Of Point, StandardTools.ArrowDirections, Byte))
        Dim LastPoint As Point
        Dim HasLastPoint As Boolean = False
        ' ExtraClicks come after the stored points, so the preview adds one leg from the last
        ' stored point to the cursor. The first point only sets LastPoint.
        For Each phPoint In Points.Concat(ExtraClicks)
            If Not HasLastPoint Then
                LastPoint = New Point(phPoint \ 256, phPoint Mod 256)
                HasLastPoint = True
                Continue For
            End If
            Dim CurPoint = New Point(phPoint \ 256, phPoint Mod 256)

            'Decide where this point is relative to the last point: at the same line, and if so horizontal vs. vertical
            Dim DirX As Short = CurPoint.X - LastPoint.X
            Dim DirY As Short = CurPoint.Y - LastPoint.Y
            Dim AbsX As UInt16 = Math.Abs(DirX)
            Dim AbsY As UInt16 = Math.Abs(DirY)
            Dim Adj As Short = 1
            Dim Trans As Boolean = True
            Dim StraightDir, DiagDir As StandardTools.ArrowDirections
            Dim StraightCount As UInt16, DiagCount As UInt16
            Dim DiagEndPoint As Point

            If AbsX > AbsY Then
                If DirX > 0 Then
                    StraightDir = StandardTools.ArrowDirections.Right
                Else
                    StraightDir = StandardTools.ArrowDirections.Left
                    Adj = -1
                End If
                StraightCount = AbsX - AbsY
                ' DiagEndPoint is where the straight run ends and the diagonal begins. Adj turns
                ' the step negative for Left and Up.
                DiagEndPoint = New Point(LastPoint.X + (StraightCount * Adj), LastPoint.Y)
            ElseIf AbsY > AbsX Then
                If DirY > 0 Then
                    StraightDir = StandardTools.ArrowDirections.Down
                Else
                    StraightDir = StandardTools.ArrowDirections.Up
                    Adj = -1
                End If
                StraightCount = AbsY - AbsX
                DiagEndPoint = New Point(LastPoint.X, LastPoint.Y + (StraightCount * Adj))
            Else
                ' Equal axis lengths give a pure diagonal from LastPoint with no straight run. Two
                ' identical points give no tiles.
                Trans = False
                DiagEndPoint = LastPoint
            End If
            If Trans Then
                PathSegments.Add(New Tuple(Of Point, StandardTools.ArrowDirections, Byte)(LastPoint, StraightDir, StraightCount))
            End If
            ' After the straight run, DiagEndPoint differs from CurPoint by the same amount on
            ' both axes, so the sign of each difference picks one of the four diagonals.
            If DiagEndPoint.X > CurPoint.X And DiagEndPoint.Y > CurPoint.Y Then
                DiagDir = StandardTools.ArrowDirections.UpLeft
            ElseIf DiagEndPoint.X < CurPoint.X And DiagEndPoint.Y > CurPoint.Y Then
                DiagDir = StandardTools.ArrowDirections.UpRight
            ElseIf DiagEndPoint.X > CurPoint.X And DiagEndPoint.Y < CurPoint.Y Then
                DiagDir = StandardTools.ArrowDirections.DownLeft
            ElseIf DiagEndPoint.X < CurPoint.X And DiagEndPoint.Y < CurPoint.Y Then
                DiagDir = StandardTools.ArrowDirections.DownRight
            End If
            If DiagDir <> 0 Then
                ' Either axis gives the same count here, because the two differences are equal in
                ' size.
                DiagCount = Math.Abs(DiagEndPoint.X - CurPoint.X)
                PathSegments.Add(New Tuple(Of Point, StandardTools.ArrowDirections, Byte)(DiagEndPoint, DiagDir, DiagCount))
            End If

            LastPoint = CurPoint
        Next

        For Each Segment In PathSegments
            Dim Dir = DirTiles(Segment.Item2)
            Dim Adj = DirAdj(Segment.Item2)
            For I As Integer = 1 To Segment.Item3
                Dim X = CShort(Segment.Item1.X + (I - 1) * Adj(0))
                Dim Y = CShort(Segment.Item1.Y + (I - 1) * Adj(1))
                Dim Original = CurLevel.Data(X, Y, 2)
                Ret.Add(Tuple.Create(CType(X, UInt16), CType(Y, UInt16), CByte(2), Dir, Original))
            Next
        Next

        Return Ret
    End Function
End Class
