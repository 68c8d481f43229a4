' Prepares the level for link placement. When started, it sets direct-cell drag mode, shows help
' text for the click and right-click actions, and keeps the level's links render plane in
' LinksPlane. Click handling comes from the inherited base class.
Option Explicit On
Option Strict On

Public Class LinkerTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, False, False, False, False)
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolLinker
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Linker"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Abiathar.Interop.ToolShortcutKeys
        Get
            Return New Abiathar.Interop.ToolShortcutKeys(System.Windows.Forms.Keys.K, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "K"
        End Get
    End Property

    Public Overrides Sub StartUse(ByVal Level As Abiathar.Interop.IAbiatharLevelWrapper, ByVal Response As Abiathar.Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)

        Response.SetDragTranslationMode(Abiathar.Interop.ClickDragTranslationMode.DirectCell, False)
        Response.ViewState.SetContextHelpText("Click to set the link's source, which is where the infoplane will be modified." & vbCrLf & vbCrLf & _
    "Right-click to copy the infoplane value that will link to the spot to the selected tile bay.", False)

        ' The plane is looked up by name for the current level; DirectCast throws an
        ' InvalidCastException if the plane is of some other type.
        LinksPlane = DirectCast(Response.ViewState.GetPlane("Abiathar:Links", Response.CurLevelID), LinksRenderPlane)
    End Sub
End Class
