''' <summary>
''' Copies tiles from the palette to the clipboard. The first click on a palette tile records a
''' corner. A second click, or the end of a drag, copies the tile IDs inside the rectangle between
''' the two corners into StateAcc.Clipboard, as a three-slot array in which only the current
''' tileset's slot is filled. StartUse hides the palette's selected-tile plane and Canceled shows it
''' again. While no corner is set, TileMouseMove can draw a one-tile marker under the mouse if the
''' configuration enables it. A copy of a single tile also makes that tile the selected tile.
''' </summary>
Public Class CopierTlstool
    Inherits StandardAbiatharTilesetTool

    ''' <summary>
    ''' Tile last covered by the mouse marker, so the viewer is only rerendered when the mouse
    ''' enters a different tile.
    ''' </summary>
    Private LastMousePoint As Point
    ''' <summary>
    ''' Read from the configuration in StartUse; when True, a one-tile marker follows the mouse
    ''' until the first corner is set.
    ''' </summary>
    Private MiniOverlay As Boolean

    Public Sub New(ByVal Controller As StandardTools, ByVal Notify As ClipboardChangeNotifier)
        MyBase.New(True, True, False, True)
        Control = Controller
        ClipboardNotify = Notify
    End Sub

    Public Overrides Sub TileClick(ByVal X As UInt16, ByVal Y As UInt16, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        ' With drag translation active, a click not translated from a drag sets the corner here.
        ' Because the test below then finds a corner, the Else branch runs in this same call and
        ' copies just the clicked tile as a 1x1 rectangle.
        If FirstCorner = NoPoint And (Response.UiProcessingState.DragTranslationActive(True) And Not Response.UiProcessingState.TranslatedClick) Then
            FirstCorner = New Point(X, Y)
        End If
        If FirstCorner = NoPoint Then
            If CurPalette.TileIDAt(X, Y).HasValue Then
                FirstCorner = New Point(X, Y)
                Response.ViewState.SetInfoText("Started palette copy from (" & Response.ViewState.GetNumberDisplay(X, 2, Interop.AbiatharNumberType.Coordinate) & ", " & Response.ViewState.GetNumberDisplay(Y, 2, Interop.AbiatharNumberType.Coordinate) & ")", True)
                Response.ViewState.SetContextHelpText("Click the opposite corner of the rectangle to define it, copying its contents to the clipboard." & vbCrLf & vbCrLf & "If you use a dragging motion, release your mouse button when the selection rectangle covers the area you want to copy.", True)
                ShowSelectPlane(True)
                Response.ViewState.SetMouseLocHighlight(False, True)
                Response.ViewState.RefreshMouse()
            End If
        Else
            If CurPalette.TileIDAt(X, Y).HasValue Then
                ' The corners are ordered so the loops run upward. For example, a first corner of
                ' (5,2) and a click at (3,4) give RectStart (3,2) and RectEnd (5,4).
                Dim RectStart As New Point(Math.Min(CInt(X), FirstCorner.X), Math.Min(CInt(Y), FirstCorner.Y))
                Dim RectEnd As New Point(Math.Max(CInt(X), FirstCorner.X), Math.Max(CInt(Y), FirstCorner.Y))
                ' One slot per tileset plane, indexed by the Tileset value. The slots of the other
                ' planes stay Nothing.
                Dim NewClip(2)(,) As UInt16
                ' VB upper bounds are inclusive, so the (3,2) to (5,4) example gives a 3x3 array.
                Dim NewCur(RectEnd.X - RectStart.X, RectEnd.Y - RectStart.Y) As UInt16
                Dim CurTileset As Interop.Tileset = CurPalette.ID
                ' The assimilated infoplane palette has no slot of its own, so a right-click
                ' stores the copy as infoplane tiles and a left-click stores it as foreground
                ' tiles.
                If CurTileset = Interop.Tileset.AssimilatedInfoplane Then CurTileset = IIf(RightClick, Interop.Tileset.Infoplane, Interop.Tileset.Foreground)
                NewClip(CurTileset) = NewCur

                For CurX = RectStart.X To RectEnd.X
                    For CurY = RectStart.Y To RectEnd.Y
                        Dim ActualID As Nullable(Of UInt16) = CurPalette.TileIDAt(CurX, CurY)
                        ' Positions inside the rectangle that hold no tile are left at zero.
                        If ActualID.HasValue Then
                            NewCur(CurX - RectStart.X, CurY - RectStart.Y) = ActualID.Value
                        End If
                    Next
                Next
                StateAcc.Clipboard = NewClip
                ShowSelectPlane(False)
                ' For a single-tile copy, the copied tile becomes the selected tile of each filled
                ' plane. Only the plane chosen above holds a value.
                If RectStart.X = RectEnd.X And RectStart.Y = RectEnd.Y Then
                    For I As Integer = 0 To 2
                        If NewClip(I) IsNot Nothing Then
                            Response.SelTiles(I) = NewClip(I)(0, 0)
                            Response.NotifySelTileChange(I)
                        End If
                    Next
                    Response.ViewState.RerenderSelTiles()
                End If
                Response.ViewState.RerenderViewer()
                Response.CancelTool(True, True)
            End If
        End If
    End Sub

    Public Overrides Sub StartUse(ByVal Palette As Interop.IAbiatharTilesetViewWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Palette, Response)
        InitSelectPlane(Response)
        MiniOverlay = CType(Response.ViewState.Config, AbiatharCoreConfig).KeenNextNostalgia.CopyToolMousePosition
        ' The selected-tile marker is hidden while copying. Canceled makes it visible again.
        CType(Response.ViewState.GetTilePlane("Abiathar:SelTile", CurPalette.ID), SelectedTileRenderTlsplane).Visible = False
        ShowSelectPlane(MiniOverlay)
        Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.DragRect, True)
        Response.ViewState.SetContextHelpText("Click to set one corner of the rectangular area to copy." & vbCrLf & vbCrLf & "If you prefer, you can also define the rectangle with one dragging motion from corner to corner.", True)
    End Sub

    Public Overrides Sub Canceled(ByVal Voluntary As Boolean, ByVal Response As Interop.IAbiatharState)
        CType(Response.ViewState.GetTilePlane("Abiathar:SelTile", CurPalette.ID), SelectedTileRenderTlsplane).Visible = True
        MyBase.Canceled(Voluntary, Response)
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolCopy
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Palette Copier"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.C, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "C"
        End Get
    End Property

    Public Overrides Sub TileMouseMove(ByVal X As UInt16, ByVal Y As UInt16, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As Interop.IAbiatharState)
        ' Once a corner exists, the base class handles mouse movement.
        If FirstCorner <> NoPoint Then
            MyBase.TileMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
        ElseIf MiniOverlay Then
            ' The marker is only moved and redrawn when the mouse enters a different tile.
            If LastMousePoint = NoPoint Or LastMousePoint.X <> X Or LastMousePoint.Y <> Y Then
                SelectPlane.Rectangle = New Rectangle(X, Y, 1, 1)
                Response.ViewState.RerenderViewer()
                LastMousePoint = New Point(X, Y)
            End If
        End If
    End Sub
End Class
