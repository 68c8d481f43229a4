''' <summary>
''' Interactive tool that writes links into the infoplane (plane 2) of the current level. Each link
''' value encodes a target position as X * 256 + Y. A first left click records the source in
''' FirstCorner. A second click validates the destination and stores the destination's encoded
''' position in the source tile; right-clicking for that second click also writes the source's
''' position into the destination, making the link two-way. A right click with no source pending
''' only copies the encoded value into selected tile bay 2. All edits of one link share a single
''' TileUndo.
''' </summary>
Public Class LinkerTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, False, False, False, False)
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolLinker
        End Get
    End Property

    Public Overrides Sub InLevelClick(ByVal X As System.UInt16, ByVal Y As System.UInt16, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        ' NoPoint in FirstCorner means no source has been chosen yet.
        If FirstCorner = NoPoint Then
            If RightClick Then
                If Not Main.CheckLinkDestination(X, Y) Then Exit Sub
                ' The link value for the clicked spot; for example, (3, 5) gives 3 * 256 + 5 =
                ' 773. It goes into bay 2, the infoplane bay.
                Response.SelTiles(2) = (X * 256) + Y
                Response.ViewState.RerenderSelTiles()
                Response.CancelTool(False, False)
            Else
                FirstCorner = New Point(X, Y)
                Response.ViewState.SetInfoText("Started link from (" + Response.ViewState.GetNumberDisplay(X, 2, Interop.AbiatharNumberType.Decimal) + ", " + Response.ViewState.GetNumberDisplay(Y, 2, Interop.AbiatharNumberType.Decimal) + ")", False)
                Response.ViewState.SetContextHelpText("Click to set the destination, finishing the link and updating the source tile's infoplane value." + ControlChars.NewLine + ControlChars.NewLine +
"Right-click the destination to establish a bidirectional link.", False)
            End If
        Else
            If Not Main.CheckLinkDestination(X, Y) Then Exit Sub
            ' One undo record collects both writes of a two-way link, so a single undo reverts the
            ' whole link.
            Dim tu As New TileUndo(Response.CurLevelID)
            If RightClick Then
                ' For a two-way link the source must also pass the destination check, and the
                ' method exits before anything is written if it fails.
                If Not Main.CheckLinkDestination(FirstCorner.X, FirstCorner.Y) Then Exit Sub
                ' The destination gets the source's encoded position, which points the link back.
                Dim oldContents = CurLevel.Data(X, Y, CByte(2))
                Dim newContents = CUShort((FirstCorner.X * 256) + FirstCorner.Y)
                CurLevel.Data(X, Y, 2) = newContents
                tu.AddModTile(X, Y, 2, oldContents, newContents)
                Response.ViewState.MarkTileDirty(Response.CurLevelID, CByte(2), X, Y, newContents, oldContents)
            End If
            ' The source always receives the destination's encoded position, for both one-way and
            ' two-way links.
            Dim oldContentsHere = CurLevel.Data(FirstCorner.X, FirstCorner.Y, CByte(2))
            Dim newContentsHere = CUShort((X * 256) + Y)
            CurLevel.Data(FirstCorner.X, FirstCorner.Y, 2) = newContentsHere
            tu.AddModTile(FirstCorner.X, FirstCorner.Y, 2, oldContentsHere, newContentsHere)
            Response.ViewState.MarkTileDirty(Response.CurLevelID, CByte(2), FirstCorner.X, FirstCorner.Y, newContentsHere, oldContentsHere)
            Response.ViewState.RerenderViewer()
            Response.MarkChangesMade()
            Response.CancelTool(False, False)
            Response.PushUndoStack(tu)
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
    Public Overrides Sub StartUse(Level As Interop.IAbiatharLevelWrapper, Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.DoNothing, False)
        Response.ViewState.SetContextHelpText("Click to set the link's source, which is where the infoplane will be modified." + vbCrLf + vbCrLf +
"Right-click to copy the infoplane value that will link to the spot to the selected tile bay.", False)
        ' Fetches the links render plane for the current level on each activation; the CType
        ' throws if that plane is not a LinksRenderPlane.
        LinksPlane = CType(Response.ViewState.GetPlane("Abiathar:Links", Response.CurLevelID), LinksRenderPlane)
    End Sub
End Class
