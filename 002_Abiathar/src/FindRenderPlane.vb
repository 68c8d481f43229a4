Imports Abiathar.Interop

''' <summary>
''' Find highlight: marks every tile of the level that equals the selected tile of an active plane
''' </summary>
Public Class FindRenderPlane
    Implements ILevelRenderPlane

    ''' <summary>
    ''' Set by SetStateAccessor. Matches and RenderEphemeral read the selected tiles, plane states
    ''' and configuration through it, so it must be set before the first draw.
    ''' </summary>
    Private State As IAbiatharState
    Private Level As IAbiatharLevelWrapper
    ''' <summary>
    ''' Level coordinates, in tiles, of each matching tile. As a set, TileUpdate can add or drop one
    ''' point without creating duplicates.
    ''' </summary>
    Private ReadOnly Found As New HashSet(Of Point)
    ''' <summary>The highlight colour; the find pulse swaps it</summary>
    Public Brush As SolidBrush
    ''' <summary>False until FullUpdate has looked at the whole level</summary>
    Public Initialized As Boolean

    ''' <summary>
    ''' A tile matches when, on any plane whose state is 0, it equals that plane's selected tile.
    ''' For example, with background selected as 5 and plane 0 in state 0, every tile whose
    ''' background is 5 matches, whatever its other planes hold.
    ''' </summary>
    Private Function Matches(ByVal X As Integer, ByVal Y As Integer) As Boolean
        For Plane = 0 To 2
            If State.PlaneStates(Plane) = 0 AndAlso Level.Data(X, Y, Plane) = State.SelTiles(Plane) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds the set from scratch by checking every one of Width × Height tiles, so its cost
    ''' grows with the level's size.
    ''' </summary>
    Public Sub FullUpdate()
        Found.Clear()
        For X = 0 To Level.Width - 1
            For Y = 0 To Level.Height - 1
                If Matches(X, Y) Then Found.Add(New Point(X, Y))
            Next
        Next
        Initialized = True
    End Sub

    Public Sub TileUpdate(ByVal X As Integer, ByVal Y As Integer)
        ' Keeps the set in step with one edited tile: a tile that no longer matches is removed.
        If Matches(X, Y) Then Found.Add(New Point(X, Y)) Else Found.Remove(New Point(X, Y))
    End Sub

    Public Sub RenderEphemeral(ByVal G As Graphics, ByVal PPT As Integer, ByVal XOffset As Integer, ByVal YOffset As Integer) Implements ILevelRenderPlane.RenderEphemeral
        ' The first draw after SetRenderLevel, or after RefreshFindPlane clears Initialized,
        ' rescans the whole level.
        If Not Initialized Then FullUpdate()
        ' With FindHighlightTranslucent set, whole tiles are filled with the brush; otherwise each
        ' gets a 2-pixel outline in the brush's colour.
        Dim FullTile As Boolean = CType(State.ViewState.Config, AbiatharCoreConfig).FindHighlightTranslucent
        Using Outline As New Pen(Brush.Color, 2)
            For Each P In Found
                ' Offsets are in tiles: with PPT 32 and XOffset -3, tile X 5 is drawn at (5 - 3) *
                ' 32 = 64 pixels.
                Dim Target As New Rectangle((P.X + XOffset) * PPT, (P.Y + YOffset) * PPT, PPT, PPT)
                If FullTile Then G.FillRectangle(Brush, Target) Else G.DrawRectangle(Outline, Target)
            Next
        End Using
    End Sub

    Public Sub SetStateAccessor(ByVal State As IAbiatharState) Implements ILevelRenderPlane.SetStateAccessor
        Me.State = State
        ' The brush comes from the configured find colour only when none exists yet, so a later
        ' state keeps the current brush.
        If Brush Is Nothing Then Brush = New SolidBrush(Color.FromArgb(CType(State.ViewState.Config, AbiatharCoreConfig).Colors.Find))
    End Sub

    Public Sub SetRenderLevel(ByVal Level As IAbiatharLevelWrapper) Implements ILevelRenderPlane.SetRenderLevel
        Me.Level = Level
        ' A new level makes the found set stale; it is rebuilt on the next draw.
        Initialized = False
    End Sub

    Public Function UpdateTile(ByVal X As UShort, ByVal Y As UShort, ByVal NewTile As UShort, ByVal OldTile As UShort) As Boolean Implements ILevelRenderPlane.UpdateTile
        ' Before the first full scan, edits are skipped, because that scan will see them anyway.
        If Initialized Then TileUpdate(X, Y)
        Return False
    End Function

    Public ReadOnly Property LevelPlane As Byte Implements ILevelRenderPlane.LevelPlane
        Get
            Return 255
        End Get
    End Property

    Public ReadOnly Property RenderNow As Boolean Implements ILevelRenderPlane.RenderNow
        Get
            ' Drawn only while Main's find highlight is switched on.
            Return Main.ShowFindHighlight
        End Get
    End Property

    Public ReadOnly Property IsEphemeral As Boolean Implements ILevelRenderPlane.IsEphemeral
        Get
            ' DrawPlane calls RenderEphemeral for this plane on each paint instead of scaling
            ' Image, which is Nothing here.
            Return True
        End Get
    End Property

    Public ReadOnly Property Image As Bitmap Implements ILevelRenderPlane.Image
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property ConsiderOffset As Boolean Implements ILevelRenderPlane.ConsiderOffset
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property PlaneName As String Implements ILevelRenderPlane.PlaneName
        Get
            Return "Abiathar:Find"
        End Get
    End Property

    Public ReadOnly Property NeedsUpdate As Boolean Implements ILevelRenderPlane.NeedsUpdate
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property HasTileinfo(ByVal Plane As Byte) As Boolean Implements ILevelRenderPlane.HasTileinfo
        Get
            Return False
        End Get
    End Property

    Public Sub Render() Implements ILevelRenderPlane.Render
    End Sub

    ''' <summary>
    ''' Empty, so a full Repaint does not rescan the level; RefreshFindPlane is what forces a new
    ''' scan.
    ''' </summary>
    Public Sub MarkDirty() Implements ILevelRenderPlane.MarkDirty
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Brush IsNot Nothing Then Brush.Dispose()
    End Sub
End Class
