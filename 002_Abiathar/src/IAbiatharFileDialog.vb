''' <summary>
''' Abstracts a disposable file-picking dialog. Callers set the filter, extension, starting folder,
''' existence check and title, then call ShowDialog (optionally with an owner window) and read
''' FileName.
''' </summary>
Public Interface IAbiatharFileDialog
    Inherits IDisposable

    Property Filter As String
    Property DefaultExt As String
    Property InitialDirectory As String
    Property CheckFileExists As Boolean
    Property Title As String
    Function ShowDialog() As DialogResult
    Function ShowDialog(Parent As IWin32Window) As DialogResult
    Property FileName As String
End Interface
