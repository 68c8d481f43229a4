' Draws the current level selection as a filled overlay in the configured selection color. The
' selection can be a rectangle, a circle or an explicit point set. Setting the write-only
' Rectangle, Circle or PointSet property stores that shape and switches Mode, so the last one set
' is what renders. Clear goes back to an empty rectangle. On each repaint, RenderEphemeral turns
' tile coordinates into pixels using PPT and the view offsets. SetStateAccessor supplies State and
' Color, and circle mode also needs SetRenderLevel for its bounds check.
Imports Abiathar.Interop

Public Class SelectionRenderPlane
    Implements ILevelRenderPlane

    Private State As IAbiatharState
    Private CurLevel As IAbiatharLevelWrapper

    Public Visible As Boolean
    Private Color As Color

    ''' <summary>
    ''' Mode 0 draws UseRectangle, mode 1 draws UseCircle, and mode 2 draws UsePointSet. Only the
    ''' field matching the current mode is read.
    ''' </summary>
    Private Mode As Byte
    Private UseRectangle As Rectangle
    ''' <summary>
    ''' Item1 is the center tile and Item2 is a tile on the edge. The radius is the distance between
    ''' them.
    ''' </summary>
    Private UseCircle As Tuple(Of Point, Point)
    Private UsePointSet As List(Of Point)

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

        Using DrawBrush As New SolidBrush(Color)
            Select Case Mode
                Case 0 'Display Rectangle
                    G.FillRectangle(DrawBrush, New Rectangle((UseRectangle.Left + XOffset) * PPT, (UseRectangle.Top + YOffset) * PPT, UseRectangle.Width * PPT, UseRectangle.Height * PPT))

                Case 1 'Display Circle
                    ' For example, center (5,5) and edge (8,9) give a radius of sqrt(9+16) = 5.
                    Dim radius As Decimal = CDec(Math.Sqrt((UseCircle.Item2.X - UseCircle.Item1.X) ^ 2 + (UseCircle.Item2.Y - UseCircle.Item1.Y) ^ 2))
                    ' Columns run from ceil(cx - r) to floor(cx + r), which is 0 to 10 in the
                    ' example. Columns outside the level width are skipped.
                    For X As Decimal = Math.Ceiling(UseCircle.Item1.X - radius) To Math.Floor(UseCircle.Item1.X + radius)
                        If X >= 0 And X < CurLevel.Width Then
                            ' This is the half-height of the circle at column X, sqrt(r² - dx²).
                            ' At X = 8, dx is 3 and RangeY is 4, so rows 1 to 9 are filled.
                            Dim RangeY As Decimal = CDec(Math.Sqrt(radius ^ 2 - (UseCircle.Item1.X - X) ^ 2))
                            For Y As Decimal = Math.Ceiling(UseCircle.Item1.Y - RangeY) To Math.Floor(UseCircle.Item1.Y + RangeY)
                                ' Only circle mode clips to the level. Rectangle and point set
                                ' modes draw whatever coordinates they are given.
                                If Y >= 0 And Y < CurLevel.Height Then
                                    G.FillRectangle(DrawBrush, New Rectangle(CInt((X + XOffset) * PPT), CInt((Y + YOffset) * PPT), PPT, PPT))
                                End If
                            Next
                        End If
                    Next

                Case 2 'Display Point Set
                    ' Each point fills exactly one tile-sized square.
                    For Each Point As Point In UsePointSet
                        G.FillRectangle(DrawBrush, New Rectangle((Point.X + XOffset) * PPT, (Point.Y + YOffset) * PPT, PPT, PPT))
                    Next
            End Select
        End Using
    End Sub


    Public WriteOnly Property Rectangle() As System.Drawing.Rectangle
        Set(value As System.Drawing.Rectangle)
            UseRectangle = value
            Mode = 0
        End Set
    End Property

    Public WriteOnly Property Circle() As Tuple(Of Point, Point)
        Set(value As Tuple(Of Point, Point))
            UseCircle = value
            Mode = 1
        End Set
    End Property

    Public WriteOnly Property PointSet() As List(Of Point)
        Set(value As List(Of Point))
            UsePointSet = value
            Mode = 2
        End Set
    End Property

    ''' <summary>
    ''' Nothing gives an all-zero Rectangle, so mode 0 then fills a zero-size area and nothing
    ''' shows.
    ''' </summary>
    Public Sub Clear()
        Mode = 0
        UseRectangle = Nothing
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
            Return "Abiathar:Selection"
        End Get
    End Property
    Public Sub Render() Implements ILevelRenderPlane.Render
    End Sub
    ReadOnly Property RenderNow() As Boolean Implements ILevelRenderPlane.RenderNow
        Get
            ' And does not short-circuit, so State must already be set even while Visible is
            ' False.
            Return Visible And Not State.FastMode
        End Get
    End Property
    Public Sub SetStateAccessor(State As IAbiatharState) Implements ILevelRenderPlane.SetStateAccessor
        Me.State = State
        ' The selection color is an ARGB integer from configuration, converted when the state
        ' accessor is supplied.
        Color = System.Drawing.Color.FromArgb(CType(State.ViewState.Config, AbiatharCoreConfig).Colors.Selection)

    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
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
