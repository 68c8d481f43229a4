Imports System.Drawing, Abiathar.Interop, System.Windows.Forms

''' <summary>
''' Replaces the connected region around the clicked tile with the selected tiles. The region is
''' every tile that matches the clicked tile on all bound planes, reached through up, down, left and
''' right steps.
''' </summary>
Public Class FloodFillTool
    Inherits StandardAbiatharLevelTool

    ''' <summary>
    ''' Bound planes decide which tiles join the region, and fill planes are the ones written.
    ''' CopiedLayers lets the bound choice from the first StartUse carry over to later uses.
    ''' </summary>
    Dim BoundLayers(2), FillLayers(2) As Boolean, CopiedLayers As Boolean = False

    Public Sub New()
        MyBase.New(True, False, True, False, False)
    End Sub

    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        If RightClick Then
            'Mouse-tile hotkey
            Help.PickUpTiles(Response, X, Y, CurLevel)
        Else
            ' Simple mode recomputes both sets from the planes in state 0 on every click,
            ' overriding the dialog's choices.
            If Main.GeneralConfig.SimpleFloodFill Then
                'Set to mirror the current mode limits for activity permissions
                For I As Integer = 0 To 2
                    BoundLayers(I) = Response.PlaneStates(I) = 0
                    FillLayers(I) = BoundLayers(I)
                Next
            End If

            'Perform flood fill.
            Dim BoundTiles(2) As UShort
            'Create the bound tiles, used for the boundary testing.
            For I As Integer = 0 To 2
                ' Neighbours are compared with these start values, not with each other.
                BoundTiles(I) = CurLevel.Data(X, Y, I)
            Next

            'Set up library variables.
            Dim Flood As New TileUndo(Response.CurLevelID), FillCoords As New List(Of Long), Search As New List(Of Long), Searched As New List(Of Long)
            ' Tiles outside the level never join the region. With no bound planes set, every tile
            ' inside the level passes.
            Dim BoundTest As Func(Of Integer, Integer, Boolean) = _
            Function(XPos As Integer, YPos As Integer) As Boolean
                Dim NewTest As Boolean = True

                If XPos >= CurLevel.Width Or XPos < 0 Or YPos >= CurLevel.Height Or YPos < 0 Then
                    Return False
                Else
                    'Test that all bound values are equal to the starting frame
                    For I As Integer = 0 To 2
                        If BoundLayers(I) Then
                            If CurLevel.Data(XPos, YPos, I) <> BoundTiles(I) Then
                                NewTest = False
                                Exit For
                            End If
                        End If
                    Next

                    Return NewTest
                End If
            End Function

            'Create the "step" array.
            Dim Step_(,) As Short = {{0, 1}, {1, 0}, {0, -1}, {-1, 0}}

            'Set the starting flood-point
            Search.Add(CLng(X) * 65536 + Y)

            'While something has been left to check on the search list, proceed.
            While Search.Count <> 0
                'Copy search list and clear it so we can find the next round of toasties
                Dim CheckThese As List(Of Long) = New List(Of Long)(Search)
                ' Works in breadth-first rounds: each pass takes the current frontier and builds
                ' the next one.
                Search.Clear()

                'Iterate check array
                For Each Point As Long In CheckThese
                    'Test that we haven't already searched that one
                    If Searched.Contains(Point) = False Then
                        'We haven't. Add it to the list of places we've been and find its coordinates.
                        Searched.Add(Point)
                        ' Searched makes sure each packed point is tested at most once, which is
                        ' what ends the loop.
                        Dim CheckX, CheckY As Integer
                        ' Points are packed as X*65536+Y, so 196613 decodes to X = 3, Y = 5.
                        CheckX = CInt(Point >> 16)
                        CheckY = CInt(Point Mod 65536)

                        'Is it a valid fill point?
                        If BoundTest(CheckX, CheckY) = True And FillCoords.Contains(Point) = False Then
                            'It is. Add it to the confirmed checks array and continue processing its step points.
                            FillCoords.Add(Point)

                            ' Only the four orthogonal neighbours are queued, so diagonal contact
                            ' does not join regions.
                            For I As Integer = 0 To 3
                                Dim NewX As Integer, NewY As Integer, NewPoint As Long
                                NewX = CheckX + Step_(I, 0)
                                NewY = CheckY + Step_(I, 1)

                                NewPoint = CLng(NewX) * 65536 + NewY
                                ' Negative packed values, such as a step left from X = 0, are
                                ' dropped. Other points outside the
                                ' level are rejected by BoundTest when they are checked.
                                If NewPoint >= 0 Then
                                    If Search.Contains(NewPoint) = False Then
                                        Search.Add(NewPoint)
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            End While

            'Once we have the result array from the boundary that has been traversed, blank the area.
            For I As Integer = 0 To 2
                Dim Pencil As UShort = Response.SelTiles(I)

                ' Planes with fill turned off keep their tiles, even if they were used to bound
                ' the region.
                If FillLayers(I) Then
                    For Each Coord As Long In FillCoords
                        'I use Long as a cheap hash fxn. Really, the X and Y values are Coord >> 16
                        'for X and Coord Mod 65536 for Y
                        Dim OldTile As UShort = CurLevel.Data(CType(Coord >> 16, UShort), CType(Coord Mod 65536, UShort), I)
                        Flood.AddModTile(CType(Coord >> 16, UShort), CType(Coord Mod 65536, UShort), CType(I, Byte), OldTile, Pencil)
                        CurLevel.Data(CType(Coord >> 16, UShort), CType(Coord Mod 65536, UShort), I) = Pencil
                        Response.ViewState.MarkTileDirty(Response.CurLevelID, I, CType(Coord >> 16, UShort), CType(Coord Mod 65536, UShort), Pencil, OldTile)
                    Next
                End If
            Next

            'Set up everything else.
            Response.MarkChangesMade()
            Response.ViewState.RerenderViewer()
            ' Every plane's changes go into one TileUndo entry.
            Response.PushUndoStack(Flood)
            Response.CancelTool(False, False)
        End If
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)

        ' In normal mode, bound planes default to the planes below state 2, but only on first use.
        ' Fill planes are reset to the planes in state 0 on every start.
        If Not Main.GeneralConfig.SimpleFloodFill Then
            'Set to mirror the current mode limits for activity permissions
            For I As Integer = 0 To 2
                If Not CopiedLayers Then
                    BoundLayers(I) = Response.PlaneStates(I) < 2
                End If
                FillLayers(I) = Response.PlaneStates(I) = 0
            Next
        End If

        CopiedLayers = True

        'Show bound and fill policy
        UpdateInfo(Response)

        'Document the tool
        Response.ViewState.SetContextHelpText("Click to execute a flood fill." + vbCrLf + vbCrLf + _
                                              "Press Space to set the bound and fill policy.", False)
    End Sub

    Public Sub UpdateInfo(ByVal State As Interop.IAbiatharState)
        If Main.GeneralConfig.SimpleFloodFill Then
            State.ViewState.SetInfoText("Using simple bound mode, press Space to change", False)
        Else
            Dim PolicyFunction As Func(Of Boolean(), String) = _
            Function(Array As Boolean()) As String
                Dim PolicyString As String = "{ "

                For I As Integer = 0 To 2
                    If Array(I) Then
                        Dim NextString As String = ""

                        Select Case I
                            Case 0
                                NextString = "background"
                            Case 1
                                NextString = "foreground"
                            Case 2
                                NextString = "infoplane"
                        End Select

                        PolicyString = PolicyString & NextString & " "
                    End If
                Next

                Return PolicyString & "}"
            End Function

            State.ViewState.SetInfoText("Flooding " & PolicyFunction.Invoke(FillLayers) & ", bounded by " & PolicyFunction.Invoke(BoundLayers), False)
        End If
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolFill
        End Get
    End Property

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        ' Key 32 is Space. The key is consumed even if the dialog is cancelled, and a cancel
        ' leaves the settings unchanged.
        If Key = 32 Then
            'Set toggles
            For I As Integer = 0 To 2
                FloodInfo.ChecklistBound.SetItemChecked(I, BoundLayers(I))
                FloodInfo.ChecklistFill.SetItemChecked(I, FillLayers(I))
            Next

            FloodInfo.CheckSimple.Checked = Main.GeneralConfig.SimpleFloodFill

            If FloodInfo.ShowDialog = DialogResult.OK Then
                'Retrieve toggles
                For I As Integer = 0 To 2
                    BoundLayers(I) = FloodInfo.ChecklistBound.GetItemChecked(I)
                    FillLayers(I) = FloodInfo.ChecklistFill.GetItemChecked(I)
                Next

                ' Simple mode is stored in the general config rather than in the tool, so it also
                ' affects StartUse and UpdateInfo.
                Main.GeneralConfig.SimpleFloodFill = FloodInfo.CheckSimple.Checked

                'Update info text
                UpdateInfo(Response)
            End If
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
