''' <summary>
''' A palette tool that copies the ID of the clicked tile into one of the state's selected-tile
''' slots. It then notifies the state about that slot and rerenders the viewer and the
''' selected-tiles display.
''' </summary>
Public Class TileGetterTlstool
    Inherits StandardAbiatharTilesetTool

    Public Sub New()
        MyBase.New(True, False, False, False)
    End Sub

    Public Overrides Sub TileClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        Dim TileID As UShort? = CurPalette.TileIDAt(X, Y)
        ' A click that TileIDAt maps to no tile leaves the selection and views unchanged.
        If TileID Is Nothing Then Return

        Dim index As Byte
        If CurPalette.Includes(1) Then
            If CurPalette.Includes(2) Then
                ' When the palette includes both 1 and 2, the button picks the slot: a left click
                ' writes slot 1 and a right click writes slot 2.
                index = IIf(RightClick, 2, 1)
                Response.SelTiles(index) = TileID
            Else
                ' If the palette includes 1 but not 2, both buttons write slot 1.
                Response.SelTiles(1) = TileID
                index = 1
            End If
        Else
            ' A palette that does not include 1 writes the slot numbered by its own ID.
            Response.SelTiles(CurPalette.ID) = TileID
            index = CurPalette.ID
        End If

        ' The index always matches the slot written above, so only that slot is reported as
        ' changed.
        Response.NotifySelTileChange(index)
        Response.ViewState.RerenderViewer()
        Response.ViewState.RerenderSelTiles()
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
            Return New Interop.ToolShortcutKeys(Keys.Escape, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "Esc"
        End Get
    End Property
End Class
