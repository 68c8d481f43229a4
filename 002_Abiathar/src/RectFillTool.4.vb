''' <summary>
''' Sets up the rectangle-fill tool: each activation starts a rectangular selection plane and asks
''' for a first corner. No keys are handled, and the tool is bound to R.
''' </summary>
Public Class RectFillTool : Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, True, False, True, False)
    End Sub

    Public Overrides Sub StartUse(Level As Interop.IAbiatharLevelWrapper, Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        ' The selection plane is initialised but not shown here, unlike in CopyTool, which calls
        ' ShowSelectPlane right away.
        InitSelectPlane(SelPlaneType.RectSelect, Response)
        Response.ViewState.SetContextHelpText("Click a corner of the rectangle to start defining it.", False)
    End Sub

    Public Overrides ReadOnly Property Icon As Image
        Get
            Return My.Resources.ToolRect
        End Get
    End Property

    Public Overrides Function KeyPress(Key As Integer, Control As Boolean, Alt As Boolean, Shift As Boolean, Response As Interop.IAbiatharState) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Rectangle Filler"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.R, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "R"
        End Get
    End Property
End Class
