' Implements four editor tools that share the per-plane clipboard held in the editor state: an
' array of three two-dimensional tile arrays, where a Nothing slot means that plane is not part of
' the clip. PointCounterTool scans the level once in StartUse, shows a resource report and cancels
' itself. EssentialsTool copies a rectangle from the level into that clipboard and stamps the
' clipboard back into the level, grouping each left-button drag into one undo action. The two
' tileset tools either pick one palette tile into the selected-tile bay or copy a rectangle of
' palette tiles into the clipboard. EssentialsTool refreshes its paste preview when its notifier
' raises ClipboardChanged.
Imports Abiathar.Interop

''' <summary>
''' Does all of its work in StartUse: the report is built, shown and the tool cancelled in one call,
''' so level clicks have nothing to do.
''' </summary>
Public Class PointCounterTool
    Inherits StandardAbiatharLevelTool
    Public Sub New()
        MyBase.New(False, False, False, False, False)
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolPointCount
        End Get
    End Property

    Public Overrides Sub InLevelClick(ByVal X As UInt16, ByVal Y As UInt16, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        ' Do nothing; StartUse pops up a dialog
    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Resource Accountant"
        End Get
    End Property

    ''' <summary>
    ''' Cannot be the default tool, because StartUse always cancels it right after showing its
    ''' report.
    ''' </summary>
    Public Overrides ReadOnly Property CanBeDefault As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' ShortcutText below is a separate string and must be kept in step with this key combination
    ''' by hand.
    ''' </summary>
    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New ToolShortcutKeys(Keys.U, True, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "Ctrl+U"
        End Get
    End Property

    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        ' With no resource counter configured there is nothing to match tiles against, so the tool
        ' warns and cancels before scanning.
        If Help.Config(Response).ResourceCounter Is Nothing Then
            MsgBox("Resource Accountant is not configured.", MsgBoxStyle.Exclamation)
            Response.CancelTool(False, True)
            Return
        End If
        ' Info-plane inspection is optional; without an inspector only foreground tiles are
        ' counted.
        Dim CanIdentify As Boolean = Help.Config(Response).InfoplaneInspector IsNot Nothing
        Dim CountByType As Boolean = Main.GeneralConfig.CountItemInstancesByType
        ' Counts sums the values per resource type. MultiTypeList counts how many objects share
        ' each description string and is only filled when counting by type.
        Dim Counts As New Dictionary(Of String, Decimal), MultiTypeList As New Dictionary(Of String, Integer)
        ' Adds Value to the running total for Profile, creating the entry on first use.
        Dim AddCount = Sub(ByVal Profile As String, ByVal Value As Decimal)
                           If Counts.ContainsKey(Profile) Then
                               Counts(Profile) += Value
                           Else
                               Counts.Add(Profile, Value)
                           End If
                       End Sub
        Dim ItemsCount = 0
        ' Records one foreground object worth a single resource. For example, Value 100 with
        ' profile "Gems" adds 100 to the "Gems" total and one to the "100 Gems" kind.
        Dim AddItem = Sub(ByVal Profile As String, ByVal Value As Decimal)
                          AddCount(Profile, Value)
                          ItemsCount += 1
                          If Not CountByType Then Return
                          Dim TypeString = Value & " " & Profile
                          If MultiTypeList.ContainsKey(TypeString) Then
                              MultiTypeList(TypeString) += 1
                          Else
                              MultiTypeList.Add(TypeString, 1)
                          End If
                      End Sub
        ' Records one info-plane object that may carry several resources. ItemsCount grows once
        ' per object, not once per resource, and entries with no resources are neither summed nor
        ' counted.
        Dim AddIgnoringItem = Sub(ByVal InfoData As AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry)
                                  If InfoData Is Nothing OrElse InfoData.Resources Is Nothing Then Return
                                  For Each Entry In InfoData.Resources
                                      AddCount(Entry.ResType, Entry.Value)
                                  Next
                                  ItemsCount += 1
                                  If Not CountByType Then Return
                                  ' Sorting by type, then value, makes the key independent of the
                                  ' configured order. Resources {5 B, 2 A} and {2 A, 5 B} both
                                  ' give "2 A, 5 B" and share one count.
                                  Dim TypeString = String.Join(", ", From e As AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData In InfoData.Resources Order By e.ResType, e.Value Select e.Value & " " & e.ResType)
                                  If MultiTypeList.ContainsKey(TypeString) Then
                                      MultiTypeList(TypeString) += 1
                                  Else
                                      MultiTypeList.Add(TypeString, 1)
                                  End If
                              End Sub
        ' Loop counters are 1-based and are shifted to 0-based Data indexes. Each cell is checked
        ' on plane 2 through the inspector and on plane 1 through the counter, so one cell can add
        ' two objects.
        For J = 1 To Level.Height
            For I = 1 To Level.Width
                Dim InfoCont As UInt16 = Level.Data(I - 1, J - 1, 2)
                If CanIdentify Then
                    Dim Inspection As AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry = Help.Config(Response).InfoplaneInspector.GetEntry(InfoCont)
                    If Inspection IsNot Nothing Then
                        AddIgnoringItem(Inspection)
                    End If
                End If
                Dim FgCont As UInt16 = Level.Data(I - 1, J - 1, 1)
                ' The foreground tile number is turned into its tile property and then into a
                ' special-effect byte. That byte, not the tile number, is the key looked up in the
                ' resource counter.
                Dim FgEffect As Byte = TileinfoHelper.SpecialEffect(Response.TileinfoAccessor.ForegroundTileProp(FgCont))
                Dim FgEntry As AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry = Help.Config(Response).ResourceCounter.GetEntry(FgEffect)
                If FgEntry IsNot Nothing Then
                    AddItem(FgEntry.Data.ResType, FgEntry.Data.Value)
                End If
            Next
        Next
        ' Only resource types with a positive total are listed and counted. Types that sum to zero
        ' or below are left out of the report.
        Dim ResTypesUsed = 0
        Dim ReportText = "The level contains the following resources: " & vbNewLine & vbNewLine
        For Each P In From k In Counts Where k.Value > 0
            ReportText &= P.Key & ": " & P.Value & vbNewLine
            ResTypesUsed += 1
        Next
        ' The kinds section is only added when at least one resource type was listed.
        If CountByType And ResTypesUsed > 0 Then
            ReportText &= vbNewLine & "The level contains the following kinds and counts of items: " & vbNewLine & vbNewLine
            ' Kinds are listed with the most frequent first; ties are ordered by descending key
            ' text.
            For Each P In From k In MultiTypeList Order By k.Value Descending, k.Key Descending
                ReportText &= P.Key & ": " & P.Value & vbNewLine
            Next
        End If
        ' Replaces the whole header. The summary line is still appended, so the object count can
        ' be nonzero even here, for example when every matched value is zero.
        If ResTypesUsed = 0 Then
            ReportText = "The level contains no resources." & vbNewLine
        End If
        ReportText &= vbNewLine & "(" & ResTypesUsed & " resource types, " & ItemsCount & " resource objects)"
        MsgBox(ReportText, MsgBoxStyle.Information)
        ' Ends the tool straight after the report, so it never stays the active tool.
        Response.CancelTool(False, True)
    End Sub
End Class

''' <summary>
''' Level copy-and-stamp tool. A right-click, or a second click after a corner is set, builds a
''' rectangle copy into the clipboard. Other left clicks stamp the clipboard at the clicked tile. It
''' receives undo notifications so that an undone drag is not extended by later stamps.
''' </summary>
Public Class EssentialsTool
    Inherits StandardAbiatharLevelTool
    Implements IUndoNotificationReceiver

    ''' <summary>
    ''' Declared WithEvents so that ClipNotify_ClipboardChanged is wired to the notifier passed to
    ''' the constructor.
    ''' </summary>
    Private WithEvents ClipNotify As ClipboardChangeNotifier

    Public Sub New(ByVal Controller As StandardTools, ByVal ClipboardNotifier As ClipboardChangeNotifier)
        MyBase.New(True, True, False, True, True)
        Control = Controller
        ClipNotify = ClipboardNotifier
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolEssentials
        End Get
    End Property
    Public Overrides ReadOnly Property Name As String
        Get
            Return "Essential Manipulator"
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New ToolShortcutKeys(Keys.Home, False, False, False)
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "Home"
        End Get
    End Property

    Public Overrides Sub InLevelClick(ByVal X As UInt16, ByVal Y As UInt16, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        ' Once a first corner is set, any click, left or right, finishes the copy rectangle; only
        ' a left click with no corner pending pastes.
        If RightClick Or FirstCorner <> NoPoint Then
            'Selecting area
            If FirstCorner = NoPoint And Response.UiProcessingState.DragTranslationActive(False) And Not Response.UiProcessingState.TranslatedClick Then FirstCorner = New Point(X, Y)
            ' A first corner starts a selection: the paste preview is swapped for the selection
            ' plane and drag translation is set so that a drag can also define the rectangle.
            If FirstCorner = NoPoint Then
                ShowPastePlane(False)
                ShowSelectPlane(True)
                Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.PlaneRectSelect, False)
                FirstCorner = New Point(X, Y)
                LastMousePoint = NoPoint
                Response.ViewState.RefreshMouse()
                Response.ViewState.RerenderViewer()
            Else
                ' Normalising the corners lets the rectangle be drawn in any direction. First
                ' corner (5,2) and a click at (3,7) give Min (3,2) and Max (5,7); the array bounds
                ' are inclusive, so the clip is 3 by 6 tiles.
                Dim MinCorner As New Point(Math.Min(X, FirstCorner.X), Math.Min(Y, FirstCorner.Y))
                Dim MaxCorner As New Point(Math.Max(X, FirstCorner.X), Math.Max(Y, FirstCorner.Y))
                Dim NewClip(2)(,) As UInt16, SomeResult As Boolean = False
                For I = 0 To 2
                    ' Planes whose state is 2 or more are left out and keep a Nothing slot, so a
                    ' later paste does not touch them.
                    If Response.PlaneStates(I) >= 2 Then Continue For
                    SomeResult = True
                    Dim NewPlaneClip(MaxCorner.X - MinCorner.X, MaxCorner.Y - MinCorner.Y) As UInt16
                    NewClip(I) = NewPlaneClip
                    For SourceX = MinCorner.X To MaxCorner.X
                        For SourceY = MinCorner.Y To MaxCorner.Y
                            NewPlaneClip(SourceX - MinCorner.X, SourceY - MinCorner.Y) = CurLevel.Data(SourceX, SourceY, I)
                        Next
                    Next
                Next
                ' If every plane was skipped, the clipboard is cleared rather than holding three
                ' empty slots.
                If Not SomeResult Then NewClip = Nothing
                StateAcc.Clipboard = NewClip
                SetPastePreviewTiles(NewClip, True)
                FirstCorner = NoPoint
                Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.NoDrag, False)
                ShowSelectPlane(False)
                ShowPastePlane(True)
                ' A one-tile copy also loads that tile into each copied plane's selected-tile bay,
                ' so it works like picking the tile.
                If SomeResult AndAlso MaxCorner.X = MinCorner.X AndAlso MaxCorner.Y = MinCorner.Y Then
                    For I = 0 To 2
                        If NewClip(I) Is Nothing Then Continue For
                        Response.SelTiles(I) = NewClip(I)(0, 0)
                        Response.NotifySelTileChange(I)
                    Next
                    Response.ViewState.RerenderSelTiles()
                End If
            End If
            UpdateText()
            Return
        End If
        'Pasting copied area
        FirstCorner = NoPoint
        ShowSelectPlane(False)
        ShowPastePlane(True)
        ' Stamping uses whatever the clipboard holds now, which may have been set by the palette
        ' copier, so some slots may be Nothing.
        Dim SourceData()(,) As UInt16 = StateAcc.Clipboard
        If SourceData IsNot Nothing Then
            Dim HasSome = False, SrcWidth As Integer, SrcHeight As Integer
            ' Width and height come from the first non-empty slot; the copy routines in this file
            ' give every filled slot the same size.
            For I = 0 To 2
                If SourceData(I) Is Nothing Then Continue For
                HasSome = True
                SrcWidth = SourceData(I).GetLength(0)
                SrcHeight = SourceData(I).GetLength(1)
                Exit For
            Next
            If HasSome Then
                Dim NewRect = New Rectangle(X, Y, SrcWidth, SrcHeight)
                ' One undo action covers a whole drag. It is created and pushed on the first
                ' stamp, and later stamps add to it until ClearDrag drops it.
                If UndoAction Is Nothing Then
                    UndoAction = New PencilTileUndo(Response.CurLevelID, Me)
                    Response.PushUndoStack(UndoAction)
                End If
                ' Stops overlapping stamps within one drag, so dragging tiles the clip instead of
                ' smearing it. With a 2 by 2 clip stamped at (0,0), a stamp at (1,0) overlaps and
                ' is skipped, while (2,0) only touches the edge and is placed.
                If Not AlreadyPasted.Any(Function(r) r.IntersectsWith(NewRect)) Then
                    For I = 0 To 2
                        ' Only planes with state 0 are written, which is stricter than the copy
                        ' step, which reads every plane below state 2.
                        If SourceData(I) Is Nothing OrElse Response.PlaneStates(I) <> 0 Then Continue For
                        For NewX = 1 To SrcWidth
                            ' Parts of the clip that fall past the right or bottom edge of the
                            ' level are dropped; the rest is still written.
                            If X + NewX - 1 >= CurLevel.Width Then Continue For
                            For NewY = 1 To SrcHeight
                                If Y + NewY - 1 >= CurLevel.Height Then Continue For
                                Dim NewC As UInt16 = If(RightClick, 0US, SourceData(I)(NewX - 1, NewY - 1))
                                Dim OldC = CurLevel.Data(X + NewX - 1, Y + NewY - 1, I)
                                ' Each tuple stores x, y, plane, new tile and old tile, which is
                                ' what the undo action needs to restore the cell.
                                UndoAction.ModdedTiles.Add(New Tuple(Of UInt16, UInt16, Byte, UInt16, UInt16)(X + NewX - 1, Y + NewY - 1, I, NewC, OldC))
                                CurLevel.Data(X + NewX - 1, Y + NewY - 1, I) = NewC
                                Response.ViewState.MarkTileDirty(Response.CurLevelID, I, X + NewX - 1, Y + NewY - 1, NewC, OldC)
                            Next
                        Next
                    Next
                    ' The full rectangle is recorded even when part of it was clipped at the level
                    ' edge, so overlap checks still use the whole stamp size.
                    AlreadyPasted.Add(NewRect)
                    Response.MarkChangesMade()
                    Response.ViewState.RerenderViewer()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows paste help when no copy is in progress; otherwise it shows the pending first corner
    ''' and how to finish the rectangle.
    ''' </summary>
    Public Sub UpdateText()
        If FirstCorner = NoPoint Then
            PasteTool.UpdateText(StateAcc, False)
            StateAcc.ViewState.SetContextHelpText("Click to place the selected tiles in the level. (To smear rather than tessellate, switch to the Paster.)" & vbNewLine & vbNewLine & _
                                                  "Right-click or right-drag to copy a block of tiles from the level. (Hold Ctrl to remove paste preview.)", False)
        Else
            StateAcc.ViewState.SetInfoText("Started copy at (" & StateAcc.ViewState.GetNumberDisplay(FirstCorner.X, 2, Interop.AbiatharNumberType.Coordinate) & ", " & StateAcc.ViewState.GetNumberDisplay(FirstCorner.Y, 2, Interop.AbiatharNumberType.Coordinate) & ")", False)
            StateAcc.ViewState.SetContextHelpText("Click or right-click again on the other corner to define the copy rectangle. If you use a dragging motion, release the mouse at the other corner.", False)
        End If
    End Sub
    ''' <summary>
    ''' If the clipboard is empty, it is seeded with a one-by-one clip of each plane's selected
    ''' tile. A plain click then stamps the current selection like a pencil.
    ''' </summary>
    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        MyBase.StartUse(Level, Response)
        Response.ViewState.SetMouseLocHighlight(False, False)
        Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.NoDrag, False)
        Dim ResultClip()(,) As UInt16 = Response.Clipboard
        If ResultClip Is Nothing Then
            Dim NewClip(2)(,) As UInt16
            For I = 0 To 2
                NewClip(I) = New UInt16(,) {{Response.SelTiles(I)}}
            Next
            Response.Clipboard = NewClip
            ResultClip = NewClip
        End If
        InitSelectPlane(SelPlaneType.RectSelect, Response)
        InitPastePlane(Response)
        SetPastePreviewTiles(ResultClip, True)
        ShowSelectPlane(False)
        ClearPastePreview()
        ShowPastePlane(True)
        UpdateText()
        ' Drops any undo action and stamp list left over from an earlier use of the tool.
        ClearDrag()
    End Sub
    ''' <summary>
    ''' Ignores changes while another tool is active or before StartUse has set up the preview
    ''' plane; otherwise the preview and help text follow the new clipboard.
    ''' </summary>
    Private Sub ClipNotify_ClipboardChanged() Handles ClipNotify.ClipboardChanged
        If (StateAcc Is Nothing OrElse StateAcc.CurTool IsNot Me) Or PreviewPlane Is Nothing Then Return
        SetPastePreviewTiles(StateAcc.Clipboard, True)
        UpdateText()
        StateAcc.ViewState.RefreshMouse()
    End Sub
    Public Overrides Sub InLevelMouseMove(ByVal X As UInt16, ByVal Y As UInt16, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As Interop.IAbiatharState)
        MyBase.InLevelMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
        ' Releasing the left button ends the drag, so the next press starts a new undo action and
        ' a fresh overlap list.
        If Not HoldingLeft Then ClearDrag()
    End Sub
    ''' <summary>
    ''' Rectangles already stamped during the current drag, checked before each new stamp.
    ''' </summary>
    Private AlreadyPasted As New List(Of Rectangle)
    Private UndoAction As PencilTileUndo
    ''' <summary>
    ''' After an undo, the action that was undone must not receive further tiles, so the drag state
    ''' is reset.
    ''' </summary>
    Public Sub ActionUndone(ByVal Action As PencilTileUndo) Implements IUndoNotificationReceiver.ActionUndone
        ClearDrag()
    End Sub
    Public Sub ClearDrag()
        UndoAction = Nothing
        AlreadyPasted.Clear()
    End Sub
End Class
    ''' <summary>
    ''' Palette tool that puts the clicked tile into the selected-tile bay.
    ''' </summary>
    Public Class TileGetterTlstool
        Inherits StandardAbiatharTilesetTool

        Public Sub New()
            MyBase.New(True, False, False, False)
        End Sub

        Public Overrides Sub TileClick(ByVal X As UInt16, ByVal Y As UInt16, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
            ' Clicks on a palette spot with no tile give no value and are ignored.
            Dim OnTile As UInt16? = CurPalette.TileIDAt(X, Y)
            If Not OnTile.HasValue Then Return
            Dim ModdedPlane As Byte
            ' A palette that includes the foreground writes to the foreground bay; any other
            ' palette writes to the bay indexed by its own ID.
            If CurPalette.Includes(Tileset.Foreground) Then
                Response.SelTiles(Tileset.Foreground) = OnTile.Value
                ModdedPlane = Tileset.Foreground
            Else
                Response.SelTiles(CurPalette.ID) = OnTile.Value
                ModdedPlane = CurPalette.ID
            End If
            Response.NotifySelTileChange(ModdedPlane)
            Response.ViewState.RerenderViewer()
            Response.ViewState.RerenderSelTiles()
        End Sub

        Public Overrides ReadOnly Property Icon As System.Drawing.Image
            Get
                Return My.Resources.TlstoolPicker
            End Get
        End Property

        Public Overrides ReadOnly Property Name As String
            Get
                Return "Tile Picker"
            End Get
        End Property

        Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
            Get
                Return New ToolShortcutKeys(Keys.OemPipe, False, False, False)
            End Get
        End Property

        Public Overrides ReadOnly Property ShortcutText As String
            Get
                Return "\"
            End Get
        End Property

        Public Overloads Overrides Sub StartUse(ByVal Palette As Interop.IAbiatharTilesetViewWrapper, ByVal Response As Interop.IAbiatharState)
            MyBase.StartUse(Palette, Response)
            Response.ViewState.SetContextHelpText("Click a tile to select it, placing it in the selected tile bay for this plane.", True)
        End Sub
    End Class

    ''' <summary>
    ''' Copies a rectangle of palette tiles into the clipboard, filling one plane slot and leaving
    ''' the others Nothing, so a later stamp in the level writes only that plane.
    ''' </summary>
    Public Class CopierTlstool
        Inherits StandardAbiatharTilesetTool

        Public Sub New(ByVal Controller As StandardTools, ByVal Notify As ClipboardChangeNotifier)
            MyBase.New(True, True, False, True)
            Me.Control = Controller
            ClipboardNotify = Notify
        End Sub

        Public Overrides Sub TileClick(ByVal X As UInt16, ByVal Y As UInt16, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
            'Did the user click a valid tile?
            'If not, they are rescinding the action
            If FirstCorner = NoPoint And Response.UiProcessingState.DragTranslationActive(True) And Not Response.UiProcessingState.TranslatedClick Then FirstCorner = New Point(X, Y)
            If FirstCorner = NoPoint Then
                ' The first corner must be on an actual tile; clicks elsewhere leave the tool
                ' waiting.
                If CurPalette.TileIDAt(X, Y) Is Nothing Then Return
                FirstCorner = New Point(X, Y)
                Response.ViewState.SetInfoText("Started palette copy from (" & Response.ViewState.GetNumberDisplay(X, 2, Interop.AbiatharNumberType.Coordinate) & ", " & Response.ViewState.GetNumberDisplay(Y, 2, Interop.AbiatharNumberType.Coordinate) & ")", True)
                Response.ViewState.SetContextHelpText("Click the opposite corner of the rectangle to define it, copying its contents to the clipboard." & vbNewLine & vbNewLine & _
                                                      "If you use a dragging motion, release your mouse button when the selection rectangle covers the area you want to copy.", True)
                ShowSelectPlane(True)
                Response.ViewState.SetMouseLocHighlight(False, True)
                Response.ViewState.RefreshMouse()
            Else
                ' A second click off any tile is ignored and the pending rectangle stays open.
                If CurPalette.TileIDAt(X, Y) Is Nothing Then Return
                Dim MinCorner As New Point(Math.Min(X, FirstCorner.X), Math.Min(Y, FirstCorner.Y))
                Dim MaxCorner As New Point(Math.Max(X, FirstCorner.X), Math.Max(Y, FirstCorner.Y))
                Dim NewClip(2)(,) As UInt16
                Dim NewPlaneClip(MaxCorner.X - MinCorner.X, MaxCorner.Y - MinCorner.Y) As UInt16
                ' The palette ID is used directly as the clipboard slot, except that ID 3 uses
                ' slot 2 on a right click and slot 1 on a left click.
                Dim Target As Tileset = CurPalette.ID
                If Target = 3 Then Target = IIf(RightClick, 2, 1)
                NewClip(Target) = NewPlaneClip
                For I = MinCorner.X To MaxCorner.X
                    For J = MinCorner.Y To MaxCorner.Y
                        Dim OnTile As UInt16? = CurPalette.TileIDAt(I, J)
                        ' Spots inside the rectangle that hold no tile stay 0 in the clip.
                        If OnTile Is Nothing Then Continue For
                        NewPlaneClip(I - MinCorner.X, J - MinCorner.Y) = OnTile.Value
                    Next
                Next
                StateAcc.Clipboard = NewClip
                ShowSelectPlane(False)
                ' As in the level tool, a one-tile copy also updates the selected-tile bay for the
                ' filled slot.
                If MaxCorner.X = MinCorner.X AndAlso MaxCorner.Y = MinCorner.Y Then
                    For I = 0 To 2
                        If NewClip(I) Is Nothing Then Continue For
                        Response.SelTiles(I) = NewClip(I)(0, 0)
                        Response.NotifySelTileChange(I)
                    Next
                    Response.ViewState.RerenderSelTiles()
                End If
                Response.ViewState.RerenderViewer()
                ' The tool cancels itself after each copy; Canceled then makes the selected-tile
                ' plane visible again.
                Response.CancelTool(True, True)
            End If
        End Sub

        Public Overloads Overrides Sub StartUse(ByVal Palette As Interop.IAbiatharTilesetViewWrapper, ByVal Response As Interop.IAbiatharState)
            MyBase.StartUse(Palette, Response)
            InitSelectPlane(Response)
            ' This setting decides whether a one-tile highlight follows the mouse before the first
            ' corner is chosen.
            MiniOverlay = DirectCast(Response.ViewState.Config, AbiatharCoreConfig).KeenNextNostalgia.CopyToolMousePosition
            ' The selected-tile marker is hidden while copying; Canceled sets it back to visible,
            ' so both steps must be kept together.
            DirectCast(Response.ViewState.GetTilePlane("Abiathar:SelTile", CurPalette.ID), SelectedTileRenderTlsplane).Visible = False
            ShowSelectPlane(MiniOverlay)
            Response.SetDragTranslationMode(Interop.ClickDragTranslationMode.PlaneRectSelect, True)
            Response.ViewState.SetContextHelpText("Click to set one corner of the rectangular area to copy." & vbNewLine & vbNewLine & _
                                                  "If you prefer, you can also define the rectangle with one dragging motion from corner to corner.", True)
        End Sub

        Public Overrides Sub Canceled(ByVal Voluntary As Boolean, ByVal Response As Interop.IAbiatharState)
            DirectCast(Response.ViewState.GetTilePlane("Abiathar:SelTile", CurPalette.ID), SelectedTileRenderTlsplane).Visible = True
            MyBase.Canceled(Voluntary, Response)
        End Sub

        Public Overrides ReadOnly Property Icon As System.Drawing.Image
            Get
                Return My.Resources.ToolCopy
            End Get
        End Property

        Public Overrides ReadOnly Property Name As String
            Get
                Return "Palette Copier"
            End Get
        End Property

        Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
            Get
                Return New ToolShortcutKeys(Keys.C, False, False, False)
            End Get
        End Property

        Public Overrides ReadOnly Property ShortcutText As String
            Get
                Return "C"
            End Get
        End Property

        ''' <summary>
        ''' While a rectangle is pending, the base class tracks the mouse. Otherwise, with the
        ''' overlay on, a one-tile rectangle follows the cursor, and LastMousePoint limits
        ''' re-rendering to moves onto a different tile.
        ''' </summary>
        Public Overrides Sub TileMouseMove(ByVal X As UInt16, ByVal Y As UInt16, ByVal HoldingLeft As Boolean, ByVal HoldingRight As Boolean, ByVal Response As Interop.IAbiatharState)
            If FirstCorner <> NoPoint Then
                MyBase.TileMouseMove(X, Y, HoldingLeft, HoldingRight, Response)
            ElseIf MiniOverlay AndAlso (LastMousePoint = NoPoint Or LastMousePoint.X <> X Or LastMousePoint.Y <> Y) Then
                SelectPlane.Rectangle = New Rectangle(X, Y, 1, 1)
                Response.ViewState.RerenderViewer()
                LastMousePoint = New Point(X, Y)
            End If
        End Sub
    End Class
