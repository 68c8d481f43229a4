''' <summary>
''' Provides a palette copy tool bound to the X key. StartUse runs the base start-up, then
''' initializes and shows the selection plane for the given state. It then sets MiniOverlay from the
''' "Core/Preview/CopySelect" configuration entry converted with CBool. The constructor stores the
''' given controller in Control, and the icon, name and shortcut text are fixed values.
''' </summary>
Public Class CopierTlstool
    Inherits StandardAbiatharTilesetTool

    Public Sub New(ByVal Controller As StandardTools)
        MyBase.New(True, True, False, True)
        Me.Control = Controller
    End Sub

    Public Overrides Sub StartUse(ByVal Palette As Interop.IAbiatharTilesetViewWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Palette, Response)
        InitSelectPlane(Response)
        ShowSelectPlane(True)
        MiniOverlay = CBool(Interop.ConfigHelper.Element(Response.ViewState.Config, "Core/Preview/CopySelect"))
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolCopy
        End Get
    End Property

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Palette Copier"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.X, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "X"
        End Get
    End Property
End Class
