''' <summary>
''' A selection-based tool used to fill a rectangular area with tiles.
''' </summary>
''' <remarks></remarks>
Public Class RectFillTool : Inherits StandardAbiatharLevelTool

    ''' <summary>
    ''' Creates a new tile rectangle fill tool.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New(True, True, False, True, False)
    End Sub

    ''' <summary>
    ''' A right click picks up tiles. The first left click stores a corner and shows the rectangle
    ''' selection. The second fills every active plane across the inclusive rectangle, then ends the
    ''' tool and pushes one undo.
    ''' </summary>
    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        If RightClick Then
            Help.PickUpTiles(Response, X, Y, CurLevel)
        Else
            ' If no right corner has been marked,
            If Me.FirstCorner = NoPoint Then
                ' FirstCorner equal to NoPoint means no corner is set yet, so this click only
                ' starts the rectangle.
                FirstCorner = New Point(X, Y)
                Response.ViewState.SetInfoText("Starting rectangle fill at (" & Response.ViewState.GetNumberDisplay(X) & ", " & Response.ViewState.GetNumberDisplay(Y) & ")")
                Response.ViewState.SetContextHelpText("Click the opposite corner of the rectangle to fill it with the selected tiles for all active planes.")
                AllowSelection = True
                Response.ViewState.SetMouseLocHighlight(False)
                Response.ViewState.RefreshMouse()
                ShowSelectPlane(True)
            Else
                ' Completes the rectangle, so draw the thing.
                Dim Undoer As New TileRectUndo(Response.CurLevelID)

                ' Corners are normalised so either click order works, and both ends are inclusive.
                ' For example, corners (2, 3) and (5, 1) fill X 2..5 and Y 1..3.
                Dim StartX As UShort = Math.Min(X, FirstCorner.X)
                Dim StartY As UShort = Math.Min(Y, FirstCorner.Y)
                Dim EndX As UShort = Math.Max(X, FirstCorner.X)
                Dim EndY As UShort = Math.Max(Y, FirstCorner.Y)
                ' OldState keeps one saved block per plane, and inactive planes stay Nothing. Only
                ' active planes carry old data into the undo.
                Dim OldState(2)(,) As UShort

                ' Now, loop out within the rectangle, putting stuff in.
                For Plane As Integer = 0 To 2
                    Dim PlaneSelTile As UShort = Response.SelTiles(Plane)
                    If Response.PlaneStates(Plane) = Interop.AbiatharPlaneState.Active Then
                        ' The fill value for each plane is stored on the undo next to the saved
                        ' block, rather than as one entry per tile as in the other fill tools.
                        Undoer.FilledTiles(Plane) = Response.SelTiles(Plane)
                        ' Bounds are upper indices, so the block is (EndX - StartX + 1) by (EndY -
                        ' StartY + 1), matching the loops.
                        Dim ThisPlaneState(EndX - StartX, EndY - StartY) As UShort
                        For XPos As UShort = StartX To EndX
                            For YPos As UShort = StartY To EndY
                                Dim OldTile As UShort = CurLevel.Data(XPos, YPos, Plane)
                                ' Each old tile is stored at its offset from the rectangle's
                                ' top-left corner, which is where OldRect expects it.
                                ThisPlaneState(XPos - StartX, YPos - StartY) = OldTile
                                CurLevel.Data(XPos, YPos, Plane) = PlaneSelTile
                                Response.ViewState.MarkTileDirty(Response.CurLevelID, Plane, XPos, YPos, PlaneSelTile, OldTile)
                            Next
                        Next
                        OldState(Plane) = ThisPlaneState
                    End If
                Next

                ' The width and height stored here are the corner differences, for example 3 and 2
                ' for the rectangle above, placed at StartX and StartY.
                Undoer.Rect = New Rectangle(StartX, StartY, EndX - StartX, EndY - StartY)
                Undoer.OldRect = OldState
                ' Wow, that was easy.
                Response.MarkChangesMade()
                Response.ViewState.RerenderViewer()
                Response.CancelTool(False)
                Response.PushUndoStack(Undoer)
            End If
        End If
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        ' The rectangle selection plane is prepared here but is only shown after the first corner
        ' is clicked.
        InitSelectPlane(SelPlaneType.RectSelect, Response)
        Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.Rectangle, False)
        Response.ViewState.SetContextHelpText("Click a corner of the rectangle to start defining it.")
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolRect
        End Get
    End Property

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Rectangle Filler"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(KeyCodes.R, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "R"
        End Get
    End Property

End Class
