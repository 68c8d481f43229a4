' Lets the user copy a rectangle of tiles from a tileset palette into the shared copied-block
' clipboard held by the StandardTools controller. StartUse prepares the rubber-band selection
' plane and hides the palette's selected-tile plane, which Canceled shows again. The first
' TileClick on a real palette tile stores FirstCorner. A second valid click normalizes the two
' corners, reads the tiles into one plane of a three-plane block, stores it, notifies the
' clipboard listener and ends the tool. While no corner is set, TileMouseMove can draw a one-tile
' box under the mouse when the config option for it is on.
Imports Abiathar.Interop

Public Class CopierTlstool : Inherits StandardAbiatharTilesetTool
    Public Sub New(ByVal Controller As StandardTools, ByVal Notify As ClipboardChangeNotifier)
        MyBase.New(True, True, False, True)
        Control = Controller
        ClipboardNotify = Notify
    End Sub
    Public Overrides Sub TileClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Abiathar.Interop.IAbiatharState)
        ' Setting FirstCorner here at the start of a drag makes this same call skip the waiting
        ' branch below and go straight to the second-corner branch.
        If FirstCorner = NoPoint And Response.UiProcessingState.DragTranslationActive(True) And Not Response.UiProcessingState.TranslatedClick Then
            'This is the beginning of a drag, so initiate the copy selection process.
            FirstCorner = New Point(X, Y)
        End If
        If FirstCorner = NoPoint Then
            ' Clicks on palette spots with no tile are ignored while waiting for the first corner,
            ' leaving the tool unchanged.
            If Me.CurPalette.TileIDAt(X, Y).HasValue Then
                ' We're waiting for a copy selection corner, and this one's valid.
                FirstCorner = New Point(X, Y)
                Response.ViewState.SetInfoText("Started palette copy from (" & Response.ViewState.GetNumberDisplay(X, 2, AbiatharNumberType.Coordinate) & ", " & Response.ViewState.GetNumberDisplay(Y, 2, AbiatharNumberType.Coordinate) & ")", True)
                Response.ViewState.SetContextHelpText("Click the opposite corner of the rectangle to define it, copying its contents to the clipboard." & vbCrLf & vbCrLf & "If you use a dragging motion, release your mouse button when the selection rectangle covers the area you want to copy.", True)
                ShowSelectPlane(True)
                Response.ViewState.SetMouseLocHighlight(False, True)
                Response.ViewState.RefreshMouse()
                Return
            End If
        Else
            'Checking if this is a valid point.
            If Me.CurPalette.TileIDAt(X, Y).HasValue Then
                'We've got both corners; time to copy the selection rectangle.
                Dim FirstCornRef As Point = New Point(Math.Min(CInt(X), FirstCorner.X), Math.Min(CInt(Y), FirstCorner.Y))
                ' Together with the line above, this normalizes the corners to top-left and
                ' bottom-right: a first corner of (5, 2) and a click at (3, 4) give (3, 2) and (5,
                ' 4).
                Dim SecondCornRef As Point = New Point(Math.Max(CInt(X), FirstCorner.X), Math.Max(CInt(Y), FirstCorner.Y))
                'Get the tiles.
                Dim Tiles(2)(,) As UShort
                ' VB array bounds are upper indices, so the block is one larger than each
                ' difference: (3, 2) to (5, 4) gives a 3 by 3 array.
                Dim Tls(SecondCornRef.X - FirstCornRef.X, SecondCornRef.Y - FirstCornRef.Y) As UShort
                'Palette copier always targets the palette's own target selection; this means
                'we still get something useful if the palette spans no or more than one plane.
                Dim Pl As Tileset = Me.CurPalette.ID
                ' A palette spanning both planes has no single target, so the mouse button picks
                ' one: right click copies as background, left click as foreground.
                If Pl = Interop.Tileset.Background_and_foreground Then
                    Pl = IIf(RightClick, Tileset.Background, Tileset.Foreground)
                End If
                ' Only the chosen plane's slot is filled and the other two stay Nothing, so
                ' pasting this block in EssentialsTool writes just that plane.
                Tiles(Pl) = Tls
                'Read the tiles.
                For I As Integer = FirstCornRef.X To SecondCornRef.X
                    For B As Integer = FirstCornRef.Y To SecondCornRef.Y
                        Dim MaybeThisTile = Me.CurPalette.TileIDAt(I, B)
                        ' Spots inside the rectangle with no palette tile keep the array's default
                        ' of 0.
                        If MaybeThisTile.HasValue Then
                            Tls(I - FirstCornRef.X, B - FirstCornRef.Y) = MaybeThisTile.Value
                        End If
                    Next
                Next
                'Package those into the instance-wide copied block property and notify
                'listeners that the clipboard contents changed.
                Me.Control.CopiedBlock = Tiles
                ClipboardNotify.Notify()
                ShowSelectPlane(False)
                ' A 1 by 1 rectangle also becomes the selected tile for its plane; only the plane
                ' filled above is non-Nothing, so only that one changes.
                If (FirstCornRef.X = SecondCornRef.X) And (FirstCornRef.Y = SecondCornRef.Y) Then
                    'Copying a single tile should change your selected tiles.
                    For J As Integer = 0 To 2
                        If Not (Tiles(J) Is Nothing) Then
                            Response.SelTiles(J) = Tiles(J)(0, 0)
                            Response.NotifySelTileChange(J)
                        End If
                    Next
                    Response.ViewState.RerenderSelTiles()
                End If
                Response.ViewState.RerenderViewer()
                ' A second corner on an empty palette spot never reaches here, so the first corner
                ' is kept and the tool stays active.
                Response.CancelTool(True, True)
            End If
        End If
    End Sub
    Public Overrides Sub StartUse(ByVal Palette As IAbiatharTilesetViewWrapper, Response As IAbiatharState)
        MyBase.StartUse(Palette, Response)
        'We need this to deal with rubber-band selection from now on.
        InitSelectPlane(Response)
        ' MiniOverlay, read from config, decides whether a one-tile box follows the mouse before
        ' the first corner is set.
        MiniOverlay = CType(Response.ViewState.Config, AbiatharCoreConfig).KeenNextNostalgia.CopyToolMousePosition
        ' The palette's selected-tile highlight is hidden while copying; Canceled sets it visible
        ' again.
        CType(Response.ViewState.GetTilePlane("Abiathar:SelTile", Me.CurPalette.ID), SelectedTileRenderTlsplane).Visible = False
        ShowSelectPlane(Me.MiniOverlay)
        ' Uses the same True flag as the DragTranslationActive(True) check in TileClick.
        Response.SetDragTranslationMode(ClickDragTranslationMode.ClearAutoRepeat, True)
        Response.ViewState.SetContextHelpText("Click to set one corner of the rectangular area to copy." & vbCrLf & vbCrLf & "If you prefer, you can also define the rectangle with one dragging motion from corner to corner.", True)
    End Sub
    Public Overrides Sub Canceled(ByVal Voluntary As Boolean, ByVal Response As IAbiatharState)
        ' Restores the highlight hidden in StartUse before handing off to the base class.
        CType(Response.ViewState.GetTilePlane("Abiathar:SelTile", Me.CurPalette.ID), SelectedTileRenderTlsplane).Visible = True
        MyBase.Canceled(Voluntary, Response)
    End Sub
    Public Overrides ReadOnly Property Icon() As Image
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
            Return New ToolShortcutKeys(Keys.C, False, False, False)
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "C"
        End Get
    End Property
    Public Overrides Sub TileMouseMove(ByVal X As UShort, ByVal Y As UShort, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, Response As IAbiatharState)
        ' Once a corner exists the base class handles the move; the mini overlay only applies
        ' before that.
        If FirstCorner <> NoPoint Then
            MyBase.TileMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
        Else
            If Me.MiniOverlay Then
                ' Re-renders only on the first move or when the mouse enters a different tile, not
                ' on repeated moves within the same tile.
                If LastMousePoint = NoPoint Or LastMousePoint.X <> X Or LastMousePoint.Y <> Y Then
                    'Show the one-tile selection box around the mouse spot.
                    Me.SelectPlane.Rectangle = New Rectangle(X, Y, 1, 1)
                    Response.ViewState.RerenderViewer()
                    LastMousePoint = New Point(X, Y)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Notifier passed in by the constructor; Notify is called after each copy, and EssentialsTool
    ''' holds a notifier of the same type and handles its ClipboardChanged event.
    ''' </summary>
    Public ClipboardNotify As ClipboardChangeNotifier
End Class
