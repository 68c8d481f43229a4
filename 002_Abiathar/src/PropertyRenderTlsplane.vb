''' <summary>
''' Draws tile property overlays only while Main.ShowTileinfo is set, and reports tileinfo for plane
''' 1 only. Each tile's overlay is picked from its foreground property and the view config. A
''' per-tile overlay is placed ahead of it when the property render plane needs one.
''' </summary>
Public Class PropertyRenderTlsplane : Inherits PaletteRenderTlsplane

    Sub New(ByVal Name As String)
        MyBase.New(Name)
    End Sub

    Public Overrides Function TileImages(ByVal Plane As Byte, ByVal Tile As UShort) As Bitmap()

        Dim Overlay = PropertyRenderPlane.GetCacheOverlay(State.TileinfoAccessor.ForegroundTileProp(Tile), State.ViewState.Config)
        If PropertyRenderPlane.NeedsPerTileOverlay Then Return {PropertyRenderPlane.GetTileCacheOverlay(Tile, State), Overlay}

        Return {Overlay}
    End Function

    Public Overrides ReadOnly Property RenderNow() As Boolean
        Get
            Return MyBase.RenderNow And Main.ShowTileinfo
        End Get
    End Property

    Default Public Overrides ReadOnly Property HasTileinfo(ByVal Plane As Byte) As Boolean
        Get
            Return Plane = 1
        End Get
    End Property
End Class
