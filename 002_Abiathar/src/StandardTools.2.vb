''' <summary>
''' Holds two tools that write tiles into the current level: a flood filler and a circle filler.
''' Each records its changes in one TileUndo, marks the cells dirty, pushes the undo and then
''' cancels itself. The flood filler grows a region of four-neighbour cells from the clicked cell,
''' bounded by the planes in BoundLayers and written to the planes in FillLayers. Space opens a
''' dialog to edit both sets, while simple mode instead derives them from the plane states at click
''' time. The circle filler takes a centre on its first click and a rim point on its second, then
''' fills every cell within that distance on each plane whose state is 0. A right click in either
''' tool picks up tiles instead of drawing.
''' </summary>
Public Class FloodFillTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, False, True, False, False)
    End Sub

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        ' Only Space is handled. The dialog is loaded from the current layer choices and the
        ' simple mode flag, and they are copied back only if it closes with OK. The method returns
        ' True for Space whether or not the dialog is confirmed, and False for any other key.
        If Key = Keys.Space Then
            For I As Integer = 0 To 2
                FloodInfo.ChecklistBound.SetItemChecked(I, BoundLayers(I))
                FloodInfo.ChecklistFill.SetItemChecked(I, FillLayers(I))
            Next
            FloodInfo.CheckSimple.Checked = Main.GeneralConfig.SimpleFloodFill
            If FloodInfo.ShowDialog() = DialogResult.OK Then
                For I As Integer = 0 To 2
                    BoundLayers(I) = FloodInfo.ChecklistBound.GetItemChecked(I)
                    FillLayers(I) = FloodInfo.ChecklistFill.GetItemChecked(I)
                Next
                Main.GeneralConfig.SimpleFloodFill = FloodInfo.CheckSimple.Checked
                UpdateInfo(Response)
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Indexes 0, 1 and 2 stand for the background, foreground and info planes, as UpdateInfo names
    ''' them.
    ''' </summary>
    Public BoundLayers As Boolean() = New Boolean(2) {}
    Public FillLayers As Boolean() = New Boolean(2) {}
    ''' <summary>
    ''' Set after the first StartUse so that later uses keep the bound layers chosen in the dialog.
    ''' Outside simple mode, FillLayers is still derived again from the plane states on every use.
    ''' </summary>
    Dim CopiedLayers As Boolean = False

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        ' Outside simple mode, the bound layers start as the planes whose state is below 2 and the
        ' fill layers as the planes whose state is 0. CopiedLayers is set even in simple mode, so
        ' if the first use is in simple mode, BoundLayers is never copied from the plane states
        ' later.
        If Not Main.GeneralConfig.SimpleFloodFill Then
            For I As Integer = 0 To 2
                If Not CopiedLayers Then BoundLayers(I) = Response.PlaneStates(I) < 2
                FillLayers(I) = Response.PlaneStates(I) = 0
            Next
        End If

        CopiedLayers = True

        UpdateInfo(Response)

        Response.ViewState.SetContextHelpText("Click to execute a flood fill." & vbCrLf & vbCrLf & "Press Space to set the bound and fill policy.", False)
    End Sub

    Public Sub UpdateInfo(ByVal State As Interop.IAbiatharState)
        If Main.GeneralConfig.SimpleFloodFill Then
            State.ViewState.SetInfoText("Using simple bound mode, press Space to change", False)
        Else
            ' For example, FillLayers of True, False, True gives "{ background infoplane }", and
            ' all False gives "{ }".
            Dim GetString As Func(Of Boolean(), String) = Function(Array As Boolean()) As String
                                                              Dim Ret As String = "{ "
                                                              For I As Integer = 0 To 2
                                                                  If Array(I) Then
                                                                      Dim Add As String = ""
                                                                      Select Case I
                                                                          Case 0
                                                                              Add = "background"
                                                                          Case 1
                                                                              Add = "foreground"
                                                                          Case 2
                                                                              Add = "infoplane"
                                                                      End Select
                                                                      Ret &= Add & " "
                                                                  End If
                                                              Next
                                                              Return Ret & "}"
                                                          End Function
            State.ViewState.SetInfoText("Flooding " & GetString(FillLayers) & ", bounded by " & GetString(BoundLayers), False)
        End If
    End Sub

    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        If RightClick Then
            Help.PickUpTiles(Response, X, Y, CurLevel)
            Exit Sub
        End If

        ' Simple mode overwrites both arrays on each click and replaces whatever the dialog set.
        ' The region is then bounded by, and written to, exactly the planes whose state is 0.
        If Main.GeneralConfig.SimpleFloodFill Then
            For I As Integer = 0 To 2
                BoundLayers(I) = Response.PlaneStates(I) = 0
                FillLayers(I) = BoundLayers(I)
            Next
        End If

        ' The clicked cell's three tiles are the reference values. A cell joins the region only if
        ' it matches them on every bound plane.
        Dim Original(2) As UShort
        For I As Integer = 0 To 2
            Original(I) = CurLevel.Data(X, Y, I)
        Next

        Dim Undo As New TileUndo(Response.CurLevelID)

        ' Cells are packed as X * 65536 + Y in a Long and decoded with \ 65536 and Mod 65536. For
        ' example, (3, 5) becomes 196613. Decoding gives the same cell back for any UShort X and Y.
        Dim Filling As New List(Of Long)
        Dim CanFill As Func(Of Integer, Integer, Boolean) = _
            Function(XPos As Integer, YPos As Integer) As Boolean
                ' Cells outside the level always fail. With no bound planes every cell inside the
                ' level passes, so the fill covers the whole level.
                If XPos >= CurLevel.Width Or XPos < 0 Or YPos >= CurLevel.Height Or YPos < 0 Then Return False
                For I As Integer = 0 To 2
                    If BoundLayers(I) AndAlso CurLevel.Data(XPos, YPos, I) <> Original(I) Then
                        Return False
                    End If
                Next
                Return True
            End Function
        Dim FillFrom As Action(Of UInt16, UInt16)
        ' These are the four orthogonal steps, so diagonal neighbours are never joined to the
        ' region.
        Dim AdjArray = New Short(,) {{0, 1}, {1, 0}, {0, -1}, {-1, 0}}
        ' This search keeps its own stack of cells still to visit, so the call depth does not
        ' grow with the region. A cell is added to Filling before it is pushed, so each cell is
        ' entered once.
        FillFrom = _
            Sub(XPos As UInt16, YPos As UInt16)
                Dim Pending As New Stack(Of Long)
                Pending.Push(CLng(XPos) * 65536 + YPos)
                While Pending.Count > 0
                    Dim Cur As Long = Pending.Pop()
                    Dim CX As Integer = CInt(Cur \ 65536)
                    Dim CY As Integer = CInt(Cur Mod 65536)
                    For I As Integer = 1 To AdjArray.GetLength(0)
                        ' X2 and Y2 are Integer, so a step off the left or top edge gives -1, which
                        ' CanFill rejects, so it never joins Filling.
                        Dim X2 = CX + AdjArray(I - 1, 0)
                        Dim Y2 = CY + AdjArray(I - 1, 1)
                        Dim Key As Long = CLng(X2) * 65536 + Y2
                        If CanFill(X2, Y2) AndAlso Not Filling.Contains(Key) Then
                            Filling.Add(Key)
                            Pending.Push(Key)
                        End If
                    Next
                End While
            End Sub

        ' The start cell goes into Filling before the search so it is never pushed again. It needs
        ' no bound check because it holds the reference tiles itself.
        Filling.Add(CLng(X) * 65536 + Y)
        FillFrom(X, Y)

        ' Each fill plane gets that plane's selected tile at every cell of the region, including
        ' cells that already hold it. The undo records the old and new tiles, and MarkTileDirty
        ' receives the new tile before the old one.
        For I As Integer = 0 To 2
            Dim Tile = Response.SelTiles(I)
            If FillLayers(I) Then
                For Each UXY In Filling
                    Dim CurData = CurLevel.Data(UXY \ 65536, UXY Mod 65536, I)
                    Undo.AddModTile(UXY \ 65536, UXY Mod 65536, I, CurData, Tile)
                    CurLevel.Data(UXY \ 65536, UXY Mod 65536, I) = Tile
                    Response.ViewState.MarkTileDirty(Response.CurLevelID, I, UXY \ 65536, UXY Mod 65536, Tile, CurData)
                Next
            End If
        Next

        Response.MarkChangesMade()
        Response.ViewState.RerenderViewer()
        ' One undo holds the changes to every plane, so a single undo step reverts the whole fill.
        Response.PushUndoStack(Undo)
        Response.CancelTool(False, False)
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolFill
        End Get
    End Property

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

''' <summary>
''' Fills a disc on each plane whose state is 0. The first left click fixes the centre in
''' FirstCorner, and the second sets the radius as the distance to that click.
''' </summary>
Public Class CircleFillTool
    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(True, True, False, True, False)
    End Sub

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        InitSelectPlane(SelPlaneType.CircleSelect, Response)
        Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.Resize, False)
        Response.ViewState.SetContextHelpText("Click the center of the circle.", False)
    End Sub

    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        If RightClick Then
            Help.PickUpTiles(Response, X, Y, CurLevel)
            Exit Sub
        End If

        ' FirstCorner equal to NoPoint means there is no centre yet. This click becomes the
        ' centre, the circle selection starts showing, and the method returns without drawing.
        If FirstCorner = NoPoint Then
            FirstCorner = New Point(X, Y)
            Response.ViewState.SetInfoText("Starting circle fill at (" & Response.ViewState.GetNumberDisplay(X, 2, Interop.AbiatharNumberType.Coordinate) & ", " & Response.ViewState.GetNumberDisplay(Y, 2, Interop.AbiatharNumberType.Coordinate) & ")", False)
            Response.ViewState.SetContextHelpText("Click a point on the circle to fill it with the selected tiles from the active planes.", False)
            AllowSelection = True
            ShowSelectPlane(True)
            Response.ViewState.SetMouseLocHighlight(False, False)
            Response.ViewState.RefreshMouse()
            Exit Sub
        End If

        ' R is the straight-line distance, so with the centre at (10, 10), clicking (13, 14) gives
        ' R = 5.
        Dim R As Decimal = Math.Sqrt((Math.Pow(X - FirstCorner.X, 2) + Math.Pow(Y - FirstCorner.Y, 2)))
        Dim Undo As New TileUndo(Response.CurLevelID)
        For I As Integer = 0 To 2
            Dim Tile As UInt16 = Response.SelTiles(I)
            If Response.PlaneStates(I) = 0 Then
                ' Each column CX within R of the centre is filled from centre Y - PY to centre Y +
                ' PY, where PY = Sqrt(R^2 - dx^2) is the disc's half height in that column. With R
                ' = 5 and the centre at (10, 10), column 13 gets PY = 4 and fills rows 6 to 14, so
                ' cells exactly on the rim are included.
                For CX = Math.Ceiling(FirstCorner.X - R) To Math.Floor(FirstCorner.X + R)
                    ' Columns and rows outside the level are skipped, which clips a disc that lies
                    ' near an edge.
                    If CX >= 0 And CX < CurLevel.Width Then
                        Dim PY As Decimal = Math.Sqrt(Math.Pow(R, 2) - Math.Pow(FirstCorner.X - CX, 2))
                        For CY = Math.Ceiling(FirstCorner.Y - PY) To Math.Floor(FirstCorner.Y + PY)
                            If CY >= 0 And CY < CurLevel.Height Then
                                Dim CurData = CurLevel.Data(Convert.ToUInt16(CX), Convert.ToUInt16(CY), I)
                                Undo.AddModTile(Convert.ToUInt16(CX), Convert.ToUInt16(CY), I, CurData, Response.SelTiles(I))
                                CurLevel.Data(Convert.ToUInt16(CX), Convert.ToUInt16(CY), I) = Tile
                                Response.ViewState.MarkTileDirty(Response.CurLevelID, I, Convert.ToUInt16(CX), Convert.ToUInt16(CY), Tile, CurData)
                            End If
                        Next
                    End If
                Next
            End If
        Next

        Response.MarkChangesMade()
        Response.ViewState.RerenderViewer()
        Response.PushUndoStack(Undo)
        Response.CancelTool(False, False)
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolCircle
        End Get
    End Property

    Public Overrides Function KeyPress(ByVal Key As Integer, ByVal Control As Boolean, ByVal Alt As Boolean, ByVal Shift As Boolean, ByVal Response As Interop.IAbiatharState) As Boolean
        ' This tool handles no keys.
        Return False
    End Function

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Circle Filler"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.D0, False, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "0"
        End Get
    End Property
End Class
