' Turns the level view into a rectangle selector for copying. When the tool starts, it sets up a
' rectangular select plane, shows it and switches mouse dragging to direct cell mode, and the
' inherited base class handles the clicks and drags. The controller and paste tool given to the
' constructor are kept on the instance. Mouse moves reach the base class only after a first corner
' has been set.
Option Explicit On
Option Strict On

Public Class CopyTool
    Inherits StandardAbiatharLevelTool

    ''' <summary>
    ''' Controller is stored in Control and PasteTool in Paster so the inherited selection code can
    ''' reach them after construction.
    ''' </summary>
    Public Sub New(ByVal Controller As StandardTools, ByVal PasteTool As PasteTool)
        MyBase.New(True, True, False, True, False)
        Control = Controller
        Paster = PasteTool
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolCopy
        End Get
    End Property

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Abiathar.Interop.IAbiatharState) As Boolean
        ' Returning False leaves every key unhandled by this tool.
        Return False
    End Function

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Copier"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Abiathar.Interop.ToolShortcutKeys
        Get
            Return New Abiathar.Interop.ToolShortcutKeys(System.Windows.Forms.Keys.C, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "C"
        End Get
    End Property

    Public Overrides Sub InLevelMouseMove(ByVal X As System.UInt16, ByVal Y As System.UInt16, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As Abiathar.Interop.IAbiatharState)
        If FirstCorner <> NoPoint Then
            'Copying can only occur from a click, so we don't need to do anything unless we're currently selecting an area
            MyBase.InLevelMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
        End If
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Abiathar.Interop.IAbiatharLevelWrapper, ByVal Response As Abiathar.Interop.IAbiatharState)
        ' The base StartUse runs first, and only then is the select plane prepared and shown.
        MyBase.StartUse(Level, Response)

        InitSelectPlane(SelPlaneType.RectSelect, Response)
        ShowSelectPlane(True)

        Response.SetDragTranslationMode(Abiathar.Interop.ClickDragTranslationMode.DirectCell, False)

        Response.ViewState.SetContextHelpText("Click to set one corner of the rectangular area to be copied. Alternatively, click and drag in one motion to define the copy area.", False)
    End Sub
End Class
