Imports System.Windows.Forms
Imports Abiathar
Imports Abiathar.Interop

''' <summary>
''' Configuration, the tour, the About windows and the editor's own OS
''' </summary>
<Collection("Editor")>
Public Class HelpTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test opens its own sample editor; the
    ''' "Editor" collection runs them one at a time over the shared static Main state.
    ''' </summary>
    Private Editor As Main

    Public Sub New()
        Editor = ViewTests.OpenSample()
    End Sub

    Private Sub Finish()
        ' ChangesMade is cleared before Close, so closing finds no unsaved changes to report.
        Main.ChangesMade = False
        Editor.Close()
    End Sub

    <Fact>
    Public Sub SettingsChangedInTheConfigurationWindowApplyAndAreSaved()
        Try
            Dim Change As Action(Of Form) = Sub(Dialog)
                                                Dim Window = DirectCast(Dialog, Settings)
                                                Window.GnPlaneLabels.Checked = False
                                                Window.HxSelTiles.Checked = False
                                                Window.ButtonSave.PerformClick()
                                            End Sub
            ' Tile 26 is selected so that, once hexadecimal display of the selected tile is turned
            ' off, its label must read "26" in decimal.
            Main.SelTile(0) = 26
            ' F12 opens the Settings window, and Dialogs.Answer passes it to Change, which saves
            ' it.
            Dialogs.Answer(Sub() ViewTests.Press(Editor, Keys.F12), Change)
            Assert.False(Editor.LabelBackground.Visible)
            Assert.Equal("26", Editor.LabelTileBackground.Text)
            Dim Saved As New AbiatharCoreConfig
            ' The configuration window must also write its changes to editor.aconf in the editor's
            ' current folder, not only apply them.
            Saved.Load("editor.aconf")
            Assert.False(Saved.ShowPlaneNameLabels)
            Assert.False(Saved.UseHexadecimalDisplay.SelectedTile)
        Finally
            ' GeneralConfig is shared by later tests in the collection, so both options are turned
            ' back on.
            Main.GeneralConfig.ShowPlaneNameLabels = True
            Main.GeneralConfig.UseHexadecimalDisplay.SelectedTile = True
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub FadedTipLeavesTheKeyboardAndNoWindowOpen()
        Try
            ' Tips are shown only while ShowDidYouKnow is on; it is switched off again in Finally.
            Main.GeneralConfig.ShowDidYouKnow = True
            Editor.ShowTip("Tip", False)
            Dim Tip = Application.OpenForms.OfType(Of DidYouKnow)().Single()
            Assert.True(Tip.Visible)
            ' With opacity near zero, the loop pumps messages for up to 5 seconds until the tip
            ' hides.
            Tip.Opacity = 0.02
            Dim Until As Date = Now.AddSeconds(5)
            While Tip.Visible And Now < Until
                Application.DoEvents()
            End While
            ' After the fade, no window other than the editor may still hold keyboard focus.
            Assert.False(Application.OpenForms.Cast(Of Form)().Any(Function(f) f IsNot Editor AndAlso f.ContainsFocus))
            Finish()
            ' Once the editor has closed, no window of any kind may remain open, including the
            ' tip.
            Assert.Empty(Application.OpenForms)
        Finally
            Main.GeneralConfig.ShowDidYouKnow = False
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub TourMovesOnWhenAProjectIsOpened()
        Try
            ' The working set is closed first, so the tour starts at a stop that waits for a
            ' project to be opened.
            Editor.CloseWorkingSet(False)
            Editor.StartTour()
            ' The tour's current stop is read from the tour extension's Measurements each time, so
            ' the value before opening can be compared with the value after.
            Dim CurrentStop = Function() Main.TourExtension.Metadata.Measurements("CurrentStop")
            Dim Waiting = CurrentStop()
            Assert.True(Editor.PanelTour.Visible)
            Editor.OpenProject(Path.Combine(Main.OpenedLocation, "Sample.adeps"))
            Assert.NotEqual(Waiting, CurrentStop())
            Assert.StartsWith("Great, you have a new project!", Editor.LabelTourGuidance.Text)
        Finally
            Main.TourExtension.StopTour()
            Finish()
        End Try
    End Sub

    <Fact>
    Public Sub AboutAndExtensionWindowsTellTheirMetadata()
        Try
            ' Each About window adds one entry of the form title|name and
            ' version|author|description, in the order the windows opened.
            Dim Shown As New List(Of String)
            Dim Read As Action(Of Form) = Sub(Dialog)
                                              Dim Window = DirectCast(Dialog, ExtensionAbout)
                                              Shown.Add(Window.Text & "|" & Window.LabelNameVer.Text & "|" & Window.LabelAuthor.Text & "|" & Window.LabelDescription.Text)
                                              Window.Close()
                                          End Sub
            Dialogs.Answer(Sub() Editor.AboutToolStripMenuItem.PerformClick(), Read)
            Dim Tour = Editor.ExtensionsToolStripMenuItem.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text = "Abiathar Tour")
            ' The tour's item is found by its menu text; Read closes each About window itself, so
            ' no reply is left over.
            Dialogs.Answer(Sub() Tour.PerformClick(), Read)
            Assert.Equal({"About|Abiathar version " & Versioning.CurrentVersionName & "|Author: Fenwick|Standard tools for Abiathar",
                          "About|Abiathar Tour version " & Versioning.CurrentVersionName & "|Author: Example Author|Integrated tour/OOBE for Abiathar"}, Shown)
            ' The Extensions menu must hold exactly one item per loaded extension.
            Assert.Equal(Main.LoadedExtensions.Count, Editor.ExtensionsToolStripMenuItem.DropDownItems.Count)
        Finally
            Finish()
        End Try
    End Sub

    ''' <summary>
    ''' The install as OS | Install runs it, through the stand-ins for Windows PE's bcdedit (stubs/peos) under
    ''' SYSTEMROOT, with the drive letters of the boot disc and the hard disk (their "D:" and "C:" folders here)
    ''' </summary>
    <Fact>
    Public Sub InstallRunsThroughTheStandInsToItsFlagFile()
        ' SYSTEMROOT applies to the whole process, so its old value is kept and put back in
        ' Finally.
        Dim OldRoot = Environment.GetEnvironmentVariable("SYSTEMROOT")
        Try
            ' The path climbs five folders from the test binaries to reach stubs/peos/Windows.
            Dim Stubs = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "stubs", "peos", "Windows"))
            Environment.SetEnvironmentVariable("SYSTEMROOT", Stubs)
            ' STANDIN_LOG names the file whose lines are read at 449 as the commands that were
            ' run.
            Environment.SetEnvironmentVariable("STANDIN_LOG", Path.Combine(Main.OpenedLocation, "standin.log"))
            Dim Disc = Path.GetFullPath("D:"), Disk = Path.GetFullPath("C:")
            Directory.CreateDirectory(Path.Combine(Disc, "Windows"))
            File.WriteAllText(Path.Combine(Disc, "Windows", "winload.exe"), "boot")
            Directory.CreateDirectory(Disk)
            ' Setting DialogResult to OK closes the modal window as accepted, without clicking
            ' Install.
            Dim Drives As Action(Of Form) = Sub(Dialog)
                                                Dim Window = DirectCast(Dialog, PeosInstallDisks)
                                                Window.TextCD.Text = "D"
                                                Window.TextDisk.Text = "C"
                                                ' As its Install button does where both are drives of the right kinds
                                                Window.DialogResult = DialogResult.OK
                                            End Sub
            ' The replies go in order: Drives answers the disks window, then "No" clicks that
            ' button on the message box that follows.
            Dialogs.Answer(Sub() Editor.InstallToolStripMenuItem.PerformClick(), Drives, "No")
            Dim Installed = Path.Combine(Disk, "AbiatharOS")
            Assert.True(File.Exists(Path.Combine(Installed, "Windows", "winload.exe")))
            Dim Guid As String = File.ReadAllText(Path.Combine(Installed, "peos.aflag"))
            ' The flag file must hold only a braced GUID: 36 lowercase hex digits and dashes.
            Assert.Matches("^\{[0-9a-f\-]{36}\}$", Guid)
            Dim Calls = File.ReadAllLines(Path.Combine(Main.OpenedLocation, "standin.log"))
            ' The first logged call must create the boot entry, and the last must add it to the
            ' end of the display order.
            Assert.StartsWith("bcdedit.exe /create", Calls(0))
            Assert.Contains("bcdedit.exe /set " & Guid & " device partition=C:", Calls)
            Assert.Equal("bcdedit.exe /displayorder " & Guid & " /addlast", Calls.Last())
        Finally
            Environment.SetEnvironmentVariable("SYSTEMROOT", OldRoot)
            Environment.SetEnvironmentVariable("STANDIN_LOG", Nothing)
            Finish()
        End Try
    End Sub
End Class
