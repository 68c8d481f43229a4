' Flood-fills a region of the level on a left click, reading and writing the three planes numbered
' 0 to 2. Two per-plane flag arrays drive the fill: BoundLayers chooses which planes must match
' the clicked cell for a neighbour to join the region, and FillLayers chooses which planes receive
' the selected tile. StartUse sets those flags from the plane states, while simple mode resets
' them on each click. Space opens a dialog that edits the flags, and UpdateInfo reports them.
' After a fill, the change is pushed as one undo step and the tool cancels itself.
Option Explicit On
Option Strict On

Public Class FloodFillTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, False, True, False, False)
    End Sub

    ''' <summary>
    ''' CopiedLayers becomes True after the first StartUse, so later starts keep the BoundLayers the
    ''' user chose instead of rereading them from the plane states.
    ''' </summary>
    Public BoundLayers(2) As Boolean, FillLayers(2) As Boolean, _
        CopiedLayers As Boolean = False

    Public Overrides Sub InLevelClick(ByVal X As System.UInt16, ByVal Y As System.UInt16, ByVal RightClick As Boolean, ByVal Response As Abiathar.Interop.IAbiatharState)
        If RightClick Then
            ' A right click fills nothing; the clicked cell is passed to Help.PickUpTiles instead.
            Help.PickUpTiles(Response, X, Y, CurLevel)
        Else
            ' Simple mode bounds and fills the same planes: every plane whose state is 0, checked
            ' again on each click.
            If Main.GeneralConfig.SimpleFloodFill Then
                For I = 0 To 2
                    Me.BoundLayers(I) = (Response.PlaneStates(I) = 0)
                    Me.FillLayers(I) = Me.BoundLayers(I)
                Next
            End If

            ' The tiles under the clicked cell are the reference that each candidate cell must
            ' match.
            Dim BoundTiles(2) As System.UInt16
            For I = 0 To 2
                BoundTiles(I) = CurLevel.Data(X, Y, CByte(I))
            Next

            Dim Undo As New TileUndo(Response.CurLevelID)

            Dim ToFill As New List(Of Long)
            ' A cell joins the region only if it lies inside the level and holds the same tile as
            ' the clicked cell on every bound plane. With no bound plane set, every in-level cell
            ' passes, so the whole level is filled.
            Dim IsBounded = Function(XPos As Integer, YPos As Integer) As Boolean
                                If XPos >= CurLevel.Width Or XPos < 0 Or YPos >= CurLevel.Height Or YPos < 0 Then Return False
                                For I = 0 To 2
                                    If BoundLayers(I) AndAlso CurLevel.Data(CUShort(XPos), CUShort(YPos), CByte(I)) <> BoundTiles(I) Then Return False
                                Next
                                Return True
                            End Function

            ' The four offsets reach only the neighbours that share an edge, so diagonal cells are
            ' never reached directly.
            Dim Offsets(,) As Short = {{0, 1}, {1, 0}, {0, -1}, {-1, 0}}

            Dim FillProcess As Action(Of System.UInt16, System.UInt16) = Sub(StartX As System.UInt16, StartY As System.UInt16)
                                                                             ' An explicit stack walks the region depth first, so
                                                                             ' a large region does not deepen the call stack
                                                                             ' through recursion.
                                                                             Dim Pending As New Stack(Of Long)
                                                                             Pending.Push(CLng(StartX) * 65536 + StartY)
                                                                             While Pending.Count > 0
                                                                                 Dim Cur As Long = Pending.Pop()
                                                                                 Dim XPos As Integer = CInt(Cur \ 65536), YPos As Integer = CInt(Cur Mod 65536)
                                                                                 For J = 1 To Offsets.GetLength(0)
                                                                                     Dim NewX As Integer = XPos + Offsets(J - 1, 0)
                                                                                     Dim NewY As Integer = YPos + Offsets(J - 1, 1)
                                                                                     ' A cell key is X * 65536 + Y in a Long. For
                                                                                     ' example, (3, 10) gives 196618, which decodes as
                                                                                     ' 196618 \ 65536 = 3 and 196618 Mod 65536 = 10.
                                                                                     If IsBounded(NewX, NewY) AndAlso Not ToFill.Contains(CLng(NewX) * 65536 + NewY) Then
                                                                                         ' A cell is recorded in ToFill as soon as it is
                                                                                         ' discovered, so it is pushed at most once even when
                                                                                         ' several neighbours reach it.
                                                                                         ToFill.Add(CLng(NewX) * 65536 + NewY)
                                                                                         Pending.Push(CLng(NewX) * 65536 + NewY)
                                                                                     End If
                                                                                 Next
                                                                             End While
                                                                         End Sub

            ' The seed is added before filling so its neighbours do not add it again.
            ToFill.Add(CLng(X) * 65536 + Y)
            FillProcess(X, Y)

            Dim NewTile As System.UInt16, OldTile As System.UInt16
            ' Each fill plane writes its SelTiles value into every cell in ToFill. Planes not in
            ' FillLayers are only read for bounds. Every cell is logged for undo, even if it
            ' already held the new tile.
            For I = 0 To 2
                NewTile = Response.SelTiles(I)
                If FillLayers(I) Then
                    For Each Tile As Long In ToFill
                        ' The old tile is read before the write so that the undo entry and the
                        ' dirty mark both carry the previous and new values.
                        OldTile = CurLevel.Data(CType(Tile \ 65536, System.UInt16), CType(Tile Mod 65536, System.UInt16), CByte(I))
                        Undo.AddModTile(CType(Tile \ 65536, System.UInt16), CType(Tile Mod 65536, System.UInt16), CByte(I), _
                            OldTile, NewTile)
                        CurLevel.Data(CType(Tile \ 65536, System.UInt16), CType(Tile Mod 65536, System.UInt16), CByte(I)) = NewTile
                        Response.ViewState.MarkTileDirty(Response.CurLevelID, CType(I, Byte), _
                            CType(Tile \ 65536, System.UInt16), CType(Tile Mod 65536, System.UInt16), NewTile, OldTile)
                    Next
                End If
            Next

            ' After all planes are written, the level is flagged as changed and redrawn, and the
            ' whole fill is pushed as a single undo step.
            Response.MarkChangesMade()
            Response.ViewState.RerenderViewer()
            Response.PushUndoStack(Undo)

            ' The tool ends itself after one fill.
            Response.CancelTool(False, False)
        End If
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Abiathar.Interop.IAbiatharLevelWrapper, ByVal Response As Abiathar.Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        ' Outside simple mode, bounds default to planes with a state below 2, but only on the
        ' first start. Fill planes are reset to planes with state 0 on every start.
        If Not Main.GeneralConfig.SimpleFloodFill Then
            For I = 0 To 2
                If Not CopiedLayers Then
                    Me.BoundLayers(I) = (Response.PlaneStates(I) < 2)
                End If
                FillLayers(I) = (Response.PlaneStates(I) = 0)
            Next
        End If
        ' This is set even in simple mode, so switching to the full policy later keeps whatever
        ' BoundLayers already holds.
        CopiedLayers = True
        UpdateInfo(Response)
        Response.ViewState.SetContextHelpText("Click to execute a flood fill." & vbCrLf & vbCrLf & _
  "Press Space to set the bound and fill policy.", False)
    End Sub

    Public Sub UpdateInfo(ByVal State As Abiathar.Interop.IAbiatharState)
        If Main.GeneralConfig.SimpleFloodFill Then
            State.ViewState.SetInfoText("Using simple bound mode, press Space to change", False)
        Else
            ' CleanHelper names the planes set in a three-element flag array, in plane order. For
            ' example, fill {True, False, False} with bound {True, True, False} gives "Flooding {
            ' background }, bounded by { background foreground }".
            Dim CleanHelper = Function(Array() As Boolean) As String
                                  Dim ToReturn As String = "{ "
                                  For I = 0 To 2
                                      If Array(I) Then
                                          Dim Plane As String = ""
                                          Select Case I
                                              Case 0
                                                  Plane = "background"
                                              Case 1
                                                  Plane = "foreground"
                                              Case 2
                                                  Plane = "infoplane"
                                          End Select
                                          ToReturn &= Plane & " "
                                      End If
                                  Next

                                  Return ToReturn & "}"
                              End Function

            State.ViewState.SetInfoText("Flooding " & CleanHelper(FillLayers) & ", bounded by " & CleanHelper(BoundLayers), False)
        End If
    End Sub

    Public Overrides ReadOnly Property Icon() As System.Drawing.Image
        Get
            Return My.Resources.ToolFill
        End Get
    End Property

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Abiathar.Interop.IAbiatharState) As Boolean
        ' Space loads the flags and the simple-mode setting into the FloodInfo dialog. Only OK
        ' copies the edited values back and refreshes the info text.
        If Key = Global.System.Windows.Forms.Keys.Space Then
            For I = 0 To 2
                My.Forms.FloodInfo.ChecklistBound.SetItemChecked(I, Me.BoundLayers(I))
                My.Forms.FloodInfo.ChecklistFill.SetItemChecked(I, Me.FillLayers(I))
            Next
            My.Forms.FloodInfo.CheckSimple.Checked = Main.GeneralConfig.SimpleFloodFill
            If My.Forms.FloodInfo.ShowDialog() = Windows.Forms.DialogResult.OK Then
                For I = 0 To 2
                    Me.BoundLayers(I) = My.Forms.FloodInfo.ChecklistBound.GetItemChecked(I)
                    Me.FillLayers(I) = My.Forms.FloodInfo.ChecklistFill.GetItemChecked(I)
                Next
                Main.GeneralConfig.SimpleFloodFill = My.Forms.FloodInfo.CheckSimple.Checked
                UpdateInfo(Response)
            End If
            ' Space counts as handled even when the dialog is cancelled.
            Return True
        End If
        Return False
    End Function

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Flood Filler"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey() As Abiathar.Interop.ToolShortcutKeys
        Get
            Return New Abiathar.Interop.ToolShortcutKeys(System.Windows.Forms.Keys.F, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText() As String
        Get
            Return "F"
        End Get
    End Property
End Class
