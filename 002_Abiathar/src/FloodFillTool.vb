''' <summary>
''' A tool used for filling in completely enclosed areas of a single color. It can work with multiple "colors" at once if
''' the bound mode is turned on.
''' </summary>
''' <remarks></remarks>
Public Class FloodFillTool : Inherits StandardAbiatharLevelTool

    ''' <summary>
    ''' BoundLayers chooses which planes must match the start tile for a tile to join the region.
    ''' FillLayers chooses which planes receive the selected tile. Both are indexed by plane from 0
    ''' to 2.
    ''' </summary>
    Private BoundLayers(2), FillLayers(2) As Boolean
    ''' <summary>
    ''' Set after the first StartUse, so later uses keep the bound choice instead of resetting it
    ''' from plane states.
    ''' </summary>
    Private CopiedLayers As Boolean = False

    ''' <summary>
    ''' Creates a new FloodFillTool.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New(True, False, True, False, False)
    End Sub

    ''' <summary>
    ''' A right click picks up tiles. A left click finds the connected region from (X, Y)
    ''' breadth-first, fills it, and then ends the tool.
    ''' </summary>
    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        If RightClick Then
            Help.PickUpTiles(Response, X, Y, CurLevel)
        Else
            ' Simple mode: Don't use the bound and fill lists, instead use the active layers to control everything
            If Main.GeneralConfig.SimpleFloodFill Then
                ' Simple mode overwrites both lists from the active planes on every click, so
                ' choices made in the Space dialog have no effect while it is on.
                For Plane As Integer = 0 To 2
                    BoundLayers(Plane) = (Response.PlaneStates(Plane) = Interop.AbiatharPlaneState.Active)
                    FillLayers(Plane) = BoundLayers(Plane)
                Next
            End If

            ' The start tile of every plane is captured before any change, and bound planes are
            ' compared against these values.
            Dim StartTiles(2) As UShort
            For Plane As Integer = 0 To 2
                StartTiles(Plane) = CurLevel.Data(X, Y, Plane)
            Next

            Dim FillUndo As New TileUndo(Response.CurLevelID)
            ' RemoveList collects the region, and AddList is the next frontier. BannedList holds
            ' every key already examined, whether or not it passed the check.
            Dim RemoveList As New List(Of Long)
            Dim AddList As New List(Of Long), BannedList As New List(Of Long)

            ' A position belongs to the region if it lies inside the level and matches the start
            ' tile on every bound plane. With no bound planes, every reachable in-level tile
            ' qualifies, so the whole level is filled.
            Dim CheckLegality As Func(Of Integer, Integer, Boolean) = Function(XPos As Integer, YPos As Integer) As Boolean
                                                                          If XPos >= CurLevel.Width Or XPos < 0 Or YPos >= CurLevel.Height Or YPos < 0 Then Return False
                                                                          For CheckPlane As Integer = 0 To 2
                                                                              If BoundLayers(CheckPlane) Then
                                                                                  If Not (CurLevel.Data(XPos, YPos, CheckPlane) = StartTiles(CheckPlane)) Then Return False
                                                                              End If
                                                                          Next
                                                                          Return True
                                                                      End Function
            ' These are the four orthogonal neighbour offsets. Diagonals are not followed, so
            ' areas touching only at corners stay separate.
            Dim ManhattanVectors As Short(,) = {{0, 1}, {1, 0}, {0, -1}, {-1, 0}}

            ' A tile is keyed as X * 65536 + Y, so (3, 5) becomes 196613. Decoding with >> 16 and And
            ' &HFFFF round-trips for any X and Y that fit in a UShort.
            AddList.Add(CLng(X) * 65536 + Y)
            ' Each pass processes one frontier and builds the next, so the region grows outward
            ' one step at a time until no new keys remain.
            While AddList.Count <> 0
                ' Move everything from AddList to RemoveList
                Dim NewRemoveList As List(Of Long) = AddList.ToList
                AddList.Clear()

                ' Iterate through the newly added things
                For Each Current As Long In NewRemoveList
                    ' Don't process what has been done
                    If BannedList.Contains(Current) Then Continue For

                    ' Ban this!
                    BannedList.Add(Current)

                    Dim CurX As Integer = CInt(Current >> 16)
                    Dim CurY As Integer = CInt(Current And &HFFFFL)

                    ' Keys that fail the check are still banned, so a boundary tile is tested only
                    ' once. Nothing is written until the search ends, so that result cannot go
                    ' stale.
                    If CheckLegality(CurX, CurY) Then
                        If RemoveList.Contains(Current) Then Continue For
                        RemoveList.Add(Current)
                        For TestAdd As Integer = 0 To 3
                            Dim NewX As Integer = CurX + ManhattanVectors(TestAdd, 0)
                            Dim NewY As Integer = CurY + ManhattanVectors(TestAdd, 1)
                            Dim NewValue As Long = CLng(NewX) * 65536 + NewY
                            ' Negative coordinates are dropped here, and keys outside the level are
                            ' rejected later by CheckLegality. Duplicates within one frontier are
                            ' skipped.
                            If (NewX < 0 OrElse NewY < 0 OrElse AddList.Contains(NewValue)) Then Continue For
                            AddList.Add(NewValue)
                        Next
                    End If
                Next
            End While

            ' At this point, RemoveList contains all of the tiles to be tiled to hell and back.
            For Plane As Integer = 0 To 2
                ' Filling starts only after the search, so every comparison above sees the
                ' unmodified level. Writing during the search could change which tiles match on a
                ' plane that is both bound and filled.
                Dim FillThisPlane As UShort = Response.SelTiles(Plane)
                If FillLayers(Plane) Then
                    For Each FillTile As Long In RemoveList
                        Dim NewX As Integer = CInt(FillTile >> 16)
                        Dim NewY As Integer = CInt(FillTile And &HFFFFL)
                        ' Each old tile is read before it is overwritten, so the undo and the
                        ' dirty mark record the previous value.
                        Dim OldTile As UShort = CurLevel.Data(NewX, NewY, Plane)
                        ' Trash this tile!
                        FillUndo.AddModTile(NewX, NewY, Plane, OldTile, FillThisPlane)
                        CurLevel.Data(NewX, NewY, Plane) = FillThisPlane
                        ' Tell the program the glorious news
                        Response.ViewState.MarkTileDirty(Response.CurLevelID, Plane, NewX, NewY, FillThisPlane, OldTile)
                    Next
                End If
            Next
            ' Marking changes, rerendering, pushing the undo and cancelling the tool happen once
            ' per fill.
            Response.MarkChangesMade()
            Response.ViewState.RerenderViewer()
            Response.PushUndoStack(FillUndo)
            Response.CancelTool(False)
        End If
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        ' In advanced mode, fill planes are reset to the active planes on every use. Bound planes
        ' are set to all non-ignored planes only on the first use.
        If Not Main.GeneralConfig.SimpleFloodFill Then
            For Plane As Integer = 0 To 2
                If Not CopiedLayers Then
                    BoundLayers(Plane) = (Response.PlaneStates(Plane) < Interop.AbiatharPlaneState.Ignored)
                End If

                FillLayers(Plane) = (Response.PlaneStates(Plane) = Interop.AbiatharPlaneState.Active)
            Next
        End If
        ' This flag is set even in simple mode, so a later advanced-mode StartUse keeps the
        ' existing BoundLayers rather than initialising them.
        CopiedLayers = True
        UpdateInfo(Response)
        Response.ViewState.SetContextHelpText("Click to execute a flood fill." & Environment.NewLine & Environment.NewLine & "Press Space to set the bound and fill policy.")
    End Sub

    ''' <summary>
    ''' Writes the current policy to the info bar. In advanced mode it lists the planes in each
    ''' array: fill planes 0 and 1 with bound plane 0 give "Flooding { background foreground },
    ''' bounded by { background }".
    ''' </summary>
    Public Sub UpdateInfo(ByVal State As Interop.IAbiatharState)
        If Main.GeneralConfig.SimpleFloodFill Then
            State.ViewState.SetInfoText("Using simple bound mode, press Space to change")
        Else
            Dim BoolToString As Func(Of Boolean(), String) = Function(Array As Boolean()) As String
                                                                 Dim Construct As String = "{ "
                                                                 For I As Integer = 0 To 2
                                                                     If Array(I) Then
                                                                         Dim Planektext As String = ""
                                                                         Select Case I
                                                                             Case 0
                                                                                 Planektext = "background"
                                                                             Case 1
                                                                                 Planektext = "foreground"
                                                                             Case 2
                                                                                 Planektext = "infoplane"
                                                                         End Select
                                                                         Construct &= Planektext & " "
                                                                     End If
                                                                 Next
                                                                 Return Construct & "}"
                                                             End Function

            Dim Fills As Boolean() = FillLayers
            Dim Bounds As Boolean() = BoundLayers
            State.ViewState.SetInfoText("Flooding " & BoolToString(Fills) & ", " & "bounded by " & BoolToString(Bounds))
        End If
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolFill
        End Get
    End Property

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        ' Space opens the FloodInfo dialog, preloaded with the current lists and the simple flag.
        ' Only OK copies the choices back and refreshes the info text.
        If Key = KeyCodes.Space Then
            ' Init the form
            For Cnt As Integer = 0 To 2
                FloodInfo.ChecklistBound.SetItemChecked(Cnt, BoundLayers(Cnt))
                FloodInfo.ChecklistFill.SetItemChecked(Cnt, FillLayers(Cnt))
            Next
            FloodInfo.CheckSimple.Checked = Main.GeneralConfig.SimpleFloodFill
            ' Do it
            If FloodInfo.ShowDialog = DialogResult.OK Then
                ' Ok, use the results. Otherwise, leave em as they were dog.
                For Cnt As Integer = 0 To 2
                    BoundLayers(Cnt) = FloodInfo.ChecklistBound.GetItemChecked(Cnt)
                    FillLayers(Cnt) = FloodInfo.ChecklistFill.GetItemChecked(Cnt)
                Next
                Main.GeneralConfig.SimpleFloodFill = FloodInfo.CheckSimple.Checked
                UpdateInfo(Response)
            End If
            ' Space is reported as handled even when the dialog was cancelled.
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
            Return New Interop.ToolShortcutKeys(KeyCodes.F, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "F"
        End Get
    End Property

End Class
