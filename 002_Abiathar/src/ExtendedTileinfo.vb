''' <summary>
''' Settings of the tile property overlay: whether it shows each tile's number (AbiatharCoreConfig.ExtendedTileinfo)
''' </summary>
Public Class ExtendedTileinfo
    Private Sub ExtendedTileinfo_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        CheckNumbers.Checked = Main.GeneralConfig.ExtendedTileinfo
    End Sub

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Main.GeneralConfig.ExtendedTileinfo = CheckNumbers.Checked
        Main.GeneralConfig.Save("editor.aconf")
        Main.Repaint(True, False, True)
    End Sub
End Class
