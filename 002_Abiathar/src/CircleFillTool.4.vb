''' <summary>
''' Fills a disc of tiles in two left clicks. The first click stores the center and shows the circle
''' selection plane. The second takes the distance to the clicked point as the radius and writes
''' each Active plane's selected tile into every in-level tile within that distance. A right click
''' instead passes the clicked tile to Help.PickUpTiles. All overwritten tiles go into one TileUndo,
''' pushed after the viewer is rerendered, and the tool then cancels itself.
''' </summary>
Public Class CircleFillTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, True, False, True, False)
    End Sub


    Public Overrides Sub InLevelClick(X As UShort, Y As UShort, RightClick As Boolean, Response As Interop.IAbiatharState)
        If RightClick Then
            Help.PickUpTiles(Response, X, Y, CurLevel)
            Exit Sub
        End If

        ' FirstCorner equal to NoPoint means no center has been chosen yet, so this click sets the
        ' center instead of filling.
        If FirstCorner = NoPoint Then
            FirstCorner = New Point(X, Y)
            Response.ViewState.SetInfoText("Starting circle fill at (" & Response.ViewState.GetNumberDisplay(X, 2) & ", " & Response.ViewState.GetNumberDisplay(Y, 2) & ")")
            Response.ViewState.SetContextHelpText("Click a point on the circle to fill it with the selected tiles from the active planes.")

            AllowSelection = True
            ShowSelectPlane(True)

            Response.ViewState.SetMouseLocHighlight()
            Response.ViewState.RefreshMouse()
        Else
            ' Radius is the straight-line distance from the center to this click; center (5,5) and
            ' click (8,9) give sqrt(9 + 16) = 5.
            Dim Radius As Decimal = CDec(Math.Sqrt((X - FirstCorner.X) ^ 2 + (Y - FirstCorner.Y) ^ 2))

            Dim Undo As New TileUndo(Response.CurLevelID)
            For plane As Byte = 0 To 2
                Dim Tile As UShort = Response.SelTiles(plane)

                ' Only planes in the Active state are filled; all other planes keep their tiles.
                If Response.PlaneStates(plane) = AbiatharPlaneStates.Active Then
                    ' Columns run over the whole numbers inside [cx - r, cx + r]; with center
                    ' (5,5) and radius 5 that is x = 0 to 10. Columns outside the level width are
                    ' skipped inside the loop.
                    For x2 As Decimal = Math.Ceiling(FirstCorner.X - Radius) To Math.Floor(FirstCorner.X + Radius)
                        If x2 >= 0 And x2 < CurLevel.Width Then
                            ' YDiff is the circle's half-height at this column, by Pythagoras. At
                            ' x2 = 8 it is sqrt(25 - 9) = 4, so rows 1 to 9 are filled; at the
                            ' edge column x2 = 0 it is 0, leaving only row 5.
                            Dim YDiff As Decimal = CDec(Math.Sqrt(CDbl(Radius ^ 2) - (FirstCorner.X - CDec(x2)) ^ 2))

                            For y2 As Decimal = Math.Ceiling(FirstCorner.Y - YDiff) To Math.Floor(FirstCorner.Y + YDiff)
                                If y2 >= 0 And y2 < CurLevel.Height Then
                                    ' The old tile is read before writing so the undo entry and
                                    ' the dirty mark carry both old and new values.
                                    Dim OldTile As UShort = CurLevel.Data(x2, y2, plane)

                                    Undo.AddModTile(CUShort(x2), CUShort(y2), plane, OldTile, Response.SelTiles(plane))
                                    CurLevel.Data(x2, y2, plane) = Tile
                                    Response.ViewState.MarkTileDirty(Response.CurLevelID, plane, x2, CUShort(y2), Tile, OldTile)
                                End If
                            Next
                        End If
                    Next
                End If
            Next

            ' Once every plane is done, the level is marked changed and redrawn once, and the
            ' whole fill is pushed as a single undo step.
            Response.MarkChangesMade()
            Response.ViewState.RerenderViewer()
            Response.PushUndoStack(Undo)

            Response.CancelTool()
        End If
    End Sub

    Public Overrides Sub StartUse(Level As Interop.IAbiatharLevelWrapper, Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        ' The CircleSelect plane and CircleFill drag mode are set here, before the first click
        ' shows the plane.
        InitSelectPlane(SelPlaneType.CircleSelect, Response)
        Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.CircleFill)
        Response.ViewState.SetContextHelpText("Click the center of the circle.")
    End Sub

    Public Overloads Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolCircle
        End Get
    End Property

    ''' <summary>
    ''' No key is acted on; every call returns False.
    ''' </summary>
    Public Overloads Overrides Function KeyPress(Key As Integer, Control As Boolean, Alt As Boolean, Shift As Boolean, Response As Interop.IAbiatharState) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Circle Filler"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            ' D0 matches the ShortcutText "0" below.
            Return New Interop.ToolShortcutKeys(Keys.D0)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "0"
        End Get
    End Property


End Class
