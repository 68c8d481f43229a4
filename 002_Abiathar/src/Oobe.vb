''' <summary>
''' A settings dialog that copies values from the shared GeneralConfig into its checkboxes when
''' shown, and writes them back when OK is clicked or F10 is confirmed. The object is then handed to
''' Main.GeneralConfig, and the dialog closes with an OK result. GeneralConfig must be assigned
''' before the form is shown, because the Shown handler reads it straight away. Two flags record
''' what the form loaded, so that clearing a checkbox reverts that value only if the checkbox began
''' checked.
''' </summary>
Public Class Oobe
    ''' <summary>
    ''' When True, the Shown handler swaps in reconfiguration text and hides LabelConfLater.
    ''' </summary>
    Friend Reconfig As Boolean = False
    Friend Shared GeneralConfig As AbiatharCoreConfig

    Private Sub Oobe_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Treat the key as handled by default; the Else branch gives back any key other than F10
        ' and Escape.
        e.Handled = True
        If e.KeyCode = Keys.F10 Then
            If MsgBox("Save to editor.aconf and exit?", _
                    MsgBoxStyle.YesNo Or MsgBoxStyle.Question, _
                    "Abiathar Setup") = MsgBoxResult.Yes Then
                ' Reuses the OK handler, so a confirmed F10 saves and closes with an OK result.
                ButtonOK_Click(Nothing, Nothing)
            End If
        ElseIf e.KeyCode = Keys.Escape Then
            ' Escape closes without saving, because values are written back only in
            ' ButtonOK_Click.
            Close()
        Else : e.Handled = False
        End If
    End Sub

    Private Had32Zoom As Boolean
    Private HadKeengineTools As Boolean
    ''' <summary>
    ''' Runs on Shown, not Load, and clears both flags each time the form appears.
    ''' </summary>
    Private Sub Oobe_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Had32Zoom = False
        HadKeengineTools = False
        If Reconfig Then
            LabelInstructions.Text = _
                "More settings and details can be found in editor.aconf." & _
                vbNewLine & vbNewLine & _
                "Some settings require a restart of Abiathar before the " & _
                    "updated configuration will be used." & vbNewLine & _
                vbNewLine & _
                "If you want to reset all settings to defaults, close Abiathar, " & _
                    "delete editor.aconf, and reopen Abiathar."
            LabelWelcome.Text = "Abiathar Configuration"
            LabelConfLater.Visible = False
        End If

        With GeneralConfig
            CheckDrag.Checked = .UseDrag
            CheckSingleTileBrush.Checked = .KeenNextNostalgia.SingleTileBrush
            CheckHighlightCursor.Checked = .KeenNextNostalgia.CopyToolMousePosition
            CheckOpaquePreview.Checked = .OpaquePastePreview
            CheckFreeScroll.Checked = .FreeScroll
            CheckTed5Planes.Checked = .NostalgicPlaneControl
            CheckExProps.Checked = .ExtendedTileinfo
            ' Checked only when both tool IDs are 1; level 1 with tileset 0 leaves it unchecked.
            CheckUseEm.Checked = .DefaultLevelToolID = 1 And .DefaultTilesetToolID = 1
            If CheckUseEm.Checked Then HadKeengineTools = True

            CheckCombineFI.Checked = .DefaultView.AssimilateInfoplane
            CheckSimultaneousTls.Checked = .DefaultView.SimultaneousTileset
            CheckContextHelp.Checked = .DefaultView.ContextualHelp
            CheckGrid.Checked = .DefaultView.ShowGrid
            CheckTileProps.Checked = .DefaultView.ShowTileProps
            CheckLinks.Checked = .DefaultView.ShowLinks
            CheckLoneEdit.Checked = .DefaultView.LoneEditing
            Check32Ppt.Checked = .DefaultView.Zoom = 32
            If Check32Ppt.Checked Then Had32Zoom = True
        End With
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        With GeneralConfig
            .UseDrag = CheckDrag.Checked
            .KeenNextNostalgia.SingleTileBrush = CheckSingleTileBrush.Checked
            .KeenNextNostalgia.CopyToolMousePosition = CheckHighlightCursor.Checked
            .OpaquePastePreview = CheckOpaquePreview.Checked
            .FreeScroll = CheckFreeScroll.Checked
            .NostalgicPlaneControl = CheckTed5Planes.Checked
            .ExtendedTileinfo = CheckExProps.Checked
            ' An unchecked box resets the IDs to 0 only if both were 1 at load, so an unrelated
            ' pair such as 2 and 3 stays as it was.
            If CheckUseEm.Checked Then
                .DefaultLevelToolID = 1
                .DefaultTilesetToolID = 1
            ElseIf HadKeengineTools Then
                .DefaultLevelToolID = 0
                .DefaultTilesetToolID = 0
            End If

            .DefaultView.AssimilateInfoplane = CheckCombineFI.Checked
            .DefaultView.SimultaneousTileset = CheckSimultaneousTls.Checked
            .DefaultView.ContextualHelp = CheckContextHelp.Checked
            .DefaultView.ShowGrid = CheckGrid.Checked
            .DefaultView.ShowTileProps = CheckTileProps.Checked
            .DefaultView.ShowLinks = CheckLinks.Checked
            .DefaultView.LoneEditing = CheckLoneEdit.Checked
            ' Same pattern for zoom: a zoom of 32 at load becomes 16 when unchecked, while another
            ' value, such as 8, is kept.
            If Check32Ppt.Checked Then
                .DefaultView.Zoom = 32
            ElseIf Had32Zoom Then
                .DefaultView.Zoom = 16
            End If

            ' Passes the same config object that this dialog edited on to Main.
            Main.GeneralConfig = GeneralConfig
        End With
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
