''' <summary>
''' The usual open and save dialogs
''' </summary>
Public Class WindowsFileDialog
    Implements IAbiatharFileDialog

    ''' <summary>
    ''' The wrapped shell dialog. Every property and both ShowDialog overloads pass straight through
    ''' to it, and Dispose releases it.
    ''' </summary>
    Private ReadOnly Dialog As FileDialog

    Public Sub New(ByVal IsSave As Boolean)
        ' DirectCast gives both branches of If the common type FileDialog, so either the save or
        ' the open dialog is held through its base class.
        Dialog = If(IsSave, DirectCast(New SaveFileDialog(), FileDialog), New OpenFileDialog())
    End Sub

    Public Property Filter As String Implements IAbiatharFileDialog.Filter
        Get
            Return Dialog.Filter
        End Get
        Set(value As String)
            Dialog.Filter = value
        End Set
    End Property

    Public Property DefaultExt As String Implements IAbiatharFileDialog.DefaultExt
        Get
            Return Dialog.DefaultExt
        End Get
        Set(value As String)
            Dialog.DefaultExt = value
        End Set
    End Property

    Public Property InitialDirectory As String Implements IAbiatharFileDialog.InitialDirectory
        Get
            Return Dialog.InitialDirectory
        End Get
        Set(value As String)
            Dialog.InitialDirectory = value
        End Set
    End Property

    Public Property CheckFileExists As Boolean Implements IAbiatharFileDialog.CheckFileExists
        Get
            Return Dialog.CheckFileExists
        End Get
        Set(value As Boolean)
            Dialog.CheckFileExists = value
        End Set
    End Property

    Public Property Title As String Implements IAbiatharFileDialog.Title
        Get
            Return Dialog.Title
        End Get
        Set(value As String)
            Dialog.Title = value
        End Set
    End Property

    Public Property FileName As String Implements IAbiatharFileDialog.FileName
        Get
            Return Dialog.FileName
        End Get
        Set(value As String)
            Dialog.FileName = value
        End Set
    End Property

    Public Function ShowDialog() As DialogResult Implements IAbiatharFileDialog.ShowDialog
        Return Dialog.ShowDialog()
    End Function

    Public Function ShowDialog(Parent As IWin32Window) As DialogResult Implements IAbiatharFileDialog.ShowDialog
        Return Dialog.ShowDialog(Parent)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Dialog.Dispose()
    End Sub
End Class

''' <summary>
''' The file dialog of the editor's own OS, which has no shell dialogs: the path is typed in
''' </summary>
Public Class PeosFileDialog
    Implements IAbiatharFileDialog

    ''' <summary>
    ''' Only used to pick the prompt's fallback title: "Save" or "Open" when Title is Nothing.
    ''' </summary>
    Private ReadOnly IsSave As Boolean
    Public Property Filter As String Implements IAbiatharFileDialog.Filter
    Public Property DefaultExt As String Implements IAbiatharFileDialog.DefaultExt
    Public Property InitialDirectory As String Implements IAbiatharFileDialog.InitialDirectory
    Public Property CheckFileExists As Boolean Implements IAbiatharFileDialog.CheckFileExists
    Public Property Title As String Implements IAbiatharFileDialog.Title
    Public Property FileName As String Implements IAbiatharFileDialog.FileName

    Public Sub New(ByVal IsSave As Boolean)
        Me.IsSave = IsSave
        ' Starts empty, so the first prompt shows a blank answer box instead of Nothing.
        FileName = ""
    End Sub

    Public Function ShowDialog() As DialogResult Implements IAbiatharFileDialog.ShowDialog
        ' The filter's pipes become ": " in the prompt, so "Abiathar projects|*.adeps" reads
        ' "Abiathar projects: *.adeps". The current FileName is the prefilled answer.
        Dim Typed As String = InputBox("File name" & If(Filter <> "", " (" & Filter.Replace("|", ": ") & ")", ""), If(Title, If(IsSave, "Save", "Open")), FileName)
        ' InputBox returns "" both for Cancel and for an empty answer, so both count as a cancel.
        If Typed = "" Then Return DialogResult.Cancel
        ' A relative name is placed in InitialDirectory, so "level.adeps" with "C:\Work" becomes
        ' "C:\Work\level.adeps". A rooted name is kept as typed.
        If InitialDirectory <> "" AndAlso Not IO.Path.IsPathRooted(Typed) Then Typed = IO.Path.Combine(InitialDirectory, Typed)
        ' A name without an extension takes DefaultExt, with or without its leading dot: "map"
        ' with "adeps" or ".adeps" gives "map.adeps".
        If IO.Path.GetExtension(Typed) = "" AndAlso DefaultExt <> "" Then Typed &= "." & DefaultExt.TrimStart("."c)
        ' A missing file cancels after the message, and FileName keeps its earlier value.
        If CheckFileExists AndAlso Not IO.File.Exists(Typed) Then
            MsgBox("The file does not exist.", MsgBoxStyle.Exclamation)
            Return DialogResult.Cancel
        End If
        ' FileName changes only when the dialog returns OK.
        FileName = Typed
        Return DialogResult.OK
    End Function

    ''' <summary>
    ''' The owner window is not used; the input box appears as in the parameterless overload.
    ''' </summary>
    Public Function ShowDialog(Parent As IWin32Window) As DialogResult Implements IAbiatharFileDialog.ShowDialog
        Return ShowDialog()
    End Function

    ''' <summary>
    ''' Holds no disposable resources, so there is nothing to release.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class
