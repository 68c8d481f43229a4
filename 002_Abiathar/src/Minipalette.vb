''' <summary>
''' A popup for one plane's ten stored tile slots, used either to store the current selection into a
''' slot or to retrieve a slot into the selection. Prep loads the ten picture boxes from
''' Main.MiniPalettes and must run before the form loads, because the Load handler reads the Panels
''' array that Prep builds. Clicks go through ClickTile and number keys through the key handler, and
''' both write Main.MiniPalettes or Main.SelTile for CurPlane. The arrow keys switch the mode or the
''' plane, and losing focus closes the form.
''' </summary>
Public Class MiniPalette
    Private Panels() As PictureBox
    Private CurPlane As Integer
    ''' <summary>
    ''' When True, clicks and digit keys write the selected tile into a slot; when False, they copy
    ''' a slot into the selection.
    ''' </summary>
    Public StoreMode As Boolean

    Public Sub Prep(ByVal Plane As Integer)
        ' The array is built only once, so repeated Prep calls after a store or a mode switch
        ' reuse it; array index equals slot number.
        If Panels Is Nothing Then
            Panels = {Tile0, Tile1, Tile2, Tile3, Tile4, Tile5, Tile6, Tile7, Tile8, Tile9}
        End If

        Dim Idx As Integer

        CurPlane = Plane
        For Idx = 0 To 9
            Panels(Idx).Image = Main.GetCachedTile(Plane, Main.MiniPalettes(Plane, Idx))
        Next

        If StoreMode Then
            LabelOperation.Text = "Storing"
            LabelOperation.ForeColor = Color.DarkSlateBlue
        Else
            LabelOperation.Text = "Retrieving"
            LabelOperation.ForeColor = Color.DarkGreen
        End If
    End Sub

    Public Sub PaintTile(ByVal Panel As PictureBox, ByVal Tile As Integer, ByVal Graphics As Graphics)
        ' This routine draws the 16x16 tile to the 2x larger PictureBox control.  There should be a cleaner
        ' way to do this, I just can't figure it out.

        If Panel.Image Is Nothing Then Return

        ' Nearest-neighbour sampling with a half-pixel offset keeps the tile's pixels as crisp
        ' blocks, so a 16x16 tile becomes exact 2x2 squares in the 32x32 box.
        Graphics.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
        Graphics.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
        Graphics.DrawImage(Panel.Image, New Rectangle(0, 0, 32, 32), New Rectangle(0, 0, Panel.Image.Width, Panel.Image.Height), GraphicsUnit.Pixel)

        ' The overlay is looked up from the tile number held in this slot, and only plane 1 gets
        ' one.
        If CurPlane = 1 AndAlso Main.ShowTileinfo Then
            Graphics.DrawImage(PropertyRenderPlane.GetCacheOverlay(Main.WireupStateWrapper.TileinfoAccessor.ForegroundTileProp(Main.MiniPalettes(1, Tile)), Main.GeneralConfig), New Rectangle(0, 0, 32, 32), New Rectangle(0, 0, 16, 16), GraphicsUnit.Pixel)
        End If
    End Sub

    Public Sub ClickTile(ByVal Tile As Integer, ByVal Mouse As MouseEventArgs)
        If StoreMode Then
            If Mouse.Button = Windows.Forms.MouseButtons.Right Then
                ' Right-clicking copies slot 0's tile into the clicked slot, so right-clicking
                ' slot 0 itself changes nothing.
                Main.MiniPalettes(CurPlane, Tile) = Main.MiniPalettes(CurPlane, 0)
            Else
                Main.MiniPalettes(CurPlane, Tile) = Main.SelTile(CurPlane)
            End If

            ' Prep redraws the slots so the stored tile shows, and the form stays open.
            Prep(CurPlane)
        Else
            Main.SelTile(CurPlane) = Main.MiniPalettes(CurPlane, Tile)
            Main.UpdateSelTiles()
            Main.WireupStateWrapper.NotifySelTileChange(CurPlane)
        End If
    End Sub

    Private Sub MiniPalette_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.Left Then
            Me.Close()
            ' Planes wrap within 0 to 2, so Left from plane 0 opens plane 2 and from plane 1 opens
            ' plane 0, keeping the same mode.
            Main.ShowMinipalette(IIf(CurPlane = 0, 2, CurPlane - 1), StoreMode)
        ElseIf e.KeyCode = Keys.Right Then
            Me.Close()
            Main.ShowMinipalette(IIf(CurPlane = 2, 0, CurPlane + 1), StoreMode)
        ElseIf e.KeyCode = Keys.Down Then
            StoreMode = False
            Prep(CurPlane)
        ElseIf e.KeyCode = Keys.Up Then
            StoreMode = True
            Prep(CurPlane)
        Else
            Dim Numbers() As Keys = {Keys.D0, Keys.D1, Keys.D2, Keys.D3, Keys.D4, Keys.D5, Keys.D6, Keys.D7, Keys.D8, Keys.D9}
            Dim KeyNumbers() As Keys = {Keys.NumPad0, Keys.NumPad1, Keys.NumPad2, Keys.NumPad3, Keys.NumPad4, Keys.NumPad5, Keys.NumPad6, Keys.NumPad7, Keys.NumPad8, Keys.NumPad9}
            Dim I As Integer
            Dim Seek As Integer = -1

            For I = 0 To 9
                ' A top-row digit and its numpad digit pick the same slot, so NumPad3 and D3 both
                ' give Seek 3.
                If Numbers(I) = e.KeyCode Or KeyNumbers(I) = e.KeyCode Then
                    Seek = I
                    Exit For
                End If
            Next

            ' Keys other than Escape, the arrows and digits do nothing.
            If Seek = -1 Then Exit Sub

            If StoreMode Then
                Main.MiniPalettes(CurPlane, Seek) = Main.SelTile(CurPlane)
            Else
                Main.SelTile(CurPlane) = Main.MiniPalettes(CurPlane, Seek)
                Main.UpdateSelTiles()
                Main.WireupStateWrapper.NotifySelTileChange(CurPlane)
            End If

            ' Unlike a click, a digit key closes the popup after it stores or retrieves.
            Me.Close()
        End If
    End Sub

    Private Sub MiniPalette_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Idx As Integer

        For Idx = 0 To 9
            ' Each loop pass copies the index, so every handler keeps its own slot number.
            Dim TileIndex As Integer = Idx
            AddHandler Panels(Idx).Paint, Sub(lsender, le) PaintTile(Panels(TileIndex), TileIndex, le.Graphics)
            AddHandler Panels(Idx).MouseClick, Sub(lsender, le) ClickTile(TileIndex, le)
        Next
    End Sub

    Private Sub MiniPalette_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        ' A close already under way takes the focus too
        If Not Disposing Then Me.Close()
    End Sub
End Class
