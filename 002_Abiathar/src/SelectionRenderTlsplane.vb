' Draws a rectangular selection over the tileset view in the configured selection color. A caller
' sets the public Rectangle in tile units and Visible, and RenderEphemeral converts it to pixels
' on each repaint. SetStateAccessor must run before RenderNow, which reads State.FastMode.
' Selected-tile notifications and view-setting changes are ignored, so only the Rectangle field
' determines what is drawn.
Imports Abiathar.Interop

Public Class SelectionRenderTlsplane
    Implements ITilesetRenderPlane

    Private CurSet As IAbiatharTilesetViewWrapper
    Private State As IAbiatharState
    Private Color As Color

    Public Visible As Boolean = False
    ''' <summary>
    ''' The rectangle is in tile units. For example, (2,1,3,2) at PPT 16 with zero offsets fills a
    ''' 48x32 pixel area starting at pixel (32,16).
    ''' </summary>
    Public Rectangle As Rectangle


    Public Sub SetRenderPalette(ByVal Palette As IAbiatharTilesetViewWrapper) Implements ITilesetRenderPlane.SetRenderPalette
        CurSet = Palette
    End Sub

    Public ReadOnly Property TilePlane() As Tileset Implements ITilesetRenderPlane.TilePlane
        Get
            Return CType(255, Tileset)
        End Get
    End Property

    Sub TileViewSettingsChanged() Implements ITilesetRenderPlane.TileViewSettingsChanged
        ' Never needs to be rendered.
    End Sub
    Sub UpdateSelectedTile(Plane As Byte, NewSel As UShort) Implements ITilesetRenderPlane.UpdateSelectedTile
        ' Not interested in what it's selected.
    End Sub

    Public Sub RenderEphemeral(ByVal G As System.Drawing.Graphics, ByVal PPT As Integer, ByVal XOffset As Integer, ByVal YOffset As Integer) Implements ITilesetRenderPlane.RenderEphemeral

        Using DrawBrush As New SolidBrush(Color)
            ' Offsets are added to the corner in tiles before scaling. Width and height are only
            ' scaled, so zoom changes the size while scrolling does not.
            G.FillRectangle(DrawBrush, New Rectangle((Rectangle.Left + XOffset) * PPT, (Rectangle.Top + YOffset) * PPT, Rectangle.Width * PPT, Rectangle.Height * PPT))
        End Using

    End Sub
    Public ReadOnly Property ConsiderOffset() As Boolean Implements ITilesetRenderPlane.ConsiderOffset
        Get
            Return True
        End Get
    End Property
    ReadOnly Property HasTileinfo(ByVal Plane As Byte) As Boolean Implements ITilesetRenderPlane.HasTileinfo
        Get
            Return False
        End Get
    End Property
    ReadOnly Property Image() As System.Drawing.Bitmap Implements ITilesetRenderPlane.Image
        Get
            Return Nothing ' Render plane does not maintain a representative image.
        End Get
    End Property
    ReadOnly Property IsEphemeral() As Boolean Implements ITilesetRenderPlane.IsEphemeral
        Get
            Return True
        End Get
    End Property
    Public Sub MarkDirty() Implements ITilesetRenderPlane.MarkDirty
    End Sub
    ReadOnly Property NeedsUpdate() As Boolean Implements ITilesetRenderPlane.NeedsUpdate
        Get
            Return False
        End Get
    End Property
    ReadOnly Property PlaneName() As String Implements ITilesetRenderPlane.PlaneName
        Get
            Return "Abiathar:Selection"
        End Get
    End Property
    Public Sub Render() Implements ITilesetRenderPlane.Render
    End Sub
    ReadOnly Property RenderNow() As Boolean Implements ITilesetRenderPlane.RenderNow
        Get
            ' And does not short-circuit, so State must be set even while Visible is False.
            Return Visible And Not State.FastMode
        End Get
    End Property
    Public Sub SetStateAccessor(State As IAbiatharState) Implements ITilesetRenderPlane.SetStateAccessor
        ' The color is read from configuration here, when the state accessor is supplied.
        Color = System.Drawing.Color.FromArgb(CType(State.ViewState.Config, AbiatharCoreConfig).Colors.Selection)
        Me.State = State
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The brush is created and disposed inside each draw, so disposing only drops
                ' these references.
                Me.CurSet = Nothing
                Me.State = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
