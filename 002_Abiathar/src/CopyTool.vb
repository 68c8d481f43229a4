''' <summary>
''' A tool used to copy a range of tile data from the level.
''' </summary>
''' <remarks></remarks>
Public Class CopyTool : Inherits StandardAbiatharLevelTool

    ''' <summary>
    ''' The PasteTool associated with this copy tool.
    ''' </summary>
    ''' <remarks></remarks>
    Private Paster As PasteTool

    ''' <summary>
    ''' Creates a new CopyTool.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal Controller As StandardTools, ByVal PasteTool As PasteTool)
        MyBase.New(True, True, False, True, False)
        ' The controller and paster are kept so a finished copy can switch straight to the paster.
        Me.Control = Controller
        Me.Paster = PasteTool
    End Sub

    ''' <summary>
    ''' Two clicks define the rectangle. On the second click, a left click copies and a right click
    ''' cuts, which copies and then zeroes the active planes. Either way the clipboard is replaced
    ''' and the tool switches to the paster.
    ''' </summary>
    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        ' If no right corner has been marked,
        If Me.FirstCorner = NoPoint Then
            FirstCorner = New Point(X, Y)
            Response.ViewState.SetInfoText("Started copy rectangle at (" & Response.ViewState.GetNumberDisplay(X) & ", " & Response.ViewState.GetNumberDisplay(Y) & ")")
            Response.ViewState.SetContextHelpText("Click the opposite corner of the rectangular area to be copied, which will complete the copy of the non-hidden planes and switch to the Paster tool." & Environment.NewLine & Environment.NewLine & _
                                        "If you use a dragging motion, release the mouse when the selection highlight covers the area you want to copy." & Environment.NewLine & Environment.NewLine & _
                                        "Right-click the opposite corner of the rectangular area to perform a cut, zeroing the active planes in the selected area.")
            Response.ViewState.SetMouseLocHighlight(False)
            Response.ViewState.RefreshMouse()
        Else
            ' Completes the rectangle, so draw the thing.
            Dim StartX As UShort = Math.Min(X, FirstCorner.X)
            ' Min and Max normalise the corners so the rectangle can be dragged in any direction,
            ' and both ends are inclusive. For example, corners (4, 2) and (1, 6) give X 1..4 and
            ' Y 2..6, a 4 by 5 block.
            Dim StartY As UShort = Math.Min(Y, FirstCorner.Y)
            Dim EndX As UShort = Math.Max(X, FirstCorner.X)
            Dim EndY As UShort = Math.Max(Y, FirstCorner.Y)
            ' Do it, store the tiles as the current clipboard.
            Dim NewClip(2)(,) As UShort
            ' NewClip holds one 2-D array per plane. Planes left as Nothing are treated as absent
            ' by the paster.
            Dim Undoer As New TileUndo(Response.CurLevelID)

            For Plane As Integer = 0 To 2
                ' Every plane whose state ranks below Ignored is copied, so a copy can include
                ' more planes than the active ones; only active planes are zeroed by a cut.
                If Response.PlaneStates(Plane) < Interop.AbiatharPlaneState.Ignored Then
                    ' VB array bounds are upper indices, so EndX - StartX + 1 columns are
                    ' allocated, matching the inclusive loops below.
                    Dim PlaneCopyA(EndX - StartX, EndY - StartY) As UShort
                    NewClip(Plane) = PlaneCopyA
                    For XPos As UShort = StartX To EndX
                        For YPos As UShort = StartY To EndY
                            ' The tile is copied before any zeroing, so a cut still puts the
                            ' original tiles on the clipboard.
                            PlaneCopyA(XPos - StartX, YPos - StartY) = CurLevel.Data(XPos, YPos, Plane)
                            If RightClick AndAlso Response.PlaneStates(Plane) = Interop.AbiatharPlaneState.Active Then
                                ' Zero the tile out
                                Undoer.AddModTile(XPos, YPos, Plane, CurLevel.Data(XPos, YPos, Plane), 0)
                                ' Tell the program the glorious news
                                Response.ViewState.MarkTileDirty(Response.CurLevelID, Plane, XPos, YPos, 0, CurLevel.Data(XPos, YPos, Plane))
                                ' The zero is written last, after the undo entry and the dirty
                                ' mark have read the old tile.
                                CurLevel.Data(XPos, YPos, Plane) = 0
                            End If
                        Next
                    Next
                End If
            Next
            ' An undo is pushed only for a cut, because a plain copy leaves the level unchanged.
            If RightClick Then ' Trash stuff
                Response.PushUndoStack(Undoer)
                Response.ViewState.RerenderViewer()
            End If
            ' Save to the clipboard
            Response.Clipboard = NewClip
            ' Switch to the pasting tool
            Response.SetTool(False, Paster)
        End If
    End Sub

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
            Return New Interop.ToolShortcutKeys(KeyCodes.C, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "C"
        End Get
    End Property

    Public Overrides Sub InLevelMouseMove(ByVal X As UShort, ByVal Y As UShort, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As Interop.IAbiatharState)
        ' Mouse movement is forwarded to the base only once the first corner exists.
        If Not Me.FirstCorner = NoPoint Then
            MyBase.InLevelMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
        End If
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        InitSelectPlane(SelPlaneType.RectSelect, Response)
        ' Unlike the fill tools, the copier shows its selection plane from the start of use.
        ShowSelectPlane(True)
        Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.Rectangle, False)
        Response.ViewState.SetContextHelpText("Click to set one corner of the rectangular area to be copied. Alternatively, click and drag in one motion to define the copy area.")
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolCopy
        End Get
    End Property

End Class
