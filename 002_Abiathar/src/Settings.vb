''' <summary>
''' Provides a settings dialog that edits the AbiatharCoreConfig object held in Config, which must
''' be assigned before the form loads. Load fills the color and zoom lists, Shown copies every
''' Config value into the controls, and ButtonSave_Click copies them back and sets DialogResult.
''' Colors work differently: the selected ColorOption names a field of Config.Colors, which is read
''' and written through reflection as an ARGB integer. Each color edit is written into Config at
''' once rather than on save. The UpdatingColorUi flag stops the hex box and opacity control from
''' feeding their own refreshes back into SetCurrentColor.
''' </summary>
Public Class Settings
    Public Config As AbiatharCoreConfig
    ''' <summary>
    ''' True only while UpdateColorView writes to CoHex and CoOpacity, so their change handlers
    ''' return early instead of calling SetCurrentColor again.
    ''' </summary>
    Private UpdatingColorUi As Boolean = False
    ''' <summary>
    ''' Records whether both default tool IDs were 1 when the form was shown, so saving can tell
    ''' "unchecked by the user" apart from "never set".
    ''' </summary>
    Private HadKeengineTools As Boolean = False

    ''' <summary>
    ''' Pairs the label shown in CoColorsList with the exact field name looked up on Config.Colors;
    ''' ToString supplies the list text.
    ''' </summary>
    Private Class ColorOption
        Public Name As String
        Public CodeMember As String

        Public Sub New(ByVal ColorName As String, ByVal ColorMember As String)
            Name = ColorName
            CodeMember = ColorMember
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' Each CodeMember string must match a field of Config.Colors exactly, because GetField returns
    ''' Nothing for an unknown name and the later GetValue call then fails. Setting SelectedIndex to
    ''' 0 raises SelectedIndexChanged, which already reads Config, so Config must be set before
    ''' loading.
    ''' </summary>
    Private Sub Settings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CoColorsList.Items.Clear()
        CoColorsList.Items.Add(New ColorOption("Grid", "Grid"))
        CoColorsList.Items.Add(New ColorOption("Links", "Links"))
        CoColorsList.Items.Add(New ColorOption("Selected tile crosshair", "TileCrosshair"))
        CoColorsList.Items.Add(New ColorOption("Tile properties: side", "PropsSide"))
        CoColorsList.Items.Add(New ColorOption("Tile properties: top", "PropsTop"))
        CoColorsList.Items.Add(New ColorOption("Tile properties: bottom", "PropsBottom"))
        CoColorsList.Items.Add(New ColorOption("Tile properties: extra info", "PropsExtra"))
        CoColorsList.Items.Add(New ColorOption("Tile properties: foreground", "PropsForeground"))
        CoColorsList.Items.Add(New ColorOption("Selection highlight", "Selection"))
        CoColorsList.Items.Add(New ColorOption("Find highlight", "Find"))
        CoColorsList.Items.Add(New ColorOption("Mouseover tile highlight", "MouseoverTileHighlight"))
        CoColorsList.Items.Add(New ColorOption("Active plane: background", "ActiveBackground"))
        CoColorsList.Items.Add(New ColorOption("Active plane: foreground", "ActiveForeground"))
        CoColorsList.Items.Add(New ColorOption("Active plane: infoplane", "ActiveInfoplane"))
        CoColorsList.Items.Add(New ColorOption("Active state label", "ActiveStatus"))
        CoColorsList.SelectedIndex = 0
        CoPickColor.Enabled = Not Main.IsPEOS

        ' The zoom list is filled here so that Settings_Shown, which runs after Load, can find the
        ' configured zoom among these items.
        DfZoom.Items.Clear()
        For Each z As Short In Main.ZoomLevels
            DfZoom.Items.Add(z)
        Next
    End Sub

    Private Sub Settings_KeyUp(sender As Object, e As KeyEventArgs) Handles MyBase.KeyUp
        ' Marks the key handled up front, then clears that again for keys other than F10 and
        ' Escape.
        e.Handled = True
        If e.KeyCode = Keys.F10 Then
            ' Yes runs the normal save path, whose DialogResult assignment closes a modally shown
            ' form.
            If MsgBox("Save to editor.aconf and exit?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, _
                      "Abiathar Setup") = MsgBoxResult.Yes Then _
                ButtonSave_Click(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.Escape Then
            Close()
        Else
            e.Handled = False
        End If
    End Sub

    Private Sub Settings_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        TabsHost.SelectedTab = TabGeneral

        GnDrag.Checked = Config.UseDrag
        GnFreeScroll.Checked = Config.FreeScroll
        GnPaneFocus.Checked = Config.ChangePaneFocusOnMouseover
        GnPlaneLabels.Checked = Config.ShowPlaneNameLabels
        GnSnapSelTiles.Checked = Config.SnapToSelTiles
        GnArrowMul.Value = Config.ArrowScrollMul
        GnMouseDivisor.Value = Config.MouseScrollDetScale

        DfGrid.Checked = Config.DefaultView.ShowGrid
        DfLinks.Checked = Config.DefaultView.ShowLinks
        DfTileProps.Checked = Config.DefaultView.ShowTileProps
        DfSimultaneous.Checked = Config.DefaultView.SimultaneousTileset
        DfContextHelp.Checked = Config.DefaultView.ContextualHelp
        DfLoneEditing.Checked = Config.DefaultView.LoneEditing
        DfAssimilateInfo.Checked = Config.DefaultView.AssimilateInfoplane
        DfAutoCancel.Checked = Config.DefaultView.AutoToolCancel
        DfHighSpeed.Checked = Config.DefaultView.HighSpeedMode

        ' If the configured zoom is not one of the listed levels, nothing is selected, and saving
        ' then leaves Config.DefaultView.Zoom unchanged.
        For id As Integer = 0 To DfZoom.Items.Count - 1
            If CInt(DfZoom.Items(id)) = Config.DefaultView.Zoom Then
                DfZoom.SelectedIndex = id
                Exit For
            End If
        Next

        VsSolidPreview.Checked = Config.OpaquePastePreview
        VsFindFullTile.Checked = Config.FindHighlightTranslucent
        VsHighlightCursor.Checked = Config.KeenNextNostalgia.CopyToolMousePosition
        VsSingleTileBrush.Checked = Config.KeenNextNostalgia.SingleTileBrush

        TlCheckNonzeroDelayZeroOffset.Checked = Config.CheckNonzeroAnimOffset
        TlAdvancedSideTileinfo.Checked = Config.AdvancedSideTileinfo
        TlSimpleFlood.Checked = Config.SimpleFloodFill
        TlPathPreview.Checked = Config.PathPlotterPreview
        TlResourceAccountantByType.Checked = Config.CountItemInstancesByType
        TlAlwaysShowTlsCrosshairs.Checked = Config.AlwaysShowTlsCrosshairs
        ' The checkbox only represents the case where both tool IDs are 1; any other combination
        ' shows as unchecked.
        HadKeengineTools = (Config.DefaultLevelToolID = 1 And Config.DefaultTilesetToolID = 1)
        TlKeengine.Checked = HadKeengineTools

        HxSelTiles.Checked = Config.UseHexadecimalDisplay.SelectedTile
        HxMouseoverCoords.Checked = Config.UseHexadecimalDisplay.MouseOverCoordinate
        HxMouseoverIds.Checked = Config.UseHexadecimalDisplay.MouseOverTile

        EiCropBorder.Checked = Config.BitmapExporter.ClipLevelBorders
        EiKeepZoom.Checked = Config.BitmapExporter.PreserveZoomLevel
        EiSuppressConfirm.Checked = Config.BitmapExporter.SuppressConfirm
        EiFilename.Text = Config.BitmapExporter.AutoFilename

        AdCurrentTile.Checked = Config.ShowAdvancedMenuOptions.HighlightCurrentTile
        AdHideLocked.Checked = Config.ShowAdvancedMenuOptions.DowngradeLocked
        AdCacheAll.Checked = Config.ShowAdvancedMenuOptions.CacheAll
        AdCrashNow.Checked = Config.ShowAdvancedMenuOptions.DebugCrash
        AdQueryImfType.Checked = Config.QueryImfType
        AdVeriMaps.Text = Config.VeriMapsCertPath
    End Sub

    ''' <summary>
    ''' Only copies control values into Config; nothing in this method writes a file. Colors are not
    ''' copied here because SetCurrentColor has already stored them.
    ''' </summary>
    Private Sub ButtonSave_Click(sender As Object, e As EventArgs) Handles ButtonSave.Click
        Config.UseDrag = GnDrag.Checked
        Config.FreeScroll = GnFreeScroll.Checked
        Config.ChangePaneFocusOnMouseover = GnPaneFocus.Checked
        Config.ShowPlaneNameLabels = GnPlaneLabels.Checked
        Config.SnapToSelTiles = GnSnapSelTiles.Checked
        Config.ArrowScrollMul = GnArrowMul.Value
        Config.MouseScrollDetScale = GnMouseDivisor.Value

        Config.DefaultView.ShowGrid = DfGrid.Checked
        Config.DefaultView.ShowLinks = DfLinks.Checked
        Config.DefaultView.ShowTileProps = DfTileProps.Checked
        Config.DefaultView.SimultaneousTileset = DfSimultaneous.Checked
        Config.DefaultView.ContextualHelp = DfContextHelp.Checked
        Config.DefaultView.LoneEditing = DfLoneEditing.Checked
        Config.DefaultView.AssimilateInfoplane = DfAssimilateInfo.Checked
        Config.DefaultView.AutoToolCancel = DfAutoCancel.Checked
        Config.DefaultView.HighSpeedMode = DfHighSpeed.Checked
        ' A Nothing selection is skipped so an unmatched configured zoom is kept rather than
        ' overwritten.
        If DfZoom.SelectedItem IsNot Nothing Then Config.DefaultView.Zoom = DfZoom.SelectedItem

        Config.OpaquePastePreview = VsSolidPreview.Checked
        Config.FindHighlightTranslucent = VsFindFullTile.Checked
        Config.KeenNextNostalgia.CopyToolMousePosition = VsHighlightCursor.Checked
        Config.KeenNextNostalgia.SingleTileBrush = VsSingleTileBrush.Checked

        Config.CheckNonzeroAnimOffset = TlCheckNonzeroDelayZeroOffset.Checked
        Config.AdvancedSideTileinfo = TlAdvancedSideTileinfo.Checked
        Config.SimpleFloodFill = TlSimpleFlood.Checked
        Config.PathPlotterPreview = TlPathPreview.Checked
        Config.CountItemInstancesByType = TlResourceAccountantByType.Checked
        Config.AlwaysShowTlsCrosshairs = TlAlwaysShowTlsCrosshairs.Checked
        ' Three cases: it was on and is now off, so both IDs are reset to 0; it is on, so both are
        ' set to 1; otherwise existing IDs, such as other non-default tool IDs, are left as they
        ' were.
        If HadKeengineTools And Not TlKeengine.Checked Then
            Config.DefaultLevelToolID = 0
            Config.DefaultTilesetToolID = 0
        ElseIf TlKeengine.Checked Then
            Config.DefaultLevelToolID = 1
            Config.DefaultTilesetToolID = 1
        End If

        Config.UseHexadecimalDisplay.SelectedTile = HxSelTiles.Checked
        Config.UseHexadecimalDisplay.MouseOverCoordinate = HxMouseoverCoords.Checked
        Config.UseHexadecimalDisplay.MouseOverTile = HxMouseoverIds.Checked

        Config.BitmapExporter.ClipLevelBorders = EiCropBorder.Checked
        Config.BitmapExporter.PreserveZoomLevel = EiKeepZoom.Checked
        Config.BitmapExporter.SuppressConfirm = EiSuppressConfirm.Checked
        Config.BitmapExporter.AutoFilename = EiFilename.Text

        Config.ShowAdvancedMenuOptions.HighlightCurrentTile = AdCurrentTile.Checked
        Config.ShowAdvancedMenuOptions.DowngradeLocked = AdHideLocked.Checked
        Config.ShowAdvancedMenuOptions.CacheAll = AdCacheAll.Checked
        Config.ShowAdvancedMenuOptions.DebugCrash = AdCrashNow.Checked
        Config.QueryImfType = AdQueryImfType.Checked
        Config.VeriMapsCertPath = AdVeriMaps.Text

        MsgBox("Some changes may require Abiathar to be restarted before they will take effect.", _
               MsgBoxStyle.Information)
        ' Setting DialogResult is what ends the dialog; the message box above comes first so it
        ' appears while the form is still open.
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Reads the selected field from Config.Colors, then shows it in the preview, the hex box and
    ''' the opacity control. Writing CoHex and CoOpacity would raise their change events, hence the
    ''' flag around these steps.
    ''' </summary>
    Public Sub UpdateColorView()
        UpdatingColorUi = True

        Dim selected As ColorOption = CoColorsList.SelectedItem
        ' Reflection looks the field up by the name in CodeMember, so the value is expected to
        ' hold a packed ARGB integer.
        Dim member = Config.Colors.[GetType]().GetField(selected.CodeMember)
        Dim selectedColor = Color.FromArgb(CInt(member.GetValue(Config.Colors)))
        CoDemonstration.Tag = selectedColor
        CoDemonstration.Invalidate()

        ' Formats as AARRGGBB, always eight hex digits; for example alpha 128 and pure red give
        ' "80FF0000".
        CoHex.Text = String.Format("{0:X2}{1:X2}{2:X2}{3:X2}", _
            selectedColor.A, selectedColor.R, selectedColor.G, selectedColor.B)
        CoOpacity.Value = CInt(selectedColor.A)

        UpdatingColorUi = False
    End Sub

    ''' <summary>
    ''' Stores the color into Config.Colors immediately, so edits persist in Config even if the
    ''' dialog is closed without saving. It then refreshes the view, which also repaints the
    ''' preview.
    ''' </summary>
    Public Sub SetCurrentColor(NewColor As Color)
        Dim selected As ColorOption = CoColorsList.SelectedItem
        Dim member = Config.Colors.[GetType]().GetField(selected.CodeMember)
        member.SetValue(Config.Colors, NewColor.ToArgb())

        UpdateColorView()
    End Sub

    Private Sub CoColorsList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CoColorsList.SelectedIndexChanged
        UpdateColorView()
    End Sub

    ''' <summary>
    ''' Draws a black and white checkerboard of 4-pixel squares, then paints the chosen color over
    ''' it so any translucency shows the pattern through. The top-left square is white because True
    ''' Xor True is False.
    ''' </summary>
    Private Sub CoDemonstration_Paint(sender As Object, e As PaintEventArgs) Handles CoDemonstration.Paint
        Using DarkSquares As New SolidBrush(Color.Black), _
                LightSquares As New SolidBrush(Color.White)
            ' "/" is floating-point division and CInt rounds, so a 30-pixel height gives 7.5,
            ' rounded to 8 rows; the last row is clipped at the edge.
            For rowid As Integer = 0 To CInt(CoDemonstration.Height / 4) - 1
                For columnid As Integer = 0 To CInt(CoDemonstration.Width / 4) - 1
                    Dim SelectedSquare As SolidBrush = If( _
                        ((columnid Mod 2 = 0) Xor (rowid Mod 2 = 0)), _
                        DarkSquares, LightSquares)
                    e.Graphics.FillRectangle(SelectedSquare, columnid * 4, rowid * 4, 4, 4)
                Next
            Next
        End Using

        Using ColorBackground As New SolidBrush(CType(CoDemonstration.Tag, Color))
            e.Graphics.FillRectangle(ColorBackground, 0, 0, CoDemonstration.Width, CoDemonstration.Height)
        End Using
    End Sub

    Private Sub CoOpacity_ValueChanged(sender As Object, e As EventArgs) Handles CoOpacity.ValueChanged
        If UpdatingColorUi Then Exit Sub
        Dim NewOpacity As Integer = CoOpacity.Value
        Dim NewHue = CoDemonstration.Tag
        ' Color.FromArgb(alpha, baseColor) keeps the red, green and blue values of the current
        ' color and replaces only its alpha.
        SetCurrentColor(Color.FromArgb(NewOpacity, CType(NewHue, Color)))
    End Sub

    Private Sub CoPickColor_Click(sender As Object, e As EventArgs) Handles CoPickColor.Click
        Using dialog As New ColorDialog()
            dialog.Color = CType(CoDemonstration.Tag, Color)
            If dialog.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub
            ' The dialog's color is combined with the current opacity value, so picking a new hue
            ' keeps the chosen alpha.
            SetCurrentColor(Color.FromArgb(CoOpacity.Value, dialog.Color))
        End Using
    End Sub

    Private Sub CoHex_TextChanged(sender As Object, e As EventArgs) Handles CoHex.TextChanged
        If UpdatingColorUi Then Exit Sub
        ' Partial input is ignored until all eight AARRGGBB digits are present, so shorter text
        ' never changes the color.
        If CoHex.Text.Length <> 8 Then Exit Sub

        Dim NewArgb As Integer = 0
        ' A HexNumber parse into Integer accepts values above 7FFFFFFF as negative
        ' two's-complement numbers. For example "80FF0000" becomes a negative Integer that
        ' FromArgb unpacks to alpha 128 and red 255.
        If Not Integer.TryParse(CoHex.Text, Globalization.NumberStyles.HexNumber, Nothing, NewArgb) _
            Then Exit Sub

        ' SetCurrentColor rewrites CoHex.Text through UpdateColorView, for example changing
        ' lowercase to uppercase, which moves the caret. The saved position is therefore restored
        ' afterwards.
        Dim selstart = CoHex.SelectionStart
        SetCurrentColor(Color.FromArgb(NewArgb))
        CoHex.SelectionStart = selstart
    End Sub
End Class
