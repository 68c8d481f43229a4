' Draws a preview of tile data about to be pasted as an overlay on the level view, either
' translucent or opaque. A caller fills Stamp with tile planes, sets ULCorner and Visible, and
' then calls RenderCacheStamp to build the CacheStamp bitmap at 16 pixels per tile. SetActiveOnly
' may be called just before that rebuild. On each repaint, RenderEphemeral scales that bitmap to
' the current zoom. SetStateAccessor must run before RenderCacheStamp or RenderNow, because both
' read State. Tile updates are ignored, so the preview changes only when the cache is rebuilt.
Imports Abiathar.Interop

Public Class PastePreviewRenderPlane
    Implements ILevelRenderPlane


    ''' <summary>
    ''' These are the tile coordinates of the stamp's upper-left corner. A negative X, which is the
    ''' initial value, stops RenderEphemeral from drawing.
    ''' </summary>
    Public ULCorner As New Point(-1, -1)
    Public Visible As Boolean = False
    Public CurLevel As IAbiatharLevelWrapper
    Public CacheStamp As Bitmap
    ''' <summary>
    ''' Holds one array per plane, indexed (x, y). A Nothing entry means that plane is absent.
    ''' RenderCacheStamp reads indexes 0 to 2, so the outer array needs at least three entries.
    ''' </summary>
    Public Stamp()(,) As UShort
    Public UseOpaque As Boolean
    Private State As IAbiatharState
    ''' <summary>
    ''' This is a one-shot flag. SetActiveOnly sets it, and every completed RenderCacheStamp that
    ''' builds a bitmap clears it.
    ''' </summary>
    Private OnlyActivePlanes As Boolean

    Public ReadOnly Property LevelPlane() As Byte Implements ILevelRenderPlane.LevelPlane
        Get
            Return 255
        End Get
    End Property

    Public Sub SetRenderLevel(Level As IAbiatharLevelWrapper) Implements ILevelRenderPlane.SetRenderLevel
        CurLevel = Level
    End Sub
    Public Function UpdateTile(ByVal X As UShort, ByVal Y As UShort, ByVal NewTile As UShort, ByVal OldTile As UShort) As Boolean Implements ILevelRenderPlane.UpdateTile
        Return False ' Ignores tile updates, intended to be rendered on-demand.
    End Function


    Public Sub RenderEphemeral(ByVal G As System.Drawing.Graphics, ByVal PPT As Integer, ByVal XOffset As Integer, ByVal YOffset As Integer) Implements ILevelRenderPlane.RenderEphemeral


        If CacheStamp Is Nothing Then Return
        If ULCorner.X < 0 Then Return

        ' Scales from the 16-pixel cache to the current zoom. For example, at PPT 32 the factor is
        ' 2, so a 3x2-tile stamp cached at 48x32 pixels is drawn at 96x64.
        Dim subf As Double = PPT / 16
        ' The offsets are added in tile units before multiplying by PPT, so the destination origin
        ' is (corner + offset) * PPT pixels.
        G.DrawImage(CacheStamp, New Rectangle((ULCorner.X + XOffset) * PPT, (ULCorner.Y + YOffset) * PPT, CInt(CacheStamp.Width * subf), CInt(CacheStamp.Height * subf)), New Rectangle(0, 0, CacheStamp.Width, CacheStamp.Height), GraphicsUnit.Pixel)
    End Sub

    Public Sub RenderCacheStamp()
        Dim hasRendered As Boolean = False

        ' The old bitmap is released first. If no plane is present, CacheStamp ends up Nothing and
        ' RenderEphemeral draws nothing.
        If CacheStamp IsNot Nothing Then
            CacheStamp.Dispose()
        End If

        Dim stampWidth As UShort
        Dim stampHeight As UShort

        If Stamp IsNot Nothing Then
            'For each plane in the array
            For I As Integer = 0 To 2
                'Get the dimensions of the first non-null plane in the array.
                If Stamp(I) IsNot Nothing Then
                    ' Size comes from the first non-null plane only. The later loops index every
                    ' other present plane with these bounds, so those planes must be at least this
                    ' large.
                    stampWidth = CUShort(Stamp(I).GetLength(0))
                    stampHeight = CUShort(Stamp(I).GetLength(1))
                    ' The cache holds 16 pixels per tile in premultiplied ARGB, so the alpha pass
                    ' below can fade it.
                    CacheStamp = New Bitmap(stampWidth * 16, stampHeight * 16, Imaging.PixelFormat.Format32bppPArgb)
                    hasRendered = True
                    Exit For
                End If
            Next
        End If

        If Not hasRendered Then
            CacheStamp = Nothing
            Exit Sub
        End If


        'This stage, render the three data planes into the cache stamp
        Dim dVS As IViewState = State.ViewState

        Using g1 As Graphics = Graphics.FromImage(CacheStamp)
            For plane As Integer = 0 To 2
                If Stamp(plane) IsNot Nothing Then
                    ' When only active planes are wanted, any plane whose PlaneStates entry is
                    ' nonzero is left out of the cache.
                    If OnlyActivePlanes AndAlso State.PlaneStates(plane) <> 0 Then Continue For

                    For y As Integer = 1 To stampHeight
                        For x As Integer = 1 To stampWidth
                            'skip transparency tiles on render, none at this location anyway
                            If plane > 0 AndAlso Stamp(plane)(x - 1, y - 1) = 0 Then Continue For

                            ' Plane 0 is drawn even for tile 0, so it forms the base that the
                            ' later planes are painted over, in plane order.
                            g1.DrawImage(dVS.GetTileImage(CByte(plane), Me.Stamp(plane)(x - 1, y - 1)), New Rectangle(((x - 1) * 16), ((y - 1) * 16), 16, 16), 0, 0, 16, 16, GraphicsUnit.Pixel)

                        Next
                    Next
                End If
            Next
        End Using

        ' The image is copied through a ColorMatrix whose Matrix33 scales alpha to 60%. For
        ' example, a fully opaque pixel with alpha 255 becomes about 153.
        If Not UseOpaque Then
            Dim dBM As New Bitmap(CacheStamp.Width, CacheStamp.Height, Imaging.PixelFormat.Format32bppPArgb)

            Using g1 As Graphics = Graphics.FromImage(dBM)
                Using imageAtrib As New System.Drawing.Imaging.ImageAttributes
                    Dim mtx As New System.Drawing.Imaging.ColorMatrix()
                    mtx.Matrix33 = 0.6F
                    imageAtrib.SetColorMatrix(mtx)
                    g1.DrawImage(CacheStamp, New Rectangle(0, 0, CacheStamp.Width, CacheStamp.Height), 0, 0, CacheStamp.Width, CacheStamp.Height, GraphicsUnit.Pixel, imageAtrib)
                End Using
            End Using

            ' The unfaded bitmap is disposed only after it has been copied into dBM, which then
            ' replaces it.
            CacheStamp.Dispose()
            CacheStamp = dBM
        End If

        ' The active-only request applies to this one rebuild.
        OnlyActivePlanes = False

    End Sub

    Public Sub SetActiveOnly()
        OnlyActivePlanes = True
    End Sub
    Public ReadOnly Property ConsiderOffset() As Boolean Implements ILevelRenderPlane.ConsiderOffset
        Get
            Return True
        End Get
    End Property
    ReadOnly Property HasTileinfo(ByVal Plane As Byte) As Boolean Implements ILevelRenderPlane.HasTileinfo
        Get
            Return False
        End Get
    End Property
    ReadOnly Property Image() As System.Drawing.Bitmap Implements ILevelRenderPlane.Image
        Get
            Return Nothing ' Render plane does not maintain a representative image.
        End Get
    End Property
    ReadOnly Property IsEphemeral() As Boolean Implements ILevelRenderPlane.IsEphemeral
        Get
            Return True
        End Get
    End Property
    Public Sub MarkDirty() Implements ILevelRenderPlane.MarkDirty
    End Sub
    ReadOnly Property NeedsUpdate() As Boolean Implements ILevelRenderPlane.NeedsUpdate
        Get
            Return False
        End Get
    End Property
    ReadOnly Property PlaneName() As String Implements ILevelRenderPlane.PlaneName
        Get
            Return "Abiathar:PastePreview"
        End Get
    End Property
    Public Sub Render() Implements ILevelRenderPlane.Render
    End Sub
    ReadOnly Property RenderNow() As Boolean Implements ILevelRenderPlane.RenderNow
        Get
            ' The preview is hidden in fast mode and while Ctrl is held. And does not
            ' short-circuit, so State must be set even when Visible is False.
            Return Visible And Not State.FastMode And (Control.ModifierKeys And Keys.Control) = 0
        End Get
    End Property
    Public Sub SetStateAccessor(State As IAbiatharState) Implements ILevelRenderPlane.SetStateAccessor
        Me.State = State
        ' The opaque setting is read from configuration here, when the state accessor is supplied.
        Me.UseOpaque = CType(State.ViewState.Config, AbiatharCoreConfig).OpaquePastePreview
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The cached bitmap is the only disposable resource this plane owns.
                If Me.CacheStamp IsNot Nothing Then
                    Me.CacheStamp.Dispose()
                    Me.CacheStamp = Nothing
                End If
                Me.CurLevel = Nothing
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
