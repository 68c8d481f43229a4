' Copies a rectangle of level tiles into the shared clipboard and then hands control to the paste
' tool given to the constructor. StartUse sets up a visible rectangle selection and link-select
' dragging. The first click anchors FirstCorner, and mouse moves then let the base class track the
' rectangle. The second click copies every plane whose state is below 2. If that second click is a
' right-click, it also zeroes the planes in state 0 and pushes one undo entry for them, before
' SetTool switches to the paster that reads the clipboard.
Imports Abiathar.Interop, System.Drawing, System.Windows.Forms

'Tool designed to begin a paste from the Paste Tool.
Public Class CopyTool
    Inherits StandardAbiatharLevelTool

    Protected Paster As PasteTool, Control As StandardTools

    Public Sub New(ByVal Controller As StandardTools, ByVal PasteTool As PasteTool)
        MyBase.New(True, True, False, True, False)
        Control = Controller : Paster = PasteTool
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolCopy
        End Get
    End Property

    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        ' NoPoint means no corner is anchored yet, so this branch takes the first click whichever
        ' mouse button was used.
        If FirstCorner = NoPoint Then
            FirstCorner = New Point(X, Y)
            Response.ViewState.SetInfoText("Started copy rectangle at (" & Response.ViewState.GetNumberDisplay(X, 2, AbiatharNumberType.Coordinate) & ", " & Response.ViewState.GetNumberDisplay(Y, 2, AbiatharNumberType.Coordinate) & ")", False)
            Response.ViewState.SetContextHelpText("Click the opposite corner of the rectangular area to be copied, which will complete the copy of the non-hidden planes and switch to the Paster tool." + vbCrLf + vbCrLf + _
                                                  "If you use a dragging motion, release the mouse when the selection highlight covers the area you want to copy." + vbCrLf + vbCrLf + _
                                                  "Right-click the opposite corner of the rectangular area to perform a cut, zeroing the active planes in the selected area.", False)
            Response.ViewState.SetMouseLocHighlight(False, False)
            Response.ViewState.RefreshMouse()
        Else
            'We have a rectangle to copy

            Dim MinX, MinY, MaxX, MaxY As Integer
            ' The corners may be clicked in any order, and min and max normalise them. Example: a
            ' first corner at (5,2) and a second click at (3,4) give X 3..5 and Y 2..4.
            MinX = Math.Min(X, FirstCorner.X)
            MinY = Math.Min(Y, FirstCorner.Y)
            MaxX = Math.Max(X, FirstCorner.X)
            MaxY = Math.Max(Y, FirstCorner.Y)

            ' There is one slot per plane. Slots for planes in state 2 or higher stay Nothing, and
            ' the paste tool's click loop skips those.
            Dim Tiles As UShort()(,) = New UShort(2)(,) {}
            Dim CutRect As TileUndo = New TileUndo(Response.CurLevelID)

            For I As Integer = 0 To 2
                If Response.PlaneStates(I) < 2 Then
                    'Copy this one over
                    Dim T As UShort(,) = New UShort(MaxX - MinX, MaxY - MinY) {}
                    ' VB upper bounds are inclusive, so the example above gives a 3 by 3 buffer.
                    ' Level tile (4,3) lands at T(1,1) after the shift by MinX and MinY.
                    Tiles(I) = T

                    'Copy selection to secondary buffer and erase from plane if right mouse button was clicked
                    For X1 As Integer = MinX To MaxX
                        For Y1 As Integer = MinY To MaxY
                            T(X1 - MinX, Y1 - MinY) = CurLevel.Data(X1, Y1, I)
                            ' Only planes in state 0 are erased on a cut. A plane in state 1 is
                            ' still copied but left intact.
                            If RightClick AndAlso Response.PlaneStates(I) = 0 Then
                                ' The undo entry and the dirty mark both read the tile before it
                                ' is zeroed, so each records the original value as old and 0 as
                                ' new.
                                CutRect.AddModTile(X1, Y1, I, CurLevel.Data(X1, Y1, I), 0)
                                Response.ViewState.MarkTileDirty(Response.CurLevelID, I, X1, Y1, 0, CurLevel.Data(X1, Y1, I))
                                CurLevel.Data(X1, Y1, I) = 0
                            End If
                        Next
                    Next
                End If
            Next

            'Finalize the cut rectangle set
            If RightClick Then
                ' Only a cut changes the level, so a plain copy pushes no undo entry and skips the
                ' rerender.
                Response.PushUndoStack(CutRect)
                Response.ViewState.RerenderViewer()
            End If

            'Set the paster tool's data and switch to the paster tool
            Response.Clipboard = Tiles
            ' The clipboard must be set before SetTool, because the paste tool's StartUse builds
            ' its preview from Response.Clipboard.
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
            Return New Interop.ToolShortcutKeys(Keys.C, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "C"
        End Get
    End Property

    'Once the user picks the first corner, we can start dragging the rectangle over the target section
    Public Overrides Sub InLevelMouseMove(ByVal X As UShort, ByVal Y As UShort, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As Interop.IAbiatharState)
        ' Until a first corner exists the base handler is skipped, so hovering alone draws no
        ' rectangle.
        If FirstCorner <> NoPoint Then
            MyBase.InLevelMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
        End If
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        'Init selection plane
        InitSelectPlane(SelPlaneType.RectSelect, Response)
        ShowSelectPlane(True)
        'Drag-mode on the level
        Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.LinkSelect, False)
        'Document the tool
        Response.ViewState.SetContextHelpText("Click to set one corner of the rectangular area to be copied. Alternatively, click and drag in one motion to define the copy area.", False)
    End Sub
End Class
