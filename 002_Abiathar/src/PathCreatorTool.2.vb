''' <summary>
''' Plots a path of arrow tiles on plane 2 through a sequence of clicked turning points. Each left
''' click appends its point, packed as X*256+Y, to Points and to RenderPoints for display. A right
''' click, or a click on a point already in the list, appends that point and then commits the path.
''' GetHypotheticalChanges turns each pair of consecutive points into a straight leg along the
''' longer axis and then a diagonal leg, each laid with its configured direction tile. It feeds both
''' the commit, which writes the tiles and one undo entry, and the mouse-move preview, which passes
''' the hovered cell as an extra click.
''' </summary>
Public Class PathCreatorTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, True, False, True, True)
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolPath
        End Get
    End Property
    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Path Plotter"
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutKey() As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.A, False, False, False)
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "A"
        End Get
    End Property
    Public Overrides Sub InLevelClick(ByVal X As System.UInt16, ByVal Y As System.UInt16, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        ' StartUse sets this when the dependency file has no path tiles; every click is then
        ' ignored, so the lists and tables that were never built are not touched.
        If Not DisallowPath Then
            InitPastePlane(Response)
            Dim CheckForCompletion As Boolean = False
            ' Finishing needs at least one earlier point, so the first click only starts the path
            ' even when it is a right click; clicking an existing point closes a loop back to it.
            If (RightClick Or Points.Contains(X * 256 + Y)) And Points.Count > 0 Then
                CheckForCompletion = True
            End If
            ' The finishing point is added too, so the last leg runs up to it. Packing X*256+Y
            ' into a UInt16 keeps both coordinates only while each is below 256.
            Points.Add(X * 256 + Y)
            If CheckForCompletion Then
                Dim un As New TileUndo(Response.CurLevelID)
                ' No extra clicks are passed, so the committed path is exactly the stored points;
                ' each tuple is (x, y, plane, new tile, old tile).
                For Each ch As Tuple(Of UInt16, UInt16, Byte, UInt16, UInt16) In GetHypotheticalChanges(New UInt16() {})
                    un.ModdedTiles.Add(ch)
                    CurLevel.Data(ch.Item1, ch.Item2, 2) = ch.Item4
                    Response.ViewState.MarkTileDirty(Response.CurLevelID, 2, ch.Item1, ch.Item2, ch.Item4, ch.Item5)
                Next
                Response.PushUndoStack(un)
                Response.MarkChangesMade()
                Response.ViewState.RerenderViewer()
                ShowSelectPlane(False)
                ShowPastePlane(False)
                Response.CancelTool(False, False)
            Else
                ' Only clicks that do not finish the path are added to the displayed markers.
                RenderPoints.Add(New Point(X, Y))
                ShowSelectPlane(True)
                ShowPastePlane(True)
                Response.ViewState.SetInfoText("Pathing along " & Points.Count & " points", False)
                Response.ViewState.SetContextHelpText("Click a new point to add it as a turning point." & vbNewLine & vbNewLine & _
                                                      "Click a point already on the path to finish the path." & vbNewLine & vbNewLine & _
                                                      "Right-click a new point to finish a non-circuitous path.", False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' True when pathing is unavailable for the current dependency file; both the click handler and
    ''' the mouse-move handler check it.
    ''' </summary>
    Private DisallowPath As Boolean
    ''' <summary>
    ''' Turning points in click order, each packed as X*256+Y; the last entry may repeat an earlier
    ''' one when it closed a loop.
    ''' </summary>
    Private Points As List(Of UInt16)
    Private RenderPoints As List(Of Point)
    ''' <summary>
    ''' The tile to place for each of the nine arrow directions, read from the path configuration.
    ''' </summary>
    Private DirTiles As Dictionary(Of StandardTools.ArrowDirections, UInt16)
    ''' <summary>
    ''' Per-step X and Y offsets for each direction, used to walk along a leg.
    ''' </summary>
    Private DirAdj As Dictionary(Of StandardTools.ArrowDirections, Short())

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        Points = New List(Of UInt16)
        DisallowPath = False
        ' Without configured path tiles the tool stays inert, and the lists and tables below are
        ' not created.
        If Help.Config(Response).Paths Is Nothing Then
            DisallowPath = True
            Response.ViewState.SetInfoText("Pathing is disabled", False)
            Response.ViewState.SetContextHelpText("Paths cannot be plotted because this dependency file does not have the path tiles configured.", False)
        Else
            Response.ViewState.SetContextHelpText("Click a point on the path to start defining it.", False)
            InitSelectPlane(SelPlaneType.MultiPointSelect, Response)
            RenderPoints = New List(Of Point)
            ' The select plane is given RenderPoints to draw as markers, and InLevelClick adds to
            ' that same list.
            SelectPlane.PointSet = RenderPoints
            DirTiles = New Dictionary(Of StandardTools.ArrowDirections, System.UInt16)
            DirAdj = New Dictionary(Of StandardTools.ArrowDirections, Short())
            ' Directions 0 to 8 index both the config and StandardTools.ArrowDirs, so each enum
            ' value takes its tile and its offsets from the same index.
            For i As Integer = 0 To 8
                DirTiles.Add(CType(i, StandardTools.ArrowDirections), Help.Config(Response).Paths.GetDirTile(i))
                DirAdj.Add(CType(i, StandardTools.ArrowDirections), {StandardTools.ArrowDirs(i).Item3, StandardTools.ArrowDirs(i).Item4})
            Next
        End If
    End Sub

    Public Overrides Sub InLevelMouseMove(ByVal X As System.UInt16, ByVal Y As System.UInt16, _
                                          ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, _
                                          ByVal Response As Interop.IAbiatharState)
        If Not (DisallowPath Or Response.FastMode) Then
            ' The preview runs only after the first point has been placed and when the general
            ' setting enables it; fast mode skips it entirely.
            If RenderPoints.Count > 0 And Main.GeneralConfig.PathPlotterPreview Then
                ClearPastePreview()
                ' The buffer is level-sized, and cells off the path stay 0; only plane 2 gets a
                ' stamp, with planes 0 and 1 left as Nothing.
                Dim tiles(CurLevel.Width - 1, CurLevel.Height - 1) As UInt16
                PreviewPlane.Stamp = {Nothing, Nothing, tiles}
                ' The hovered cell is treated as the next click and packed the same way as Points,
                ' because shifting left by 8 equals multiplying by 256.
                For Each ch As Tuple(Of UInt16, UInt16, Byte, UInt16, UInt16) In GetHypotheticalChanges(New UInt16() {(X << 8) + Y})
                    tiles(ch.Item1, ch.Item2) = ch.Item4
                Next
                ' The buffer covers the whole level, so it is anchored at the top-left corner.
                PreviewPlane.ULCorner = New Point(0, 0)
                PreviewPlane.RenderCacheStamp()
                Response.ViewState.RerenderViewer()
            End If
        End If
    End Sub

    Public Function GetHypotheticalChanges(ByVal ExtraClicks As IEnumerable(Of UInt16)) As Generic.List(Of Tuple(Of UInt16, UInt16, Byte, UInt16, UInt16))
        Dim result As New List(Of Tuple(Of UInt16, UInt16, Byte, UInt16, UInt16))
        Dim directions As New List(Of Tuple(Of Point, StandardTools.ArrowDirections, Byte))
        ' (-1,-1) marks that there is no previous point yet, so the first location only seeds
        ' PrevPoint.
        Dim PrevPoint As New Point(-1, -1)
        For Each Loc As UInt16 In Points.Concat(ExtraClicks)
            If PrevPoint.X < 0 Then
                ' Unpacks the X*256+Y encoding back into coordinates.
                PrevPoint = New Point(Loc \ 256, Loc Mod 256)
            Else
                Dim NewPoint As New Point(Loc \ 256, Loc Mod 256)
                Dim dx As Short = NewPoint.X - PrevPoint.X
                Dim dy As Short = NewPoint.Y - PrevPoint.Y
                Dim absdx As UInt16 = Math.Abs(dx)
                Dim absdy As UInt16 = Math.Abs(dy)
                Dim dir As Short = 1
                Dim DoPathComp As Boolean = True
                Dim dist As UInt16
                Dim ModPoint As Point
                Dim PathDir As StandardTools.ArrowDirections
                ' The longer axis gets a straight leg whose length is the difference between the
                ' two axes, so the remainder is an exact diagonal; for example, from (2,3) to
                ' (7,5), dx=5 and dy=2, giving a 3-step Right leg that ends at ModPoint (5,3) and
                ' leaves a 2-by-2 diagonal.
                If absdx > absdy Then
                    If dx > 0 Then
                        PathDir = StandardTools.ArrowDirections.Right
                    Else
                        PathDir = StandardTools.ArrowDirections.Left
                        dir = -1
                    End If
                    dist = absdx - absdy
                    ModPoint = New Point(PrevPoint.X + dist * dir, PrevPoint.Y)
                ElseIf absdy > absdx Then
                    If dy > 0 Then
                        PathDir = StandardTools.ArrowDirections.Down
                    Else
                        PathDir = StandardTools.ArrowDirections.Up
                        dir = -1
                    End If
                    dist = absdy - absdx
                    ModPoint = New Point(PrevPoint.X, PrevPoint.Y + dist * dir)
                Else
                    ' Equal offsets need no straight leg, so the diagonal starts at the previous
                    ' point itself.
                    DoPathComp = False
                    ModPoint = PrevPoint
                End If
                If DoPathComp Then
                    directions.Add(New Tuple(Of Point, StandardTools.ArrowDirections, Byte)(PrevPoint, PathDir, dist))
                End If
                Dim TurnDir As StandardTools.ArrowDirections
                ' The diagonal's direction follows the signs of the remaining offset; with
                ' ModPoint (5,3) and NewPoint (7,5), both coordinates increase, which gives
                ' DownRight.
                If (ModPoint.X > NewPoint.X And ModPoint.Y > NewPoint.Y) = True Then
                    TurnDir = StandardTools.ArrowDirections.UpLeft
                ElseIf (ModPoint.X < NewPoint.X And ModPoint.Y > NewPoint.Y) = True Then
                    TurnDir = StandardTools.ArrowDirections.UpRight
                ElseIf (ModPoint.X > NewPoint.X And ModPoint.Y < NewPoint.Y) = True Then
                    TurnDir = StandardTools.ArrowDirections.DownLeft
                ElseIf (ModPoint.X < NewPoint.X And ModPoint.Y < NewPoint.Y) = True Then
                    TurnDir = StandardTools.ArrowDirections.DownRight
                End If
                If TurnDir <> 0 Then
                    ' After the straight leg the X gap equals the Y gap, so the X gap alone
                    ' measures the diagonal; it is 2 in the example.
                    Dim TurnDist As UInt16 = Math.Abs(ModPoint.X - NewPoint.X)
                    directions.Add(New Tuple(Of Point, StandardTools.ArrowDirections, Byte)(ModPoint, TurnDir, TurnDist))
                End If
                ' Each pair of points starts where the previous pair ended.
                PrevPoint = NewPoint
            End If
        Next

        ' Legs are emitted in path order, so where legs share cells, later entries in the result
        ' are applied after earlier ones and win.
        For Each tup As Tuple(Of Point, StandardTools.ArrowDirections, Byte) In directions
            Dim DirTile As UInt16 = DirTiles(tup.Item2)
            Dim Adj As Short() = DirAdj(tup.Item2)
            ' Stepping starts at the leg's origin and takes Item3 steps, so a leg fills its start
            ' cell but stops short of its end cell, which the next leg starts on; the last clicked
            ' point itself gets no tile.
            For i As Integer = 1 To tup.Item3
                Dim tileXLoc As Short = CShort(tup.Item1.X + (i - 1) * Adj(0))
                Dim tileYLoc As Short = CShort(tup.Item1.Y + (i - 1) * Adj(1))
                ' The original tile is captured so that the commit can build the undo entry and
                ' mark the change dirty.
                Dim orig As UInt16 = CurLevel.Data(tileXLoc, tileYLoc, 2)
                result.Add(New Tuple(Of UInt16, UInt16, Byte, UInt16, UInt16)(tileXLoc, tileYLoc, 2, DirTile, orig))
            Next
        Next

        Return result
    End Function
End Class
