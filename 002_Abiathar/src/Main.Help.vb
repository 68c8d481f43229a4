Imports Abiathar.Interop

''' <summary>
''' The settings put into effect, the Help menu, and the extensions telling about themselves
''' </summary>
Partial Public Class Main
    ''' <summary>The pages of the Help menu's links; these addresses stand in for the editor's pages</summary>
    Public Const WikiPage As String = "https://keenwiki.example/wiki/Abiathar"
    Public Const PckfThreadPage As String = "https://pckf.example/threads/abiathar"
    Public Const KmThreadPage As String = "https://keenmodding.example/threads/abiathar"
    Public Const BetaTestersPage As String = "https://downloads.example/Abiathar/beta/"

    ''' <summary>
    ''' Puts the settings into effect: the default view (all of it at start, afterwards what the Configuration window
    ''' changed in it), the advanced menu items, the plane name labels, and what is drawn with the colours and number
    ''' display
    ''' </summary>
    Public Sub ApplyConfig(ByVal Previous As AbiatharCoreConfig)
        Dim Was As AbiatharCoreConfig.DefaultViewConfig = If(Previous Is Nothing, Nothing, Previous.DefaultView)
        With GeneralConfig.DefaultView
            If Was Is Nothing OrElse .AutoToolCancel <> Was.AutoToolCancel Then ToolsNoPersist = .AutoToolCancel
            If Was Is Nothing OrElse .HighSpeedMode <> Was.HighSpeedMode Then DisableUndo = .HighSpeedMode
            If Was Is Nothing OrElse .Zoom <> Was.Zoom Then PixelsPerTile = .Zoom
            If Was Is Nothing OrElse .ShowGrid <> Was.ShowGrid Then ShowGrid = .ShowGrid
            If Was Is Nothing OrElse .ShowLinks <> Was.ShowLinks Then RenderLinks = .ShowLinks
            If Was Is Nothing OrElse .ShowTileProps <> Was.ShowTileProps Then ShowTileinfo = .ShowTileProps
            If Was Is Nothing OrElse .LoneEditing <> Was.LoneEditing Then SinglePlane = .LoneEditing
            If Was Is Nothing OrElse .AssimilateInfoplane <> Was.AssimilateInfoplane Then CombineInfoplane = .AssimilateInfoplane
            If Was Is Nothing OrElse .ContextualHelp <> Was.ContextualHelp Then ContextualToolStripMenuItem.Checked = Not .ContextualHelp : ContextualToolStripMenuItem.PerformClick()
            If Was Is Nothing OrElse .SimultaneousTileset <> Was.SimultaneousTileset Then SetDetachedTileset(.SimultaneousTileset)
        End With
        AutoToolCancelToolStripMenuItem.Checked = ToolsNoPersist
        HighSpeedModeToolStripMenuItem.Checked = DisableUndo
        GridToolStripMenuItem.Checked = ShowGrid
        LinksToolStripMenuItem.Checked = RenderLinks
        TilePropertiesToolStripMenuItem.Checked = ShowTileinfo
        LoneEditingToolStripMenuItem.Checked = SinglePlane
        AssimilateInfoplaneToolStripMenuItem.Checked = CombineInfoplane
        CurrentTileToolStripMenuItem.Checked = HighlightCurTile
        ZoomLabel.Text = PixelsPerTile & " px/tile"
        For Each PlaneName In {LabelBackground, LabelForeground, LabelInfoplane}
            PlaneName.Visible = GeneralConfig.ShowPlaneNameLabels
        Next
        With GeneralConfig.ShowAdvancedMenuOptions
            CurrentTileToolStripMenuItem.Visible = .HighlightCurrentTile
            HideLockedToolStripMenuItem.Visible = .DowngradeLocked
            CrashNowToolStripMenuItem.Visible = .DebugCrash
            CacheAllToolStripMenuItem.Visible = .CacheAll
            HaveBetaKeyToolStripMenuItem.Visible = .BetaTester
        End With
        ' The colours of the property overlays and the plane state labels
        PropertyRenderPlane.ClearCacheOverlays()
        If Previous IsNot Nothing Then
            For Plane As Byte = 0 To 2
                SetPlaneState(Plane, PlaneStates(Plane))
            Next
        End If
        LockViewWindow()
        UpdateSelTiles()
        UpdateToolInfo()
        Repaint(True, False, True)
    End Sub

    ''' <summary>
    ''' The About window with a name, version, author and description
    ''' </summary>
    Private Sub ShowAbout(ByVal About As AbiatharExtensionMetadata)
        With ExtensionAbout
            .LabelNameVer.Text = About.Name & " version " & About.Version
            .LabelAuthor.Text = "Author: " & About.Author
            .LabelDescription.Text = About.Description
            .ShowDialog(Me)
        End With
    End Sub

    ''' <summary>
    ''' The editor's version, with the author and description of its core extension
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        Dim Core As AbiatharExtensionMetadata = CoreExtension.Metadata
        ShowAbout(New AbiatharExtensionMetadata With {.Name = "Abiathar", .Version = Versioning.CurrentVersionName, .Author = Core.Author, .Description = Core.Description})
    End Sub

    ''' <summary>
    ''' Opens a web page in the browser: through the shell on Windows, through xdg-open elsewhere (Mono's shell opens no
    ''' addresses)
    ''' </summary>
    Public Shared Sub OpenPage(ByVal Address As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then Process.Start("xdg-open", Address) Else Process.Start(Address)
    End Sub

    Private Sub DocumentationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DocumentationToolStripMenuItem.Click
        OpenPage(WikiPage)
    End Sub

    Private Sub PCKFThreadToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PCKFThreadToolStripMenuItem.Click
        OpenPage(PckfThreadPage)
    End Sub

    Private Sub KMThreadToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KMThreadToolStripMenuItem.Click
        OpenPage(KmThreadPage)
    End Sub

    Private Sub HaveBetaKeyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HaveBetaKeyToolStripMenuItem.Click
        OpenPage(BetaTestersPage)
    End Sub
End Class
