''' <summary>
''' Sets up the circle-fill tool: each activation starts a circular selection plane and asks the
''' user to click the circle's center. The tool leaves every key press unhandled and is bound to the
''' 0 key with matching shortcut text.
''' </summary>
Public Class CircleFillTool : Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, True, False, True, False)
    End Sub

    Public Overrides Sub StartUse(Level As Interop.IAbiatharLevelWrapper, Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        ' The selection plane is set up only after the base StartUse has run with this level and
        ' state.
        InitSelectPlane(SelPlaneType.CircleSelect, Response)
        Response.ViewState.SetContextHelpText("Click the center of the circle.", False)
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolCircle
        End Get
    End Property

    Public Overrides Function KeyPress(Key As Integer, Control As Boolean, Alt As Boolean, Shift As Boolean, Response As Interop.IAbiatharState) As Boolean
        ' Returning False passes every key on to other handlers.
        Return False
    End Function

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Circle Filler"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.D0, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "0"
        End Get
    End Property
End Class
