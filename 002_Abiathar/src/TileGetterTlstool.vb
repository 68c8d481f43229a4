''' <summary>
''' Picks a tile from the tileset palette and places it in the selected-tile slot. Left and right
''' clicks behave the same. After the slot changes, the plane is notified and the viewer and
''' selected-tile display are re-rendered.
''' </summary>
Public Class TileGetterTlstool
    Inherits StandardAbiatharTilesetTool

    Public Sub New()
        MyBase.New(True, False, False, False)
    End Sub

    Public Overrides Sub TileClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        ' TileIDAt gives no value where the palette has no tile, and such clicks are ignored.
        Dim Tile As UShort? = CurPalette.TileIDAt(X, Y)
        If Tile.HasValue Then
            Dim planeToNotify As Byte
            ' A palette that includes plane 1 always fills the plane 1 slot. Otherwise the
            ' palette's own ID chooses the plane.
            If CurPalette.Includes(1) Then
                Response.SelTiles(1) = Tile.Value
                planeToNotify = 1
            Else
                Response.SelTiles(CurPalette.ID) = Tile.Value
                planeToNotify = CurPalette.ID
            End If
            Response.NotifySelTileChange(planeToNotify)
            Response.ViewState.RerenderViewer()
            Response.ViewState.RerenderSelTiles()
        End If
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.TlstoolPicker
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Tile Picker"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Windows.Forms.Keys.OemPipe, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "\"
        End Get
    End Property

    Public Overrides Sub StartUse(ByVal Palette As Interop.IAbiatharTilesetViewWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Palette, Response)
        Response.ViewState.SetContextHelpText("Click a tile to select it, placing it in the selected tile bay for this plane.", True)
    End Sub
End Class
