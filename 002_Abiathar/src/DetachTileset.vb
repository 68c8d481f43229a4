''' <summary>
''' Separate window that hosts the tile palette. Mouse and paint events on its panel are forwarded
''' to Main with palette index 0, and its key presses either select tile tools or scroll the
''' palette. When ClosingKN is set, closing the window does not call Main.SetDetachedTileset(False).
''' The flag is cleared every time the window is shown.
''' </summary>
Public Class DetachTileset
    Public ClosingKN As Boolean = False

    Private Sub PanelTiles_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PanelTiles.MouseClick
        Main.TilePaletteClick(sender, e, 0)
    End Sub

    Private Sub PanelTiles_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PanelTiles.MouseMove
        Main.TilePaletteMouseOver(sender, e, 0)
    End Sub

    Private Sub PanelTiles_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelTiles.Paint
        Main.RenderViewer(sender, e, Main.ShowTileset, True)
    End Sub

    Private Sub DetachTileset_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Not ClosingKN Then
            Main.SetDetachedTileset(False)
        End If
    End Sub

    Private Sub DetachTileset_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'Correct tab order for detached windows
        If e.KeyCode = Keys.Tab Then
            ' Tab does not stop here; the key still goes through the tool and scroll checks below.
            Main.Focus()
        End If

        'Keyboard shortcuts for tool use
        Dim Key As Interop.ToolShortcutKeys
        For Each Tool As Interop.IAbiatharTilesetTool In Main.LoadedTileTools
            If Tool.ShortcutKey IsNot Nothing Then
                Key = Tool.ShortcutKey
                ' The first tool whose key and all three modifiers match exactly wins, and no
                ' scrolling happens for that key.
                If Key.KeyCode = e.KeyValue And Key.Alt = e.Alt And Key.Control = e.Control And Key.Shift = e.Shift Then
                    Main.SetCurTileTool(Tool, False)
                    Exit Sub
                End If
            End If
        Next

        'Keyboard navigation in main viewer
        Try
            Dim JumpLength As UInt16 = 1
            If e.Control Then JumpLength = 5
            ' Ctrl gives 5 and Shift triples it, so Ctrl+Shift+Up moves the offset by 15 and Shift
            ' alone by 3.
            If e.Shift Then JumpLength *= 3
            Select Case e.KeyCode
                Case Keys.Down
                    Main.TilesetOffsetY -= JumpLength
                Case Keys.Up
                    Main.TilesetOffsetY += JumpLength
                Case Keys.Back
                    Main.TilesetOffsetY = 0
            End Select
            ' Any key that reaches here repaints the panel. If the offset arithmetic overflows,
            ' the exception skips this repaint and the offset keeps its old value.
            PanelTiles.Invalidate()
        Catch Ex As OverflowException
            'Just fall out
        End Try
    End Sub

    Private Sub DetachTileset_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ClosingKN = False
    End Sub
End Class
