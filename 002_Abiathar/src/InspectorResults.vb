Imports Abiathar.Interop

''' <summary>
''' Lists what the level inspector found, errors first; choosing a notice with a location shows it in the level
''' </summary>
Public Class InspectorResults
    ''' <summary>
    ''' Filled by the caller before the form is shown. Shown lists errors first, then warnings, then
    ''' infos.
    ''' </summary>
    Public Errors, Warnings, Infos As List(Of InspectionNotice)
    Public Level As IAbiatharLevelWrapper

    ''' <summary>
    ''' One list row. The list box shows its ToString, such as "Warning: " followed by the notice's
    ''' text, and keeps the notice for double-click.
    ''' </summary>
    Private Class Entry
        Public Kind As String
        Public Notice As InspectionNotice

        Public Overrides Function ToString() As String
            Return Kind & ": " & Notice.Text
        End Function
    End Class

    Private Sub InspectorResults_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ListResults.Items.Clear()
        ' The order of these groups sets the order of the list.
        For Each Group In {Tuple.Create("Error", Errors), Tuple.Create("Warning", Warnings), Tuple.Create("Info", Infos)}
            For Each Notice In Group.Item2
                ListResults.Items.Add(New Entry With {.Kind = Group.Item1, .Notice = Notice})
            Next
        Next
    End Sub

    Private Sub ListResults_DoubleClick(sender As Object, e As EventArgs) Handles ListResults.DoubleClick
        Dim Chosen As Entry = ListResults.SelectedItem
        ' When nothing is chosen, or the notice has no location, a double-click does nothing.
        If Chosen Is Nothing OrElse Not Chosen.Notice.Location.HasValue Then Return
        Main.WireupStateWrapper.ViewState.ZipToPoint(Chosen.Notice.Location.Value.X, Chosen.Notice.Location.Value.Y, True)
    End Sub
End Class
