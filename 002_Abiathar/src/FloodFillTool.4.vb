''' <summary>
''' Flood-fills the region connected to a clicked tile, writing the selected tiles into chosen
''' planes. StartUse derives two per-plane policies from the plane states: bound planes decide which
''' neighbours join the region, and fill planes decide what gets written. InLevelClick gathers the
''' region with a stack-driven search, writes each collected spot on each fill plane, records one
''' TileUndo and cancels the tool, so each activation does one fill. Space opens the FloodInfo
''' dialog to edit both policies, and UpdateInfo reports them.
''' </summary>
Public Class FloodFillTool : Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, False, True, False, False)
    End Sub

    Public Overrides Sub InLevelClick(X As UShort, Y As UShort, RightClick As Boolean, Response As Interop.IAbiatharState)
        ' The clicked spot's tile on each of the three planes is the reference value that every
        ' spot in the region must match.
        Dim OldTiles(2) As UShort
        For count = 0 To 2
            OldTiles(count) = CurLevel(X, Y, CByte(count))
        Next

        Dim Undo As New TileUndo(Response.CurLevelID)
        Dim UsedPoints As New List(Of Long)
        Dim Pending As New Stack(Of Long)
        ' Determinant function: Layers don't have boundary values, and region is restricted to the level bounds.
        Dim Determinant As New Func(Of Integer, Integer, Boolean)(Function(XPos As Integer, YPos As Integer) As Boolean
                                                                      ' Spots outside 0..Width-1 and 0..Height-1 are
                                                                      ' rejected before any plane is read, so the reads
                                                                      ' below never leave the level.
                                                                      If XPos >= CurLevel.Width Or XPos < 0 Or YPos >= CurLevel.Height Or YPos < 0 Then
                                                                          ' Transgressing the bounds
                                                                          Return False
                                                                      End If
                                                                      For countt = 0 To 2
                                                                          ' Only bound planes are compared; with no bound
                                                                          ' plane every in-level spot passes, so one click
                                                                          ' fills the whole level.
                                                                          If BoundLayers(countt) Then
                                                                              If CurLevel(CUShort(XPos), CUShort(YPos), CByte(countt)) <> OldTiles(countt) Then
                                                                                  Return False
                                                                              End If
                                                                          End If
                                                                      Next
                                                                      Return True
                                                                  End Function)
        ' Procedural function: Seek through all adjacent tiles.
        Dim Orientation(3, 1) As Short
        ' The four rows are the offsets (0,1), (1,0), (0,-1) and (-1,0), so only edge-sharing
        ' neighbours are explored, never diagonal ones.
        Orientation(0, 0) = 0
        Orientation(0, 1) = 1
        Orientation(1, 0) = 1
        Orientation(1, 1) = 0
        Orientation(2, 0) = 0
        Orientation(2, 1) = -1
        Orientation(3, 0) = -1
        Orientation(3, 1) = 0
        ' Depth-first. The lambda pushes new spots onto the captured Pending stack, and the
        ' loop below pops them until none remain.
        Dim Explore As New Action(Of UShort, UShort)(Sub(XPos, YPos)
                                                         Dim dx As Integer, dy As Integer
                                                         For count6 = 1 To Orientation.GetLength(0)
                                                             dx = XPos + Orientation(count6 - 1, 0)
                                                             dy = YPos + Orientation(count6 - 1, 1)
                                                             If Determinant(dx, dy) Then
                                                                 ' A spot is stored as X * 65536 + Y and read back with
                                                                 ' \ 65536 and Mod 65536, so (3, 5) becomes 196613. Marking
                                                                 ' a spot before pushing it keeps it from being
                                                                 ' visited twice.
                                                                 If Not UsedPoints.Contains(CLng(dx) * 65536 + dy) Then
                                                                     UsedPoints.Add(CLng(dx) * 65536 + dy)
                                                                     Pending.Push(CLng(dx) * 65536 + dy)
                                                                 End If
                                                             End If
                                                         Next
                                                     End Sub)
        ' The clicked spot joins the region without a Determinant check because it matches its own
        ' tiles, and marking it first keeps neighbours from pushing it again.
        UsedPoints.Add(CLng(X) * 65536 + Y)
        Explore(X, Y)
        ' Each popped spot pushes its own unvisited matching neighbours, so the loop ends with
        ' UsedPoints holding the whole connected region.
        While Pending.Count > 0
            Dim Spot = Pending.Pop()
            Explore(CUShort(Spot \ 65536), CUShort(Spot Mod 65536))
        End While
        For countc = 0 To 2 ' Go through each tile in each plane of the usedpoints coord list
            ' Planes that only bounded the region are left untouched, and only filled planes are
            ' marked dirty for redraw.
            If FillLayers(countc) Then
                For Each Point In UsedPoints
                    ' The old tile is read before the write on the next line, so the undo holds
                    ' the value being replaced.
                    Undo.AddModTile(CUShort(Point \ 65536), CUShort(Point Mod 65536), CByte(countc), CurLevel(CUShort(Point \ 65536), CUShort(Point Mod 65536), CByte(countc)), Response.SelTiles(countc))
                    CurLevel(CUShort(Point \ 65536), CUShort(Point Mod 65536), CByte(countc)) = Response.SelTiles(countc)
                Next
                Response.ViewState.MarkPlaneDirty(Response.CurLevelID, CByte(countc))
            End If
        Next
        Response.MarkChangesMade()
        Response.ViewState.RerenderViewer()
        ' Every plane is written before the single undo is pushed, so one undo reverts the whole
        ' fill.
        Response.PushUndoStack(Undo)
        Response.CancelTool(False, False)
    End Sub


    ''' <summary>
    ''' Per-plane flags indexed 0 to 2, named background, foreground and infoplane in UpdateInfo; a
    ''' True entry makes that plane part of the region test.
    ''' </summary>
    Private BoundLayers(2) As Boolean
    ''' <summary>
    ''' Per-plane flags; a True entry makes the fill write the selected tile into that plane.
    ''' </summary>
    Private FillLayers(2) As Boolean

    Public Overrides Sub StartUse(Level As Interop.IAbiatharLevelWrapper, Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)

        For count = 0 To 2
            ' Plane state 0 or 1 makes a plane a bound, and only state 0 makes it a fill plane, so
            ' each fill plane also starts out bounding. These defaults replace any dialog choice
            ' each time the tool starts.
            BoundLayers(count) = Response.PlaneStates(count) < 2
            FillLayers(count) = Response.PlaneStates(count) = 0
        Next
        UpdateInfo(Response)

        Response.ViewState.SetContextHelpText("Click to execute a flood fill." + vbNewLine + vbNewLine + _
                                              "Press Space to set the bound and fill policy.", False)
    End Sub

    Public Sub UpdateInfo(State As Interop.IAbiatharState)
        ' GetString names the True entries in index order; for example {True, False, True} gives
        ' "{ background infoplane }", and all False gives "{ }".
        Dim GetString As Func(Of Boolean(), String) = Function(Array)
                                                          Dim Accumulator = "{ "
                                                          For count = 0 To 2
                                                              If Array(count) Then
                                                                  Dim Holder = ""
                                                                  Select Case count
                                                                      Case 0
                                                                          Holder = "background"
                                                                      Case 1
                                                                          Holder = "foreground"
                                                                      Case 2
                                                                          Holder = "infoplane"
                                                                  End Select
                                                                  Accumulator += Holder + " "
                                                              End If
                                                          Next
                                                          Return Accumulator + "}"
                                                      End Function
        State.ViewState.SetInfoText("Flooding " + GetString(FillLayers) + ", bounded by " + GetString(BoundLayers), False)
    End Sub

    Public Overrides ReadOnly Property Icon As Image
        Get
            Return My.Resources.ToolFill
        End Get
    End Property

    Public Overrides Function KeyPress(Key As Integer, Control As Boolean, Alt As Boolean, Shift As Boolean, Response As Interop.IAbiatharState) As Boolean
        If Key = Keys.Space Then
            For count = 0 To 2
                ' The dialog is preloaded with the current policies so it opens showing them.
                FloodInfo.ChecklistBound.SetItemChecked(count, BoundLayers(count))
                FloodInfo.ChecklistFill.SetItemChecked(count, FillLayers(count))
            Next
            ' Only OK copies the checkboxes back; any other result keeps the old policies.
            If FloodInfo.ShowDialog() = DialogResult.OK Then
                For count = 0 To 2
                    BoundLayers(count) = FloodInfo.ChecklistBound.GetItemChecked(count)
                    FillLayers(count) = FloodInfo.ChecklistFill.GetItemChecked(count)
                Next
                UpdateInfo(Response)
            End If
            ' Space counts as handled whether or not the dialog was confirmed.
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Flood Filler"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.F, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "F"
        End Get
    End Property
End Class
