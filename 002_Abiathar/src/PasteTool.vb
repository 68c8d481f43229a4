''' <summary>
''' A tool for pasting an area tile data copied from another area of the level.
''' </summary>
''' <remarks></remarks>
Public Class PasteTool : Inherits StandardAbiatharLevelTool : Implements IUndoNotificationReceiver

    ''' <summary>
    ''' Because this is Shared, it can run without a PasteTool instance. It reads only the state and
    ''' the mode passed in.
    ''' </summary>
    Public Shared Sub UpdateText(ByVal StateAcc As Interop.IAbiatharState, ByVal NonzeroMode As Boolean)
        Dim Clip As UShort()(,) = StateAcc.Clipboard
        If Clip Is Nothing Then ' Nothing on the clipboard
            StateAcc.ViewState.SetInfoText("Clipboard contains nothing")
            Exit Sub
        End If

        ' The clipboard holds one 2-D array per plane (background, foreground, infoplane). A plane
        ' that was not copied is Nothing.
        Dim Planes(2) As Boolean
        Dim Width, Height As UShort
        ' The size comes from the last non-empty plane. CopyTool gives every copied plane the same
        ' size. If all three planes are Nothing, the text reads 0 by 0.
        For Index As Integer = 0 To 2
            If Not Clip(Index) Is Nothing Then
                Planes(Index) = True
                Width = Clip(Index).GetLength(0)
                Height = Clip(Index).GetLength(1)
            End If
        Next

        StateAcc.ViewState.SetInfoText("Clipboard is " & CUInt(Width) & " by " & CUInt(Height) & ", containing { " & _
           If(Planes(0), "background ", "") & If(Planes(1), "foreground ", "") & If(Planes(2), "infoplane ", "") & "}" & If(NonzeroMode, " (non-zero paste only)", ""))
    End Sub
    Public Sub UpdateText()
        UpdateText(StateAcc, NonzeroMode)
    End Sub

    ''' <summary>
    ''' Creates a new paste tool which paste tile ranges from the given clipboard.
    ''' </summary>
    ''' <param name="Controller">The StandardTools wrapper to which this tool belongs.</param>
    ''' <param name="State">The state accessor for the environment in which this tool will be used.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Controller As StandardTools, ByVal State As Interop.IAbiatharState, ByVal Notify As ClipboardChangeNotifier)
        MyBase.New(True, True, True, False, True)
        ' New paste tools start in non-zero mode. Enter toggles it.
        Me.NonzeroMode = True
        Me.UndoAction = Nothing
        Me.Control = Controller
        Me.ClipboardNotify = Notify
    End Sub


    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        Dim Clip As UShort()(,) = Response.Clipboard
        ' Only do something if there's a clip
        If Clip Is Nothing Then Exit Sub

        ' Ready for action!
        If Me.UndoAction Is Nothing Then
            ' A new undo entry is made only when none is open. Clicks during one drag add to the
            ' same entry until a plain mouse move, a restart or an undo clears UndoAction. Passing
            ' Me lets the undo report back through ActionUndone.
            Me.UndoAction = New PencilTileUndo(Response.CurLevelID, Me)
            ' The entry goes on the stack while still empty, and the loop below fills it in.
            Response.PushUndoStack(Me.UndoAction)
        End If

        ' A plane is written only if it is on the clipboard and also Active. Copied planes that
        ' are merely visible are left alone.
        For Plane As Integer = 0 To 2
            ' First, does this plane HAVE a clip?
            If Clip(Plane) IsNot Nothing And Response.PlaneStates(Plane) = Interop.AbiatharPlaneState.Active Then

                ' SECOND step: Do it
                For XIdx As Integer = 1 To Clip(Plane).GetLength(0)
                    ' Clip columns and rows that run past the right or bottom edge are skipped, so
                    ' a paste near the edge is clipped instead of failing.
                    If X + XIdx - 1 >= CurLevel.Width Then Continue For
                    For YIdx As Integer = 1 To Clip(Plane).GetLength(1)
                        If Y + YIdx - 1 >= CurLevel.Height Then Continue For

                        ' Condition: In non-zero mode, zero tiles are skipped, unless RightClick is true!!
                        If Not ((Clip(Plane)(XIdx - 1, YIdx - 1) = 0) And Me.NonzeroMode) Or RightClick Then
                            ' Save and set the new value if not simply reverting a pencil drag
                            Dim SaveValue As UShort
                            ' Right-click writes 0 to every cell of the footprint, whatever the
                            ' clip holds there. A left click in non-zero mode leaves the level
                            ' tile under a zero clip cell as it was.
                            If RightClick Then
                                ' Clicked with the right mouse button, making a blank thingo
                                SaveValue = 0
                            Else
                                ' Setting the value normally
                                SaveValue = Clip(Plane)(XIdx - 1, YIdx - 1)
                            End If
                            ' The old value is read before the write so the undo entry and the
                            ' dirty marking both get it.
                            Dim ToReplace As UShort = CurLevel.Data(X + XIdx - 1, Y + YIdx - 1, Plane)
                            ' The tuple order is (X, Y, plane, new value, old value), new before
                            ' old. The TileUndo.AddModTile calls in the other tools pass old
                            ' before new.
                            Me.UndoAction.ModdedTiles.Add(New Tuple(Of UShort, UShort, Byte, UShort, UShort)( _
                                                          X + XIdx - 1, Y + YIdx - 1, Plane, SaveValue, ToReplace))
                            CurLevel.Data(X + XIdx - 1, Y + YIdx - 1, Plane) = SaveValue

                            ' Tell the program the glorious news
                            Response.ViewState.MarkTileDirty(Response.CurLevelID, Plane, X + XIdx - 1, Y + YIdx - 1, SaveValue, ToReplace)
                        End If
                    Next
                Next

            End If
        Next
        Response.MarkChangesMade()
        Response.ViewState.RerenderViewer()
    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Paster"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(KeyCodes.V, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "V"
        End Get
    End Property
    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        UpdateText()
        InitPastePlane(Response)
        SetPastePreviewTiles(Response.Clipboard, True)
        ClearPastePreview()
        ShowPastePlane(True)
        ' Each activation starts a fresh undo entry, so a paste never merges into one from an
        ' earlier use of the tool.
        Me.UndoAction = Nothing
        Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.Translate, False)
        ' We don't want the main state updating this for a long time because clipboard operations are expensive, and we can
        ' subscribe to the clipboard events instead of relying on lots of bullshit notifications
        Response.ViewState.SetMouseLocHighlight(False, False)
        Response.ViewState.RefreshMouse()

        Response.ViewState.SetContextHelpText("Click to paste the clipboard into the level's active planes." & Environment.NewLine & Environment.NewLine & _
                                              "Right-click to blank the active planes on the clipboard inside the paste area in the level." & Environment.NewLine & Environment.NewLine & _
                                              "Press Enter to toggle non-zero paste mode, which prevents blanks in the copied block from overwriting tiles in the level.")
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolPaste
        End Get
    End Property

    Public Overrides Sub InLevelMouseMove(ByVal X As UShort, ByVal Y As UShort, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As Interop.IAbiatharState)
        MyBase.InLevelMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
        ' Don't let simple mouse movements keep adding to the ModLevels list
        If Not (HoldingLeft Or HoldingRight) Then
            ' While a button is held the entry stays open, so one drag adds up to a single undo.
            Me.UndoAction = Nothing
        End If
    End Sub

    ''' <summary>
    ''' A reference to the clipboard change event wrapper for this tool, which is used
    ''' to help it know when to refresh the paste preview.
    ''' </summary>
    ''' <remarks></remarks>
    Private WithEvents ClipboardNotify As ClipboardChangeNotifier

    Private Sub ClipboardNotify_ClipboardChanged() Handles ClipboardNotify.ClipboardChanged
        ' Clipboard changes are ignored unless this tool is the current tool of a known state.
        If Me.StateAcc Is Nothing OrElse Not Me.StateAcc.CurTool Is Me Then Exit Sub
        ' The preview tiles are refreshed only once a preview plane exists.
        If Me.PreviewPlane IsNot Nothing Then SetPastePreviewTiles(Me.StateAcc.Clipboard, True)
        Me.StateAcc.ViewState.RefreshMouse()
        Me.UpdateText()
    End Sub

    ''' <summary>
    ''' Indicates whether this paste tool uses non-zero paste mode, which only handles non-zero tiles for non-right clicks.
    ''' </summary>
    ''' <remarks></remarks>
    Private NonzeroMode As Boolean

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        If Key = KeyCodes.Enter Then
            ' Enter is consumed here. Every other key returns False.
            NonzeroMode = Not NonzeroMode
            UpdateText()
            Return True
        Else
            Return False
        End If
    End Function

#Region "IUndoNotificationReceiver"

    ''' <summary>
    ''' The latest pencil tile undo object which has been generated by this paste tool. It is set to 
    ''' Nothing when that undo is executed. It is reused if the user keeps painting with pencil tools.
    ''' This prevents them from filling the undo queue with separate undo actions for every little drag
    ''' stroke they make, instead compounding them into one big undo action.
    ''' </summary>
    ''' <remarks></remarks>
    Friend UndoAction As PencilTileUndo

    Public Sub ActionUndone(ByVal Action As PencilTileUndo) Implements IUndoNotificationReceiver.ActionUndone
        ' The match is by reference, so only undoing the entry this tool still holds clears it.
        ' Later pastes then start a new entry rather than adding to one that was already undone.
        If Action Is UndoAction Then UndoAction = Nothing
    End Sub

#End Region


End Class
