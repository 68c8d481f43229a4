Option Explicit On
Option Strict On

''' <summary>
''' Fills a circle chosen with a circle selection, starting from its centre.
''' </summary>
Public Class CircleFillTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        ' Passes the same five flags as RectFillTool, so the base class sets up both fillers
        ' alike; they differ only in selection shape, icon, name and shortcut.
        MyBase.New(True, True, False, True, False)
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Abiathar.Interop.IAbiatharLevelWrapper, ByVal Response As Abiathar.Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        ' Called after the base StartUse, so the circle selection plane is set up once the base
        ' has handled the level and response.
        InitSelectPlane(SelPlaneType.CircleSelect, Response)

        ' Drags map straight to level cells, which fits the single centre click the help text asks
        ' for.
        Response.SetDragTranslationMode(Abiathar.Interop.ClickDragTranslationMode.DirectCell, False)
        Response.ViewState.SetContextHelpText("Click the center of the circle.", False)
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolCircle
        End Get
    End Property

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Abiathar.Interop.IAbiatharState) As Boolean
        ' No keys are handled, so this returns False for every key and modifier combination.
        Return False
    End Function

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Circle Filler"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Abiathar.Interop.ToolShortcutKeys
        Get
            ' The D0 key, shown to the user as "0".
            Return New Abiathar.Interop.ToolShortcutKeys(System.Windows.Forms.Keys.D0, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            ' Kept equal to the D0 key that ShortcutKey returns.
            Return "0"
        End Get
    End Property
End Class
