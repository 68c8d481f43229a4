' Draws one level plane's tiles into a single cached bitmap at 16 pixels per tile, and patches
' single cells when a tile changes. SetStateAccessor and SetRenderLevel must run before DrawTiles
' or UpdateTile, because those read ViewState and Level. The viewer asks NeedsUpdate and
' RenderNow; Render does a full redraw, and MarkDirty forces the next one. LimitedTileRenderPlane
' uses two delegates to narrow which tiles are drawn and when the plane renders.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Abiathar.Interop

Public Class TileRenderPlane
    Inherits AbiatharStandardRenderPlane
    Implements ILevelRenderPlane
    Protected Level As IAbiatharLevelWrapper
    Protected Plane As Byte
    Protected ViewState As IViewState

    Public Sub New(ByVal Name As String, ByVal RenderPlane As Byte)
        MyBase.New(Name, 0, 0)
        Plane = RenderPlane
    End Sub

    Private Rendered As Boolean

    Public Sub DrawTiles(Optional ByVal Redraw As Boolean = False)
        'I'm going to do this by manually copying the BMPs 

        If StaticImage IsNot Nothing Then StaticImage.Dispose()
        ' The image is rebuilt on every call. Cells whose tile ShouldDrawTile rejects keep the
        ' buffer's zero bytes, which are fully transparent in premultiplied ARGB.
        StaticImage = New Bitmap(Level.Width * 16, Level.Height * 16, PixelFormat.Format32bppPArgb)
        Dim TargetData As BitmapData = StaticImage.LockBits(New Rectangle(0, 0, StaticImage.Width, StaticImage.Height), ImageLockMode.WriteOnly, PixelFormat.Format32bppPArgb)
        ' Buffer for the whole image, filled tile by tile in managed memory and copied into the
        ' locked bits in one go at the end.
        Dim CopyFrom(TargetData.Stride * TargetData.Height - 1) As Byte
        Dim TargetRect As New Rectangle(0, 0, 16, 16)

        For X As UShort = 1 To Level.Width
            For Y As UShort = 1 To Level.Height
                Dim CurTile As UShort = Level.Data(X - 1, Y - 1, Plane)
                If ShouldDrawTile(CurTile) Then
                    Dim CurTileImage As Bitmap = ViewState.GetTileImage(Plane, CurTile)
                    Dim SourceData As BitmapData = CurTileImage.LockBits(TargetRect, ImageLockMode.ReadOnly, PixelFormat.Format32bppPArgb)
                    For RowID As Integer = 0 To 15
                        ' The offset is pixel row (Y-1)*16+RowID times the target stride, plus
                        ' (X-1) tile widths of SourceData.Stride bytes, which is 64 for a 16-pixel
                        ' tile at 4 bytes per pixel. For a 10-tile-wide level the stride is 640,
                        ' so row 0 of tile X=3, Y=2 starts at 16*640 + 2*64 = 10368.
                        Marshal.Copy(SourceData.Scan0 + RowID * SourceData.Stride, CopyFrom, ((Y - 1) * 16 + RowID) * TargetData.Stride + (X - 1) * SourceData.Stride, SourceData.Stride)
                    Next
                    CurTileImage.UnlockBits(SourceData)
                End If
            Next
        Next

        Marshal.Copy(CopyFrom, 0, TargetData.Scan0, CopyFrom.Length)
        StaticImage.UnlockBits(TargetData)
        Rendered = True
    End Sub

    ''' <summary>
    ''' Updates the given tile in this viewer plane.
    ''' </summary>
    ''' <param name="X">The X-coordinate of the tile</param>
    ''' <param name="Y">The Y-coordinate of the tile</param>
    ''' <param name="NewTile">The new tile at that position</param>
    ''' <param name="OldTile">The old tile at that position</param>
    ''' <returns>A boolean indicating whether the tile was redrawn</returns>
    Public Function UpdateTile(ByVal X As UShort, ByVal Y As UShort, ByVal NewTile As UShort, ByVal OldTile As UShort) As Boolean Implements ILevelRenderPlane.UpdateTile
        ' Coordinates here are zero-based, unlike DrawTiles. The image is left untouched when the
        ' tile is unchanged or when this plane draws neither tile.
        If OldTile = NewTile Then Return False

        Dim NewDraw As Boolean = ShouldDrawTile(NewTile)
        Dim OldDraw As Boolean = ShouldDrawTile(OldTile)
        If NewDraw Or OldDraw Then
            'Copy the tile image into the bitmap overwriting the section that covers it.
            ' The whole image is locked: Mono's libgdiplus also writes a locked part back at (0,0)
            Dim BSrc As BitmapData = StaticImage.LockBits(New Rectangle(0, 0, StaticImage.Width, StaticImage.Height), ImageLockMode.ReadWrite, PixelFormat.Format32bppPArgb)
            ' When the new tile is filtered out this buffer stays all zeros, so the loop below
            ' blanks the old tile's cell to transparent.
            Dim CopyFrom(1024) As Byte
            If NewDraw Then
                Dim NImg As Bitmap = ViewState.GetTileImage(Plane, NewTile)
                Dim NSrc As BitmapData = NImg.LockBits(New Rectangle(0, 0, 16, 16), ImageLockMode.ReadOnly, System.Drawing.Imaging.PixelFormat.Format32bppPArgb)
                Marshal.Copy(NSrc.Scan0, CopyFrom, 0, NSrc.Stride * NSrc.Height)
                NImg.UnlockBits(NSrc)
            End If
            For I As Integer = 0 To 15
                ' Each of the 16 rows moves 64 bytes. With a stride of 640, row 0 of cell X=2, Y=1
                ' lands at 16*640 + 2*64 = 10368.
                Marshal.Copy(CopyFrom, I * 64, BSrc.Scan0 + (Y * 16 + I) * BSrc.Stride + X * 64, 64)
            Next
            StaticImage.UnlockBits(BSrc)

            UpdateTile = True
        Else
            Return False
        End If
    End Function

    Public Overridable Function ShouldDrawTile(ByVal Tile As UShort) As Boolean
        Return True
    End Function

    Public Sub SetRenderLevel(ByVal LevelWrapper As IAbiatharLevelWrapper) Implements ILevelRenderPlane.SetRenderLevel
        'Set the level being rendered. Necessary for proper display
        Level = LevelWrapper
        If StaticImage IsNot Nothing Then StaticImage.Dispose()
        ' Sizes a blank image for the new level; the tiles only appear once DrawTiles runs.
        StaticImage = New Bitmap(Level.Width * 16, Level.Height * 16, PixelFormat.Format32bppPArgb)
    End Sub

    ReadOnly Property LevelPlane As Byte Implements ILevelRenderPlane.LevelPlane
        Get
            Return Plane
        End Get
    End Property

    Public Overrides ReadOnly Property NeedsUpdate As Boolean
        Get
            ' DrawTiles sets Rendered and MarkDirty clears it, so each MarkDirty leads to one full
            ' redraw of the plane.
            Return Not Rendered
        End Get
    End Property

    Public Overrides Sub Render()
        DrawTiles()
    End Sub

    Public Overrides Sub MarkDirty()
        Rendered = False
    End Sub

    Public Overrides ReadOnly Property RenderNow As Boolean
        Get
            ' The plane renders only while its entry in the shared PlaneStates is below 2.
            Return State.PlaneStates(Plane) < 2
        End Get
    End Property

    Public Overrides Sub SetStateAccessor(State As IAbiatharState)
        MyBase.SetStateAccessor(State)
        ' The base class keeps the state; the view state is cached here because DrawTiles and
        ' UpdateTile get tile images from it.
        ViewState = State.ViewState
    End Sub
End Class


Public Class LimitedTileRenderPlane
    Inherits TileRenderPlane

    ''' <summary>
    ''' Decides per tile ID whether this plane draws it; both DrawTiles and UpdateTile consult it
    ''' through ShouldDrawTile.
    ''' </summary>
    Dim TileAcceptor As Func(Of UShort, Boolean)
    Dim OKer As Func(Of Boolean)

    Public Sub New(ByVal Name As String, ByVal AcceptTile As Func(Of UShort, Boolean), ByVal SecRenderOK As Func(Of Boolean), ByVal RenderPlane As Byte)
        MyBase.New(Name, RenderPlane)
        TileAcceptor = AcceptTile
        OKer = SecRenderOK
    End Sub

    Public Overrides Function ShouldDrawTile(ByVal Tile As UShort) As Boolean
        Return TileAcceptor(Tile)
    End Function

    Public Overrides ReadOnly Property RenderNow As Boolean
        Get
            ' Both the base check and the extra delegate must pass. Because And does not
            ' short-circuit, OKer is invoked even when the base check has already failed.
            Return MyBase.RenderNow And OKer.Invoke
        End Get
    End Property
End Class
