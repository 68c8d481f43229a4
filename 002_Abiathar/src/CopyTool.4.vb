''' <summary>
''' Copy tool: on activation it opens a rectangular selection plane and shows it at once. It then
''' prompts for either two corner clicks or one drag to mark the area to copy. The constructor keeps
''' the shared StandardTools controller and the given PasteTool in Control and Paster, and the tool
''' is bound to the C key.
''' </summary>
Public Class CopyTool : Inherits StandardAbiatharLevelTool

    Public Sub New(Controller As StandardTools, PasteTool As PasteTool)
        MyBase.New(True, True, False, True, False)
        Control = Controller
        Paster = PasteTool
    End Sub

    Public Overrides ReadOnly Property Icon As Image
        Get
            Return My.Resources.ToolCopy
        End Get
    End Property

    Public Overrides Function KeyPress(Key As Integer, Control As Boolean, Alt As Boolean, Shift As Boolean, Response As Interop.IAbiatharState) As Boolean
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

    Public Overrides Sub StartUse(Level As Interop.IAbiatharLevelWrapper, Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        InitSelectPlane(SelPlaneType.RectSelect, Response)
        ShowSelectPlane(True)
        ' The overlay setting is read from the core config on every activation, so a changed
        ' setting takes effect the next time the tool starts.
        TempOverlay = DirectCast(Response.ViewState.Config, AbiatharCoreConfig).KeenNextNostalgia.CopyToolMousePosition
        Response.ViewState.SetContextHelpText("Click to set one corner of the rectangular area to be copied. Alternatively, click and drag in one motion to define the copy area.", False)
    End Sub
End Class
