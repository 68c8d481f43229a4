Imports System.IO
Imports System.Net

Module Main
    ''' <summary>
    ''' Resolves a version, downloads its instruction list, waits for the user, then runs the
    ''' instructions in order and finally launches any GO target; an exception anywhere prints its
    ''' message and ends the run.
    ''' </summary>
    Sub Main()
        Try
            ' Paths are appended directly to this value, so it must end with a separator for base
            ' + "NewVer.txt" to form a valid address.
            Dim base As String = My.Settings.UpdateServer
            Dim client As New WebClient()
            Dim version As String
            ' A version passed as the first argument skips the NewVer.txt lookup; otherwise the
            ' first CRLF-separated line of that file is used.
            If My.Application.CommandLineArgs.Count > 0 Then
                version = My.Application.CommandLineArgs.Item(0)
            Else
                Dim reader As New StreamReader(client.OpenRead(base + "NewVer.txt"))
                Dim versions As String() = Split(reader.ReadToEnd(), vbCrLf)
                version = versions(0)
                reader.Close()
            End If
            Dim updater As New StreamReader(client.OpenRead(base + version + "/UpdateInstructions.txt"))
            Dim data As String() = Split(updater.ReadToEnd(), vbCrLf)
            updater.Close()

            Console.WriteLine("Got update instructions for version " + version)
            Console.WriteLine("Ensure Abiathar is closed and press Enter to update")

            ' Pauses until Enter so the user can close Abiathar before its files are replaced.
            Console.ReadLine()

            ' An empty value means nothing is launched at the end; a later GO overrides an earlier
            ' one.
            Dim go As String = ""

            For Each line As String In data
                ' Tokens are split on single spaces, so paths cannot contain spaces; unknown
                ' keywords and blank lines match no case and are skipped.
                Dim dataLine As String() = Split(line, " ")
                Select Case dataLine(0)
                    Case "KILL"
                        'Delete the file if it exists
                        If My.Computer.FileSystem.FileExists(dataLine(1)) Then
                            Console.WriteLine("Deleting " + dataLine(1))
                            My.Computer.FileSystem.DeleteFile(dataLine(1))
                        End If
                    Case "DL"
                        'Download a file
                        Console.WriteLine("Downloading " + dataLine(1))
                        Dim data2 As Byte() = client.DownloadData(base + version + "/" + dataLine(1))
                        ' With extra tokens, only those destinations are written, e.g. "DL a.dll
                        ' x\a.dll y\a.dll" writes x\a.dll and y\a.dll but not a.dll.
                        If dataLine.Count = 2 Then
                            'The file only needs to be downloaded in one place
                            Dim writer As New FileStream(dataLine(1), FileMode.Create)
                            writer.Write(data2, 0, data2.Length)
                            writer.Close()
                        Else
                            'Save to multiple places
                            For Each dest As String In dataLine.Skip(2)
                                Try
                                    Dim writer As New FileStream(dest, FileMode.Create)
                                    writer.Write(data2, 0, data2.Length)
                                    writer.Close()
                                Catch
                                    Console.WriteLine("Couldn't download " + dataLine(1) + " to " + dest)
                                End Try
                            Next
                        End If
                    Case "MSG"
                        'Log a message
                        Console.WriteLine(line.Substring(4))
                    Case "GO"
                        'Jump to this file when done
                        Console.WriteLine("Ready to launch " + dataLine(1))
                        go = dataLine(1)
                    Case "EXEC"
                        'Run this command
                        Console.WriteLine("Executing " + dataLine(1))
                        ' Waits for the command to exit before the next instruction runs.
                        Shell(dataLine(1), AppWinStyle.NormalFocus, True)
                End Select
            Next
            client.Dispose()
            Console.WriteLine("Update complete!")
            If go <> "" Then
                Shell(go, AppWinStyle.NormalFocus, False)
            End If
        Catch ex As Exception
            ' Remaining instructions are skipped; earlier ones are not undone.
            Console.WriteLine("Update failed: " + ex.Message)
        End Try
    End Sub
End Module
