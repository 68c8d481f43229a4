' Tileset tool listed as "Palette Copier", bound to the X key. It keeps the StandardTools
' controller it is given. Each time it is activated, it runs the base start-up and then prepares a
' selection plane.
Imports Abiathar.Interop

Public Class CopierTlstool
    Inherits StandardAbiatharTilesetTool

    Sub New(ByVal Controller As StandardTools)
        MyBase.New(True, True, False, True)
        ' Control is not declared in this class, so it is an inherited member; the controller
        ' passed in is stored there.
        Control = Controller
    End Sub

    Public Overrides Sub StartUse(ByVal Palette As Interop.IAbiatharTilesetViewWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Palette, Response)
        InitSelectPlane(Response)
    End Sub

    Public Overloads Overrides ReadOnly Property Icon() As System.Drawing.Image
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
            Return New ToolShortcutKeys(Keys.X, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "X"
        End Get
    End Property
End Class
