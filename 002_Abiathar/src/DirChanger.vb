''' <summary>
''' Changes directories inside a Using statement.
''' </summary>
Public NotInheritable Class DirChanger
    Implements IDisposable
    ''' <summary>
    ''' The working directory is process-wide, so other code running meanwhile sees the changed
    ''' directory.
    ''' </summary>
    Private OrigDir As String
    ''' <summary>
    ''' Changes to a new directory
    ''' </summary>
    ''' <param name="Path">String path of new directory, use "." for current</param>
    Sub New(Path As String)
        'Save current directory and change directories
        OrigDir = My.Computer.FileSystem.CurrentDirectory
        ' An empty Path leaves the directory as it is. A bad path throws here, before Using
        ' begins, so nothing needs restoring.
        If Path <> "" Then
            My.Computer.FileSystem.CurrentDirectory = Path
        End If
    End Sub
    ''' <summary>
    ''' Returns to original directory
    ''' </summary>
    Sub Dispose() Implements System.IDisposable.Dispose
        'Revert directories to original
        My.Computer.FileSystem.CurrentDirectory = OrigDir
    End Sub
End Class
