''' <summary>
''' A palette tool named "Palette Copier", bound to the X key, that keeps the StandardTools
''' controller it is built with. When it starts, it runs the inherited tileset-tool setup and then
''' InitSelectPlane on the same state.
''' </summary>
Public Class CopierTlsTool : Inherits StandardAbiatharTilesetTool
    Public Sub New(ByVal Controller As StandardTools)
        MyBase.New(True, True, False, True)
        ' The controller goes into the inherited Control member, not into a field of this class.
        Me.Control = Controller
    End Sub

    Public Overrides Sub StartUse(ByVal Palette As Interop.IAbiatharTilesetViewWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Palette, Response)
        ' This runs only after the base StartUse has received the same Palette and Response.
        InitSelectPlane(Response)
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolCopy
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Palette Copier"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.X, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "X"
        End Get
    End Property
End Class
