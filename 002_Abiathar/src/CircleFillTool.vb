''' <summary>
''' Fills a disc of tiles in two clicks. The first left click stores the centre in FirstCorner and
''' turns on the circular selection preview. The second left click takes the distance to the clicked
''' point as the radius and writes each active plane's selected tile into every in-level tile within
''' that radius. A right click instead picks up the tiles under the cursor. All changed tiles go
''' into one TileUndo, which is pushed after the fill, and StartUse must run first to set up the
''' circle selection plane.
''' </summary>
Public Class CircleFillTool : Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, True, False, True, False)
    End Sub

    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        If RightClick Then
            Help.PickUpTiles(Response, X, Y, CurLevel)
        Else
            ' FirstCorner equal to NoPoint means no centre has been chosen yet, so this click
            ' becomes the centre rather than a point on the circle.
            If Me.FirstCorner = NoPoint Then
                FirstCorner = New Point(X, Y)
                Response.ViewState.SetInfoText("Starting circle fill at (" & Response.ViewState.GetNumberDisplay(X) & ", " & Response.ViewState.GetNumberDisplay(Y) & ")")
                Response.ViewState.SetContextHelpText("Click a point on the circle to fill it with the selected tiles from the active planes.")
                AllowSelection = True
                ShowSelectPlane(True)
                Response.ViewState.SetMouseLocHighlight(False)
                Response.ViewState.RefreshMouse()
            Else
                ' Completes the circle, so draw the thing.
                Dim Radius As Decimal = Math.Sqrt((X - FirstCorner.X) ^ 2 + (Y - FirstCorner.Y) ^ 2)
                ' The radius is the Euclidean distance from the centre to this click; for example,
                ' centre (5, 5) and click (8, 9) give 5. One undo object collects the changes from
                ' all three planes.
                Dim Undoer As New TileUndo(Response.CurLevelID)

                ' Now, loop out within the circle, putting stuff in.
                For Plane As Integer = 0 To 2
                    Dim FillTile As UShort = Response.SelTiles(Plane)
                    If Response.PlaneStates(Plane) = Interop.AbiatharPlaneState.Active Then
                        ' Columns run from the ceiling of the left edge to the floor of the right
                        ' edge, so columns exactly on the circle are included; centre 5 with
                        ' radius 5 scans columns 0 to 10.
                        Dim EvalX As Decimal = Math.Ceiling(FirstCorner.X - Radius)
                        While EvalX <= Math.Floor(FirstCorner.X + Radius)
                            ' Columns outside the level are skipped, but EvalX must still advance
                            ' here or the loop would never end.
                            If EvalX < 0 Or EvalX >= CurLevel.Width Then
                                EvalX += 1
                                Continue While
                            End If
                            ' Do it, Y = +-sqrt(R^2-(X-x)^2) + y
                            Dim YAdd As Decimal = Math.Sqrt(Radius ^ 2 - (FirstCorner.X - EvalX) ^ 2)
                            ' Each column's half-height is sqrt(R^2 - dx^2); in the example,
                            ' column 8 gives sqrt(25 - 9) = 4, so rows 1 through 9 are filled.
                            Dim EvalY As Decimal = Math.Ceiling(FirstCorner.Y - YAdd)
                            While EvalY <= Math.Floor(FirstCorner.Y + YAdd)
                                ' Rows outside the level are skipped one by one, so a circle
                                ' crossing an edge is clipped rather than rejected.
                                If EvalY >= 0 And EvalY < CurLevel.Height Then
                                    Dim OldTile As UShort = CurLevel.Data(EvalX, EvalY, Plane)
                                    ' The old tile is read before the write, so the undo entry and
                                    ' the dirty mark both carry the previous value.
                                    Undoer.AddModTile(EvalX, EvalY, Plane, OldTile, Response.SelTiles(Plane))
                                    CurLevel.Data(EvalX, EvalY, Plane) = FillTile
                                    Response.ViewState.MarkTileDirty(Response.CurLevelID, Plane, EvalX, EvalY, FillTile, OldTile)
                                End If
                                EvalY += 1
                            End While
                            EvalX += 1
                        End While
                    End If
                Next

                ' Marking changes, rerendering and pushing the undo happen once after all planes
                ' are filled, not once per tile.
                Response.MarkChangesMade()
                Response.ViewState.RerenderViewer()
                Response.PushUndoStack(Undoer)
                Response.CancelTool(False)
            End If
        End If
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        ' The circular selection plane is prepared here, but it is only shown after the first
        ' click sets AllowSelection.
        InitSelectPlane(SelPlaneType.CircleSelect, Response)
        Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.Rectangle, False)
        Response.ViewState.SetContextHelpText("Click the center of the circle.")
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolCircle
        End Get
    End Property

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Circle Filler"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(KeyCodes.D0, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "0"
        End Get
    End Property

End Class
