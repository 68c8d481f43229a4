Imports System.Windows.Forms
Imports Abiathar
Imports Abiathar.Interop

''' <summary>
''' The editor's start and its settings file, run in this process as the program runs them
''' </summary>
<Collection("Editor")>
Public Class EditorTests
    ''' <summary>
    ''' Each call returns a new, empty folder under the temp path, named with a fresh GUID in "N"
    ''' form (hex digits, no dashes), so no two tests share a settings file.
    ''' </summary>
    Private Shared Function NewFolder() As String
        NewFolder = Path.Combine(Path.GetTempPath(), "abied" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(NewFolder)
    End Function

    ''' <summary>
    ''' Shows the main window in Folder, answering every dialog it opens with Close, until Done holds
    ''' </summary>
    Friend Shared Function StartEditor(Folder As String, Done As Func(Of Boolean)) As Main
        ' The editor is started with Folder as the current directory; the first-start test then
        ' finds editor.aconf there, and HelpTests loads "editor.aconf" by a relative name.
        Directory.SetCurrentDirectory(Folder)
        ' Closer closes every modal window on each 100 ms tick so that no start-up dialog blocks
        ' the wait below; ticks run only while messages are pumped.
        Dim Closer As New Timer With {.Interval = 100}
        AddHandler Closer.Tick, Sub()
                                    ' The list is copied with ToList before any window is closed,
                                    ' because closing a form removes it from Application.OpenForms
                                    ' while it is being enumerated.
                                    For Each Dialog In Application.OpenForms.OfType(Of Form)().Where(Function(f) f.Modal).ToList()
                                        Dialog.Close()
                                    Next
                                End Sub
        Closer.Start()
        ' The default Main instance from My.Forms is the window that is shown and returned, so the
        ' tests work on the same window as the editor itself.
        StartEditor = Global.Abiathar.My.MyProject.Forms.Main
        StartEditor.Show()
        ' Messages are pumped until Done returns True or 20 seconds pass; a timeout does not fail
        ' here, so callers make their own asserts afterwards.
        Dim Until As Date = Now.AddSeconds(20)
        While Not Done() And Now < Until
            Application.DoEvents()
        End While
        ' Closer stops once the wait ends, so windows opened later are left to Dialogs.Answer or
        ' to the test itself.
        Closer.Stop()
    End Function

    <Fact>
    Public Sub FirstStartWritesSettingsAndRegistersTools()
        Dim Folder = NewFolder()
        ' In an empty folder the settings file appears only on first start, so its existence is
        ' the signal that start-up has finished.
        Dim Editor = StartEditor(Folder, Function() File.Exists(Path.Combine(Folder, "editor.aconf")))
        Try
            Assert.True(File.Exists(Path.Combine(Folder, "editor.aconf")))
            Assert.Contains(Main.LoadedTools, Function(t) TypeOf t Is PencilTool)
            Assert.Contains(Main.LoadedTools, Function(t) TypeOf t Is TileReplaceTool)
            Assert.Contains(Main.LoadedTileTools, Function(t) TypeOf t Is TliModifyTlstool)
            Assert.Same(Main.LoadedTools(0), Main.CurTool)
            ' The Tools menu must hold exactly one item per loaded tool.
            Assert.Equal(Main.LoadedTools.Count, Editor.ToolsToolStripMenuItem.DropDownItems.Count)
        Finally
            Editor.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SettingsRoundTrip()
        Dim Folder = NewFolder()
        Dim FileName = Path.Combine(Folder, "editor.aconf")
        ' Each value set below differs from the default, so an assert can only pass if that value
        ' went through Save and Load.
        Dim Config As New AbiatharCoreConfig
        Config.DefaultView.Zoom = 48
        Config.Colors.Grid = &H80FF0000
        Config.BitmapExporter.AutoFilename = "%l.png"
        ' A Nothing path checks that null is kept through the file and not turned into an empty
        ' string.
        Config.VeriMapsCertPath = Nothing
        Config.Save(FileName)

        Dim Loaded As New AbiatharCoreConfig
        Loaded.Load(FileName)
        Assert.Equal(48, Loaded.DefaultView.Zoom)
        Assert.Equal(&H80FF0000, Loaded.Colors.Grid)
        Assert.Equal("%l.png", Loaded.BitmapExporter.AutoFilename)
        Assert.Null(Loaded.VeriMapsCertPath)

        ' Duplicate must give a deep copy: setting Copy's zoom to 16 leaves Loaded's at 48, so the
        ' nested DefaultView object is not shared.
        Dim Copy As AbiatharCoreConfig = Loaded.Duplicate()
        Copy.DefaultView.Zoom = 16
        Assert.Equal(48, Loaded.DefaultView.Zoom)
        Assert.Equal("%l.png", Copy.BitmapExporter.AutoFilename)
    End Sub

    <Fact>
    Public Sub MissingSettingsKeepDefaultsAndCorruptOnesThrow()
        Dim Folder = NewFolder()
        Dim Config As New AbiatharCoreConfig
        ' Loading a file that does not exist keeps the defaults and does not throw.
        Config.Load(Path.Combine(Folder, "absent.aconf"))
        Assert.Equal(New AbiatharCoreConfig().DefaultView.Zoom, Config.DefaultView.Zoom)
        ' "maybe" cannot be read as a Boolean, and the file at 273 is cut off mid-element;
        ' ThrowsAny accepts any exception type for both.
        File.WriteAllText(Path.Combine(Folder, "bad.aconf"), "<AbiatharCoreConfig><UseDrag>maybe</UseDrag></AbiatharCoreConfig>")
        Assert.ThrowsAny(Of Exception)(Sub() Config.Load(Path.Combine(Folder, "bad.aconf")))
        File.WriteAllText(Path.Combine(Folder, "broken.aconf"), "<AbiatharCoreConfig><UseDrag>")
        Assert.ThrowsAny(Of Exception)(Sub() Config.Load(Path.Combine(Folder, "broken.aconf")))
    End Sub
End Class

''' <summary>
''' Tile properties packed into one number, shown in the Tile Property Modifier's window and packed again
''' </summary>
<Collection("Editor")>
Public Class TilePropertyTests
    ''' <summary>
    ''' The raw value goes into the TileProperty window through Setup, and Final packs the controls
    ''' back into a number; equality with Raw means no field was lost. A fresh GeneralConfig makes
    ''' the window run with default settings, whatever earlier tests changed.
    ''' </summary>
    Private Shared Function RoundTrip(Raw As ULong, Foreground As Boolean) As ULong
        Main.GeneralConfig = New AbiatharCoreConfig
        Using Window As New TileProperty
            Window.Show()
            Window.LoadPropertyLists(New AbiatharFileConfig)
            Window.Setup(Raw, Foreground)
            Return Window.Final()
        End Using
    End Function

    <Fact>
    Public Sub ForegroundPropertiesSurviveTheWindow()
        ' The arguments, in order, are right, left, top, bottom, special effect, foreground flag,
        ' animation offset and animation time, as the asserts below read them back; the offset of
        ' -3 checks that its sign survives.
        Dim Raw As ULong = PropertyAssemblyHelper.AssembleForegroundProperty(3, 1, 17, 9, 15, True, -3, 12)
        Assert.Equal(Raw, RoundTrip(Raw, True))
        Assert.Equal(3, TileinfoHelper.RightProperty(Raw))
        Assert.Equal(1, TileinfoHelper.LeftProperty(Raw))
        Assert.Equal(17, TileinfoHelper.TopProperty(Raw))
        Assert.Equal(9, TileinfoHelper.BottomProperty(Raw))
        Assert.Equal(15, TileinfoHelper.SpecialEffect(Raw))
        Assert.True(TileinfoHelper.IsForeground(Raw))
        Assert.Equal(-3, TileinfoHelper.AnimOffset(Raw))
        Assert.Equal(12, TileinfoHelper.AnimTime(Raw))
        ' Plain uses the top values 127 and 255 with the foreground bit off, yet it still goes
        ' through the window in foreground mode, so that mode does not depend on the bit.
        Dim Plain As ULong = PropertyAssemblyHelper.AssembleForegroundProperty(1, 0, 1, 0, 127, False, 127, 255)
        Assert.Equal(Plain, RoundTrip(Plain, True))
        Assert.False(TileinfoHelper.IsForeground(Plain))
        Assert.Equal(127, TileinfoHelper.SpecialEffect(Plain))
    End Sub

    <Fact>
    Public Sub BackgroundPropertiesSurviveTheWindow()
        ' A background property packs into a UShort, here offset -127 and time 200; it is widened
        ' to ULong to match what Final returns.
        Dim Raw As UShort = PropertyAssemblyHelper.AssembleBackgroundProperty(-127, 200)
        Assert.Equal(CULng(Raw), RoundTrip(Raw, False))
        Assert.Equal(-127, BackgroundAnimHelper.AnimOffset(Raw))
        Assert.Equal(200, BackgroundAnimHelper.AnimTime(Raw))
    End Sub
End Class
