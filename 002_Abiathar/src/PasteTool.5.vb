' Stamps the block held in the shared StandardTools object's CopiedBlock into the level. On
' activation it reports the block's size and planes in the info text and shows the block as a
' paste preview. A click writes the block with its top-left corner on the clicked tile, records
' one TileUndo and cancels the tool. CopiedBlock has planes 0 to 2, each either Nothing or a 2D
' array indexed (column, row).
Partial Public Class PasteTool
    Inherits StandardAbiatharLevelTool

    Private Control As StandardTools

    Public Sub New(ByVal Controller As StandardTools)
        MyBase.New(True, True, False, False, True)
        Me.Control = Controller
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolPaste
        End Get
    End Property

    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        ' With nothing copied, a click does nothing and the tool stays active.
        If Control.CopiedBlock IsNot Nothing Then
            Dim Redo As New TileUndo(Response.CurLevelID)
            For i As Integer = 0 To 2
                If Control.CopiedBlock(i) IsNot Nothing Then
                    For k As Integer = 1 To Control.CopiedBlock(i).GetLength(0)
                        For j As Integer = 1 To Control.CopiedBlock(i).GetLength(1)
                            ' A right click skips source tiles equal to 0, so existing tiles show
                            ' through. Cells past the right or bottom edge are dropped: a 3-wide
                            ' block at X=62 in a 64-wide level writes columns 62 and 63 and skips
                            ' 64.
                            If Not (Control.CopiedBlock(i)(k - 1, j - 1) = 0 And RightClick) AndAlso (CurLevel.Width > X + k - 1 And CurLevel.Height > Y + j - 1) Then
                                ' The entry is (x, y, plane, new tile, old tile), so it must be
                                ' built before the next line overwrites the old value.
                                Redo.ModdedTiles.Add(New Tuple(Of UShort, UShort, Byte, UShort, UShort)(X + k - 1, Y + j - 1, i, Control.CopiedBlock(i)(k - 1, j - 1), CurLevel.Data(X + k - 1, Y + j - 1, i)))
                                CurLevel.Data(X + k - 1, Y + j - 1, i) = Control.CopiedBlock(i)(k - 1, j - 1)
                            End If
                        Next
                    Next
                    Response.ViewState.MarkPlaneDirty(Response.CurLevelID, i)
                End If
            Next
            Response.MarkChangesMade()
            Response.ViewState.RerenderViewer()
            Response.PushUndoStack(Redo)
            ' Every paste ends the tool, so each paste is a single undo step.
            Response.CancelTool(False, False)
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
        If Control.CopiedBlock Is Nothing Then
            Response.ViewState.SetInfoText("Clipboard contains nothing", False)
        Else
            Dim Contents(2) As Boolean
            Dim Width As UInt16
            Dim Height As UInt16
            For i As Integer = 0 To 2
                If Control.CopiedBlock(i) IsNot Nothing Then
                    Contents(i) = True
                    ' Width and height come from the last plane that is not Nothing.
                    Width = CType(Control.CopiedBlock(i).GetLength(0), UInt16)
                    Height = CType(Control.CopiedBlock(i).GetLength(1), UInt16)
                End If
            Next
            ' For example, a 4-by-2 block with planes 0 and 2 present gives "Clipboard is 4 by 2,
            ' containing { background infoplane }".
            Response.ViewState.SetInfoText("Clipboard is " & Width & " by " & Height & ", containing { " & IIf(Of String)(Contents(0), "background ", "") & IIf(Of String)(Contents(1), "foreground ", "") & IIf(Of String)(Contents(2), "infoplane ", "") & "}", False)
        End If
        InitPastePlane(Response)
        SetPastePreviewTiles(Control.CopiedBlock)
        ShowPastePlane(True)
    End Sub

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        Return False
    End Function
End Class
