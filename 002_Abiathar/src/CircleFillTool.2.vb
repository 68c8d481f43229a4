''' <summary>
''' Fills a solid disc of tiles in two clicks. The first left click stores the centre in FirstCorner
''' and turns on the circle selection preview. The second click takes its distance from the centre
''' as the radius and writes each active plane's selected tile into every in-bounds cell of the
''' disc, logging all writes in one TileUndo before the tool cancels itself. Right clicks instead
''' pick up tiles at the cursor, and StartUse must run first to build the circle select plane that
''' the first click shows.
''' </summary>
Public Class CircleFillTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, True, False, True, False)
    End Sub

    Public Overrides Sub InLevelClick(ByVal X As System.UInt16, ByVal Y As System.UInt16, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        If RightClick Then
            Help.PickUpTiles(Response, X, Y, CurLevel)
        Else
            ' FirstCorner equal to NoPoint means no centre is held yet, so this click sets the
            ' centre rather than the radius.
            If FirstCorner = NoPoint Then
                FirstCorner = New Point(X, Y)
                Response.ViewState.SetInfoText("Starting circle fill at (" & Response.ViewState.GetNumberDisplay(X, 2, Interop.AbiatharNumberType.Coordinate) & ", " & Response.ViewState.GetNumberDisplay(Y, 2, Interop.AbiatharNumberType.Coordinate) & ")", False)
                Response.ViewState.SetContextHelpText("Click a point on the circle to fill it with the selected tiles from the active planes.", False)
                AllowSelection = True
                ShowSelectPlane(True)
                Response.ViewState.SetMouseLocHighlight(False, False)
                Response.ViewState.RefreshMouse()
            Else
                ' The radius is the unrounded straight-line distance from the centre to the click;
                ' for example, centre (5,5) and click (8,9) give sqrt(9+16) = 5.
                Dim rad As Decimal = Math.Sqrt((X - FirstCorner.X) ^ 2 + (Y - FirstCorner.Y) ^ 2)
                Dim un As New TileUndo(Response.CurLevelID)
                ' Planes 0 to 2 are handled one by one, and a plane that is not active is left
                ' untouched.
                For i As Integer = 0 To 2
                    Dim tile As UInt16 = Response.SelTiles(i)
                    If Response.PlaneStates(i) = AbiatharState.PlaneStateMode.Active Then
                        ' Scans every whole column within the radius: with radius 5 around x=5
                        ' this is x = 0 to 10, and the bounds test drops columns outside the
                        ' level.
                        For RealX As Decimal = Math.Ceiling(FirstCorner.X - rad) To Math.Floor(FirstCorner.X + rad)
                            If RealX >= 0 And RealX < CurLevel.Width Then
                                ' This is the disc's half-height at this column, by Pythagoras; at
                                ' x=8 in the example Thick = sqrt(25-9) = 4, so rows 1 to 9 are
                                ' filled.
                                Dim Thick As Decimal = Math.Sqrt(rad ^ 2 - (FirstCorner.X - RealX) ^ 2)
                                For RealY As Decimal = Math.Ceiling(FirstCorner.Y - Thick) To Math.Floor(FirstCorner.Y + Thick)
                                    If RealY >= 0 And RealY < CurLevel.Height Then
                                        Dim OldTile As UInt16 = CurLevel.Data(RealX, RealY, i)
                                        ' Old and new tiles are recorded before the write so that
                                        ' undo can restore the cell.
                                        un.AddModTile(RealX, RealY, i, OldTile, Response.SelTiles(i))
                                        CurLevel.Data(RealX, RealY, i) = tile
                                        Response.ViewState.MarkTileDirty(Response.CurLevelID, i, RealX, RealY, tile, OldTile)
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
                Response.MarkChangesMade()
                Response.ViewState.RerenderViewer()
                ' The undo entry is pushed only after all planes are written, so a single undo
                ' reverts the whole disc.
                Response.PushUndoStack(un)
                Response.CancelTool(False, False)
            End If
        End If
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        InitSelectPlane(SelPlaneType.CircleSelect, Response)
        Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.MouseLoc, False)
        Response.ViewState.SetContextHelpText("Click the center of the circle.", False)
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolCircle
        End Get
    End Property
    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        Return False
    End Function
    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Circle Filler"
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutKey() As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.D0, False, False, False)
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "0"
        End Get
    End Property
End Class
