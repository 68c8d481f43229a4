' Fills a rectangle with the selected tile of every plane whose state is 0. A right-click at any
' time picks up the tiles under the cursor. The first left click anchors FirstCorner and shows the
' selection plane, and the second left click fills the span between the two corners. The displaced
' tiles, the fill values and the rectangle go into one TileRectUndo. The tool then cancels itself
' and pushes that entry.
Imports Abiathar.Interop, System.Drawing, System.Windows.Forms

Public Class RectFillTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, True, False, True, False)
    End Sub

    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        ' Right-click is tested before the corner state, so picking up tiles never anchors or
        ' completes a rectangle.
        If RightClick Then
            'Mouse-tile hotkey
            Help.PickUpTiles(Response, X, Y, CurLevel)
        Else
            'Place the corners
            If FirstCorner = NoPoint Then
                FirstCorner = New Point(X, Y)

                Response.ViewState.SetInfoText("Starting rectangle fill at (" & Response.ViewState.GetNumberDisplay(X, 2, AbiatharNumberType.Coordinate) & ", " & Response.ViewState.GetNumberDisplay(Y, 2, AbiatharNumberType.Coordinate) & ")", False)
                Response.ViewState.SetContextHelpText("Click the opposite corner of the rectangle to fill it with the selected tiles for all active planes.", False)

                ' Selection is enabled and its plane shown only once a corner exists, because
                ' StartUse prepares the plane without showing it.
                AllowSelection = True
                Response.ViewState.SetMouseLocHighlight(False, False)
                Response.ViewState.RefreshMouse()
                ShowSelectPlane(True)
            Else
                'Prepare the rect fill
                Dim RectFill As New TileRectUndo(Response.CurLevelID)

                'Set up the fill rectangle
                Dim MinX, MinY, MaxX, MaxY As Integer
                ' Example: corners (4,6) and (2,7) give X 2..4 and Y 6..7, an area of 3 by 2
                ' tiles.
                MinX = Math.Min(X, FirstCorner.X)
                MinY = Math.Min(Y, FirstCorner.Y)
                MaxX = Math.Max(X, FirstCorner.X)
                MaxY = Math.Max(Y, FirstCorner.Y)

                'Set up the fill tiles
                Dim Fill As UShort(,), Tiles As UShort()(,) = New UShort(2)(,) {}

                'Perform the rect fill
                For I As Integer = 0 To 2
                    ' Layer is read for every plane but written only where the plane state is 0.
                    ' Other planes keep their tiles, and their Tiles slot stays Nothing.
                    Dim Layer As UShort = Response.SelTiles(I)

                    If Response.PlaneStates(I) = 0 Then
                        ' FilledTiles stores the single fill value for each plane, while the Fill
                        ' buffer keeps every displaced tile, so the undo entry holds both.
                        RectFill.FilledTiles(I) = Response.SelTiles(I)
                        'Create a buffer for the displaced tiles
                        Fill = New UShort(MaxX - MinX, MaxY - MinY) {}
                        'Perform the rect fill
                        For X1 As Integer = MinX To MaxX
                            For Y1 As Integer = MinY To MaxY
                                ' Target is read before the write so that both the backup buffer
                                ' and the dirty mark get the original tile.
                                Dim Target As UShort = CurLevel.Data(X1, Y1, I)
                                'Copy the backup over
                                Fill(X1 - MinX, Y1 - MinY) = Target
                                'Fill the target with the filler
                                CurLevel.Data(X1, Y1, I) = Layer
                                Response.ViewState.MarkTileDirty(Response.CurLevelID, I, X1, Y1, Layer, Target)
                            Next
                        Next

                        'Stash the old array for the undo
                        Tiles(I) = Fill
                    End If
                Next

                'Set up the undo parameters
                RectFill.Rect = New Rectangle(MinX, MinY, MaxX - MinX, MaxY - MinY)
                ' Rect, set just above, holds MinX, MinY and the spans MaxX - MinX and MaxY -
                ' MinY, which match the inclusive buffer bounds. For the example that gives (2, 6,
                ' 2, 1).
                RectFill.OldRect = Tiles

                'Finalize the change set
                Response.MarkChangesMade()
                Response.ViewState.RerenderViewer()
                ' The tool cancels after each fill, so every rectangle needs two fresh clicks. The
                ' undo entry is pushed only after the level has changed.
                Response.CancelTool(False, False)

                Response.PushUndoStack(RectFill)
            End If
        End If
    End Sub


    ''' <summary>
    ''' The selection plane is initialised here but stays hidden until the first corner is clicked.
    ''' </summary>
    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        'Init selection plane
        InitSelectPlane(SelPlaneType.RectSelect, Response)
        'Drag-mode on the level
        Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.LinkSelect, False)
        'Document the tool
        Response.ViewState.SetContextHelpText("Click a corner of the rectangle to start defining it.", False)
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolRect
        End Get
    End Property

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Rectangle Filler"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.R, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "R"
        End Get
    End Property
End Class
