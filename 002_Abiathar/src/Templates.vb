''' <summary>
''' Lets the user manage the templates stored in defaults.aconf. On show, the file is loaded into
''' ProfConf and its entries are listed in ListProfiles. Import, delete, add-current and reset
''' change only the in-memory ProfConf and then call UpdateList to rebuild the list. The file is
''' rewritten only when Done is clicked, while Cancel closes the form without saving.
''' </summary>
Public Class Templates
    Public ProfConf As AbiatharProfilesConfig

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    Private Sub Templates_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The constructor receives whether the file is missing. If Load throws, a parameterless
        ' config replaces it, and the warning tells the user that Done will overwrite the
        ' unreadable file.
        ProfConf = New AbiatharProfilesConfig(Not IO.File.Exists("defaults.aconf"))
        Try
            ProfConf.Load("defaults.aconf")
        Catch
            ProfConf = New AbiatharProfilesConfig()
            MsgBox("Failed to load defaults.aconf! Clicking Done will replace it with the templates shown here.", MsgBoxStyle.Exclamation)
        End Try

        ' Adding the current file's settings needs an open file, because that handler copies
        ' Main.FileConfig.
        ButtonAddCurrent.Enabled = (Main.AbiatharFile IsNot Nothing)

        UpdateList()
    End Sub

    Sub UpdateList()
        ListProfiles.Items.Clear()

        For Each A As AbiatharProfilesConfig.ProfileConfigEntry In ProfConf.Profiles
            ListProfiles.Items.Add(A)
        Next

        ' Clear drops the selection, so the handler is called directly to refresh the Delete and
        ' Export buttons. It ignores its arguments, so Nothing is passed for both.
        ListProfiles_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    Private Sub ButtonDone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDone.Click
        ' The whole in-memory config is written over defaults.aconf, and DependencyGatherer's
        ' reference is then cleared.
        ProfConf.Save("defaults.aconf")
        DependencyGatherer.ProfConf = Nothing
        DependencyGatherer.ProfConf = Nothing

        Me.Close()
    End Sub

    Private Sub ButtonImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonImport.Click
        Dim FD = Main.CreateFileDialog(False)

        FD.CheckFileExists = True
        FD.Filter = "Abiathar templates|*.atemp"

        If FD.ShowDialog() = DialogResult.OK Then
            Dim Prof As New AbiatharProfilesConfig.ProfileConfigEntry

            Try
                Prof.Load(FD.FileName)
            Catch
                MsgBox("Failed to open template!", MsgBoxStyle.Critical)
                Exit Sub
            End Try

            'Check for a duplicate
            Dim Dupe As AbiatharProfilesConfig.ProfileConfigEntry = Nothing

            For Each A As AbiatharProfilesConfig.ProfileConfigEntry In ProfConf.Profiles
                If A.Name = Prof.Name Then
                    ' Answering No abandons the whole import and leaves the list unchanged. Only
                    ' the first entry with a matching name is considered.
                    If MsgBox("A template named " & A.Name & " already exists. Overwite?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub

                    Dupe = A
                    Exit For
                End If
            Next

            ' The new entry is appended before the old one is removed, so a replaced template
            ' moves to the end of the list instead of keeping its position.
            ProfConf.Profiles.Add(Prof)
            If Dupe IsNot Nothing Then ProfConf.Profiles.Remove(Dupe)

            UpdateList()
        End If
    End Sub

    Private Sub ButtonExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExport.Click
        If ListProfiles.SelectedItem Is Nothing Then Exit Sub

        Dim FD = Main.CreateFileDialog(True)

        FD.Filter = "Abiathar templates|*.atemp"

        If FD.ShowDialog() = DialogResult.OK Then
            Try
                ' UpdateList only adds ProfileConfigEntry objects, so the selected item can be
                ' used directly as one.
                Dim P As AbiatharProfilesConfig.ProfileConfigEntry = ListProfiles.SelectedItem

                P.Save(FD.FileName)

                MsgBox("Export complete.", MsgBoxStyle.Information)
            Catch ex As Exception
                MsgBox("Failed to save template!", MsgBoxStyle.Critical)
                Exit Sub
            End Try
        End If
    End Sub

    Private Sub ButtonDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDelete.Click
        If ListProfiles.SelectedItem Is Nothing Then Exit Sub

        Dim P As AbiatharProfilesConfig.ProfileConfigEntry = ListProfiles.SelectedItem

        If MsgBox("Are you sure you want to delete " & P.Name & "?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub

        ProfConf.Profiles.Remove(P)
        UpdateList()
    End Sub

    Private Sub ButtonAddCurrent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddCurrent.Click
        Dim S = InputBox("Enter name for new template:")

        ' InputBox returns an empty string on Cancel as well, so both cases abort. Names are not
        ' checked for duplicates here, unlike in import.
        If S = "" Then Exit Sub

        Dim P As New AbiatharProfilesConfig.ProfileConfigEntry

        P.Defaults = Main.FileConfig.Duplicate()
        P.Name = S
        P.SuggestNames = New AbiatharProfilesConfig.ProfileConfigEntry.ProfileConfigNameSet
        ' These are cleared after Defaults is assigned, so the template keeps settings but no map,
        ' graphics or tile info loading data.
        P.Defaults.MapFiles = Nothing
        P.Defaults.GraphicsFiles = Nothing
        P.Defaults.TileInfoLoader = Nothing

        ProfConf.Profiles.Add(P)
        UpdateList()
    End Sub

    Private Sub ButtonReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonReset.Click
        ' The Yes/No box returns only Yes or No, so any answer other than No proceeds. The reset
        ' is written to disk only when Done is clicked.
        If MsgBox("Are you sure you want to reset defaults.aconf?", MsgBoxStyle.Critical Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        ProfConf = New AbiatharProfilesConfig
        UpdateList()
    End Sub

    Private Sub ListProfiles_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListProfiles.SelectedIndexChanged
        ' Both buttons need an actual selection, and SelectedIndex is -1 when nothing is selected.
        Dim Enable = (ListProfiles.Items.Count > 0) AndAlso (ListProfiles.SelectedIndex >= 0)
        ButtonDelete.Enabled = Enable
        ButtonExport.Enabled = Enable
    End Sub
End Class
