' Pastes the clipboard block held by the controller (Control.CopiedBlock, one 2D tile array per
' plane) into the level at the clicked cell. A left click writes block tiles and a right click
' writes zeros over the block's area; only planes with state 0 that have clipboard data are
' touched. Clicks during one drag share a single PencilTileUndo. That action is dropped when the
' mouse moves with no button held, when the action is undone, or when the tool restarts. Enter
' toggles non-zero mode, and a clipboard change event refreshes the preview and info text.
Option Explicit On
Option Strict On

Public Class PasteTool
    Inherits StandardAbiatharLevelTool
    Implements IUndoNotificationReceiver

    Public Sub New(ByVal Controller As StandardTools, ByVal State As Abiathar.Interop.IAbiatharState, ByVal Notify As ClipboardChangeNotifier)
        MyBase.New(True, True, True, False, True)
        ' Non-zero mode starts on, so blank clipboard cells leave level tiles alone by default.
        NonzeroMode = True
        UndoAction = Nothing

        Control = Controller
        ClipboardNotify = Notify
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolPaste
        End Get
    End Property

    Public Overrides Sub InLevelClick(ByVal X As System.UInt16, ByVal Y As System.UInt16, ByVal RightClick As Boolean, ByVal Response As Abiathar.Interop.IAbiatharState)
        'Only paste if there's something to paste.
        'Bothersome if you've cleared the clipboard and move the cursor about.
        If Control.CopiedBlock Is Nothing Then Exit Sub

        If UndoAction Is Nothing Then
            ' The undo action is pushed as soon as it is created, then filled in place by later
            ' clicks in the same drag.
            UndoAction = New PencilTileUndo(Response.CurLevelID, Me)
            Response.PushUndoStack(UndoAction)
        End If

        For I = 0 To 2
            'relevant plane for pasting?
            If (Control.CopiedBlock(I) IsNot Nothing) And (Response.PlaneStates(I) = 0) Then
                ' Block cell (Xo - 1, Yo - 1) lands at level cell (X + Xo - 1, Y + Yo - 1).
                ' Columns and rows past the level edge are skipped, so a block 3 cells wide
                ' clicked at X = Width - 2 writes only its first two columns.
                For Xo = 1 To Control.CopiedBlock(I).GetLength(0)
                    If X + Xo - 1 < CurLevel.Width Then 'paste skips over edge
                        For Yo = 1 To Control.CopiedBlock(I).GetLength(1)
                            'Ensure block fits within level
                            'And skip pasting any blank areas in non-zero mode
                            'unless we're working in Replace mode right click
                            If (Y + Yo - 1 < CurLevel.Height) AndAlso _
                                    (Not (Control.CopiedBlock(I)(Xo - 1, Yo - 1) = 0 And NonzeroMode) Or RightClick) Then
                                Dim NewVal As System.UInt16, PrevVal As System.UInt16
                                ' In replace mode (right click) the whole area is blanked with 0,
                                ' including cells that are blank in the clipboard.
                                NewVal = If(RightClick, 0US, Control.CopiedBlock(I)(Xo - 1, Yo - 1))
                                PrevVal = CurLevel.Data(CType(X + Xo - 1, System.UInt16), CType(Y + Yo - 1, System.UInt16), CByte(I))
                                ' Each tuple holds X, Y and plane, then the new value before the
                                ' previous one, which is the reverse of the argument order
                                ' AddModTile takes in PencilTool.
                                UndoAction.ModdedTiles.Add(New Tuple(Of System.UInt16, System.UInt16, System.Byte, System.UInt16, System.UInt16)( _
                                    CType(X + Xo - 1, System.UInt16), CType(Y + Yo - 1, System.UInt16), CByte(I), _
                                    NewVal, PrevVal))
                                CurLevel.Data(CType(X + Xo - 1, System.UInt16), CType(Y + Yo - 1, System.UInt16), CByte(I)) = _
                                    NewVal
                                Response.ViewState.MarkTileDirty(Response.CurLevelID, CType(I, Byte), _
                                    CType(X + Xo - 1, System.UInt16), CType(Y + Yo - 1, System.UInt16), NewVal, PrevVal)
                            End If
                        Next
                    End If
                Next
            End If
        Next

        Response.MarkChangesMade()
        Response.ViewState.RerenderViewer()
    End Sub

    ''' <summary>
    ''' WithEvents lets ClipboardNotify_ClipboardChanged run whenever the notifier raises
    ''' ClipboardChanged.
    ''' </summary>
    Private WithEvents ClipboardNotify As ClipboardChangeNotifier

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Paster"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Abiathar.Interop.ToolShortcutKeys
        Get
            Return New Abiathar.Interop.ToolShortcutKeys(System.Windows.Forms.Keys.V, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "V"
        End Get
    End Property

    Public Overrides Sub StartUse(ByVal Level As Abiathar.Interop.IAbiatharLevelWrapper, ByVal Response As Abiathar.Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        UpdateText()

        ' The paste plane is set up, loaded with the current block and cleared of any old preview
        ' before it is shown.
        InitPastePlane(Response)
        SetPastePreviewTiles(Control.CopiedBlock, True)
        ClearPastePreview()
        ShowPastePlane(True)

        ' Clearing UndoAction here makes the first click after a restart begin a new undo step.
        UndoAction = Nothing

        Response.SetDragTranslationMode(Abiathar.Interop.ClickDragTranslationMode.SimpleCell, False)

        Response.ViewState.SetMouseLocHighlight(False, False)
        Response.ViewState.RefreshMouse()

        Response.ViewState.SetContextHelpText("Click to paste the clipboard into the level's active planes." & vbCrLf & vbCrLf & _
            "Right-click to blank the active planes on the clipboard inside the paste area in the level." & vbCrLf & vbCrLf & _
            "Press Enter to toggle non-zero paste mode, which prevents blanks in the copied block from overwriting tiles in the level.", False)
    End Sub

    Public Overrides Sub InLevelMouseMove(ByVal X As System.UInt16, ByVal Y As System.UInt16, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As Abiathar.Interop.IAbiatharState)
        MyBase.InLevelMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
        ' Moving with no button held ends the current drag, so the next click starts a new undo
        ' step.
        If Not (HoldingLeft Or HoldingRight) Then UndoAction = Nothing
    End Sub

    ''' <summary>
    ''' The reported size comes from the last plane that has data, checked from background to
    ''' infoplane. For a 4 by 2 block in background and foreground with non-zero mode on, the text
    ''' is "Clipboard is 4 by 2, containing { background foreground } (non-zero paste only)".
    ''' </summary>
    Public Shared Sub UpdateText(ByVal StateAcc As Abiathar.Interop.IAbiatharState, ByVal Control As StandardTools, ByVal NonzeroMode As Boolean)
        If Control.CopiedBlock Is Nothing Then
            StateAcc.ViewState.SetInfoText("Clipboard contains nothing", False)
        Else
            Dim XDim As System.UInt16, YDim As System.UInt16
            Dim Planes(2) As Boolean
            For I = 0 To 2
                If Control.CopiedBlock(I) IsNot Nothing Then
                    Planes(I) = True
                    XDim = CUShort(Control.CopiedBlock(I).GetLength(0))
                    YDim = CUShort(Control.CopiedBlock(I).GetLength(1))
                End If
            Next
            StateAcc.ViewState.SetInfoText("Clipboard is " & CStr(XDim) & " by " & CStr(YDim) & _
                ", containing { " & If(Planes(0), "background ", "") & If(Planes(1), "foreground ", "") & _
                If(Planes(2), "infoplane ", "") & "}" & _
                If(NonzeroMode, " (non-zero paste only)", ""), False)
        End If
    End Sub
    ''' <summary>
    ''' This overload passes the instance's state, controller and mode to the shared version.
    ''' </summary>
    Public Sub UpdateText()
        UpdateText(StateAcc, Control, NonzeroMode)
    End Sub

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Abiathar.Interop.IAbiatharState) As Boolean
        If Key = Global.System.Windows.Forms.Keys.Enter Then
            NonzeroMode = Not NonzeroMode
            UpdateText()
            Return True
        End If
        Return False
    End Function

    Public Sub ActionUndone(ByVal Action As PencilTileUndo) Implements IUndoNotificationReceiver.ActionUndone
        ' Forgetting an undone action stops later clicks from adding tiles to it.
        If Action Is UndoAction Then UndoAction = Nothing
    End Sub

    Private Sub ClipboardNotify_ClipboardChanged() Handles ClipboardNotify.ClipboardChanged
        ' The handler does nothing unless the tool has a state and is the current tool. The
        ' preview is reloaded only if its plane exists.
        If StateAcc IsNot Nothing Then
            If StateAcc.CurTool IsNot Me Then Exit Sub
            If PreviewPlane IsNot Nothing Then SetPastePreviewTiles(Control.CopiedBlock, True)
            StateAcc.ViewState.RefreshMouse()
            UpdateText()
        End If
    End Sub
End Class
