Imports System.Diagnostics
Imports System.Net.Sockets

''' <summary>
''' Runs the updater as a user does, against the stand-in update server (Python's http.server over a folder on 127.0.0.1)
''' </summary>
Public Class UpdaterTests
    ''' <summary>
    ''' Binding to port 0 lets the operating system pick a free loopback port. The listener is
    ''' stopped at once so that port can be reused.
    ''' </summary>
    Private Shared Function FreePort() As Integer
        Dim Listener As New TcpListener(Net.IPAddress.Loopback, 0)
        Listener.Start()
        FreePort = CType(Listener.LocalEndpoint, Net.IPEndPoint).Port
        Listener.Stop()
    End Function
    ''' <summary>
    ''' Starts Python's HTTP server on Root, bound to loopback. It then tries to connect up to 100
    ''' times, 100 ms apart (about ten seconds), and returns the process as soon as a connection
    ''' succeeds. If none succeeds it still returns the process.
    ''' </summary>
    Private Shared Function Serve(Root As String, Port As Integer) As Process
        Serve = Process.Start(New ProcessStartInfo("python3", "-m http.server " & Port & " --bind 127.0.0.1 --directory """ & Root & """") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        For i = 1 To 100
            Try
                Using Client As New TcpClient("127.0.0.1", Port)
                    Return Serve
                End Using
            Catch ex As SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Function
    ''' <summary>Copies the updater beside WorkDir with its server setting pointed at Server, runs it there, presses Enter and returns what it printed</summary>
    Private Shared Function RunUpdater(Server As String, WorkDir As String, Args As String) As String
        ' The updater runs from a bin folder beside WorkDir, while WorkDir itself is its working
        ' directory.
        Dim BinDir = Path.Combine(WorkDir, "..", "bin")
        Directory.CreateDirectory(BinDir)
        Dim Exe = Path.Combine(BinDir, "AbiatharUpdater.exe")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AbiatharUpdater.exe"), Exe, True)
        ' The copied config gets the server prefix swapped for Server. The replaced prefix ends in
        ' a slash, so callers pass Server with a trailing slash.
        File.WriteAllText(Exe & ".config", File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AbiatharUpdater.exe.config")).Replace("https://downloads.example/Abiathar/", Server))
        Dim Info As New ProcessStartInfo("mono", """" & Exe & """ " & Args) With {.UseShellExecute = False, .WorkingDirectory = WorkDir, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        Using Updater = Process.Start(Info)
            ' The blank line answers the updater's wait for Enter. Reading all output before
            ' WaitForExit keeps a full output pipe from blocking both processes.
            Updater.StandardInput.WriteLine()
            RunUpdater = Updater.StandardOutput.ReadToEnd()
            Updater.WaitForExit()
        End Using
    End Function
    Private Shared Function NewFolder() As String
        ' The GUID's "N" format gives 32 hex digits without dashes, so each test gets its own
        ' temporary folder.
        NewFolder = Path.Combine(Path.GetTempPath(), "abiupd" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(NewFolder)
    End Function

    <Fact>
    Public Sub UpdatesFolderFromServer()
        Dim Root = NewFolder()
        Directory.CreateDirectory(Path.Combine(Root, "srv", "Abiathar", "2.1"))
        ' NewVer.txt lists 2.1 before 2.0, and the instructions sit in the 2.1 folder.
        File.WriteAllText(Path.Combine(Root, "srv", "Abiathar", "NewVer.txt"), "2.1" & vbCrLf & "2.0")
        ' The three instructions are checked by the asserts below. MSG shows its text, KILL
        ' deletes old.txt, and DL fetches lib.dat and saves it as both one.dat and two.dat.
        File.WriteAllText(Path.Combine(Root, "srv", "Abiathar", "2.1", "UpdateInstructions.txt"), "MSG Welcome to 2.1" & vbCrLf & "KILL old.txt" & vbCrLf & "DL lib.dat one.dat two.dat")
        File.WriteAllText(Path.Combine(Root, "srv", "Abiathar", "2.1", "lib.dat"), "new library")
        Dim App = Path.Combine(Root, "app")
        Directory.CreateDirectory(App)
        File.WriteAllText(Path.Combine(App, "old.txt"), "old")
        Dim Port = FreePort()
        ' Serving the srv folder maps the URL path /Abiathar/ to srv/Abiathar.
        Using Server = Serve(Path.Combine(Root, "srv"), Port)
            Try
                Dim Output = RunUpdater("http://127.0.0.1:" & Port & "/Abiathar/", App, "")
                Assert.Contains("Welcome to 2.1", Output)
                Assert.Contains("Update complete!", Output)
            Finally
                ' Killing the server in Finally stops it even when an assert fails.
                Server.Kill()
            End Try
        End Using
        Assert.False(File.Exists(Path.Combine(App, "old.txt")))
        Assert.Equal("new library", File.ReadAllText(Path.Combine(App, "one.dat")))
        Assert.Equal("new library", File.ReadAllText(Path.Combine(App, "two.dat")))
    End Sub

    <Fact>
    Public Sub UnreachableServerFails()
        Dim App = Path.Combine(NewFolder(), "app")
        Directory.CreateDirectory(App)
        ' No server is started on this freshly freed port, and the version 2.1 is passed on the
        ' command line.
        Dim Output = RunUpdater("http://127.0.0.1:" & FreePort() & "/Abiathar/", App, "2.1")
        Assert.Contains("Update failed: ", Output)
        Assert.DoesNotContain("Update complete!", Output)
    End Sub
End Class
