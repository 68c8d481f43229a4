' Draws crosshair lines on a tileset view to mark the selected tile for that view's plane. The
' host gives this plane its view wrapper through SetRenderPalette and its state through
' SetStateAccessor. Both must be set before RenderEphemeral runs, because it reads the view size,
' the selection in state and the configured crosshair color. The plane is ephemeral and has no
' bitmap, so most interface members do nothing or return constants. RenderNow decides whether any
' drawing happens.
Option Strict On
Option Explicit On

Imports Abiathar.Interop
Imports System.Runtime.InteropServices

Public Class SelectedTileRenderTlsplane
    Implements ITilesetRenderPlane

    ''' <summary>
    ''' Copied from the wrapper in SetRenderPalette; it picks which selection slot is drawn and is
    ''' returned by TilePlane.
    ''' </summary>
    Private PlaneID As Tileset
    Private RenderPlane As IAbiatharTilesetViewWrapper
    Private State As IAbiatharState
    ''' <summary>
    ''' Only hides the crosshair when the always-show setting is off; HighlightCurTile must be on in
    ''' either case.
    ''' </summary>
    Public Visible As Boolean = True

    Public Sub SetRenderPalette(ByVal Palette As IAbiatharTilesetViewWrapper) Implements ITilesetRenderPlane.SetRenderPalette
        RenderPlane = Palette
        PlaneID = Palette.ID
    End Sub

    Public ReadOnly Property TilePlane() As Tileset Implements ITilesetRenderPlane.TilePlane
        Get
            Return PlaneID
        End Get
    End Property

    Public Sub TileViewSettingsChanged() Implements ITilesetRenderPlane.TileViewSettingsChanged
    End Sub

    Public Sub UpdateSelectedTile(ByVal Plane As Byte, ByVal NewSel As UShort) Implements ITilesetRenderPlane.UpdateSelectedTile
    End Sub

    Public Sub RenderEphemeral(ByVal G As System.Drawing.Graphics, ByVal PPT As Integer, ByVal XOffset As Integer, ByVal YOffset As Integer) Implements ITilesetRenderPlane.RenderEphemeral
        ' Width and Height are in tiles and are multiplied by PPT to get pixel extents.
        Dim Width = RenderPlane.Width
        Dim Height = RenderPlane.Height
        Dim CrosshairColor = System.Drawing.Color.FromArgb(CType(State.ViewState.Config, AbiatharCoreConfig).Colors.TileCrosshair)
        ' Item1 is True for a vertical line, Item2 is its pixel coordinate and Item3 its color.
        Dim Lines As New List(Of Tuple(Of Boolean, Integer, System.Drawing.Color))
        Dim CopySelRectToTuple = Sub(Color As System.Drawing.Color, Plane As Byte)
                                     ' If TilePos gives no position for the selected tile, no
                                     ' lines are queued and nothing is drawn.
                                     Dim SelRect = RenderPlane.TilePos(State.SelTiles(Plane))
                                     If Not SelRect.HasValue Then Exit Sub
                                     ' Two horizontal lines go at the top and bottom edges of the
                                     ' cell, shifted by YOffset. For example, with PPT 16, Y 3 and
                                     ' YOffset -1 they fall at 32 and 48.
                                     Lines.Add(Tuple.Create(False, (SelRect.Value.Y + YOffset) * PPT, Color))
                                     Lines.Add(Tuple.Create(False, (SelRect.Value.Y + 1 + YOffset) * PPT, Color))
                                     ' Two vertical lines go at the left and right edges of the
                                     ' cell, computed from X and PPT alone.
                                     Lines.Add(Tuple.Create(True, SelRect.Value.X * PPT, Color))
                                     Lines.Add(Tuple.Create(True, (SelRect.Value.X + 1) * PPT, Color))
                                 End Sub
        ' The combined palette shows the selection stored in slot 1, not one under its own
        ' ID.
        If PlaneID = Abiathar.Interop.Tileset.ForegroundInfo Then
            CopySelRectToTuple(CrosshairColor, CByte(&H1))
        Else
            ' Every other plane reads the selection stored under its own Tileset value.
            CopySelRectToTuple(CrosshairColor, CByte(PlaneID))
        End If

        For Each Line In Lines
            ' A 2-pixel pen is created and disposed for each line.
            Using Pen = New System.Drawing.Pen(Line.Item3, 2)
                If Line.Item1 Then 'Vert
                    ' A vertical line spans the view's full height, shifted by the same YOffset as
                    ' the horizontal lines.
                    G.DrawLine(Pen, New Point(Line.Item2, YOffset * PPT), New Point(Line.Item2, (Height + YOffset) * PPT))
                Else
                    ' A horizontal line spans from x 0 to the view's full pixel width.
                    G.DrawLine(Pen, New Point(0, Line.Item2), New Point(Width * PPT, Line.Item2))
                End If
            End Using
        Next
    End Sub

    Public ReadOnly Property ConsiderOffset() As Boolean Implements ITilesetRenderPlane.ConsiderOffset
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property HasTileinfo(ByVal Plane As Byte) As Boolean Implements ITilesetRenderPlane.HasTileinfo
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property Image() As Bitmap Implements ITilesetRenderPlane.Image
        Get
            ' There is no cached bitmap; all output comes from RenderEphemeral.
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property IsEphemeral() As Boolean Implements ITilesetRenderPlane.IsEphemeral
        Get
            Return True
        End Get
    End Property

    Public Sub MarkDirty() Implements ITilesetRenderPlane.MarkDirty
    End Sub

    Public ReadOnly Property NeedsUpdate() As Boolean Implements ITilesetRenderPlane.NeedsUpdate
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property PlaneName() As String Implements ITilesetRenderPlane.PlaneName
        Get
            Return "Abiathar:SelTile"
        End Get
    End Property

    Public Sub Render() Implements ITilesetRenderPlane.Render
    End Sub

    Public ReadOnly Property RenderNow() As Boolean Implements ITilesetRenderPlane.RenderNow
        Get
            ' Both flags come from Main, so toggling either one changes drawing without notifying
            ' this plane.
            Return Main.HighlightCurTile And (Visible Or Main.GeneralConfig.AlwaysShowTlsCrosshairs)
        End Get
    End Property

    Public Sub SetStateAccessor(ByVal State As IAbiatharState) Implements ITilesetRenderPlane.SetStateAccessor
        Me.State = State
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The guard makes a second Dispose call do nothing; only an explicit call releases the
        ' wrapper and state references.
        If Not Me.disposedValue Then
            If disposing Then
                RenderPlane = Nothing
                State = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
