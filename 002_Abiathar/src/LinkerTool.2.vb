' Writes link values into the infoplane (plane 2), packing a destination position as X * 256 + Y.
' StartUse sets link-select dragging and fetches the links render plane. The first left click
' anchors the source in FirstCorner, and the second click writes the link. A right-click before
' any source is anchored instead copies a destination's link value into the infoplane tile bay.
' Main.CheckLinkDestination gates every destination, and all writes for one link go into a single
' TileUndo.
Imports System.Drawing, System.Windows.Forms, Abiathar.Interop

Public Class LinkerTool
    Inherits StandardAbiatharLevelTool

    Protected LinksPlane As LinksRenderPlane

    Public Sub New()
        MyBase.New(True, False, False, False, False)
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolLinker
        End Get
    End Property

    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        If FirstCorner = NoPoint Then
            If Not RightClick Then
                FirstCorner = New Point(X, Y)
                Response.ViewState.SetInfoText("Started link from (" & Response.ViewState.GetNumberDisplay(X, 2, AbiatharNumberType.Coordinate) & ", " & Response.ViewState.GetNumberDisplay(Y, 2, AbiatharNumberType.Coordinate) & ")", False)
                Response.ViewState.SetContextHelpText("Click to set the destination, finishing the link and updating the source tile's infoplane value." & _
                                                       vbCrLf + vbCrLf + "Right-click the destination to establish a bidirectional link.", False)
            Else
                'Selecting the link tile for copying to the clipboard
                If Main.CheckLinkDestination(X, Y) Then
                    ' Example: destination (3,5) packs to 3 * 256 + 5 = 773, the same value a
                    ' finished link writes into its source.
                    Response.SelTiles(2) = CUShort(X * 256 + Y)
                    Response.NotifySelTileChange(2)
                    Response.ViewState.RerenderSelTiles()
                    Response.CancelTool(False, False)
                End If
            End If
        Else
            ' An invalid destination changes nothing and leaves FirstCorner set, so the user can
            ' simply click another spot.
            If Main.CheckLinkDestination(X, Y) Then
                Dim Tile As New TileUndo(Response.CurLevelID)

                'This is the destination... make the link
                If RightClick Then
                    'Check for bidirectional-ness.
                    If Main.CheckLinkDestination(FirstCorner.X, FirstCorner.Y) Then
                        'Hey, this here's a valid target... add the tile swap.
                        Dim OldTile As UShort = CurLevel.Data(X, Y, 2)
                        ' This runs only when the source also passes CheckLinkDestination, and the
                        ' destination receives the packed source position. Otherwise the Exit Sub
                        ' below returns before any tile is written.
                        Dim NewTile As UShort = CUShort(FirstCorner.X * 256 + FirstCorner.Y)
                        CurLevel.Data(X, Y, 2) = NewTile
                        Tile.AddModTile(X, Y, 2, OldTile, NewTile)

                        Response.ViewState.MarkTileDirty(Response.CurLevelID, 2, X, Y, NewTile, OldTile)
                    Else
                        Exit Sub
                    End If
                End If

                Dim Old As UShort
                Dim New_ As UShort

                'This is the source... make the link
                With FirstCorner
                    ' The old source value is read before the overwrite so that the undo entry and
                    ' the dirty mark both carry it.
                    Old = CurLevel.Data(.X, .Y, 2)
                    New_ = CUShort(X * 256 + Y)
                    CurLevel.Data(.X, .Y, 2) = New_
                    Tile.AddModTile(.X, .Y, 2, Old, New_)

                    Response.ViewState.MarkTileDirty(Response.CurLevelID, 2, .X, .Y, New_, Old)

                    'Redraw, register the link tile to the undo stack
                    Response.ViewState.RerenderViewer()
                    Response.MarkChangesMade()

                    Response.CancelTool(False, False)

                    ' The undo entry is pushed after both writes, so one undo reverts the source
                    ' and, for a bidirectional link, the destination together.
                    Response.PushUndoStack(Tile)
                End With
            End If
        End If
    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Linker"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.K, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "K"
        End Get
    End Property

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        'Drag-mode on the level
        Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.LinkSelect, False)
        Response.ViewState.SetContextHelpText("Click to set the link's source, which is where the infoplane will be modified." + vbCrLf + vbCrLf + _
                                              "Right-click to copy the infoplane value that will link to the spot to the selected tile bay.", False)
        ' The links plane is looked up by name for the current level. CType raises an exception at
        ' run time if that plane is not a LinksRenderPlane.
        LinksPlane = CType(Response.ViewState.GetPlane("Abiathar:Links", Response.CurLevelID), LinksRenderPlane)
    End Sub
End Class
