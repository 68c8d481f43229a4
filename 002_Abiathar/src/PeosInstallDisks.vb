''' <summary>
''' Checks two drive letters typed by the user before closing with OK. The CD box must name a ready
''' CD-ROM or removable drive, and the disk box a ready fixed drive. The disk box starts out filled
''' with the first character of Main.StartPath.
''' </summary>
Public Class PeosInstallDisks

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click

        If TextCD.Text = "" Or TextDisk.Text = "" Then MsgBox("Specify a drive letter for both drives.", MsgBoxStyle.Exclamation) : Exit Sub

        If Not CheckDriveType(TextCD.Text, IO.DriveType.CDRom) AndAlso Not CheckDriveType(TextCD.Text, IO.DriveType.Removable) Then MsgBox("Drive " & UCase(TextCD.Text) & " is not removable media.", MsgBoxStyle.Exclamation) : Exit Sub
        If Not CheckDriveType(TextDisk.Text, IO.DriveType.Fixed) Then MsgBox("Drive " & UCase(TextDisk.Text) & " is not a fixed volume.", MsgBoxStyle.Exclamation) : Exit Sub

        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Public Function CheckDriveType(ByVal Drive As String, ByVal Type As IO.DriveType) As Boolean

        ' Any exception from DriveInfo, such as text that is not a valid drive, counts as a failed
        ' check instead of propagating.
        Try : Dim b As New IO.DriveInfo(Drive) : Return b.IsReady And b.DriveType = Type
        Catch : Return False
        End Try
    End Function

    Private Sub PeosInstallDisks_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        TextDisk.Text = Main.StartPath(0)
    End Sub
End Class
