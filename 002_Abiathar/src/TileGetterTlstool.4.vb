' Tile picker for the tileset palette, bound to Esc. A click reads the tile ID under the cursor
' and stores it in a selected-tile slot, chosen from the palette's planes and the mouse button. It
' then notifies the state of which slot changed and redraws the viewer and the selected-tile
' display.
Imports Abiathar.Interop

Public Class TileGetterTlstool
    Inherits StandardAbiatharTilesetTool

    Public Sub New()
        MyBase.New(True, False, False, False)
    End Sub

    Public Overrides Sub TileClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        Dim TileID As UShort? = CurPalette.TileIDAt(X, Y)
        Dim SetButton As Byte
        ' A click that lands on no tile yields no ID, so nothing is stored or redrawn.
        If TileID.HasValue Then
            ' A palette covering both MainLeft and MainRight sends a left click to slot 1 and a
            ' right click to slot 2. One covering MainLeft alone uses slot 1 for either button.
            ' Any other palette uses its own ID as the slot. SetButton records the same slot so
            ' the notification names it.
            If CurPalette.Includes(Tileset.MainLeft) Then
                If CurPalette.Includes(Tileset.MainRight) Then
                    Response.SelTiles(IIf(RightClick, 2, 1)) = TileID
                    SetButton = IIf(RightClick, 2, 1)
                Else
                    Response.SelTiles(1) = TileID
                    SetButton = 1
                End If
            Else
                Response.SelTiles(CurPalette.ID) = TileID
                SetButton = CurPalette.ID
            End If
            Response.NotifySelTileChange(SetButton)
            Response.ViewState.RerenderViewer()
            Response.ViewState.RerenderSelTiles()
        End If
    End Sub

    Public Overloads Overrides ReadOnly Property Icon() As System.Drawing.Image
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
            Return New ToolShortcutKeys(System.Windows.Forms.Keys.Escape, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "Esc"
        End Get
    End Property
End Class
