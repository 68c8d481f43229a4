' Tallies the resources in a level and implements the tile-copy-and-paste level tool. The tally
' tool does all its work in StartUse, reports the result and cancels itself, so clicks on the
' level do nothing. It sums values per resource type from two sources: infoplane entries and the
' special effects of foreground tiles. The paste tool keeps its copied block in the shared
' StandardTools controller. It refreshes the paste preview when the clipboard notifier fires, and
' it resets its drag state when the mouse is released or an action is undone.
Imports Abiathar.Interop

Public Class PointCounterTool : Inherits StandardAbiatharLevelTool
    Public Sub New()
        MyBase.New(False, False, False, False, False)
    End Sub
    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolPointCount
        End Get
    End Property
    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As IAbiatharState)
    End Sub
    Public Overrides ReadOnly Property Name As String
        Get
            Return "Resource Accountant"
        End Get
    End Property
    Public Overrides ReadOnly Property CanBeDefault As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutKey As ToolShortcutKeys
        Get
            Return New ToolShortcutKeys(Keys.P, True, False, False)
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "Ctrl+P"
        End Get
    End Property
    Public Overrides Sub StartUse(ByVal Level As IAbiatharLevelWrapper, ByVal Response As IAbiatharState)
        ' Only the resource counter config is required; without it the tool stops at once. The
        ' infoplane inspector config is optional and only enables the first of the two sources.
        If Config(Response).ResourceCounter Is Nothing Then
            MsgBox("Resource Accountant is not configured.", vbExclamation)
            Response.CancelTool(False, True)
            Exit Sub
        End If
        Dim HasInfo As Boolean = Not Config(Response).InfoplaneInspector Is Nothing
        Dim CrossReqs As New Dictionary(Of String, Decimal)
        Dim ObjectsFound As Integer
        Dim Soloutions As String = "The level contains the following resources: " & vbCrLf & vbCrLf
        Dim TypesFound As Integer
        ' Adds a value to the running total for its type. Each call counts as one object, so one
        ' tile can count twice if it has both an infoplane entry and a foreground effect.
        Dim AddPoint = Sub(Profile As String, Value As Decimal)
                           If CrossReqs.ContainsKey(Profile) Then
                               CrossReqs(Profile) += Value
                           Else
                               CrossReqs.Add(Profile, Value)
                           End If
                           ObjectsFound += 1
                       End Sub
        Dim ParseInfoEntry = Sub(InfoData As AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry)
                                 If InfoData Is Nothing Then Exit Sub
                                 If InfoData.Resources Is Nothing Then Exit Sub
                                 For Each Data As AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData In InfoData.Resources
                                     AddPoint(Data.ResType, Data.Value)
                                 Next
                                 ' Corrects the count so that one infoplane entry counts as one
                                 ' object, however many resources it lists. For example, an entry
                                 ' with 3 resources adds 3 in the loop, then this subtracts 2,
                                 ' leaving a net gain of 1.
                                 ObjectsFound -= InfoData.Resources.Count - 1
                             End Sub
        ' The loops are 1-based, so each index is reduced by 1 when the level data is read. The
        ' third index selects the plane: 2 is read as the infoplane and 1 as the foreground.
        For y As Integer = 1 To Level.Height
            For x As Integer = 1 To Level.Width
                Dim Data As UShort = Level.Data(x - 1, y - 1, 2)
                If HasInfo Then
                    Dim InfoEntry As AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry = Config(Response).InfoplaneInspector.GetEntry(Data)
                    If Not InfoEntry Is Nothing Then
                        ParseInfoEntry(InfoEntry)
                    End If
                End If
                Dim FChar As UShort = Level.Data(x - 1, y - 1, 1)
                ' The foreground tile's property value is reduced to its special effect byte, and
                ' that byte is the key for the resource counter entry.
                Dim SpecialEffect As Byte = TileinfoHelper.SpecialEffect(Response.TileinfoAccessor.ForegroundTileProp(FChar))
                Dim ResData As AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry = Config(Response).ResourceCounter.GetEntry(SpecialEffect)
                If Not ResData Is Nothing Then
                    AddPoint(ResData.Data.ResType, ResData.Data.Value)
                End If
            Next
        Next
        ' Only types whose total is above zero are listed and counted in TypesFound. ObjectsFound
        ' still includes objects whose type summed to zero or less.
        For Each Pair As KeyValuePair(Of String, Decimal) In (From strDecimalPair As KeyValuePair(Of String, Decimal) In CrossReqs Where strDecimalPair.Value > 0)
            Soloutions &= Pair.Key & ": " & Pair.Value & vbCrLf
            TypesFound += 1
        Next
        Soloutions += vbCrLf & "(" & TypesFound & " resource types, " & ObjectsFound & " resource objects)"
        MsgBox(Soloutions, vbInformation)
        Response.CancelTool(False, True)
    End Sub
End Class
''' <summary>
''' Level tool that pastes the copied block and uses right-click rectangles to copy tiles.
''' AlreadyPasted records rectangles pasted during the current drag and is cleared together with the
''' undo action.
''' </summary>
Public Class EssentialsTool : Inherits StandardAbiatharLevelTool : Implements IUndoNotificationReceiver
    Private WithEvents ClipNotify As ClipboardChangeNotifier
    Private AlreadyPasted As New List(Of Rectangle)
    Public Sub New(ByVal Controller As StandardTools, ByVal ClipboardNotifier As ClipboardChangeNotifier)
        MyBase.New(True, True, False, True, True)
        Control = Controller
        ClipNotify = ClipboardNotifier
    End Sub
    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolEssentials
        End Get
    End Property
    Public Overrides ReadOnly Property Name As String
        Get
            Return "Essential Manipulator"
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutKey As ToolShortcutKeys
        Get
            Return New ToolShortcutKeys(36, False, False, False)
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "Home"
        End Get
    End Property
    Public Sub UpdateText()
        ' With no first corner set, no copy is in progress, so the paste help text is shown;
        ' otherwise the help text prompts for the second corner.
        If FirstCorner = NoPoint Then
            PasteTool.UpdateText(StateAcc, Control, False)
            StateAcc.ViewState.SetContextHelpText("Click to place the selected tiles in the level. (To smear rather than tessellate, switch to the Paster.)" & vbCrLf & vbCrLf & _
          "Right-click or right-drag to copy a block of tiles from the level. (Hold Ctrl to remove paste preview.)", False)
        Else
            StateAcc.ViewState.SetInfoText("Started copy at (" & FirstCorner.X & ", " & FirstCorner.Y & ")", False)
            StateAcc.ViewState.SetContextHelpText("Click or right-click again on the other corner to define the copy rectangle. If you use a dragging motion, release the mouse at the other corner.", False)
        End If
    End Sub
    Public Overrides Sub StartUse(ByVal Level As IAbiatharLevelWrapper, ByVal Response As IAbiatharState)
        MyBase.StartUse(Level, Response)
        Response.ViewState.SetMouseLocHighlight(False, False)
        ' With ClickOnEveryStep, every cell crossed during a drag arrives as a click, so a drag
        ' can paste repeatedly.
        Response.SetDragTranslationMode(ClickDragTranslationMode.ClickOnEveryStep, False)
        ' If nothing has been copied yet, builds a 1x1 block for each of the three planes from the
        ' currently selected tiles, so there is always a preview to show.
        If Control.CopiedBlock Is Nothing Then
            Dim NewBlock(0 To 2)(,) As UShort
            For i As Integer = 0 To 2
                NewBlock(i) = {{Response.SelTiles(i)}}
            Next
            Control.CopiedBlock = NewBlock
        End If
        InitSelectPlane(SelPlaneType.RectSelect, Response)
        InitPastePlane(Response)
        SetPastePreviewTiles(Control.CopiedBlock)
        ShowSelectPlane(False)
        ShowPastePlane(True)
        UpdateText()
        ClearDrag()
    End Sub
    Private Sub ClipNotify_ClipboardChanged() Handles ClipNotify.ClipboardChanged
        ' The notifier can fire before the tool has been used or while another tool is active; in
        ' both cases the preview is left alone.
        If StateAcc Is Nothing Then Exit Sub
        If Not StateAcc.CurTool Is Me Then Exit Sub
        SetPastePreviewTiles(Control.CopiedBlock)
        UpdateText()
        StateAcc.ViewState.RefreshMouse()
    End Sub
    Public Overrides Sub InLevelMouseMove(ByVal X As UShort, ByVal Y As UShort, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As IAbiatharState)
        MyBase.InLevelMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
        ' Releasing the left button ends the drag, so the next press begins with a fresh undo
        ' action and an empty pasted list.
        If Not HoldingLeft Then ClearDrag()
    End Sub
    Public Sub ActionUndone(ByVal Action As PencilTileUndo) Implements IUndoNotificationReceiver.ActionUndone
        ' After an undo, drops the drag state tied to the undone action.
        ClearDrag()
    End Sub
    Public Sub ClearDrag()
        UndoAction = Nothing
        AlreadyPasted.Clear()
    End Sub
End Class
