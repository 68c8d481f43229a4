' Runs a guided tour step by step. CurrentStop holds the position, and MoveToNextStop advances it
' by one and shows the next guidance text. The tour moves on when the user clicks Proceed, which
' goes through ClickProceed, or when a watched action happens. Watched actions come through
' event-bus handlers, UI events hooked in the constructor, and invisible watchdog render planes
' that the tour adds to every level view and to the foreground and background tileset views.
' Nearly every check compares against one stop, so it only reacts while the tour is at that point.
' SetProceedEnabled controls the Proceed button for stops that end with a click.
Imports Abiathar.Interop

''' <summary>
''' "Tour Guide" extension
''' </summary>
''' <remarks></remarks>
Public Class Tour
    Implements IAbiatharExtension
    ''' <summary>
    ''' Zero means no tour is running, and the watchers test this before acting.
    ''' </summary>
    Private CurrentStop As TourStop
    Public ReadOnly Property Metadata As AbiatharExtensionMetadata Implements IAbiatharExtension.Metadata
        Get
            Dim m As New AbiatharExtensionMetadata
            m.Author = "Example Author"
            m.Description = "Integrated tour/OOBE for Abiathar"
            m.Name = "Abiathar Tour"
            m.Version = Versioning.CurrentVersionName
            ' Lets other code query the tour by name: "TourActive" returns whether it is running,
            ' "CurrentStop" returns the stop, and any other name returns Nothing.
            m.Measurements = Function(Measurement)
                                 Select Case Measurement
                                     Case "TourActive"
                                         Return IsTourActive()
                                     Case "CurrentStop"
                                         Return CurrentStop
                                     Case Else
                                         Return Nothing
                                 End Select
                             End Function
            Return m
        End Get
    End Property

    Public Sub New()
        ' These UI events cover steps with no event-bus signal: a tool switch shows in the
        ' current-tool label's text, contextual help shows the help panel, and undo is seen as a
        ' click on the Undo menu item.
        AddHandler Main.LabelCurTool.TextChanged, AddressOf WatchTools
        AddHandler Main.PanelContextHelp.VisibleChanged, AddressOf WatchContextHelp
        AddHandler Main.UndoToolStripMenuItem.Click, AddressOf WatchUndoRedo
    End Sub

    'Extension controls
    Public Sub StartTour()
        SetProceedEnabled(False, False)
        Main.PanelTour.Enabled = True
        Main.UpdateHelpTable()
        ' The stop is reset before advancing because MoveToNextStop adds one, so the tour begins
        ' at the stop after NoStop.
        CurrentStop = TourStop.NoStop
        MoveToNextStop("Let's get started! First, use the File | New Project menu item to open the New Project Wizard. It will step you through the process of creating a new Abiathar project. For ease of starting out, you probably want to load an original game's level files and use the original graphics.")
    End Sub

    Public Sub StopTour()
        CurrentStop = TourStop.NoStop
        Main.PanelTour.Enabled = False
        Main.UpdateHelpTable()
    End Sub

    Public Function IsTourActive() As Boolean
        ' The tour is active whenever the stop is nonzero.
        Return CurrentStop <> 0
    End Function

    'Tour control stuff

    Public Sub ClickProceed()
        'Assume that the state is as at the end of the previous stop, and give guidance for the next stop.
        Select Case CurrentStop
            Case TourStop.MoveAround
                ' Each case advances past the stop just finished and sets up Proceed for the new
                ' one. The hint adapts to the project: with more than one level it asks for a
                ' switch, otherwise for a new level. The level watchdog's SetRenderLevel advances
                ' from SwitchLevel.
                MoveToNextStop($"You now know how to move around a level! You can switch which level you're working with by choosing one from the Level menu. To move to the previous or next level, press Page Up or Page Down, respectively. {If(Main.Levels.Levels.Count > 1, "Try switching to a different level.", "Try adding a new level using Level | Add.")}")
                ' Proceed is hidden at stops that end with an action a watcher detects rather than
                ' with a click.
                SetProceedEnabled(False, False)
            Case TourStop.PlaceTile
                MoveToNextStop("Now you can see the effect of farstamps. If you don't, try the other palettes in the tileset menu until you find one that works. ")
                SetProceedEnabled(False, False)
            Case TourStop.PlaceRefinedTile
                MoveToNextStop("You now know how to control which planes you affect by picking and placing tiles in a level! However, levels might not contain the tile you need. You can see all available tiles for a plane in its tileset. To bring up a tileset, press 7, 8, or 9 (for background, foreground, or infoplane, respectively) on the keyboard. You can also pick the desired palette from the Tileset menu, or click the tile image in the selected tile bay. Try calling up the foreground tileset.")
                ' Proceed shows but stays disabled until the tileset watchdog sees a view that
                ' includes the foreground tileset drawn at CallTileset.
                SetProceedEnabled(True, False)
            Case TourStop.CallTileset
                ' The hint about returning to the level is left out when the tileset is detached,
                ' since then it is not shown in place of the level.
                MoveToNextStop($"Great! You can pick tiles from the tileset just by clicking. You can scroll in the tileset with the Up and Down keys or using the mouse wheel. Try selecting a different tile, then click Proceed.{If(Main.HasDetachedTileset, "", " To return to the level, press Space or select Tileset | Level from the menu.")}")
                SetProceedEnabled(True, False)
            Case TourStop.PickFromTileset
                MoveToNextStop($"You now have a handle on tile manipulations using the Tile Placer and Tile Picker, the default tools for the level and tileset, respectively. The current tool is shown in the lower right{If(Main.HasDetachedTileset, ", the level tool on the left and the tileset tool on the right", "")}. Abiathar has many more tools that do other things. You can see a list of them, along with their hotkey, under the Tools menu. Try switching to the Copier in the level by selecting it from the menu or pressing C while your mouse is over the level.")
                SetProceedEnabled(False, False)
            Case TourStop.PasteTiles
                MoveToNextStop("You can switch back to the default tool by pressing Escape or by pressing the hotkey for the current tool (like a toggle). Move your mouse over the level and press Escape to go back to the default level tool.")
                ' Proceed is enabled at once if the tool is already the Pencil or Essentials tool;
                ' otherwise WatchTools enables it at SwitchToolBack when the tool becomes neither
                ' Copier nor Paster.
                SetProceedEnabled(True, (TypeOf Main.CurTool Is PencilTool Or TypeOf Main.CurTool Is EssentialsTool))
            Case TourStop.SwitchToolBack
                MoveToNextStop("Now you're familiar with the most important tools. If you make a mistake, you can use the undo feature, which maintains the history since you last saved. To undo the last action, press Z or choose Edit | Undo from the menu. To redo, press Shift+Z or choose Edit | Redo. Try these features now. When you're comfortable, click Proceed.")
                SetProceedEnabled(True, False)
            Case TourStop.UndoRedo
                MoveToNextStop("You might be wondering about all the other tools you saw. You can get usage guidance on any of them from contextual help. To enable contextual help, choose Help | Contextual or press the question mark key on the keyboard. Try enabling this feature now. You can read about any tool that looks interesting. When you're ready, click Proceed.")
                ' If contextual help is already on, there is nothing to wait for; otherwise
                ' WatchContextHelp enables Proceed when the help panel's visibility changes.
                SetProceedEnabled(True, Main.ContextualToolStripMenuItem.Checked)
            Case TourStop.ContextHelp
                MoveToNextStop("Congratulations! You've completed the Abiathar tour. If you need more help, feel free make use of the resources mentioned under the Help menu. To close this panel, click the ""Exit tour"" link. Happy modding!")
                ' The last stop hides Proceed, and the tour stays active until StopTour.
                SetProceedEnabled(False, False)
        End Select
    End Sub

    Public Sub SetProceedEnabled(ByVal Visible As Boolean, ByVal Enabled As Boolean)
        ' Visible and Enabled are set separately. This gives three states: hidden, shown but
        ' greyed until a watcher enables it, or usable.
        Main.ButtonContinueTour.Visible = Visible
        Main.ButtonContinueTour.Enabled = Enabled
    End Sub

    'Events
    <AbiatharEventBus>
    Public Sub OnProjectCreated(ByVal Data As AbiatharRegisterFileConfigEvent)
        ' The project events are acted on only at OpenProject, so creating or loading a project at
        ' any other point leaves the tour alone.
        If CurrentStop <> TourStop.OpenProject Then Exit Sub

        'Getting started has begun, now let's start moving.
        MoveToNextStop("Great, you have a new project! Let's practice moving around a bit. Use the arrow keys to move in small amounts. You can hold down Shift and/or Control to move faster. To move with the mouse, use the mouse wheel (goes vertically by default, horizontally if holding Control) or pan with the middle button. When you're comfortable moving around, click Proceed.")
        ' With FreeScroll off, Proceed works straight away. With it on, Proceed stays disabled
        ' until the level watchdog sees the view scrolled far enough at MoveAround.
        SetProceedEnabled(True, Not Main.GeneralConfig.FreeScroll)
    End Sub

    <AbiatharEventBus>
    Public Sub OnProjectOpened(ByVal Data As AbiatharLoadFileConfigEvent)
        ' Opening a project counts the same as creating one; the handler ignores its data, so
        ' Nothing is passed.
        OnProjectCreated(Nothing)
    End Sub

    <AbiatharEventBus>
    Public Sub OnLevelViewStateCreated(ByVal Data As AbiatharLevelViewStateInitializeEvent)
        For I = 0 To 2
            ' One watchdog is added for each level plane 0 to 2, so a tile change on any plane
            ' reaches a watchdog that knows its plane number.
            Data.Planes.Add(New TourWatchdogPlane(Me, I))
        Next
    End Sub

    <AbiatharEventBus>
    Public Sub OnTileViewStateCreated(ByVal Data As AbiatharTileViewStateInitializeEvent)
        ' Only the background and foreground tileset views get a watchdog; the infoplane tileset
        ' is not watched.
        If Data.Tileset = Interop.Tileset.foreground Or Data.Tileset = Interop.Tileset.background Then
            Data.Planes.Add(New TourWatchdogTlsplane(Me))
        End If
    End Sub

    <AbiatharEventBus>
    Public Sub OnSelTilesChanged(ByVal Data As AbiatharSelTileChangeEvent)
        If CurrentStop = TourStop.PickUpTile Then
            ' Advances at PickUpTile but leaves Proceed as it was, since placing a tile is
            ' detected by the level watchdogs.
            MoveToNextStop("Great! The tiles went into the selected tile bays. To place the selected tiles, left-click in the level. You can also drag to place a string of tiles.")
        End If
    End Sub

    <AbiatharEventBus>
    Public Sub OnPlaneStateChanged(ByVal Data As AbiatharPlaneStateChangeEvent)
        ' This matches "only the foreground active": planes 0 and 2 above zero and plane 1 at
        ' zero. And still evaluates all the tests when the stop does not match.
        If CurrentStop = TourStop.ChangePlaneState And Data.State.PlaneStates(0) > 0 And Data.State.PlaneStates(1) = 0 And Data.State.PlaneStates(2) > 0 Then
            MoveToNextStop("Perfect! If you select or place tiles now, it'll only affect the foreground. Try making some edits now. Click Proceed when you're comfortable.")
            SetProceedEnabled(True, False)
        End If
    End Sub

    'Helper functions
    Public Sub MoveToNextStop(ByVal Text As String)
        ' Advancing by one relies on the TourStop values being consecutive in tour order. Callers
        ' check the stop first, so an event repeated after that stop does nothing.
        CurrentStop += 1
        Main.LabelTourGuidance.Text = Text
    End Sub

    'Helper events
    Private Sub WatchTools()
        'Did we change over to the Copier while it was expected?
        If Main.CurTool Is Nothing Or Not IsTourActive() Then Exit Sub
        ' Each branch fires only at its own stop, so switching tools elsewhere in the tour has no
        ' effect. The Copier hint's wording follows the UseDrag setting.
        If TypeOf Main.CurTool Is CopyTool And CurrentStop = TourStop.TryCopier Then
            'Then proceed with the rest of the tool mechanisms tutorial
            MoveToNextStop($"Great! Notice how the current tool label now shows Copier. Click one corner and {If(Main.GeneralConfig.UseDrag, "drag", "click the opposite corner")} to copy a rectangular region.")
        ElseIf TypeOf Main.CurTool Is PasteTool And CurrentStop = TourStop.CopyTiles Then
            MoveToNextStop("The Copier automatically sets the current tool to the Paster when you copy a region. Using the Paster, click to paste. Some tips: " & vbCrLf & vbCrLf & "- When the Paster is active, you can press Enter to toggle whether blank tiles in the clipboard will overwrite non-blank tiles in the level." & vbCrLf & "- Some tools, like the Paster, display information about their status above the current tool name." & vbCrLf & "- You can switch to the Paster directly at any time (preserving the clipboard) by pressing V." & vbCrLf & vbCrLf & "When you're comfortable using the Copier and Paster, click Proceed.")
            SetProceedEnabled(True, False)
        ElseIf TypeOf Main.CurTool IsNot CopyTool And TypeOf Main.CurTool IsNot PasteTool And CurrentStop = TourStop.SwitchToolBack Then
            SetProceedEnabled(True, True)
        End If
    End Sub

    Private Sub WatchContextHelp()
        'If we enabled context help, continue the tutorial.
        If IsTourActive() = False Then Exit Sub
        ' Any visibility change counts, on or off, while the tour is at ContextHelp.
        If CurrentStop = TourStop.ContextHelp Then
            SetProceedEnabled(True, True)
        End If
    End Sub

    Private Sub WatchUndoRedo()
        If IsTourActive() = False Then Exit Sub
        ' Proceed unlocks once either stack holds at least one entry.
        If CurrentStop = TourStop.UndoRedo And Main.UndoStack.Count + Main.RedoStack.Count > 0 Then
            SetProceedEnabled(True, True)
        End If
    End Sub

    'Helper plane
    Public Class TourWatchdogPlane
        Implements ILevelRenderPlane
        ''' <summary>
        ''' A level render plane that draws nothing. The viewer's calls to it (level set, tile
        ''' updated, ephemeral draw) become progress checks against Controller.CurrentStop.
        ''' </summary>
        Private Controller As Tour
        Private WatchedPlane As Integer
        Public Sub New(ByVal TourAex As Tour, ByVal Plane As Integer)
            Controller = TourAex
            WatchedPlane = Plane
        End Sub
#Region "ILevelRenderPlane implementation"
        ReadOnly Property LevelPlane As Byte Implements ILevelRenderPlane.LevelPlane
            Get
                ' Narrowed from Integer to Byte; the tour only creates these for planes 0 to 2.
                Return WatchedPlane
            End Get
        End Property

        ReadOnly Property RenderNow As Boolean Implements IRenderPlane.RenderNow
            Get
                Return True
            End Get
        End Property

        ReadOnly Property Image As Bitmap Implements IRenderPlane.Image
            Get
                ' With no image and NeedsUpdate False, this plane adds nothing to the drawn level.
                Return Nothing
            End Get
        End Property
        ReadOnly Property ConsiderOffset As Boolean Implements IRenderPlane.ConsiderOffset
            Get
                Return False
            End Get
        End Property
        ReadOnly Property PlaneName As String Implements IRenderPlane.PlaneName
            Get
                Return "AbiatharTour:Watchdog" & WatchedPlane
            End Get
        End Property

        'Tour watchdog doesn't use the standard rendering path.
        ReadOnly Property NeedsUpdate As Boolean Implements IRenderPlane.NeedsUpdate
            Get
                Return False
            End Get
        End Property

        ReadOnly Property HasTileinfo(Plane As Byte) As Boolean Implements IRenderPlane.HasTileinfo
            Get
                Return False
            End Get
        End Property
        'As for saving/restoring ephemeral state, since this plane doesn't propose to map disk resources, this won't interest us.
        ReadOnly Property IsEphemeral As Boolean Implements IRenderPlane.IsEphemeral
            Get
                Return True
            End Get
        End Property

        Sub SetRenderLevel(Level As IAbiatharLevelWrapper) Implements ILevelRenderPlane.SetRenderLevel
            ' Setting a level to render counts as switching levels at SwitchLevel. Any later call
            ' sees the next stop and does nothing.
            If Controller.CurrentStop = TourStop.SwitchLevel Then
                Controller.MoveToNextStop("Now you're ready to work with tiles. At the bottom of the screen, you see the selected tile bays, one for each plane. (Levels have three planes, with a different set of tiles available for each.) Each tile has a numeric ID. By default, the zero tile for each plane is selected. Right-click in the level to select the tiles at that point.")
            End If
        End Sub

        Sub SetStateAccessor(State As IAbiatharState) Implements IRenderPlane.SetStateAccessor
        End Sub

        Sub Render() Implements IRenderPlane.Render
        End Sub
        Sub MarkDirty() Implements IRenderPlane.MarkDirty
            'Ignore these requests, we're not drawing.
        End Sub

        Sub RenderEphemeral(Graphics As Graphics, PixelsPerTile As Integer, XOffset As Integer, YOffset As Integer) Implements IRenderPlane.RenderEphemeral
            ' Acts only at MoveAround. A negative XOffset with a product above 20 means both
            ' offsets are negative: -5 and -5 give 25 and pass, while -5 and 2 give -10 and fail.
            If Controller.CurrentStop = TourStop.MoveAround And XOffset < 0 And (XOffset * YOffset) > 20 Then
                Controller.SetProceedEnabled(True, True)
            End If
        End Sub

        Function UpdateTile(X As UShort, Y As UShort, NewTile As UShort, OldTile As UShort) As Boolean Implements ILevelRenderPlane.UpdateTile
            ' Every path ends with the Boolean default False, so this plane never reports a
            ' redraw.
            If NewTile = OldTile Then Return False
            Select Case Controller.CurrentStop
                Case TourStop.PlaceTile
                    ' Any of the three watchdogs can fire this. The first one advances the stop,
                    ' so the others no longer match.
                    Controller.MoveToNextStop("That worked! Notice, though, that it affected all planes. It would be difficult to edit if all planes were changed with every click. To make things easier, you can disable planes. That way, you can still see them, but they can't be changed. The 1 through 3 keys on the keyboard toggle plane activation for the background, foreground, and infoplane, respectively. Try making it so only the foreground is active.")
                Case TourStop.PlaceRefinedTile
                    ' Only the foreground watchdog counts at this stop, so edits on other planes
                    ' are ignored.
                    If WatchedPlane <> Interop.Tileset.foreground Then Exit Function
                    Controller.SetProceedEnabled(True, True)
                Case TourStop.PasteTiles
                    ' Only edits made while the Paster is the current tool unlock Proceed.
                    If TypeOf Main.CurTool Is PasteTool Then
                        Controller.SetProceedEnabled(True, True)
                    End If
            End Select
        End Function

#End Region
#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' The plane holds no resources; Dispose only records that it has run.
            If Not Me.disposedValue Then
                If disposing Then
                End If

            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
        End Sub
#End Region
    End Class

    Public Class TourWatchdogTlsplane
        Implements ITilesetRenderPlane
        ''' <summary>
        ''' Counterpart for tileset views, again without drawing. It checks progress when the
        ''' selected tile changes or the view is drawn.
        ''' </summary>
        Private Controller As Tour
        Private TlsPlane As IAbiatharTilesetViewWrapper

        Public Sub New(ByVal TourAex As Tour)
            Controller = TourAex
        End Sub

        ReadOnly Property TilePlane As Interop.Tileset Implements ITilesetRenderPlane.TilePlane
            Get
                ' SetRenderPalette must have run first, because TlsPlane starts as Nothing.
                Return TlsPlane.ID
            End Get
        End Property

        ReadOnly Property RenderNow As Boolean Implements IRenderPlane.RenderNow
            Get
                Return True
            End Get
        End Property

        ReadOnly Property Image As Bitmap Implements IRenderPlane.Image
            Get
                Return Nothing
            End Get
        End Property
        ReadOnly Property ConsiderOffset As Boolean Implements IRenderPlane.ConsiderOffset
            Get
                Return False
            End Get
        End Property
        ReadOnly Property PlaneName As String Implements IRenderPlane.PlaneName
            Get
                Return "AbiatharTour:PaletteWatchdog"
            End Get
        End Property

        'Tour watchdog doesn't use the standard rendering path.
        ReadOnly Property NeedsUpdate As Boolean Implements IRenderPlane.NeedsUpdate
            Get
                Return False
            End Get
        End Property

        ReadOnly Property HasTileinfo(Plane As Byte) As Boolean Implements IRenderPlane.HasTileinfo
            Get
                Return False
            End Get
        End Property
        'As for saving/restoring ephemeral state, since this plane doesn't propose to map disk resources, this won't interest us.
        ReadOnly Property IsEphemeral As Boolean Implements IRenderPlane.IsEphemeral
            Get
                Return True
            End Get
        End Property

        Sub SetRenderPalette(Palette As IAbiatharTilesetViewWrapper) Implements ITilesetRenderPlane.SetRenderPalette
            'Assume the one and only palette.
            TlsPlane = Palette
        End Sub

        Sub UpdateSelectedTile(Plane As Byte, NewSel As UShort) Implements ITilesetRenderPlane.UpdateSelectedTile
            ' Picking a foreground tile at PickFromTileset unlocks Proceed; selections on other
            ' planes do not.
            If Plane = Interop.Tileset.foreground And Controller.CurrentStop = TourStop.PickFromTileset Then
                Controller.SetProceedEnabled(True, True)
            End If
        End Sub

        Sub TileViewSettingsChanged() Implements ITilesetRenderPlane.TileViewSettingsChanged
        End Sub

        Sub SetStateAccessor(State As IAbiatharState) Implements IRenderPlane.SetStateAccessor
        End Sub

        Sub Render() Implements IRenderPlane.Render
        End Sub

        Sub MarkDirty() Implements IRenderPlane.MarkDirty
            'Ignore these requests, we're not drawing.
        End Sub

        Sub RenderEphemeral(Graphics As Graphics, PixelsPerTile As Integer, XOffset As Integer, YOffset As Integer) Implements IRenderPlane.RenderEphemeral
            ' A draw while the view includes the foreground tileset at CallTileset shows the user
            ' has brought it up.
            If TlsPlane.Includes(Interop.Tileset.foreground) And Controller.CurrentStop = TourStop.CallTileset Then
                Controller.SetProceedEnabled(True, True)
            End If
        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' Like the level watchdog, this holds no resources and only records the call.
            If Not Me.disposedValue Then
                If disposing Then
                End If

            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
        End Sub
#End Region
    End Class
End Class
