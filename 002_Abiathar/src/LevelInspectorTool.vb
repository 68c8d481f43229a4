' Checks an open level for problems and reports them in a results dialog when the tool is
' activated. All the work happens in StartUse, which sorts each finding into an error, warning or
' info list. It first checks the level's size, then scans every tile once to collect animation,
' door, switch, sprite and unique-tile data, and then runs whole-level checks over the totals it
' gathered. Coordinates inside the scan are 1-based, and both the message formatter and the
' location helper subtract one, so the dialog sees 0-based tile positions. Clicking inside the
' level does nothing.
Imports Abiathar.Interop
Imports FMod

Public Class LevelInspectorTool

    Inherits StandardAbiatharLevelTool

    ''' <summary>
    ''' All five base-class flags are passed as False.
    ''' </summary>
    Public Sub New()
        'none of the flags are needed
        MyBase.New(False, False, False, False, False)
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolInspectLevel
        End Get
    End Property

    ''' <summary>
    ''' The inspector runs once and then cancels itself, so it is never offered as the default tool.
    ''' </summary>
    Public Overrides ReadOnly Property CanBeDefault As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' All checks run in StartUse, so clicks in the level are ignored.
    ''' </summary>
    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        'do nothing
    End Sub

    ''' <summary>
    ''' Runs the full inspection as soon as the tool is selected, shows the findings, and then
    ''' cancels the tool.
    ''' </summary>
    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)

        Dim warnings As New List(Of InspectionNotice)()
        Dim errors As New List(Of InspectionNotice)()
        Dim infos As New List(Of InspectionNotice)()

        ' Builds a notice with no map position, for level-wide findings such as size or totals.
        Dim WarningAddWithoutLocation = _
        Sub(List As List(Of InspectionNotice), Text As String) List.Add(New InspectionNotice() With {.Text = Text})

        ' Takes the 1-based scan coordinates and stores a 0-based point; for example, scan
        ' position (5, 3) becomes Location (4, 2).
        Dim WarningAddWithLocation = _
        Sub(List As List(Of InspectionNotice), Text As String, X As Integer, Y As Integer) List.Add(New InspectionNotice() With {.Text = Text, .Location = New Drawing.Point(X - 1, Y - 1)})

        'level size tests
        Dim levelSizeError As Boolean
        ' A width under 24 or a height under 17 sets levelSizeError, and that flag later skips the
        ' animation density test.
        If Level.Width < 24 Then
            WarningAddWithoutLocation(warnings, "Level's width is less than 24")
            levelSizeError = True
        End If
        If Level.Height < 17 Then
            WarningAddWithoutLocation(warnings, "Level's height is less than 17")
            levelSizeError = True
        End If

        Dim largeSizeError As Boolean
        If Level.Width > 255 Then
            WarningAddWithoutLocation(warnings, "Level's width is greater than 255")
            largeSizeError = True
        End If
        ' A height over 200 goes to the error list, while heights of 128 to 200 only give a
        ' warning; either large dimension suppresses the area check below.
        If Level.Height > 200 Then
            WarningAddWithoutLocation(errors, "Level's height is greater than 200")
            largeSizeError = True
        ElseIf Level.Height > 127 Then
            WarningAddWithoutLocation(warnings, "Level's height is greater than 127")
        End If

        If Not largeSizeError Then
            'area test only applies if neither dimension is too large
            If Level.Width * Level.Height > 10000 Then WarningAddWithoutLocation(warnings, "Level's area is greater than 10000 tiles")
        End If

        'sprite memory tally
        Dim SpriteMemoryTally(2) As Decimal

        'keen test
        Dim KeenPresent As Boolean = False

        'pseudolevels
        Dim HorizontalDividers As New List(Of UShort), VerticalDividers As New List(Of UShort)

        'coordinate display format
        Dim MouseCoordinate As Func(Of Integer, Integer, String)
        ' Each formatter subtracts one so the 1-based loop coordinates print as 0-based, in
        ' hexadecimal or decimal depending on the user's display setting.
        If Main.GeneralConfig.UseHexadecimalDisplay.MouseOverCoordinate Then
            MouseCoordinate = Function(RawX As Integer, RawY As Integer) "(" & Main.HexNum(RawX - 1, 2, True) & ", " & Main.HexNum(RawY - 1, 2, True) & ")"
        Else
            MouseCoordinate = Function(RawX As Integer, RawY As Integer) "(" & CStr(RawX - 1) & ", " & CStr(RawY - 1) & ")"
        End If

        'adds a sprite's cost to its difficulty and to the difficulties above or below it
        Dim AddSpriteCost = Sub(DiffSplit As Byte, LessThan As Boolean, Count As Decimal)
                                Dim Index As Integer = DiffSplit
                                If LessThan Then
                                    Do
                                        SpriteMemoryTally(Index) += Count
                                        Index -= 1
                                    Loop Until Index < 0
                                Else
                                    Do
                                        SpriteMemoryTally(Index) += Count
                                        If Index < 3 Then Index += 1
                                    Loop Until Index = 3
                                End If
                            End Sub

        'tiles that animate in the background or foreground
        Dim AnimatedTiles(,,) As UShort
        ' The last index selects the layer, 0 for background and 1 for foreground. A nonzero entry
        ' marks an animating tile, and the density test below only checks for nonzero.
        ReDim AnimatedTiles(Level.Width - 1, Level.Height - 1, 1)

        'unique animated tiles per layer
        Dim AnimationGroups(1) As List(Of UShort)

        For n = 0 To 1
            AnimationGroups(n) = New List(Of UShort)
        Next

        'unique tiles per layer
        Dim TilesWithUnknownProps(1) As List(Of UShort)
        For n = 0 To 1
            TilesWithUnknownProps(n) = New List(Of UShort)
        Next

        'unlinked doors
        Dim UnknownDoorCount As UShort

        'list of all doors with null pointers
        Dim UnlinkedDoorPointers As New List(Of Point)

        'multiple keens warning has already been given
        Dim MultipleKeensReported As Boolean

        'number of infoplane icons
        Dim InfoplaneIconCount As Integer = 0

        ' Infoplane values from 1 up to one less than this value are counted as icons in the tally
        ' below.
        Dim DefaultIconInfoplane As Integer = Main.LastKnownInfoplane

        'iterate through each tile
        For y As Integer = 1 To Level.Height
            For x As Integer = 1 To Level.Width

                ' Data is 0-based, with plane 0 for background, 1 for foreground and 2 for the
                ' infoplane.
                Dim currentBackground As UShort = Level.Data(x - 1, y - 1, 0)
                Dim CurrentBackgroundProperties As UShort = Response.TileinfoAccessor.BackgroundTileProp(currentBackground)

                ' Every distinct background tile is recorded, whatever its properties; the count
                ' feeds the tile memory score after the scan.
                If Not TilesWithUnknownProps(0).Contains(currentBackground) Then TilesWithUnknownProps(0).Add(currentBackground)

                Dim BackgroundAnimationTime As Byte = BackgroundAnimHelper.AnimTime(CurrentBackgroundProperties)
                Dim BackgroundAnimationOffset As SByte = BackgroundAnimHelper.AnimOffset(CurrentBackgroundProperties)

                ' An animation time of zero means the tile does not animate.
                If Not BackgroundAnimationTime = 0 Then
                    AnimatedTiles(x - 1, y - 1, 0) = currentBackground
                    If Not AnimationGroups(0).Contains(currentBackground) Then
                        AnimationGroups(0).Add(currentBackground)
                    End If
                End If

                Dim currentForeground As UShort = Level.Data(x - 1, y - 1, 1)
                Dim CurrentForegroundProperties As UInt64 = Response.TileinfoAccessor.ForegroundTileProp(currentForeground)

                ' Distinct foreground tiles are collected the same way and count fully in the tile
                ' memory score.
                If Not TilesWithUnknownProps(1).Contains(currentForeground) Then TilesWithUnknownProps(1).Add(currentForeground)

                Dim ForegroundAnimationTime As Byte = TileinfoHelper.AnimTime(CurrentForegroundProperties)
                Dim ForegroundAnimationOffset As SByte = TileinfoHelper.AnimOffset(CurrentForegroundProperties)

                If Not ForegroundAnimationTime = 0 Then
                    AnimatedTiles(x - 1, y - 1, 1) = currentForeground
                    If Not AnimationGroups(1).Contains(currentForeground) Then
                        AnimationGroups(1).Add(currentForeground)
                    End If
                End If

                'report animation override if both animated tiles have non-zero offsets
                If BackgroundAnimationTime > 0 And ForegroundAnimationTime > 0 And _
                BackgroundAnimationOffset <> 0 And ForegroundAnimationOffset <> 0 Then
                    ' Only reported when both layers have a nonzero animation time and a nonzero
                    ' offset.
                    WarningAddWithLocation(warnings, "Background and foreground both animate at " & MouseCoordinate(x, y), x, y)
                End If

                Dim infoplaneValue As UShort = Level.Data(x - 1, y - 1, 2)

                ' Both bounds are exclusive: zero and values at or above DefaultIconInfoplane are
                ' not counted.
                If infoplaneValue < DefaultIconInfoplane And infoplaneValue > 0 Then InfoplaneIconCount += 1

                'report animation overlap issue if infoplane icon type is specified
                If (BackgroundAnimationTime > 0 And BackgroundAnimationOffset <> 0 Or ForegroundAnimationTime > 0 And ForegroundAnimationOffset <> 0) And infoplaneValue > 0 Then
                    WarningAddWithLocation(warnings, "Infoplane value over animating tile at " & MouseCoordinate(x, y), x, y)
                End If

                'unlinked door pointer tallies
                Dim foregroundInfo As GalaxyTileProps = TileinfoHelper.SpecialEffect(CurrentForegroundProperties)

                ' A door with an infoplane value of zero has no link; its 1-based position is kept
                ' for reporting after the scan, and the counter stops at UShort.MaxValue.
                If foregroundInfo = GalaxyTileProps.Door And infoplaneValue = 0 Then
                    If UnknownDoorCount < UShort.MaxValue Then UnknownDoorCount += 1
                    UnlinkedDoorPointers.Add(New Point(x, y))
                End If

                ' Tiles in the special-effect range from KeycardDoor to MetalDoor take their
                ' infoplane value as a target pointer.
                If foregroundInfo >= GalaxyTileProps.KeycardDoor And foregroundInfo <= GalaxyTileProps.MetalDoor Then
                    ' The high byte is the target column and the low byte the row; for example,
                    ' 773 gives column 3 and row 5.
                    Dim coords As New Point(infoplaneValue \ 256, infoplaneValue Mod 256)

                    'check for pointers to out-of-level tiles
                    If coords.X < Level.Width And coords.Y < Level.Height Then

                        ' The target and the two tiles below it must all be inside the level, and
                        ' each must have a nonzero animation offset and zero animation time; the
                        ' first tile that fails clears the flag.
                        Dim MemoryCrashExtends As Boolean = True

                        For i = 0 To 2

                            ' A target on one of the last two rows fails because the three-tile
                            ' column would run past the bottom of the level.
                            If Not i + coords.Y < Level.Height Then
                                MemoryCrashExtends = False
                                Exit For
                            End If

                            Dim v As UInt16 = Level.Data(coords.X, coords.Y + i, 1)
                            Dim t As UInt64 = Response.TileinfoAccessor.ForegroundTileProp(v)

                            If TileinfoHelper.AnimOffset(t) = 0 Or TileinfoHelper.AnimTime(t) <> 0 Then
                                MemoryCrashExtends = False
                                Exit For
                            End If
                        Next

                        If Not MemoryCrashExtends Then
                            WarningAddWithLocation(errors, "Gem holder has invalid pointer at " & MouseCoordinate(x, y), x, y)
                        End If

                    Else
                        WarningAddWithLocation(errors, "Gem holder has out-of-level pointer at " & MouseCoordinate(x, y), x, y)
                    End If

                End If

                'switch tile checks
                Dim IsForegroundSwitch As Boolean = foregroundInfo = GalaxyTileProps.ForegroundSwitch
                Dim IsInfoplaneSwitch As Boolean = foregroundInfo = GalaxyTileProps.InfoplaneSwitchInvisible Or _
                foregroundInfo = GalaxyTileProps.InfoplaneSwitchVisible
                ' The value 33 in either the top or bottom property marks a bank switch; bank
                ' switches only get the null-pointer and out-of-level checks, not the layer tests.
                Dim IsBankSwitch As Boolean = TileinfoHelper.TopProperty(CurrentForegroundProperties) = 33 Or _
                TileinfoHelper.BottomProperty(CurrentForegroundProperties) = 33

                If IsForegroundSwitch Or IsInfoplaneSwitch Or IsBankSwitch Then

                    ' Switch pointers are decoded the same way as door pointers: the high byte is
                    ' the column and the low byte the row.
                    Dim coords As New Point(infoplaneValue \ 256, infoplaneValue Mod 256)

                    'check for null pointers (regardless of switch type)
                    If coords.X = 0 Or coords.Y = 0 Then
                        WarningAddWithLocation(warnings, "Switch has null pointer at " & MouseCoordinate(x, y), x, y)
                    End If

                    If coords.X >= Level.Width Or coords.Y >= Level.Height Then 'targeted tile is outside the level
                        WarningAddWithLocation(errors, "Switch has out-of-level pointer at " & MouseCoordinate(x, y), x, y)
                    ElseIf IsInfoplaneSwitch Or IsForegroundSwitch Then 'layer tests

                        Dim QueriedTile As UInt16 = Level.Data(coords.X, coords.Y, 1)
                        Dim QueriedTileProperties As UInt64 = Response.TileinfoAccessor.ForegroundTileProp(QueriedTile)

                        ' A target counts as animatable when it has a nonzero offset and zero
                        ' animation time, which is the same rule the gem holder check uses.
                        Dim IsAnimated As Boolean = Not TileinfoHelper.AnimOffset(QueriedTileProperties) = 0 And _
                        TileinfoHelper.AnimTime(QueriedTileProperties) = 0

                        ' Infoplane switches are expected to point at tiles that are not
                        ' animatable, and foreground switches at tiles that are.
                        If IsAnimated And IsInfoplaneSwitch Then
                            WarningAddWithLocation(warnings, "Infoplane switch points to animatable tile at " & MouseCoordinate(x, y), x, y)
                        ElseIf IsForegroundSwitch And Not IsAnimated Then
                            WarningAddWithLocation(warnings, "Foreground switch points to non-animatable tile at " & MouseCoordinate(x, y), x, y)
                        End If

                    End If

                End If

                'check sprites if the infoplane inspector config is available
                If Not Help.Config(Response).InfoplaneInspector Is Nothing Then

                    Dim Entry = Help.Config(Response).InfoplaneInspector.GetEntry(infoplaneValue)

                    If Not Entry Is Nothing Then

                        'create a warning for multiple keens unless a suppression flag is specified or a previous warning has been given
                        If Entry.Data.IsKeen Then
                            ' The Multiple Keens warning is given once, at the position of the
                            ' second Keen found in row-major order, unless the config allows
                            ' several.
                            If KeenPresent And Not Help.Config(Response).InfoplaneInspector.AllowMultipleKeens And Not MultipleKeensReported Then
                                WarningAddWithLocation(warnings, "Multiple Keens are present", x, y)
                                MultipleKeensReported = True
                            End If
                            KeenPresent = True
                        End If

                        'suppress unusual sprite warnings if the config ignores the world map (but never suppress always-crashing sprite errors)
                        Dim Suppress As Boolean = Help.Config(Response).InfoplaneInspector.IgnoreWorldmap

                        ' A sprite that is invalid both in levels and on the map is always an
                        ' error, even when IgnoreWorldmap is set.
                        If Entry.Data.InvalidInLevel And Entry.Data.InvalidOnMap Then
                            WarningAddWithLocation(errors, "Sprite always crashes at " & MouseCoordinate(x, y), x, y)
                        ElseIf Suppress = False And Entry.Data.InvalidInLevel And Response.CurLevelID > 0 Then
                            WarningAddWithLocation(warnings, "Sprite is unusual in level at " & MouseCoordinate(x, y), x, y)
                        ElseIf Suppress = False And Entry.Data.InvalidOnMap And Response.CurLevelID = 0 Then
                            WarningAddWithLocation(warnings, "Sprite is unusual on map at " & MouseCoordinate(x, y), x, y)
                        End If

                        ' Divider rows and columns are stored 0-based, which matches the indexes
                        ' the density test compares them against.
                        If Entry.Data.IsHorizontalScroll Then
                            If Not HorizontalDividers.Contains(y - 1) Then HorizontalDividers.Add(y - 1)
                        End If

                        If Entry.Data.IsVerticalScroll Then
                            If Not VerticalDividers.Contains(x - 1) Then VerticalDividers.Add(x - 1)
                        End If

                        'tally the sprite size
                        AddSpriteCost(Entry.Data.DifficultySplit, Entry.Data.SplitDiffLE, Entry.Data.SpriteCost)

                    End If

                End If

            Next
        Next

        'report the infoplane icon tally
        WarningAddWithoutLocation(infos, "Infoplane icon tally: " & CStr(InfoplaneIconCount))

        'err if doors are valid but not linked
        If UnknownDoorCount > 20 Then
            WarningAddWithoutLocation(warnings, "Many unlinked doors are present")
        Else
            For Each ChunkCoordinates In UnlinkedDoorPointers
                WarningAddWithLocation(warnings, "Door has null pointer at " & MouseCoordinate(ChunkCoordinates.X, ChunkCoordinates.Y), _
                ChunkCoordinates.X, ChunkCoordinates.Y)
            Next
        End If

        'report a missing keen only if the config is available
        If Not Help.Config(Response).InfoplaneInspector Is Nothing And Not KeenPresent Then
            WarningAddWithoutLocation(warnings, "Keen is not present")
        End If

        'report the use of multiple pseudolevels
        If HorizontalDividers.Count > 4 Then
            WarningAddWithoutLocation(errors, "More than 4 horizontal pseudolevel dividers are present")
        End If

        If VerticalDividers.Count > 3 Then
            WarningAddWithoutLocation(errors, "More than 3 vertical pseudolevel dividers are present")
        End If

        'flag difficulties whose sprite memory tally is too high
        Dim LateSpriteArray(1, 2) As Boolean

        ' Row 0 flags tallies of 110 or more, which go to the errors list. Row 1 flags tallies
        ' from 85 up to just under 110, which go to the warnings list. Each difficulty lands in at
        ' most one row.
        For Dif As Integer = 0 To 2

            If SpriteMemoryTally(Dif) >= 110 Then
                LateSpriteArray(0, Dif) = True
            ElseIf SpriteMemoryTally(Dif) >= 85 Then
                LateSpriteArray(1, Dif) = True
            End If
        Next

        ' The trailing spaces separate the names when they are joined; for example, easy and hard
        ' flagged in the same row give "{ easy hard }".
        Dim DifficultyNames As String() = {"easy ", "normal ", "hard "}

        For i = 0 To 1

            Dim AreLateSpritesPresent As Boolean = False

            Dim ListOfDifficulties As String = "{ "

            For Dif As Integer = 0 To 2
                If LateSpriteArray(i, Dif) Then
                    AreLateSpritesPresent = True
                    ListOfDifficulties &= DifficultyNames(Dif)
                End If
            Next

            If AreLateSpritesPresent Then
                WarningAddWithoutLocation(If(i = 0, errors, warnings), If(i = 0, "Too many sprites present on ", "High quantity of sprites present on ") & _
                ListOfDifficulties & "}")
            End If

        Next

        'report the highest sprite memory usage score
        WarningAddWithoutLocation(infos, "Sprite memory usage score: " & CStr(SpriteMemoryTally.Max))

        'tile memory usage score
        Dim TileMemoryTally As Decimal = (TilesWithUnknownProps(0).Count * 0.8) + TilesWithUnknownProps(1).Count
        If TileMemoryTally > 750 Then
            WarningAddWithoutLocation(errors, "Too many unique tiles are present")
        ElseIf TileMemoryTally > 700 Then
            WarningAddWithoutLocation(warnings, "High quantities of unique tiles are present")
        End If
        WarningAddWithoutLocation(infos, "Tile memory usage score: " & CStr(TileMemoryTally))

        'total the animated tile types
        Dim AnimationGroupTotal As Integer = AnimationGroups(0).Count + AnimationGroups(1).Count
        If AnimationGroupTotal > 65 Then
            WarningAddWithoutLocation(errors, "Too many unique animating tiles are present")
        ElseIf AnimationGroupTotal > 50 Then
            WarningAddWithoutLocation(warnings, "Many types of animating tiles are present")
        End If
        WarningAddWithoutLocation(infos, "Animated tile type total: " & CStr(AnimationGroupTotal))


        'animation density test
        Dim LookForLowLevelCrash As Boolean = Not levelSizeError

        Dim ceilingAnimationError As Boolean
        Dim ceilingAnimationWarning As Boolean

        ' Slides a window of 21 columns by 14 rows over every possible top-left corner, 1-based,
        ' and counts animating cells across both layers.
        If LookForLowLevelCrash Then
            For TopCornerY As Integer = 1 To Level.Height - 13
                For TopCornerX As Integer = 1 To Level.Width - 20
                    'count the number of animations within 21 by 14 tiles
                    Dim AnimationCount As Integer = 0

                    For y As Integer = 0 To 13
                        ' A horizontal divider row stops the window's remaining rows, and a
                        ' vertical divider column stops the rest of the current row, so a window
                        ' never counts past a pseudolevel boundary.
                        If HorizontalDividers.Contains(TopCornerY + y - 1) Then Exit For
                        For x As Integer = 0 To 20
                            If VerticalDividers.Contains(TopCornerX + x - 1) Then Exit For
                            For layer As Integer = 0 To 1
                                Dim CurrentUnit As UShort = AnimatedTiles(TopCornerX + x - 1, TopCornerY + y - 1, layer)
                                If Not CurrentUnit = 0 Then AnimationCount += 1
                            Next
                        Next
                    Next

                    ' The first window with more than 90 animating cells is reported as an error
                    ' and ends the whole scan. More than 80 gives at most one warning. The
                    ' location is placed near the window's middle, at the 0-based corner plus 10
                    ' columns and 7 rows.
                    If AnimationCount > 90 Then
                        WarningAddWithLocation(errors, String.Format("Too many tiles ({0}) animate in [", AnimationCount) & _
                        MouseCoordinate(TopCornerX, TopCornerY) & ", " & MouseCoordinate(TopCornerX + 20, TopCornerY + 13) & "]", _
                        TopCornerX + 11, TopCornerY + 8)
                        ceilingAnimationError = True
                        Exit For
                    ElseIf AnimationCount > 80 And Not ceilingAnimationWarning Then
                        WarningAddWithLocation(warnings, String.Format("Many tiles ({0}) animate in [", AnimationCount) & _
                        MouseCoordinate(TopCornerX, TopCornerY) & ", " & MouseCoordinate(TopCornerX + 20, TopCornerY + 13) & "]", _
                        TopCornerX + 11, TopCornerY + 8)
                        ceilingAnimationWarning = True
                    End If

                Next

                ' Leaves the outer loop as well, so only one density error is reported.
                If ceilingAnimationError Then Exit For

            Next
        End If

        Dim WarningsFound As Boolean = warnings.Count > 0
        Dim ErrorsFound As Boolean = errors.Count > 0

        If WarningsFound Or ErrorsFound Or infos.Count > 0 Then
            ' The results form gets all three lists and the level before it is shown modally.
            InspectorResults.Errors = errors
            InspectorResults.Warnings = warnings
            InspectorResults.Infos = infos
            InspectorResults.Level = Level
            InspectorResults.ShowDialog()
        Else
            MsgBox("The inspection is complete. No issues were detected.", MsgBoxStyle.Information)
        End If

        ' Ends the tool once the inspection is finished, so it runs once per activation.
        Response.CancelTool(False, True)

    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Level Inspector"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As ToolShortcutKeys
        Get
            ' Uses the L key with the first modifier flag set; ShortcutText must be kept in step
            ' with this by hand.
            Return New ToolShortcutKeys(Keys.L, True, False, False)
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "Ctrl+L"
        End Get
    End Property
End Class
