''' <summary>
''' Stamps the block held in the shared controller's CopiedBlock into the level at the clicked
''' corner. CopiedBlock holds one 2-D tile array per plane, with Nothing for planes not copied.
''' StartUse shows a preview of that block, a click writes it and records one TileUndo before ending
''' the tool, and UpdateText keeps the info line in step with the clipboard and the non-zero mode
''' that Enter toggles.
''' </summary>
Public Class PasteTool : Inherits StandardAbiatharLevelTool

    Public Sub New(Controller As StandardTools, AllowSmear As Boolean)
        MyBase.New(True, True, True, False, True)
        ' Non-zero mode starts on and is changed only by KeyPress; StartUse doesn't reset it, so
        ' the choice carries over between uses of this instance.
        NonzeroMode = True
        Control = Controller
        AllowDrag = AllowSmear
    End Sub

    Public Overrides ReadOnly Property Icon As Image
        Get
            Return My.Resources.ToolPaste
        End Get
    End Property

    Public Overrides Sub InLevelClick(X As UShort, Y As UShort, RightClick As Boolean, Response As Interop.IAbiatharState)
        ' With an empty clipboard a click does nothing and the tool stays active.
        If Control.CopiedBlock IsNot Nothing Then
            Dim Undo As New TileUndo(Response.CurLevelID)
            For layer As Integer = 0 To 2
                If Control.CopiedBlock(layer) IsNot Nothing Then
                    ' The block's top-left corner lands on the clicked spot; a 3 by 2 block
                    ' clicked at (10, 4) covers x 10 to 12 and y 4 to 5.
                    For xx = 1 To Control.CopiedBlock(layer).GetLength(0)
                        For yy = 1 To Control.CopiedBlock(layer).GetLength(1)
                            ' A tile is written if it is non-zero, if non-zero mode is off, or on
                            ' any right-click. Spots past the level's width or height are skipped,
                            ' so a block near the edge is clipped.
                            If (Not (Control.CopiedBlock(layer)(xx - 1, yy - 1) = 0 And NonzeroMode) Or RightClick) AndAlso (CurLevel.Width > X + xx - 1 And CurLevel.Height > Y + yy - 1) Then
                                ' A right-click writes 0, blanking the area on each plane the
                                ' clipboard holds.
                                Dim NewTile = IIf(RightClick, 0, Control.CopiedBlock(layer)(xx - 1, yy - 1))
                                ' The tuple holds position, plane, the new tile, and then the old
                                ' tile, which is read before the write below.
                                Undo.ModdedTiles.Add(New Tuple(Of UShort, UShort, Byte, UShort, UShort)(CUShort(X + xx - 1), CUShort(Y + yy - 1), CByte(layer), NewTile, CurLevel(CUShort(X + xx - 1), CUShort(Y + yy - 1), CByte(layer))))
                                CurLevel(CUShort(X + xx - 1), CUShort(Y + yy - 1), CByte(layer)) = NewTile
                            End If
                        Next
                    Next
                    ' Each plane on the clipboard is marked dirty even if none of its tiles
                    ' changed.
                    Response.ViewState.MarkPlaneDirty(Response.CurLevelID, CByte(layer))
                End If
            Next
            Response.MarkChangesMade()
            Response.ViewState.RerenderViewer()
            Response.PushUndoStack(Undo)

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


    Public Overrides Sub StartUse(Level As Interop.IAbiatharLevelWrapper, Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        UpdateText()
        InitPastePlane(Response)
        SetPastePreviewTiles(Control.CopiedBlock)
        ShowPastePlane(True)

        Response.ViewState.SetContextHelpText("Click to paste the clipboard into the level." + vbNewLine + vbNewLine + _
                                              "Right-click to blank the planes on the clipboard inside the paste area in the level." + vbNewLine + vbNewLine + _
                                              "Press Enter to toggle non-zero paste mode, which prevents blanks in the copied block from overwriting tiles in the level.", False)
    End Sub

    Public Sub UpdateText()
        If Control.CopiedBlock Is Nothing Then
            StateAcc.ViewState.SetInfoText("Clipboard contains nothing", False)
        Else
            Dim ContainsLayers(2) As Boolean
            Dim xx As UShort
            Dim yy As UShort
            For count = 0 To 2
                If Control.CopiedBlock(count) IsNot Nothing Then
                    ContainsLayers(count) = True
                    ' Width and height come from the last non-empty plane; if all three planes are
                    ' Nothing, both stay 0.
                    xx = CType(Control.CopiedBlock(count).GetLength(0), UShort)
                    yy = CType(Control.CopiedBlock(count).GetLength(1), UShort)
                End If
            Next
            ' For a 4 by 3 block holding background and infoplane in non-zero mode, this reads
            ' "Clipboard is 4 by 3, containing { background infoplane } (non-zero paste only)".
            StateAcc.ViewState.SetInfoText("Clipboard is " + CStr(xx) + " by " + CStr(yy) + ", containing { " + _
                                           IIf(ContainsLayers(0), "background ", "") + IIf(ContainsLayers(1), "foreground ", "") + IIf(ContainsLayers(2), "infoplane ", "") + "}" + _
                                           IIf(NonzeroMode, " (non-zero paste only)", ""), False)
        End If
    End Sub

    Public Overrides Function KeyPress(Key As Integer, Control As Boolean, Alt As Boolean, Shift As Boolean, Response As Interop.IAbiatharState) As Boolean
        If Key = Keys.Enter Then ' Toggling zero-paste
            NonzeroMode = Not NonzeroMode
            UpdateText()
            Return True
        End If
        Return False
    End Function
End Class
