' Tool for inserting and deleting whole rows of the current level, as its help text describes. It
' keeps the level handed to StartUse in CurLevel and reads the row count and link-update policy
' from the StandardTools controller it shares with other tools. StartUse fills the info and help
' text. Pressing Space opens the controller's settings dialog and then rebuilds the info text from
' the new settings. SwitchLevel re-runs StartUse.
Imports System.Drawing
Imports Abiathar.Interop
Partial Public Class RowInserterTool : Implements IAbiatharLevelTool
    ''' <summary>
    ''' Current level being inserted/deleted from.
    ''' </summary>
    Dim CurLevel As IAbiatharLevelWrapper
    ''' <summary>
    ''' Shared controller that holds RowColAffect and RowColUpdateLinks, so changes made in its
    ''' dialog are seen by every tool sharing it.
    ''' </summary>
    Dim Control As StandardTools

    Public Sub New(Controller As StandardTools)
        Control = Controller
    End Sub

    Public ReadOnly Property HandlesInLevelMouseMove As Boolean Implements IAbiatharLevelTool.HandlesInLevelMouseMove
        Get
            ' False so the host does not route mouse moves here, and InLevelMouseMove stays empty.
            Return False
        End Get
    End Property

    Public Sub InLevelMouseMove(X As UShort, Y As UShort, HoldingLeft As Boolean, HoldingRight As Boolean, Response As IAbiatharState) Implements IAbiatharLevelTool.InLevelMouseMove
        ' Does nothing.
    End Sub

    ''' <summary>
    ''' Nothing to reset: the tool shows no preview or selection, and CurLevel is replaced on the
    ''' next StartUse.
    ''' </summary>
    Public Sub Canceled(Voluntary As Boolean, Response As IAbiatharState) Implements IAbiatharLevelTool.Canceled
        ' Does nothing.
    End Sub

    Public ReadOnly Property HandlesInLevelClick As Boolean Implements IAbiatharLevelTool.HandlesInLevelClick
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property HandlesKeyPress As Boolean Implements IAbiatharLevelTool.HandlesKeyPress
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property Icon As System.Drawing.Image Implements IAbiatharLevelTool.Icon
        Get
            Return My.Resources.ToolRowInsert
        End Get
    End Property

    ''' <summary>
    ''' The Boolean parameter Control shadows the field, so the controller must be reached through
    ''' Me.Control.
    ''' </summary>
    Public Function KeyPress(Key As Integer, Control As Boolean, [Alt] As Boolean, Shift As Boolean, Response As IAbiatharState) As Boolean Implements IAbiatharLevelTool.KeyPress
        ' Only Space is consumed. Other keys return False so the host can handle them.
        If Key = Keys.Space Then
            ' Let the user set the number of rows and the link update policy
            Me.Control.ShowRowColDialog()
            UpdateInfotext(Response)
            Return True
        End If
        Return False
    End Function

    Private Sub UpdateInfotext(Response As IAbiatharState)
        ' Starts empty, so a policy value not listed below leaves the text ending in "rows, ".
        Dim ChangeType As String = ""
        Select Case Me.Control.RowColUpdateLinks

            Case StandardTools.UpdateLinksOption.Legacy
                ChangeType = "updating unknown icons as links when pointing inside level"
            Case StandardTools.UpdateLinksOption.Never
                ChangeType = "never updating links"
            Case StandardTools.UpdateLinksOption.Tileinfo
                ChangeType = "checking tileinfo before updating links"
        End Select

        ' With RowColAffect 2 and the Tileinfo policy this reads "Manipulating 2 rows, checking
        ' tileinfo before updating links".
        Response.ViewState.SetInfoText("Manipulating " & Me.Control.RowColAffect & " rows, " & ChangeType, False)
    End Sub
    Public ReadOnly Property Name As String Implements IAbiatharLevelTool.Name
        Get
            Return "Row Adjuster"
        End Get
    End Property
    Public ReadOnly Property ShortcutKey As ToolShortcutKeys Implements IAbiatharLevelTool.ShortcutKey
        Get
            ' Keep this in step with ShortcutText, which shows the same key as "E".
            Return New ToolShortcutKeys(Keys.E, False, False, False)
        End Get
    End Property
    Public ReadOnly Property ShortcutText As String Implements IAbiatharLevelTool.ShortcutText
        Get
            Return "E"
        End Get
    End Property
    Public Sub StartUse(Level As IAbiatharLevelWrapper, Response As IAbiatharState) Implements IAbiatharLevelTool.StartUse
        ' Called on every activation, so the info text always reflects the controller's current
        ' settings.
        CurLevel = Level
        UpdateInfotext(Response)
        Response.ViewState.SetContextHelpText("Click to insert rows." & vbCrLf & vbCrLf & "Right-click to delete rows." _
                                              & vbCrLf & vbCrLf & "Press Space to set the link update policy and how many rows will be affected.", False)
    End Sub

    Public Sub SwitchLevel(NewLevel As IAbiatharLevelWrapper, Response As IAbiatharState) Implements IAbiatharLevelTool.SwitchLevel
        ' No cancel step is needed because the tool holds no per-level state beyond CurLevel.
        StartUse(NewLevel, Response)
    End Sub

    Public ReadOnly Property CanBeDefault As Boolean Implements IAbiatharLevelTool.CanBeDefault
        Get
            ' Allows the tool to be picked as a default tool.
            Return True
        End Get
    End Property

End Class
