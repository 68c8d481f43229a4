''' <summary>
''' Level tool registered as Rectangle Filler under the R shortcut. On activation it runs the base
''' setup and then opens a rectangular selection plane, the same setup CopyTool uses with the same
''' constructor flags.
''' </summary>
Public Class RectFillTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, True, False, True, False)
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        InitSelectPlane(SelPlaneType.RectSelect, Response)
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolRect
        End Get
    End Property

    ''' <summary>
    ''' Returns False for every key, so this tool handles no key presses itself.
    ''' </summary>
    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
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
