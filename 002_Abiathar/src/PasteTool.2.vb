Imports Abiathar.Interop, System.Drawing, System.Windows.Forms

''' <summary>
''' Stamps the clipboard into the level with its top-left at the clicked tile. Each press-and-drag
''' grows one undo entry.
''' </summary>
Public Class PasteTool
    Inherits StandardAbiatharLevelTool
    Implements IUndoNotificationReceiver

    ''' <summary>
    ''' NonzeroMode is a field that starts on, so the Enter toggle carries over between uses of the
    ''' tool.
    ''' </summary>
    Dim NonzeroMode As Boolean = True, Control As StandardTools
    Dim UndoAction As PencilTileUndo = Nothing

    '=========================================================================
    ' Properties
    '=========================================================================

    'Enable Map16 updates from the Map Editor by tracking clipboard changes. If-and-only-if the clipboard changes while
    'this tool is active, update the preview plane.
    Private WithEvents ClipboardNotify As ClipboardChangeNotifier

    Public Sub New(ByVal Controller As StandardTools, ByVal State As Interop.IAbiatharState, ByVal Notify As ClipboardChangeNotifier)
        MyBase.New(True, True, True, False, True)
        Control = Controller
        ClipboardNotify = Notify
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolPaste
        End Get
    End Property

    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        Dim Clipboard As UShort()(,) = Response.Clipboard

        ' With nothing on the clipboard, a click changes nothing and creates no undo entry.
        If Clipboard IsNot Nothing Then
            'Create or continue the undo action
            If UndoAction Is Nothing Then
                UndoAction = New PencilTileUndo(Response.CurLevelID, Me)
                Response.PushUndoStack(UndoAction)
            End If

            'Drop the tiles on the clipboard into the level. For each plane available on the clipboard (IE not null)...
            For I As Integer = 0 To 2
                ' A plane is written only if the clipboard holds it and its state is 0.
                If Clipboard(I) IsNot Nothing And Response.PlaneStates(I) = 0 Then
                    For X1 As Integer = 1 To Clipboard(I).GetLength(0)
                        'Is the column to drop onto within the bounds of acceptable level area?
                        If X + X1 - 1 < CurLevel.Width Then
                            For Y1 As Integer = 1 To Clipboard(I).GetLength(1)
                                'Is the row to drop onto within the bounds of acceptable level area?
                                If Y + Y1 - 1 < CurLevel.Height Then
                                    'Once we know that the target spot can be accessed, drop the tile if either the clipboard tile is not 0
                                    'or we are not doing a non-0 style drop, or we're performing a blanking operation.
                                    If Not (Clipboard(I)(X1 - 1, Y1 - 1) = 0 And NonzeroMode) Or RightClick Then
                                        ' Right-click writes 0 over the whole clipboard footprint.
                                        ' That includes cells that are 0 on the clipboard, even in
                                        ' non-zero mode.
                                        Dim NewTile As UShort = CType(IIf(RightClick, CUShort(0), Clipboard(I)(X1 - 1, Y1 - 1)), UShort)
                                        ' The undo tuple below stores new before old. Unlike
                                        ' PencilTool, tiles that don't change are still recorded.
                                        Dim OldTile As UShort = CurLevel.Data(X + X1 - 1, Y + Y1 - 1, I)

                                        'Stack it and set the level's memory
                                        UndoAction.ModdedTiles.Add(New Tuple(Of UShort, UShort, Byte, UShort, UShort)(X + X1 - 1, Y + Y1 - 1, I, NewTile, OldTile))
                                        CurLevel.Data(X + X1 - 1, Y + Y1 - 1, I) = NewTile
                                        Response.ViewState.MarkTileDirty(Response.CurLevelID, I, X + X1 - 1, Y + Y1 - 1, NewTile, OldTile)
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            Next

            Response.MarkChangesMade()

            Response.ViewState.RerenderViewer()
        End If
    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Paster"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.V, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "V"
        End Get
    End Property

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)

        'Show clipboard contents
        UpdateText()

        'Init paste plane and copy clipboard contents over
        InitPastePlane(Response)
        SetPastePreviewTiles(Response.Clipboard, True)
        ClearPastePreview()

        'Show the paste plane
        ShowPastePlane(True)

        'Nothing to undo
        UndoAction = Nothing

        'Drag-draw on the level
        Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.InLevelClick, False)

        'Draw the plane to the screen
        Response.ViewState.SetMouseLocHighlight(False, False)
        Response.ViewState.RefreshMouse()

        'Document the tool
        Response.ViewState.SetContextHelpText("Click to paste the clipboard into the level's active planes." + vbCrLf + vbCrLf + _
                                              "Right-click to blank the active planes on the clipboard inside the paste area in the level." + vbCrLf + vbCrLf + _
                                              "Press Enter to toggle non-zero paste mode, which prevents blanks in the copied block from overwriting tiles in the level.", False)

    End Sub

    Public Overrides Sub InLevelMouseMove(ByVal X As UShort, ByVal Y As UShort, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As Interop.IAbiatharState)
        MyBase.InLevelMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
        'When we start moving the mouse without mashing a button, terminate the undo action. This creates a clean distinction between
        'actions.
        If Not (HoldingLeft Or HoldingRight) Then
            UndoAction = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Width and height come from the last plane present, since planes from one copy share a size.
    ''' If every plane is Nothing, this reports 0 by 0 and an empty set.
    ''' </summary>
    Public Shared Sub UpdateText(ByVal StateAcc As Interop.IAbiatharState, ByVal NonzeroMode As Boolean)
        Dim Clipboard As UShort()(,) = StateAcc.Clipboard

        If Clipboard Is Nothing Then
            StateAcc.ViewState.SetInfoText("Clipboard contains nothing", False)
            Exit Sub
        End If

        Dim Layers(2) As Boolean, Width, Height As UShort

        For I As Integer = 0 To 2
            If Clipboard(I) IsNot Nothing Then
                Layers(I) = True
                Width = CUShort(Clipboard(I).GetLength(0))
                Height = CUShort(Clipboard(I).GetLength(1))
            End If
        Next

        StateAcc.ViewState.SetInfoText("Clipboard is " & Width & " by " & Height & ", containing { " & If(Layers(0), "background ", "") & _
                                       If(Layers(1), "foreground ", "") & If(Layers(2), "infoplane ", "") & "}" & If(NonzeroMode, " (non-zero paste only)", ""), False)
    End Sub

    Public Sub UpdateText()
        UpdateText(StateAcc, NonzeroMode)
    End Sub

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        ' Key 13 is Enter. No other key is consumed.
        If Key = 13 Then
            NonzeroMode = Not NonzeroMode
            UpdateText()
            Return True
        Else
            Return False
        End If
    End Function

    'If the user hits Ctrl-Z and undoes the action we're currently performing, disconnect from it.
    Public Sub ActionUndone(ByVal Action As PencilTileUndo) Implements IUndoNotificationReceiver.ActionUndone
        If Action Is UndoAction Then
            UndoAction = Nothing
        End If
    End Sub

    Private Sub ClipboardNotify_ClipboardChanged() Handles ClipboardNotify.ClipboardChanged
        ' Clipboard changes are ignored unless this is the current tool. The preview is rebuilt
        ' only once StartUse has created it.
        If StateAcc IsNot Nothing AndAlso StateAcc.CurTool Is Me Then
            If PreviewPlane IsNot Nothing Then
                SetPastePreviewTiles(StateAcc.Clipboard, True)
            End If

            StateAcc.ViewState.RefreshMouse()
            UpdateText()
        End If
    End Sub
End Class
