Imports System.Drawing
Imports Abiathar.Interop

''' <summary>
''' Defines a standard approach for certain types of tools, to reduce boilerplate and provide common utility functions
''' </summary>
''' <remarks>Only allows 1 level at a time and does NOT track whether the tool is currently being used (some functions need to be called out of order).
''' Attempting to switch to a different level while the tool is active will result in either an exception or undefined behavior. (If the tool supports multiple 
''' levels, it should implement <see cref="IAbiatharLevelTool" /> itself and handle tracking IDs)
''' </remarks>
Public MustInherit Class StandardAbiatharLevelTool : Implements IAbiatharLevelTool
    ''' <summary>
    ''' Mouse coordinates arrive as UShort, so no real tile can be (-1,-1). This value marks "no
    ''' corner yet" and "no previous position" without clashing with tile (0,0).
    ''' </summary>
    Protected Shared ReadOnly NoPoint As New Point(-1, -1)
    ''' <summary>
    ''' Used to enable retrieval of the paste preview render plane.
    ''' </summary>
    Protected PreviewPlane As PastePreviewRenderPlane
    ''' <summary>
    ''' Used to enable retrieval of the selection render plane.
    ''' </summary>
    Protected SelectPlane As SelectionRenderPlane
    ''' <summary>
    ''' Determines if the InLevelClick function is called.
    ''' </summary>
    ''' <returns>True if the function should fire.</returns>
    Protected HandleClick As Boolean
    ''' <summary>
    ''' Determines if the InLevelMouseMove function is called.
    ''' </summary>
    ''' <returns>True if the function should fire.</returns>
    Protected HandleMouseover As Boolean
    ''' <summary>
    ''' Determines if the key press functions are called.
    ''' </summary>
    Protected HandleKeys As Boolean
    ''' <summary>
    ''' Used to keep track of where the mouse was when the InLevelMouseMove event was processed last, for when a selection is being made 
    ''' or if <see cref="PreviewPlane"/> is set.
    ''' </summary>
    ''' <value>New position is compared against this value, and the underlying field set to the new position when a mouse move event is processed.</value>
    Protected LastMousePoint As Point
    ''' <summary>
    ''' The point where the mouse was first clicked, and off of which most selects are based.
    ''' </summary>
    Protected FirstCorner As Point
    ''' <summary>
    ''' True if the <see cref="SelectPlane"/> should be defined and registered.
    ''' </summary>
    Protected AllowSelection As Boolean
    ''' <summary>
    ''' True if the PastePreview should be defined and registered
    ''' </summary>
    Protected AllowTilePrev As Boolean
    ''' <summary>
    ''' The selection type for the InLevelMouseMove over the level. Only used if <see cref="AllowSelection"/> is True.
    ''' </summary>
    Protected SelType As SelPlaneType
    ''' <summary>
    ''' The currently active level.
    ''' </summary>
    Protected CurLevel As IAbiatharLevelWrapper
    ''' <summary>
    ''' Used to retrieve the viewstate. (Also important in ImmediateChange tools since called outside the AcceptState block 
    ''' and therefore, the state var given to the latest function is invalid)
    ''' </summary>
    Protected StateAcc As IAbiatharState
    ''' <summary>
    ''' Set by StartUse and never cleared, so it only tells whether StartUse has run at least once.
    ''' </summary>
    Private InitDone As Boolean = False


    ''' <summary>
    ''' Sets what select plane to spawn.
    ''' </summary>
    Protected Enum SelPlaneType As Byte
        ''' <summary>
        ''' Values start at 2. MultiPointSelect has no case in InLevelMouseMove, so with it, mouse
        ''' moves leave the plane untouched.
        ''' </summary>
        RectSelect = &H2
        CircleSelect = &H3
        MultiPointSelect = &H4
    End Enum
    ''' <summary>
    ''' Creates an action type which may have the 4 general function types.
    ''' </summary>
    ''' <param name="MouseClick">Determines if the InLevelClick function is called.</param>
    ''' <param name="MouseMove">Determines if the InLevelMouseMove function is called.</param>
    ''' <param name="KeyPress">Determines if the key press function is called.</param>
    ''' <param name="AllowSelect">If true, then selection plane and MouseMove events automatically created.</param>
    ''' <param name="AllowPaste">If true, then the paste preview plane and MouseMove events automatically created.</param>
    Protected Sub New(MouseClick As Boolean, MouseMove As Boolean, KeyPress As Boolean, _
                      AllowSelect As Boolean, AllowPaste As Boolean)
        HandleClick = MouseClick
        HandleMouseover = MouseMove
        HandleKeys = KeyPress
        AllowSelection = AllowSelect
        AllowTilePrev = AllowPaste
        ' Both start at NoPoint, so no selection counts as in progress and the first mouse move
        ' always differs from the last one seen.
        LastMousePoint = NoPoint
        FirstCorner = NoPoint
    End Sub
    ''' <summary>
    ''' Dictates the behaviour when tools are canceled in this format.
    ''' </summary>
    Public Overridable Sub Canceled(Voluntary As Boolean, Response As IAbiatharState) Implements IAbiatharLevelTool.Canceled
        ' Clearing the corner stops later mouse moves from resizing an abandoned selection. The
        ' planes are only hidden and stay referenced, so the same plane objects are reused on the
        ' next use.
        FirstCorner = NoPoint
        If Not PreviewPlane Is Nothing Then PreviewPlane.Visible = False
        If Not SelectPlane Is Nothing Then SelectPlane.Visible = False
        ' Hiding a plane alone does not redraw it. This rerender removes it from view even when no
        ' mouse move follows.
        Response.ViewState.RerenderViewer() ' Quick failsafe if the MouseMove tiles missed it
    End Sub
    ''' <summary>
    ''' Whether this tool handles <see cref="IAbiatharLevelTool.InLevelClick" />
    ''' </summary>
    Public ReadOnly Property HandlesInLevelClick() As Boolean Implements IAbiatharLevelTool.HandlesInLevelClick
        Get
            Return HandleClick
        End Get
    End Property
    ''' <summary>
    ''' Whether this tool handles <see cref="IAbiatharLevelTool.InLevelMouseMove" />
    ''' </summary>
    Public ReadOnly Property HandlesInLevelMouseMove() As Boolean Implements IAbiatharLevelTool.HandlesInLevelMouseMove
        Get
            Return HandleMouseover
        End Get
    End Property
    ''' <summary>
    ''' Updates the selection or paste preview based on the current mouse position.
    ''' </summary>
    Public Overridable Sub InLevelMouseMove(X As UShort, Y As UShort, HoldingLeft As Boolean, HoldingRight As Boolean, Response As IAbiatharState) Implements IAbiatharLevelTool.InLevelMouseMove
        ' A selection is only adjusted once FirstCorner holds a tile; until then, moves only drive
        ' the paste preview. SelectPlane must have been fetched through InitSelectPlane before
        ' FirstCorner is set.
        If AllowSelection And FirstCorner <> NoPoint Then
            ' If there is already an endpoint, and therefore the select box is being adjusted with the mouse, then create the updated plane
            ' Don't waste CPU if the pointer didn't move
            If LastMousePoint = NoPoint Or LastMousePoint.X <> X Or LastMousePoint.Y <> Y Then
                ' Recorded before the shape is built, so the circle branch uses the new position
                ' as its second point.
                LastMousePoint = New Point(X, Y)
                Select Case SelType
                    Case SelPlaneType.RectSelect
                        ' Normalise to top-left and bottom-right so dragging in any direction
                        ' works, and add 1 because both corner tiles are included. Example: corner
                        ' (5,2) and mouse (3,7) give UL (3,2), LR (5,7) and a 3 by 6 rectangle.
                        Dim UL As New Point(Math.Min(X, FirstCorner.X), Math.Min(Y, FirstCorner.Y))
                        Dim LR As New Point(Math.Max(X, FirstCorner.X), Math.Max(Y, FirstCorner.Y))
                        SelectPlane.Rectangle = New Rectangle(UL, New Size(LR.X - UL.X + 1, LR.Y - UL.Y + 1))

                    Case SelPlaneType.CircleSelect
                        ' The circle is kept as the raw pair of points, first corner then current
                        ' mouse; no normalising is done here.
                        SelectPlane.Circle = Tuple.Create(FirstCorner, LastMousePoint)
                End Select
                Response.ViewState.RerenderViewer()
            End If
        End If
        ' Runs whatever the selection state. When a selection is also being dragged, the block
        ' above has already stored this position, so this check finds no movement on that call.
        If AllowTilePrev Then
            If LastMousePoint.X <> X Or LastMousePoint.Y <> Y Then
                ' The preview is anchored by its upper-left tile at the mouse position.
                ' PreviewPlane must come from InitPastePlane whenever AllowTilePrev is True.
                LastMousePoint = New Point(X, Y)
                ' For paste events
                PreviewPlane.ULCorner = LastMousePoint
                Response.ViewState.RerenderViewer()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Identify the level we're working with.
    ''' </summary>
    Public Overridable Sub StartUse(Level As IAbiatharLevelWrapper, Response As IAbiatharState) Implements IAbiatharLevelTool.StartUse
        ' StateAcc keeps this state for helpers such as ShowSelectPlane and ClearSelection, which
        ' take no state argument. Those helpers need StartUse to have run first.
        CurLevel = Level
        StateAcc = Response
        InitDone = True
    End Sub
    Public Overridable Sub SwitchLevel(NewLevel As IAbiatharLevelWrapper, Response As IAbiatharState) Implements IAbiatharLevelTool.SwitchLevel
        ' Cancel runs while the old planes are still referenced, so they are hidden and the corner
        ' reset before the new level is bound. The info text is emptied before StartUse runs.
        Canceled(False, Response)
        Response.ViewState.SetInfoText("", False)
        StartUse(NewLevel, Response)
    End Sub

    Protected ReadOnly Property Initialized As Boolean
        Get
            Return InitDone
        End Get
    End Property

    ''' <summary>
    ''' Whether this tool handles <see cref="IAbiatharLevelTool.KeyPress" />
    ''' </summary>
    Public ReadOnly Property HandlesKeyPress As Boolean Implements IAbiatharLevelTool.HandlesKeyPress
        Get
            Return HandleKeys
        End Get
    End Property
    ''' <summary>
    ''' You may override this function if you want.
    ''' </summary>
    ''' <remarks>Invoked atomically.</remarks>
    Public Overridable Function KeyPress(Key As Integer, Control As Boolean, [Alt] As Boolean, Shift As Boolean, Response As IAbiatharState) As Boolean Implements IAbiatharLevelTool.KeyPress
        ' Returns False for every key. Tools that act on a key override this and return True for
        ' it, as the row and column tools do for Space.
        Return False
    End Function
    Public Overridable ReadOnly Property ShortcutKey As ToolShortcutKeys Implements IAbiatharLevelTool.ShortcutKey
        Get
            ' Pairs with the empty ShortcutText below; a tool with a shortcut overrides both
            ' together.
            Return Nothing
        End Get
    End Property
    Public Overridable ReadOnly Property ShortcutText As String Implements IAbiatharLevelTool.ShortcutText
        Get
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' Provides an easy way to define and retrieve the selection plane to use.
    ''' </summary>
    Protected Sub InitSelectPlane(PlaneType As SelPlaneType, State As IAbiatharState)
        ' The plane is looked up by name for the level in State.CurLevelID, not through CurLevel.
        ' CType throws if the plane found is not a SelectionRenderPlane. Clear drops any shape
        ' left from a previous use.
        SelectPlane = CType(State.ViewState.GetPlane("Abiathar:Selection", State.CurLevelID), SelectionRenderPlane)
        SelectPlane.Clear()
        SelType = PlaneType
    End Sub
    ''' <summary>
    ''' Quick function to register a standard PastePreview plane.
    ''' </summary>
    ''' <remarks>Does not set it to visible, clear, or anything else actionable</remarks>
    Protected Sub InitPastePlane(State As IAbiatharState)
        ' Bound to the level in State.CurLevelID at the time of the call; StartUse in this class
        ' does not rebind it after a level switch.
        PreviewPlane = CType(State.ViewState.GetPlane("Abiathar:PastePreview", State.CurLevelID), _
                             PastePreviewRenderPlane)
    End Sub
    ''' <summary>
    ''' Shortcut to quickly turn on and off the selection plane, if it exists, then rerenders the level view
    ''' </summary>
    Protected Sub ShowSelectPlane(Visible As Boolean)
        ' Uses StateAcc, so StartUse must have run. With no plane, nothing is rerendered either.
        If SelectPlane Is Nothing Then Exit Sub
        SelectPlane.Visible = Visible
        StateAcc.ViewState.RerenderViewer()
    End Sub
    ''' <summary>
    ''' Adds an easy way to bring in a block-selection section onto the paste layer
    ''' </summary>
    ''' <param name="Block">The section to render onto the paste layer</param>
    ''' <param name="ActiveOnly">If true, all 5 layers are initialized inactive, with the layer paste block
    ''' set active. Otherwise, all layers are set active. (Only matters the first time, but can be useful for multi-level pastes)</param>
    ''' <remarks>If <see cref="PreviewPlane"/> is Nothing, this does nothing.
    ''' Call only in <see cref="StartUse"/> or functions run after it.</remarks>
    Protected Sub SetPastePreviewTiles(Block As UShort()(,), Optional ActiveOnly As Boolean = False)
        If PreviewPlane Is Nothing Then Exit Sub
        ' The stamp is assigned before SetActiveOnly and RenderCacheStamp, so the layer flags and
        ' the cached render follow this block.
        PreviewPlane.Stamp = Block
        ' With ActiveOnly False, the layer flags are left as they are.
        If ActiveOnly Then PreviewPlane.SetActiveOnly()
        PreviewPlane.RenderCacheStamp()

    End Sub
    ''' <summary>
    ''' Removes the paste preview from the screen
    ''' </summary>
    ''' <remarks>Sets the ULCorner to an off-the-board position.
    ''' Does nothing if <see cref="PreviewPlane"/> is Nothing</remarks>
    Protected Sub ClearPastePreview()
        If PreviewPlane Is Nothing Then Exit Sub
        ' Moves the preview off the board rather than hiding it. Visible is unchanged, and the
        ' next mouse move with AllowTilePrev puts it back under the pointer.
        PreviewPlane.ULCorner = NoPoint
    End Sub
    ''' <summary>
    ''' If the PastePreview plane exists, then set the Visible state
    ''' </summary>
    Protected Sub ShowPastePlane(Visible As Boolean)
        If PreviewPlane Is Nothing Then Exit Sub
        PreviewPlane.Visible = Visible
    End Sub
    ''' <summary>
    ''' Quick failsafe to turn off the select plane.
    ''' </summary>
    ''' <remarks>Hides the plane, sets <see cref="FirstCorner"/> back to <see cref="NoPoint"/>, and rerenders level. 
    ''' Does <b>not</b> reset SelType. Does nothing if SelectPlane is Nothing</remarks>
    Protected Sub ClearSelection()
        ' With no plane this returns before FirstCorner is reset, so the corner survives. When a
        ' plane exists, StateAcc must already be set.
        If SelectPlane Is Nothing Then Exit Sub
        SelectPlane.Visible = False
        FirstCorner = NoPoint
        StateAcc.ViewState.RerenderViewer()
    End Sub
    ''' <summary>
    ''' Most tools are fine as defaults - set to False if this should only ever be selected by an action or other program
    ''' </summary>
    Public Overridable ReadOnly Property CanBeDefault As Boolean Implements IAbiatharLevelTool.CanBeDefault
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Setting FirstCorner to a tile starts the selection that InLevelMouseMove then resizes;
    ''' setting it back to NoPoint ends it.
    ''' </summary>
    Public MustOverride Sub InLevelClick(X As UShort, Y As UShort, RightClick As Boolean, Response As IAbiatharState) Implements IAbiatharLevelTool.InLevelClick

    Public MustOverride ReadOnly Property Icon As Image Implements IAbiatharLevelTool.Icon

    Public MustOverride ReadOnly Property Name As String Implements IAbiatharLevelTool.Name

End Class
''' <summary>
''' Defines a standard approach for certain types of tools, to reduce boilerplate and provide common utility functions
''' </summary>
''' <remarks>Only allows 1 tileset at a time and does NOT track whether the tool is currently being used (some functions need to be called out of order).
''' </remarks>
Public MustInherit Class StandardAbiatharTilesetTool : Implements IAbiatharTilesetTool
    ''' <summary>
    ''' Determines if the TileClick function is called.
    ''' </summary>
    ''' <value>True if the function should fire.</value>
    Protected HandleClick As Boolean
    ''' <summary>
    ''' Determines if the TileMouseMove function is called.
    ''' </summary>
    ''' <value>True if the function should fire.</value>
    Protected HandleMouseover As Boolean
    ''' <summary>
    ''' Determines if the key press functions are called.
    ''' </summary>
    Protected HandleKeys As Boolean
    ''' <summary>
    ''' Determines if the selection plane and MouseMove events are automatically created.
    ''' </summary>
    Protected AllowSelection As Boolean
    ''' <summary>
    ''' Used to enable retrieval of the selection render plane.
    ''' </summary>
    ''' <remarks>Only used if <see cref="AllowSelection"/></remarks>
    Protected SelectPlane As SelectionRenderTlsplane
    ''' <summary>
    ''' The view of the current tileset.
    ''' </summary>
    Protected CurPalette As IAbiatharTilesetViewWrapper
    ''' <summary>
    ''' The point where the mouse was first clicked, and off of which most selects are based (only if <see cref="AllowSelection"/>).
    ''' </summary>
    Protected FirstCorner As Point = NoPoint
    ''' <summary>
    ''' Used to keep track of where the mouse was when the MouseMove event was processed last, for most of the built-in tool functions.
    ''' </summary>
    ''' <value>New position is compared against this value, and the underlying field set to the new position when a mouse move event is processed.</value>
    Protected LastMousePoint As Point
    ''' <summary>
    ''' Used to retrieve the viewstate. (Also important in ImmediateChange tools since called outside the AcceptState block 
    ''' and therefore, the state var given to the latest function is invalid)
    ''' </summary>
    Protected StateAcc As IAbiatharState
    ''' <summary>
    ''' Set by StartUse and never reset afterwards.
    ''' </summary>
    Private InitDone As Boolean
    ''' <summary>
    ''' Shared, so it is set before any instance exists. The FirstCorner initializer above therefore
    ''' gets (-1,-1) even though it is declared earlier in the class.
    ''' </summary>
    Protected Shared ReadOnly NoPoint As New Point(-1, -1)

    ''' <summary>
    ''' Creates an action type which may have the standard function types.
    ''' </summary>
    ''' <param name="MouseClick">Determines if the TileClick function is called.</param>
    ''' <param name="MouseMove">Determines if the TileMouseMove function is called.</param>
    ''' <param name="KeyPress">Determines if the Keyx functions are called.</param>
    ''' <param name="UseSel">Determines if Selection is used, allowing piping of Mouse Move events and preloading of it, 
    ''' and the SetInfoText in the Tile* procedures</param>
    ''' <remarks>Note that the SetInfoText functions also clobber any fast mode change, so only set this to True if keeping a selection box up during changes is critical.</remarks>
    Protected Sub New(MouseClick As Boolean, MouseMove As Boolean, KeyPress As Boolean, _
                      UseSel As Boolean)
        ' FirstCorner already starts at NoPoint from its initializer, so only the handler flags
        ' are stored here.
        HandleClick = MouseClick
        HandleMouseover = MouseMove
        HandleKeys = KeyPress
        AllowSelection = UseSel
    End Sub
    ''' <summary>
    ''' Dictates the behaviour when tools are canceled in this format.
    ''' </summary>
    Public Overridable Sub Canceled(Voluntary As Boolean, Response As IAbiatharState) Implements IAbiatharTilesetTool.Canceled
        ' ShowSelectPlane(False) also empties the rectangle and rerenders, so a later show starts
        ' without the old box.
        FirstCorner = NoPoint
        ShowSelectPlane(False)
    End Sub
    Public ReadOnly Property HandlesTileClick As Boolean Implements IAbiatharTilesetTool.HandlesTileClick
        Get
            Return HandleClick
        End Get
    End Property
    Public ReadOnly Property HandlesTileMouseMove As Boolean Implements IAbiatharTilesetTool.HandlesTileMouseMove
        Get
            Return HandleMouseover
        End Get
    End Property
    ''' <summary>
    ''' Identify the tileset we're working with.
    ''' </summary>
    Public Overridable Sub StartUse(Palette As IAbiatharTilesetViewWrapper, Response As IAbiatharState) Implements IAbiatharTilesetTool.StartUse
        CurPalette = Palette
        StateAcc = Response
        InitDone = True
    End Sub
    ''' <summary>
    ''' True if <see cref="StartUse"/> was called at least once.
    ''' </summary>
    Protected ReadOnly Property Initialized As Boolean
        Get
            Return InitDone
        End Get
    End Property
    Public Overridable Sub SwitchSet(Palette As IAbiatharTilesetViewWrapper, Response As IAbiatharState) Implements IAbiatharTilesetTool.SwitchSet
        ' Canceled first hides the selection on the set being left. StartUse then rebinds
        ' CurPalette but not SelectPlane, which InitSelectPlane fetches by CurPalette.ID.
        Canceled(False, Response)
        Response.ViewState.SetInfoText("", True)
        StartUse(Palette, Response)
    End Sub
    Public Overridable Sub TileClick(X As UShort, Y As UShort, RightClick As Boolean, Response As IAbiatharState) Implements IAbiatharTilesetTool.TileClick

    End Sub
    Public Overridable Sub TileMouseMove(X As UShort, Y As UShort, HoldingLeft As Boolean, HoldingRight As Boolean, Response As IAbiatharState) Implements IAbiatharTilesetTool.TileMouseMove
        ' In fast mode the selection is neither resized nor rerendered, and LastMousePoint keeps
        ' its older value.
        If FirstCorner <> NoPoint And Not Response.FastMode Then
            ' Don't recalc the rect if the mouse hasn't moved
            If LastMousePoint.X = X And LastMousePoint.Y = Y Then Exit Sub
            ' if started the selection process, another call means we need to know the second corner and update the selection plane
            LastMousePoint = New Point(X, Y)
            Dim UL As New Point(Math.Min(X, FirstCorner.X), Math.Min(Y, FirstCorner.Y))
            Dim LR As New Point(Math.Max(X, FirstCorner.X), Math.Max(Y, FirstCorner.Y))
            ' Same inclusive normalising as the level tool: corner (4,1) and mouse (2,1) give a
            ' rectangle at (2,1) sized 3 by 1.
            SelectPlane.Rectangle = New Rectangle(UL, New Size(LR.X - UL.X + 1, LR.Y - UL.Y + 1))
            Response.ViewState.RerenderViewer()
        End If
    End Sub
    ''' <summary>
    ''' Whether this tool handles <see cref="IAbiatharTilesetTool.KeyPress" />
    ''' </summary>
    Public ReadOnly Property HandlesKeyPress As Boolean Implements IAbiatharTilesetTool.HandlesKeyPress
        Get
            Return HandleKeys
        End Get
    End Property
    ''' <summary>
    ''' The default KeyPress from this class does nothing.
    ''' </summary>
    ''' <remarks>Invoked atomically.</remarks>
    Public Overridable Function KeyPress(Key As Integer, Control As Boolean, [Alt] As Boolean, Shift As Boolean, Response As IAbiatharState) As Boolean Implements IAbiatharTilesetTool.KeyPress
        Return False
    End Function
    Public Overridable ReadOnly Property ShortcutKey As ToolShortcutKeys Implements IAbiatharTilesetTool.ShortcutKey
        Get
            Return Nothing
        End Get
    End Property
    Public Overridable ReadOnly Property ShortcutText As String Implements IAbiatharTilesetTool.ShortcutText
        Get
            Return ""
        End Get
    End Property
    ''' <summary>
    ''' Provides an easy way to define and retrieve the selection plane to use.
    ''' </summary>
    ''' <remarks>If <see cref="AllowSelection"/> was false when this class was initialized, this will throw an exception.</remarks>
    Protected Sub InitSelectPlane(State As IAbiatharState)
        ' Keyed by CurPalette.ID, so StartUse must have run first. CType throws if the plane found
        ' is not a SelectionRenderTlsplane.
        SelectPlane = CType(State.ViewState.GetTilePlane("Abiathar:Selection", CurPalette.ID), SelectionRenderTlsplane)
    End Sub
    ''' <summary>
    ''' Shortcut to quickly turn on and off the selection planes, if they exist, then rerenders the tile and level view
    ''' </summary>
    ''' <remarks>Also resets the rectangle defined on the plane to empty if being made invisible (so if called a second time, doesn't show up with the old 
    ''' box)</remarks>
    Protected Sub ShowSelectPlane(Visible As Boolean)
        If Not SelectPlane Is Nothing Then
            SelectPlane.Visible = Visible
            ' The rectangle is emptied on both show and hide, so a shown plane has no box until
            ' the next TileMouseMove sets one.
            SelectPlane.Rectangle = Nothing
        End If
        ' Rerenders even when there is no plane; StateAcc must already be set by StartUse.
        StateAcc.ViewState.RerenderViewer()
    End Sub
    Public ReadOnly Property CanBeDefault As Boolean Implements IAbiatharTilesetTool.CanBeDefault
        Get
            Return True
        End Get
    End Property

    Public MustOverride ReadOnly Property Icon As Image Implements IAbiatharTilesetTool.Icon

    Public MustOverride ReadOnly Property Name As String Implements IAbiatharTilesetTool.Name
End Class
