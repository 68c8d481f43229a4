''' <summary>
''' Edits a 16-bit info value either as a raw number or as a worldmap entry whose high byte is C0,
''' D0 or F0. Setup splits a value into the form's controls, and RecompValue rebuilds it from the
''' selected mode, so Setup should run before the form is shown and RecompValue after. The Shown
''' handler focuses the number box for the mode Setup chose.
''' </summary>
Public Class Infoplane
    Public Sub Setup(ByVal InfoVal As UInt16)
        ' Integer division keeps the high byte: 0xD012 \ 256 gives 0xD0, which selects type index
        ' 1 and worldmap mode, while 0x12 goes to NumWorldmap.
        Dim Temp As Byte = InfoVal \ 256
        Dim IsSpecial As Boolean = True
        Select Case Temp
            Case &HC0
                ComboWorldmapType.SelectedIndex = 0
            Case &HD0
                ComboWorldmapType.SelectedIndex = 1
            Case &HF0
                ComboWorldmapType.SelectedIndex = 2
            Case Else
                ComboWorldmapType.SelectedIndex = 0
                IsSpecial = False
        End Select
        If IsSpecial Then
            OptionWorldmap.Checked = True
        Else
            OptionNormal.Checked = True
        End If
        NumericAny.Value = InfoVal
        NumWorldmap.Value = InfoVal Mod 256
    End Sub
    Public Function RecompValue() As UInt16
        Dim Temp As Integer() = {&HC000, &HD000, &HF000}
        If OptionWorldmap.Checked Then
            ' Reverses Setup: index 1 with 0x12 gives 0xD000 + 0x12 = 0xD012.
            RecompValue = Temp(ComboWorldmapType.SelectedIndex) + NumWorldmap.Value
        Else
            RecompValue = NumericAny.Value
        End If
    End Function
    Private Sub OptionHexadecimal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionHexadecimal.CheckedChanged
        NumericAny.Hexadecimal = OptionHexadecimal.Checked
        NumWorldmap.Hexadecimal = OptionHexadecimal.Checked
    End Sub
    Private Sub OptionNormal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptionNormal.CheckedChanged
        GroupAny.Enabled = OptionNormal.Checked
        GroupWorldmap.Enabled = Not OptionNormal.Checked
    End Sub
    Private Sub Infoplane_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim Temp As NumericUpDown = IIf(OptionNormal.Checked, NumericAny, NumWorldmap)
        Temp.Focus()
        Temp.Select(0, Temp.Text.Length)
    End Sub
End Class
