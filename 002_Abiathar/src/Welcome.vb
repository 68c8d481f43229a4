''' <summary>
''' At load, fills the TablePictures panel with one stretched picture box per resource image, in the
''' order listed.
''' </summary>
Public Class Welcome
    Private Sub Welcome_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim Images = New Bitmap() {My.Resources.NfwTemplate, My.Resources.NfwLevelFormat, My.Resources.NfwGraphFormat, My.Resources.NfwTilePartition, My.Resources.NfwDirectory, My.Resources.NfwLevelResources, My.Resources.NfwLevelFiles, My.Resources.NfwGraphSource, My.Resources.NfwGraphFiles, My.Resources.NfwTileinfoType, My.Resources.NfwTileinfoFile, My.Resources.NfwDone}
        For Each Mg In Images
            ' Each box is fixed at 42 by 122 pixels with no margin, so the images sit edge to edge
            ' and are scaled to that size.
            Dim Pb As New PictureBox() With {.Width = 42, .Height = 122, .SizeMode = PictureBoxSizeMode.StretchImage}
            Pb.Image = Mg
            Pb.Margin = New Padding(0)
            TablePictures.Controls.Add(Pb)
        Next

    End Sub

End Class
