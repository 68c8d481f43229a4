''' <summary>
''' Lets the user pick a drive letter from the volumes that pass IsDriveOK, then stores it in
''' ChosenLetter and closes with OK. Loading fills the list; if exactly one drive qualifies, it is
''' chosen without asking. If none qualify, the user can run diskpart and the list is rebuilt, or
''' the program ends.
''' </summary>
Public Class PeosDrive

    Public ChosenLetter As String

    Private Sub PeosDrive_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        LsvDrives.Items.Clear()

        For Each Drive In My.Computer.FileSystem.Drives.Where(AddressOf IsDriveOK)

            ' Only the first character of the drive name, its letter, becomes the item text, so
            ' ChosenLetter gets a single letter.
            With LsvDrives.Items.Add(Drive.Name(0))
                .SubItems.Add(Drive.VolumeLabel)
                .SubItems.Add(Drive.DriveFormat)
            End With
        Next

        Select Case LsvDrives.Items.Count

            Case 1
                ChosenLetter = LsvDrives.Items(0).Text
                DialogResult = Windows.Forms.DialogResult.OK
                Close()
            Case 0
                Select Case MsgBox("No writable volumes with drive letters could be found! Open DiskPart?" & vbCrLf & vbCrLf & _
                                   "If you choose No, AbiatharOS will restart.", MsgBoxStyle.YesNo + MsgBoxStyle.Critical)
                    Case MsgBoxResult.No : End

                    Case Else
                        Process.Start("diskpart").WaitForExit()
                        ' Re-running the load handler after diskpart exits rescans the drives, so
                        ' the prompt appears again while none qualify.
                        PeosDrive_Load(sender, e)
                End Select

        End Select
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click

        ' With nothing selected the click is ignored and the dialog stays open.
        If LsvDrives.SelectedItems.Count = 0 Then Exit Sub

        ChosenLetter = LsvDrives.SelectedItems(0).Text
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Public Shared Function IsDriveOK(ByVal Drive As System.IO.DriveInfo) As Boolean

        ' AndAlso keeps Name(0) from being read on an empty name; drive X is rejected unless
        ' Main.InstalledPEOS is true.
        Return _
            (Drive.Name <> "" AndAlso (Drive.Name(0) <> "X" Or Main.InstalledPEOS)) And _
            Drive.IsReady And _
            (Drive.DriveType = IO.DriveType.Fixed Or Drive.DriveType = IO.DriveType.Network Or Drive.DriveType = IO.DriveType.Removable)
    End Function
End Class
