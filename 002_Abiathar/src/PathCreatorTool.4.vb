' Plots a path of direction tiles into plane 2 from points clicked one after another. Each click
' adds a point to Points, encoded in one UInt16 as X * 256 + Y, and to RenderPoints for the
' multi-point selection display. Once at least one point exists, a right click or a click on a
' point already in the list finishes the path. Each consecutive pair of points then becomes a
' straight run followed by a diagonal run. The resulting tiles are written and pushed as one undo
' step, and the tool cancels itself. StartUse resets the points and disables the tool when the
' configuration has no path tiles.
Option Explicit On
Option Strict On

Public Class PathCreatorTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, False, False, True, False)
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

    Public Overrides ReadOnly Property ShortcutKey() As Abiathar.Interop.ToolShortcutKeys
        Get
            Return New Abiathar.Interop.ToolShortcutKeys(System.Windows.Forms.Keys.A, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "A"
        End Get
    End Property

    Public Overrides Sub InLevelClick(ByVal X As System.UInt16, ByVal Y As System.UInt16, ByVal RightClick As Boolean, ByVal Response As Abiathar.Interop.IAbiatharState)
        ' DisallowPath is set by StartUse when the configuration has no path tiles.
        If DisallowPath Then
            Exit Sub
        End If

        Dim CompletesPath As Boolean
        ' For example, clicking (3, 10) gives the key 778, which decodes as 778 \ 256 = 3 and 778
        ' Mod 256 = 10. A right click or a repeated point ends the path only if an earlier point
        ' exists.
        If (RightClick Or Points.Contains(CType(X * 256 + Y, System.UInt16))) And Points.Count > 0 Then
            CompletesPath = True
        End If

        ' The finishing point is also appended, so clicking an earlier point adds a closing
        ' segment back to it.
        Points.Add(CType(X * 256 + Y, System.UInt16))

        If Not CompletesPath Then
            RenderPoints.Add(New Point(X, Y))
            ShowSelectPlane(True)
            Response.ViewState.SetInfoText("Pathing along " & CStr(Points.Count) & " points", False)
            Response.ViewState.SetContextHelpText("Click a new point to add it as a turning point." & vbCrLf & vbCrLf & _
                "Click a point already on the path to finish the path." & vbCrLf & vbCrLf & _
                "Right-click a new point to finish a non-circuitous path.", False)
            Exit Sub
        End If

        Dim DirsToForeground As New Dictionary(Of StandardTools.ArrowDirections, System.UInt16)
        Dim DirsToOffsets As New Dictionary(Of StandardTools.ArrowDirections, Short())
        ' For each of the nine direction values 0 to 8, the configured path tile and the X and Y
        ' step from StandardTools.ArrowDirs are cached by direction.
        For I As Integer = 0 To 8
            DirsToForeground.Add(CType(CByte(I), StandardTools.ArrowDirections), Help.Config(Response).Paths.GetDirTile(CByte(I)))
            DirsToOffsets.Add(CType(CByte(I), StandardTools.ArrowDirections), New Short() {CShort(StandardTools.ArrowDirs(I).Item3), CShort(StandardTools.ArrowDirs(I).Item4)})
        Next

        Dim PathSegments As New List(Of Tuple(Of Point, StandardTools.ArrowDirections, System.Byte))
        Dim LastPoint As Point = Nothing
        For Each PointIndex As System.UInt16 In Points
            Dim ThisPoint As Point = New Point(PointIndex \ 256, PointIndex Mod 256)
            If LastPoint = Nothing Then
                If Points.Count = 1 Then
                    PathSegments.Add(New Tuple(Of Point, StandardTools.ArrowDirections, System.Byte)(New Point(X, Y), StandardTools.ArrowDirections.Halt, 1))
                    Exit For
                Else
                    LastPoint = ThisPoint
                End If
            Else
                'Each pair of points is a path segment
                'The dominant axis from the first point to the next forms the next path segment

                'Figure out horizontal vs vertical direction first and the distance thereto
                Dim DistX As Short = CType(ThisPoint.X - LastPoint.X, Short)
                Dim DistY As Short = CType(ThisPoint.Y - LastPoint.Y, Short)
                Dim AbsDistX As System.UInt16 = CType(Math.Abs(DistX), System.UInt16)
                Dim AbsDistY As System.UInt16 = CType(Math.Abs(DistY), System.UInt16)
                Dim Multiplier As Short = 1
                Dim HorizontalDir As StandardTools.ArrowDirections, RectPathLen As System.UInt16
                Dim ShortestDiagReached As Boolean = True
                Dim PrimaryEndpoint As Point
                ' The longer axis gives a straight run toward ThisPoint of length |longer| -
                ' |shorter|, ending at PrimaryEndpoint. What remains is an equal X and Y distance,
                ' covered diagonally. For example, from (2, 2) to (7, 4): DistX = 5 and DistY = 2,
                ' so the straight run goes Right for 3 to (5, 2), then the diagonal goes DownRight
                ' for |5 - 7| = 2.
                If AbsDistX > AbsDistY Then
                    If DistX > 0 Then
                        HorizontalDir = StandardTools.ArrowDirections.Right
                    Else
                        HorizontalDir = StandardTools.ArrowDirections.Left
                        Multiplier = -1
                    End If
                    RectPathLen = CType(AbsDistX - AbsDistY, System.UInt16)
                    PrimaryEndpoint = New Point(LastPoint.X + RectPathLen * Multiplier, LastPoint.Y)
                ElseIf AbsDistY > AbsDistX Then
                    If DistY > 0 Then
                        HorizontalDir = StandardTools.ArrowDirections.Down
                    Else
                        HorizontalDir = StandardTools.ArrowDirections.Up
                        Multiplier = -1
                    End If
                    RectPathLen = CType(AbsDistY - AbsDistX, System.UInt16)
                    PrimaryEndpoint = New Point(LastPoint.X, LastPoint.Y + RectPathLen * Multiplier)
                Else
                    ' Equal distances need no straight run, so the diagonal starts at LastPoint.
                    ShortestDiagReached = False
                    PrimaryEndpoint = LastPoint
                End If

                'Push rectilinear path segment to the list if relevant
                If ShortestDiagReached Then
                    PathSegments.Add(New Tuple(Of Point, StandardTools.ArrowDirections, System.Byte)(LastPoint, HorizontalDir, CByte(RectPathLen)))
                End If

                'Primary terminus now becomes new start (which requires diagonal path)
                Dim DiagSegDir As StandardTools.ArrowDirections
                ' The diagonal direction comes from comparing PrimaryEndpoint with ThisPoint on
                ' both axes. As with DistY > 0 meaning Down above, an endpoint Y larger than
                ' ThisPoint's Y means an Up move.
                Select Case True
                    Case PrimaryEndpoint.X > ThisPoint.X And PrimaryEndpoint.Y > ThisPoint.Y
                        DiagSegDir = StandardTools.ArrowDirections.UpLeft
                    Case PrimaryEndpoint.X < ThisPoint.X And PrimaryEndpoint.Y > ThisPoint.Y
                        DiagSegDir = StandardTools.ArrowDirections.UpRight
                    Case PrimaryEndpoint.X > ThisPoint.X And PrimaryEndpoint.Y < ThisPoint.Y
                        DiagSegDir = StandardTools.ArrowDirections.DownLeft
                    Case PrimaryEndpoint.X < ThisPoint.X And PrimaryEndpoint.Y < ThisPoint.Y
                        DiagSegDir = StandardTools.ArrowDirections.DownRight
                End Select

                'Path from PrimaryEndpoint to the point
                If DiagSegDir <> StandardTools.ArrowDirections.Halt Then
                    ' The diagonal length is the remaining X distance, which equals the remaining
                    ' Y distance.
                    Dim DiagPathLen As System.UInt16 = CType(Math.Abs(PrimaryEndpoint.X - ThisPoint.X), System.UInt16)
                    PathSegments.Add(New Tuple(Of Point, StandardTools.ArrowDirections, System.Byte)(PrimaryEndpoint, DiagSegDir, CByte(DiagPathLen)))
                End If

                LastPoint = ThisPoint
            End If
        Next

        Dim Undo As New TileUndo(Response.CurLevelID)

        For Each Segment In PathSegments
            Dim TileToPlace As System.UInt16 = DirsToForeground(Segment.Item2)
            Dim UpDir() As Short = DirsToOffsets(Segment.Item2)

            ' Cell J of a segment is its start plus (J - 1) steps. A segment therefore covers its
            ' start but not its end, and the next segment begins at that end.
            For J = 1 To Segment.Item3
                Dim Xt As Short = CType(Segment.Item1.X + (J - 1) * UpDir(0), Short)
                Dim Yt As Short = CType(Segment.Item1.Y + (J - 1) * UpDir(1), Short)
                ' The prior infoplane tile is read before the write so that the undo entry and the
                ' dirty mark both carry the old and new values.
                Dim PriorTile As System.UInt16 = CurLevel.Data(CUShort(Xt), CUShort(Yt), CType(2, Byte))
                Undo.AddModTile(CType(Xt, System.UInt16), CType(Yt, System.UInt16), _
                    2, PriorTile, TileToPlace)
                CurLevel.Data(CType(Xt, System.UInt16), CType(Yt, System.UInt16), CType(2, Byte)) = TileToPlace
                Response.ViewState.MarkTileDirty(Response.CurLevelID, CType(2, Byte), _
                    CType(Xt, System.UInt16), CType(Yt, System.UInt16), TileToPlace, PriorTile)
            Next
        Next

        ' All segments form one undo step, pushed after the writes.
        Response.PushUndoStack(Undo)

        Response.MarkChangesMade()
        Response.ViewState.RerenderViewer()


        ' The point markers are hidden before the tool ends itself.
        ShowSelectPlane(False)
        Response.CancelTool(False, False)

    End Sub

    Private Points As List(Of System.UInt16) 'Indexes XY as X << 8 + Y
    Private DisallowPath As Boolean
    Private RenderPoints As List(Of Point)
    Public Overrides Sub StartUse(ByVal Level As Abiathar.Interop.IAbiatharLevelWrapper, ByVal Response As Abiathar.Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)

        ' A fresh list on each start drops the points of any unfinished earlier path.
        Points = New List(Of UInt16)
        If Help.Config(Response).Paths Is Nothing Then
            DisallowPath = True
            Response.ViewState.SetInfoText("Pathing is disabled", False)
            Response.ViewState.SetContextHelpText("Paths cannot be plotted because this dependency does not have the path tiles configured.", False)
        Else
            DisallowPath = False
            Response.ViewState.SetContextHelpText("Click a point on the path to start defining it.", False)
            ' RenderPoints is the list the select plane draws, so points added to it in
            ' InLevelClick appear as markers.
            InitSelectPlane(SelPlaneType.MultiPointSelect, Response)
            RenderPoints = New List(Of Point)
            SelectPlane.PointSet = RenderPoints
        End If
    End Sub
End Class
