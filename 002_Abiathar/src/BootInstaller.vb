''' <summary>
''' Installs the editor's own OS from its boot disc onto a disk and adds it to the Windows boot menu (bcdedit). Each
''' step runs as a Wait operation, in order: copy, create the boot entry, read its GUID, configure it, write the flag.
''' </summary>
Public Class BootInstaller
    Public OwnerMain As Main
    ''' <summary>Drive letter of the boot disc, e.g. "D"</summary>
    Public SourceDrive As String
    ''' <summary>Drive letter to install on, e.g. "C"</summary>
    Public TargetDrive As String
    ''' <summary>The running system's folder, where bcdedit is</summary>
    Public InstallRoot As String
    Public BcdGuid As String

    Private ReadOnly Property InstallFolder As String
        Get
            Return TargetDrive & ":\AbiatharOS"
        End Get
    End Property

    Private Function Bcdedit(Arguments As String) As String
        Dim Info As New ProcessStartInfo(InstallRoot & "\System32\bcdedit.exe", Arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .CreateNoWindow = True}
        Using Run As Process = Process.Start(Info)
            Bcdedit = Run.StandardOutput.ReadToEnd()
            Run.WaitForExit()
        End Using
    End Function

    Public Sub RunCopyOs()
        My.Computer.FileSystem.CopyDirectory(SourceDrive & ":\", InstallFolder, True)
    End Sub

    ''' <summary>
    ''' Creates the boot entry; bcdedit's answer, which holds the new entry's GUID, is kept in the install folder
    ''' </summary>
    Public Sub RunBcdInit()
        IO.File.WriteAllText(InstallFolder & "\bcdguid.txt", Bcdedit("/create /d ""AbiatharOS"" /application osloader"))
    End Sub

    Public Sub ReadBcdGuidFromFile()
        BcdGuid = Text.RegularExpressions.Regex.Match(IO.File.ReadAllText(InstallFolder & "\bcdguid.txt"), "\{[0-9A-Fa-f\-]+\}").Value
    End Sub

    Public Sub RunBcdConfig()
        Bcdedit("/set " & BcdGuid & " device partition=" & TargetDrive & ":")
        Bcdedit("/set " & BcdGuid & " osdevice partition=" & TargetDrive & ":")
        Bcdedit("/set " & BcdGuid & " path \AbiatharOS\Windows\System32\winload.exe")
        Bcdedit("/set " & BcdGuid & " systemroot \AbiatharOS\Windows")
        Bcdedit("/displayorder " & BcdGuid & " /addlast")
    End Sub

    ''' <summary>
    ''' The installed copy starts as the editor's OS (Splash looks for peos.aflag)
    ''' </summary>
    Public Sub CreateInstallFlag()
        IO.File.WriteAllText(InstallFolder & "\peos.aflag", BcdGuid)
    End Sub
End Class
