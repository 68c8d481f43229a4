''' <summary>
''' Level tool behind the C shortcut that, on each activation, runs the base setup and then opens a
''' rectangular selection plane for the user to drag over. It keeps the shared StandardTools object
''' and the PasteTool it was built with. PasteTool reads copied tiles from that same StandardTools
''' object's CopiedBlock.
''' </summary>
Public Class CopyTool
    Inherits StandardAbiatharLevelTool

    Private Control As StandardTools
    Private Paster As PasteTool

    Public Sub New(ByVal Controller As StandardTools, ByVal PasteTool As PasteTool)
        MyBase.New(True, True, False, True, False)
        Me.Control = Controller
        Me.Paster = PasteTool
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolCopy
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
            Return "Copier"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.C, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "C"
        End Get
    End Property

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        InitSelectPlane(SelPlaneType.RectSelect, Response)
    End Sub
End Class
