''' <summary>
''' Copies a palette tile into a selected-tile slot and is bound to Esc. TileClick looks up the tile
''' at the clicked cell and returns if there is none. If the palette includes slots 1 and 2, a right
''' click fills slot 2 and a left click fills slot 1. If only slot 1 is included, any click fills
''' slot 1. Otherwise the slot numbered by the palette ID is filled. That slot number is passed to
''' NotifySelTileChange, and then the viewer and the selected-tile display are rerendered.
''' </summary>
Public Class TileGetterTlstool
    Inherits StandardAbiatharTilesetTool

    Public Sub New()
        MyBase.New(True, False, False, False)
    End Sub

    Public Overrides Sub TileClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        Dim Tile = CurPalette.TileIDAt(X, Y)
        If Not Tile.HasValue Then Exit Sub
        Dim SelID As Byte 'To transmit to the selected tile dealie notify
        If CurPalette.Includes(1) Then
            If CurPalette.Includes(2) Then
                Response.SelTiles(IIf(RightClick, 2, 1)) = Tile
                SelID = CByte(IIf(RightClick, 2, 1))
            Else
                Response.SelTiles(1) = Tile
                SelID = 1
            End If
        Else
            Response.SelTiles(CByte(CurPalette.ID)) = Tile
            SelID = CurPalette.ID
        End If
        Response.NotifySelTileChange(SelID)
        Response.ViewState.RerenderViewer()
        Response.ViewState.RerenderSelTiles()
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.TlstoolPicker
        End Get
    End Property

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Tile Picker"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.Escape, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "Esc"
        End Get
    End Property
End Class
