' Handles any exception that escapes the application: it tells the user, offers to save levels
' still in memory through the main form, writes the exception to a timestamped log file, then ends
' the program. It reads the shared Main.RenderCrash and Main.Levels and clears Main.ChangesMade
' before exiting.
Namespace My
    Partial Friend Class MyApplication
        Private Sub MyApplication_UnhandledException(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            Dim Message As String = "Oh! Death!" & vbCrLf & vbCrLf & "Abiathar has crashed"
            ' The cast is needed only to call SaveWorkingSet on the form instance.
            Dim MonkeyBoy As Global.Abiathar.Main = CType(MainForm, Global.Abiathar.Main)
            If Global.Abiathar.Main.RenderCrash Then
                Message &= ", as has the renderer."
            Else
                Message &= "."
            End If
            ' Saving is offered only when Levels is set.
            If Not Global.Abiathar.Main.Levels Is Nothing Then
                Message &= " Your levels are intact." & vbCrLf & vbCrLf & "Would you like to try to save them in their current state? Making a back-up now is strongly advisable."
                If MsgBox(Message, MsgBoxStyle.YesNo Or MsgBoxStyle.Critical) = MsgBoxResult.Yes Then
                    Try
                        MonkeyBoy.SaveWorkingSet()
                    Catch ex As Exception
                        ' A failed save is caught here, so the log below is still written.
                        MsgBox("Saving failed. Levels may be corrupted.", MsgBoxStyle.Critical)
                    End Try
                End If
            Else
                Message &= vbCrLf & vbCrLf & "If levels were in memory, they are not recoverable."
                MsgBox(Message, MsgBoxStyle.Critical)
            End If
            ' The timestamp uses hyphens instead of colons to keep the file name legal.
            Dim Sw As New IO.StreamWriter(DateTime.Now.ToString("yyyy-MM-dd HH-mm-ss") & ".aerrl")
            Sw.WriteLine(e.Exception.GetType().Name & ": " & e.Exception.Message)
            Sw.WriteLine(e.Exception.StackTrace)
            ' Only one level of inner exception is logged.
            If Not e.Exception.InnerException Is Nothing Then
                Sw.WriteLine()
                Sw.WriteLine("InnerException: " & e.Exception.InnerException.GetType().Name & ": " & e.Exception.InnerException.Message)
                Sw.WriteLine(e.Exception.InnerException.StackTrace)
            End If
            Sw.Flush()
            Sw.Close()
            Global.Abiathar.Main.ChangesMade = False
            ' Ends the program once the handler returns.
            e.ExitApplication = True
        End Sub
    End Class
End Namespace
