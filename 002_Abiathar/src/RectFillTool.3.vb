Option Explicit On
Option Strict On

''' <summary>
''' Fills a rectangle chosen with a two-corner rectangle selection.
''' </summary>
Public Class RectFillTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        ' Uses the same five constructor flags as CircleFillTool, so both fillers get the same
        ' base setup.
        MyBase.New(True, True, False, True, False)
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Abiathar.Interop.IAbiatharLevelWrapper, ByVal Response As Abiathar.Interop.IAbiatharState)
        ' The base StartUse runs first, and then the rectangle selection plane is set up with the
        ' same response.
        MyBase.StartUse(Level, Response)
        ' Unlike the copier, the selection plane is not shown on activation.
        InitSelectPlane(SelPlaneType.RectSelect, Response)

        Response.SetDragTranslationMode(Abiathar.Interop.ClickDragTranslationMode.DirectCell, False)
        ' The prompt covers only the first corner, because the rectangle is defined by two clicks.
        Response.ViewState.SetContextHelpText("Click a corner of the rectangle to start defining it.", False)
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolRect
        End Get
    End Property

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Abiathar.Interop.IAbiatharState) As Boolean
        ' Every key press is declined by returning False, whatever the key or modifiers.
        Return False
    End Function

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Rectangle Filler"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Abiathar.Interop.ToolShortcutKeys
        Get
            ' The plain R key selects this tool, with all three flags passed as False.
            Return New Abiathar.Interop.ToolShortcutKeys(System.Windows.Forms.Keys.R, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            ' Shown to the user and kept equal to the R key that ShortcutKey returns.
            Return "R"
        End Get
    End Property
End Class
