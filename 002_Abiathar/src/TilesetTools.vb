''' <summary>
''' Defines two tileset palette tools. The tile picker turns a palette click into the selected tile
''' for a plane, then notifies the state and rerenders the viewer and the selected-tile display. The
''' copier sets up plane selection and a mouse position overlay when it starts.
''' </summary>
Public Class TileGetterTlstool
    Inherits StandardAbiatharTilesetTool

    Public Sub New()
        MyBase.New(True, False, False, False)
    End Sub

    Public Overrides Sub TileClick(ByVal X As UInt16, ByVal Y As UInt16, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        ' Clicks that fall outside any tile return no ID and are ignored.
        Dim Tile = CurPalette.TileIDAt(X, Y)
        If Not Tile.HasValue Then Exit Sub
        Dim PlaneID As Byte
        ' A palette with planes 1 and 2 picks plane 2 on right-click and plane 1 otherwise. One
        ' with plane 1 but not plane 2 always picks plane 1. Any other palette uses its own ID.
        If CurPalette.Includes(1) Then
            If CurPalette.Includes(2) Then
                Response.SelTiles(IIf(RightClick, 2, 1)) = Tile
                PlaneID = IIf(RightClick, 2, 1)
            Else
                Response.SelTiles(1) = Tile
                PlaneID = 1
            End If
        Else
            Response.SelTiles(CurPalette.ID) = Tile
            PlaneID = CByte(CurPalette.ID)
        End If
        ' Notifies which plane changed before both displays are redrawn with the new selection.
        Response.NotifySelTileChange(PlaneID)
        Response.ViewState.RerenderViewer()
        Response.ViewState.RerenderSelTiles()
    End Sub

    Public Overrides ReadOnly Property Icon As Image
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

Public Class CopierTlstool
    Inherits StandardAbiatharTilesetTool

    Public Sub New(Controller As StandardTools)
        MyBase.New(True, True, False, True)
        ' Keeps the controller passed in.
        Control = Controller
    End Sub

    Public Overrides Sub StartUse(ByVal Palette As Interop.IAbiatharTilesetViewWrapper, ByVal Response As Interop.IAbiatharState)
        ' Base setup runs first, and plane selection is initialized before it is shown. DirectCast
        ' throws if the view configuration is not an AbiatharCoreConfig.
        MyBase.StartUse(Palette, Response)
        InitSelectPlane(Response)
        ShowSelectPlane(True)
        MiniOverlay = DirectCast(Response.ViewState.Config, AbiatharCoreConfig).KeenNextNostalgia.CopyToolMousePosition
    End Sub

    Public Overrides ReadOnly Property Icon As Image
        Get
            Return My.Resources.ToolCopy
        End Get
    End Property

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Palette Copier"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.X, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "X"
        End Get
    End Property
End Class
