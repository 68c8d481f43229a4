' Picks a tile from the palette into the selected tile bay: a click on a real tile sets
' Response.SelTiles for one plane, notifies that plane's change and re-renders the viewer and the
' selected-tile display.
Imports Abiathar.Interop

Public Class TileGetterTlstool : Inherits StandardAbiatharTilesetTool
    Public Sub New()
        MyBase.New(True, False, False, False)
    End Sub
    Public Overrides Sub TileClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Abiathar.Interop.IAbiatharState)
        Dim MaybeTileID = Me.CurPalette.TileIDAt(X, Y)
        ' Clicks on palette spots with no tile do nothing.
        If MaybeTileID.HasValue Then
            Dim TileID = MaybeTileID.Value
            'Get the value and update the palette and screen.
            Dim relevantplane As Byte
            ' A palette that includes plane 1 always writes to plane 1, even if it covers another
            ' plane too; otherwise the palette's own ID is used as the plane index.
            If Me.CurPalette.Includes(1) Then
                'Set the front to match.
                Response.SelTiles(1) = TileID
                relevantplane = 1
            Else
                Response.SelTiles(Me.CurPalette.ID) = TileID
                relevantplane = Me.CurPalette.ID
            End If
            Response.NotifySelTileChange(relevantplane)
            Response.ViewState.RerenderViewer()
            Response.ViewState.RerenderSelTiles()
        End If
    End Sub
    Public Overrides ReadOnly Property Icon() As Image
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
            Return New ToolShortcutKeys(Keys.OemPipe, False, False, False)
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "\"
        End Get
    End Property
    Public Overrides Sub StartUse(ByVal Palette As Interop.IAbiatharTilesetViewWrapper, Response As IAbiatharState)
        MyBase.StartUse(Palette, Response)
        Response.ViewState.SetContextHelpText("Click a tile to select it, placing it in the selected tile bay for this plane.", True)
    End Sub
End Class
