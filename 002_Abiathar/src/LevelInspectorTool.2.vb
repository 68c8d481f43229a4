' Runs a one-shot check of the open level when the tool starts, then shows the findings. StartUse
' walks every tile once, reading the background, foreground and infoplane values, and adds notices
' to three lists: errors, warnings and infos. During that walk it fills tallies of distinct tile
' IDs, animating cells, divider rows and columns, and sprite cost per difficulty. Later passes in
' the same method turn those tallies into summary notices and a sliding-window check of animation
' density. The lists then go to the InspectorResults form, and the tool cancels itself; clicks in
' the level do nothing.
Imports FMod.GalaxyTileProps
Imports Abiathar.Interop
Imports Abiathar.Interop.ToolShortcutKeys

Public Class LevelInspectorTool

    Inherits StandardAbiatharLevelTool

    Public Sub New()
        MyBase.New(False, False, False, False, False)
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolInspectLevel
        End Get
    End Property

    Public Overrides ReadOnly Property CanBeDefault As Boolean
        Get
            ' Returning False keeps this tool from being the default, since all its work happens
            ' inside StartUse, which cancels the tool when it finishes.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Clicks are ignored because the whole inspection runs once in StartUse.
    ''' </summary>
    Public Overrides Sub InLevelClick(ByVal X As UShort, ByVal Y As UShort, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        'no-op
    End Sub

    Public Overrides Sub StartUse(Level As IAbiatharLevelWrapper, Response As IAbiatharState)

        ' Notices are appended in the order they are found, which is row by row for the located
        ' ones. The lists go unchanged to the results form.
        Dim Warnings As New List(Of InspectionNotice)
        Dim Errors As New List(Of InspectionNotice)
        Dim Infos As New List(Of InspectionNotice)
        'do size checks
        Dim AddWarning As Action(Of List(Of InspectionNotice), String) = _
            Sub(List, Text) List.Add(New InspectionNotice With {.Text = Text})
        ' Callers pass the 1-based loop coordinates and the stored Location is 0-based, so X=1,
        ' Y=1 becomes Point(0, 0). AddWarning, despite its name, adds an unlocated notice to
        ' whichever list it is given.
        Dim AddLocatedNotice As Action(Of List(Of InspectionNotice), String, Integer, Integer) = _
            Sub(List, Text, X, Y) List.Add(New InspectionNotice With {.Text = Text, .Location = New Point(X - 1, Y - 1)})
        ' BadSize marks a level too small for the later 21x14 window scan and skips that scan.
        ' DemoSize suppresses the area check, because an oversize dimension has already been
        ' reported.
        Dim BadSize, DemoSize As Boolean
        If Level.Width < 24 Then
            AddWarning(Warnings, "Level's width is less than 24")
            BadSize = True
        End If
        If Level.Height < 17 Then
            AddWarning(Warnings, "Level's height is less than 17")
            BadSize = True
        End If
        If Level.Width > 255 Then
            AddWarning(Warnings, "Level's width is greater than 255")
            DemoSize = True
        End If
        If Level.Height > 200 Then
            ' A height above 200 is filed under Errors, and a height from 128 to 200 only as a
            ' warning.
            AddWarning(Errors, "Level's height is greater than 200")
            DemoSize = True
        ElseIf Level.Height > 127 Then
            AddWarning(Warnings, "Level's height is greater than 127")
        End If
        ' For example, 100 x 101 = 10100 tiles gives a warning, but only when neither the width
        ' nor the height was already flagged as oversize.
        If Not DemoSize AndAlso Level.Width * Level.Height > 10000 Then
            AddWarning(Warnings, "Level's area is greater than 10000 tiles")
        End If

        'Check whether sprite difficulty splits are satisfied
        Dim EachSpriteSplits(2) As Decimal
        ' Keen records whether any infoplane entry flagged as Keen was seen. It is read both
        ' during the scan, to detect duplicates, and afterwards.
        Dim Keen As Boolean = False
        ' Divider positions are stored as 0-based rows and columns without duplicates. Their
        ' counts are capped later, and they cut the animation window short.
        Dim CheckHorizontalDividerPos As New List(Of UInt16)
        Dim CheckVerticalDividerPos As New List(Of UInt16)
        Dim CoordText As Func(Of Integer, Integer, String)
        ' CoordText takes the 1-based loop coordinates and shows them 0-based, in hex or decimal
        ' according to the mouse-over display setting.
        If Main.GeneralConfig.UseHexadecimalDisplay.MouseOverCoordinate Then
            CoordText = Function(RawX As Integer, RawY As Integer) "(" & Main.HexNum(RawX - 1, 2, True) & ", " & Main.HexNum(RawY - 1, 2, True) & ")"
        Else
            CoordText = Function(RawX As Integer, RawY As Integer) "(" & CStr(RawX - 1) & ", " & CStr(RawY - 1) & ")"
        End If
        ' EachSpriteSplits holds one cost total per difficulty, ordered easy, normal, hard. With
        ' LessThan set, a cost lands on its split and every easier slot: split 1 adds to slots 1
        ' and 0. Otherwise it lands on its split and every harder slot, so split 1 adds to slots 1
        ' and 2. DiffSplit is expected to be in 0..2.
        Dim AddSpriteCount As Action(Of Byte, Boolean, Decimal) = _
            Sub(DiffSplit, LessThan, Count)
                If LessThan Then
                    For I As Integer = DiffSplit To 0 Step -1
                        EachSpriteSplits(I) += Count
                    Next
                Else
                    For I As Integer = DiffSplit To 2
                        EachSpriteSplits(I) += Count
                    Next
                End If
            End Sub

        'Look for animating tiles and infoplane stuff
        Dim CrossProcessAnimTiles(Level.Width - 1, Level.Height - 1, 1) As UInt16
        ' Index 0 is the background layer and index 1 the foreground. CrossProcessAnimTiles,
        ' declared just above, holds a tile's ID only at cells where that layer animates and zero
        ' elsewhere. The window scan counts its nonzero entries.
        Dim AnimTilePropTypesByLayer As List(Of UInt16)() = {New List(Of UInt16)(), _
                                                             New List(Of UInt16)()}
        Dim UniqTilesByLayer As List(Of UInt16)() = {New List(Of UInt16)(), _
                                                     New List(Of UInt16)()}
        ' The increment stops at UInt16.MaxValue so it never overflows. Only the comparison
        ' against 20 uses the count.
        Dim NonAnimgCount As UInt16
        Dim NonAnimgPoints As New List(Of Drawing.Point)
        Dim HasWarnedAboutMultKeens As Boolean = False
        Dim InfoPlaneTileCount As Integer = 0
        ' Only infoplane values from 1 up to one below this bound are counted in the icon tally.
        Dim MinAnimplaneValue As Integer = Main.LastKnownInfoplane
        ' The loops run 1-based, so every array access subtracts 1. The 1-based values are what
        ' CoordText and AddLocatedNotice expect.
        For Y As Integer = 1 To Level.Height
            For X As Integer = 1 To Level.Width
                'Check for any animating background tiles
                Dim CurTileIDBG As UInt16 = Level.Data(X - 1, Y - 1, 0)
                Dim CurTilePropBG As UInt16 = Response.TileinfoAccessor.BackgroundTileProp(CurTileIDBG)
                If Not UniqTilesByLayer(0).Contains(CurTileIDBG) Then UniqTilesByLayer(0).Add(CurTileIDBG)
                Dim AnimTimeBG As Byte = BackgroundAnimHelper.AnimTime(CurTilePropBG)
                Dim AnimOffsetBG As SByte = BackgroundAnimHelper.AnimOffset(CurTilePropBG)
                If AnimTimeBG <> 0 Then
                    CrossProcessAnimTiles(X - 1, Y - 1, 0) = CurTileIDBG
                    If Not AnimTilePropTypesByLayer(0).Contains(CurTileIDBG) Then AnimTilePropTypesByLayer(0).Add(CurTileIDBG)
                End If

                'Check for any animating foreground tiles
                Dim CurTileIDFG As UInt16 = Level.Data(X - 1, Y - 1, 1)
                Dim CurTilePropFG As ULong = Response.TileinfoAccessor.ForegroundTileProp(CurTileIDFG)
                If Not UniqTilesByLayer(1).Contains(CurTileIDFG) Then UniqTilesByLayer(1).Add(CurTileIDFG)
                Dim AnimTimeFG As Byte = TileinfoHelper.AnimTime(CurTilePropFG)
                Dim AnimOffsetFG As SByte = TileinfoHelper.AnimOffset(CurTilePropFG)
                If AnimTimeFG <> 0 Then
                    CrossProcessAnimTiles(X - 1, Y - 1, 1) = CurTileIDFG
                    If Not AnimTilePropTypesByLayer(1).Contains(CurTileIDFG) Then AnimTilePropTypesByLayer(1).Add(CurTileIDFG)
                End If

                ' A cell is reported only when both layers have a nonzero animation time and a
                ' nonzero offset.
                If AnimTimeBG > 0 And AnimTimeFG > 0 And AnimOffsetBG <> 0 And AnimOffsetFG <> 0 Then
                    AddLocatedNotice(Warnings, "Background and foreground both animate at " & CoordText(X, Y), X, Y)
                End If

                'Check IP value
                Dim CurIP As UInt16 = Level.Data(X - 1, Y - 1, 2)

                'Check IP showcountness
                If CurIP < MinAnimplaneValue And CurIP > 0 Then InfoPlaneTileCount += 1

                'Check for animating with IP
                If (AnimTimeBG > 0 And AnimOffsetBG <> 0 Or AnimTimeFG > 0 And AnimOffsetFG <> 0) And CurIP > 0 Then
                    ' Reached when either layer has a nonzero animation time and offset and the
                    ' infoplane value is nonzero. And binds tighter than Or in that condition.
                    AddLocatedNotice(Warnings, "Infoplane value over animating tile at " & CoordText(X, Y), X, Y)
                End If

                'Check for any missing or out of bounds special effects (implies animating tile flagged as SE)
                Dim SE As FMod.GalaxyTileProps = TileinfoHelper.SpecialEffect(CurTilePropFG)
                ' A door-move special effect with an infoplane value of zero counts as an unlinked
                ' door. Its 1-based point is kept for the summary after the scan.
                If SE = GalaxyTileProps.GTP_XY_Door_Move And CurIP = 0 Then
                    If NonAnimgCount < UInt16.MaxValue Then NonAnimgCount += 1US
                    NonAnimgPoints.Add(New Point(X, Y))
                End If
                If SE >= GalaxyTileProps.GTP_Clear_Message And SE <= GalaxyTileProps.GTP_Clear_Message_2 Then 'all FG tiles where IP holds a gem pointer
                    ' The infoplane value splits into high byte X and low byte Y, and both are
                    ' used directly as 0-based indexes. For example, &H0A05 points to (10, 5).
                    Dim PotentialTarget As New Point(CurIP \ 256, CurIP Mod 256)
                    If PotentialTarget.X < Level.Width AndAlso PotentialTarget.Y < Level.Height Then 'verify the ptr can be valid
                        'now go through the three tiles at the target and verify each is a gem
                        Dim GemPresent As Boolean = True
                        ' The three cells running down from the target must all be gems, meaning a
                        ' nonzero animation offset and a zero animation time. If the level is 20
                        ' rows high and the target Y is 18, I=2 reaches row 20, so the pointer is
                        ' invalid.
                        For I As Integer = 0 To 2
                            If I + PotentialTarget.Y >= Level.Height Then
                                GemPresent = False
                                Exit For
                            End If
                            Dim CurGemID As UInt16 = Level.Data(PotentialTarget.X, PotentialTarget.Y + I, 1)
                            Dim CurGemProp As ULong = Response.TileinfoAccessor.ForegroundTileProp(CurGemID)
                            If TileinfoHelper.AnimOffset(CurGemProp) = 0 Or TileinfoHelper.AnimTime(CurGemProp) <> 0 Then
                                GemPresent = False
                                Exit For
                            End If
                        Next
                        If Not GemPresent Then AddLocatedNotice(Errors, "Gem holder has invalid pointer at " & CoordText(X, Y), X, Y)
                    Else
                        AddLocatedNotice(Errors, "Gem holder has out-of-level pointer at " & CoordText(X, Y), X, Y)
                    End If
                End If


                'Check for a useful switch
                Dim IsFGBasedSwitch As Boolean = SE = GalaxyTileProps.GTP_Bridge_Switch
                Dim IsIPBasedSwitch As Boolean = SE = GalaxyTileProps.GTP_Platform_Switch_On Or SE = GalaxyTileProps.GTP_Platform_Switch_Off
                ' Any foreground tile whose top or bottom property equals 33 is treated as a
                ' generic switch. It gets the same pointer bounds checks as the named switch
                ' effects.
                Dim CanBeGenericSwitch As Boolean = TileinfoHelper.TopProperty(CurTilePropFG) = 33 Or TileinfoHelper.BottomProperty(CurTilePropFG) = 33
                If IsFGBasedSwitch Or IsIPBasedSwitch Or CanBeGenericSwitch Then
                    ' The pointer is decoded the same way as for gem holders: high byte is X and
                    ' low byte is Y.
                    Dim SwitchPointed As New Point(CurIP \ 256, CurIP Mod 256)
                    ' A zero in either half produces a warning, but the bounds check below still
                    ' runs on the same pointer.
                    If SwitchPointed.X = 0 Or SwitchPointed.Y = 0 Then
                        AddLocatedNotice(Warnings, "Switch has null pointer at " & CoordText(X, Y), X, Y)
                    End If
                    ' An out-of-level pointer is an error. A generic switch needs nothing more
                    ' than an in-level pointer, so only the named switch kinds go on to inspect
                    ' their target.
                    If SwitchPointed.X >= Level.Width Or SwitchPointed.Y >= Level.Height Then
                        AddLocatedNotice(Errors, "Switch has out-of-level pointer at " & CoordText(X, Y), X, Y)
                    ElseIf IsIPBasedSwitch Or IsFGBasedSwitch Then
                        Dim DestDoorProp As ULong = Response.TileinfoAccessor.ForegroundTileProp(Level.Data(SwitchPointed.X, SwitchPointed.Y, 1))
                        ' "Animatable" uses the same test as the gem check: a nonzero offset
                        ' together with a zero animation time.
                        Dim DestDoorPointsToAnimatable As Boolean = TileinfoHelper.AnimOffset(DestDoorProp) <> 0 _
                          And TileinfoHelper.AnimTime(DestDoorProp) = 0
                        If DestDoorPointsToAnimatable And IsIPBasedSwitch Then
                            AddLocatedNotice(Warnings, "Infoplane switch points to animatable tile at " & CoordText(X, Y), X, Y)
                        ElseIf IsFGBasedSwitch And Not DestDoorPointsToAnimatable Then
                            AddLocatedNotice(Warnings, "Foreground switch points to non-animatable tile at " & CoordText(X, Y), X, Y)
                        End If 'the generic switch just needs an ptr so no other validity check is needed
                    End If

                End If

                'Check for Keen or various config-related stuff
                If Help.Config(Response).InfoplaneInspector IsNot Nothing Then
                    ' The config entry is looked up by the raw infoplane value. Values with no
                    ' entry return Nothing and are skipped.
                    Dim IPIData As AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry = Help.Config(Response).InfoplaneInspector.GetEntry(CurIP)
                    If IPIData IsNot Nothing Then
                        If IPIData.Data.IsKeen Then
                            ' Only one warning is ever raised, and it is placed at the second Keen
                            ' found, because Keen is set only after this check.
                            If Keen And Not Help.Config(Response).InfoplaneInspector.AllowMultipleKeens And Not HasWarnedAboutMultKeens Then
                                AddLocatedNotice(Warnings, "Multiple Keens are present", X, Y)
                                HasWarnedAboutMultKeens = True
                            End If
                            Keen = True
                        End If
                        Dim DoOverworldCheck As Boolean = Not Help.Config(Response).InfoplaneInspector.IgnoreWorldmap
                        ' Being invalid in both places is always an error, even when the world map
                        ' is ignored. A CurLevelID of 0 is treated as the map and any higher ID as
                        ' a level.
                        If IPIData.Data.InvalidInLevel And IPIData.Data.InvalidOnMap Then
                            AddLocatedNotice(Errors, "Sprite always crashes at " & CoordText(X, Y), X, Y)
                        ElseIf DoOverworldCheck And IPIData.Data.InvalidInLevel And Response.CurLevelID > 0 Then
                            AddLocatedNotice(Warnings, "Sprite is unusual in level at " & CoordText(X, Y), X, Y)
                        ElseIf DoOverworldCheck And IPIData.Data.InvalidOnMap And Response.CurLevelID = 0 Then
                            AddLocatedNotice(Warnings, "Sprite is unusual on map at " & CoordText(X, Y), X, Y)
                        End If

                        ' Rows are stored 0-based, so the window scan can compare them against its
                        ' own 0-based indexes.
                        If IPIData.Data.IsHorizontalScroll And Not CheckHorizontalDividerPos.Contains(CUShort(Y - 1)) Then
                            CheckHorizontalDividerPos.Add(CUShort(Y - 1))
                        End If

                        If IPIData.Data.IsVerticalScroll And Not CheckVerticalDividerPos.Contains(CUShort(X - 1)) Then
                            CheckVerticalDividerPos.Add(CUShort(X - 1))
                        End If

                        ' Each sprite's cost goes into the difficulty slots chosen by its split
                        ' and direction.
                        AddSpriteCount(CByte(IPIData.Data.DifficultySplit), IPIData.Data.SplitDiffLE, CDec(IPIData.Data.SpriteCost))
                    End If
                End If
            Next
        Next

        AddWarning(Infos, "Infoplane icon tally: " & CStr(InfoPlaneTileCount))

        ' More than 20 unlinked doors give a single summary warning instead of one located warning
        ' per door.
        If NonAnimgCount > 20 Then
            AddWarning(Warnings, "Many unlinked doors are present")
        Else
            For Each Pt In NonAnimgPoints
                AddLocatedNotice(Warnings, "Door has null pointer at " & CoordText(Pt.X, Pt.Y), Pt.X, Pt.Y)
            Next
        End If

        If Help.Config(Response).InfoplaneInspector IsNot Nothing And Keen = False Then AddWarning(Warnings, "Keen is not present")

        If CheckHorizontalDividerPos.Count > 4 Then AddWarning(Errors, "More than 4 horizontal pseudolevel dividers are present") 'only 4 divider types
        If CheckVerticalDividerPos.Count > 3 Then AddWarning(Errors, "More than 3 vertical pseudolevel dividers are present") '3 divider types only

        'tally the results of sprite checking
        Dim BooleanArray(1, 2) As Boolean
        ' A slot at 110 or more becomes an error, and a slot from 85 up to below 110 becomes a
        ' warning. For example, totals {120, 90, 40} give an error for "{ easy }" and a warning
        ' for "{ normal }".
        For I = 0 To 2
            If EachSpriteSplits(I) >= 110 Then
                BooleanArray(0, I) = True
            ElseIf EachSpriteSplits(I) >= 85 Then
                BooleanArray(1, I) = True
            End If
        Next
        Dim Levels = {"easy ", "normal ", "hard "}
        ' Row 0 of BooleanArray collects error difficulties and row 1 warning difficulties. Each
        ' matching name, with its trailing space, is joined into a single notice.
        For X As Integer = 0 To 1
            Dim HasBool As Boolean = False
            Dim BoolJoin As String = "{ "
            For Y As Integer = 0 To 2
                If BooleanArray(X, Y) Then
                    HasBool = True
                    BoolJoin &= Levels(Y)
                End If
            Next
            If HasBool Then
                If X = 0 Then AddWarning(Errors, "Too many sprites present on " & BoolJoin & "}") _
                Else AddWarning(Warnings, "High quantity of sprites present on " & BoolJoin & "}")
            End If
        Next

        ' The reported score is the largest of the three difficulty totals.
        AddWarning(Infos, "Sprite memory usage score: " & CStr(EachSpriteSplits.Max))

        ' Distinct background tiles weigh 0.8 each and foreground tiles 1 each. For example, 500
        ' background and 320 foreground tiles give 400 + 320 = 720, which triggers the warning.
        Dim UniqueTileValue As Decimal = UniqTilesByLayer(0).Count * 0.8 + UniqTilesByLayer(1).Count

        If UniqueTileValue > 750 Then
            AddWarning(Errors, "Too many unique tiles are present")
        ElseIf UniqueTileValue > 700 Then
            AddWarning(Warnings, "High quantities of unique tiles are present")
        End If

        AddWarning(Infos, "Tile memory usage score: " & CStr(UniqueTileValue))

        ' The same tile ID animating on both layers counts once per layer.
        Dim AnimCount As Integer = AnimTilePropTypesByLayer(0).Count + AnimTilePropTypesByLayer(1).Count
        If AnimCount > 65 Then
            AddWarning(Errors, "Too many unique animating tiles are present")
        ElseIf AnimCount > 50 Then
            AddWarning(Warnings, "Many types of animating tiles are present")
        End If
        AddWarning(Infos, "Animated tile type total: " & CStr(AnimCount))

        'next check for animcount clusters by moving a 21 * 14 "window" over the level
        'and tallying animtiles in it at each point of the level
        Dim AnimPoolsFound As Boolean = False
        Dim VeryManyAnimsFound As Boolean = False
        ' The window covers 21 columns by 14 rows starting at (X, Y). With a height of 17, Y runs
        ' from 1 to 4, so the last window ends on row 17.
        If Not BadSize Then
            For Y As Integer = 1 To Level.Height - 13
                For X As Integer = 1 To Level.Width - 20
                    Dim WindowAnimCount As Integer = 0
                    For Y2 As Integer = 0 To 13
                        ' Reaching a divider row stops counting the remaining rows of that window,
                        ' and the divider row itself is not counted. A divider column ends the
                        ' current row the same way.
                        If CheckHorizontalDividerPos.Contains(CUShort(Y + Y2 - 1)) Then Exit For
                        For X2 As Integer = 0 To 20
                            If CheckVerticalDividerPos.Contains(CUShort(X + X2 - 1)) Then Exit For
                            For X3 As Integer = 0 To 1
                                If CrossProcessAnimTiles(X + X2 - 1, Y + Y2 - 1, X3) <> 0 Then WindowAnimCount += 1
                            Next
                        Next
                    Next
                    ' The first window over 90 is reported and the whole scan stops, through this
                    ' Exit For and the one after the inner loop. Only the first window over 80
                    ' gives a warning.
                    If WindowAnimCount > 90 Then
                        ' The marker position is X+11, Y+8. After AddLocatedNotice subtracts 1 it
                        ' falls inside the window, near its middle.
                        AddLocatedNotice(Errors, String.Format("Too many tiles ({0}) animate in [", WindowAnimCount) & CoordText(X, Y) & ", " & CoordText(X + 20, Y + 13) & "]", X + 11, Y + 8)
                        VeryManyAnimsFound = True
                        Exit For
                    ElseIf WindowAnimCount > 80 And Not AnimPoolsFound Then
                        AddLocatedNotice(Warnings, String.Format("Many tiles ({0}) animate in [", WindowAnimCount) & CoordText(X, Y) & ", " & CoordText(X + 20, Y + 13) & "]", X + 11, Y + 8)
                        AnimPoolsFound = True
                    End If
                Next
                If VeryManyAnimsFound Then Exit For
            Next
        End If

        Dim HasWarning As Boolean = Warnings.Count > 0
        Dim HasError As Boolean = Errors.Count > 0

        If HasWarning Or HasError Or Infos.Count > 0 Then
            ' All three lists and the level are set on the form before ShowDialog, which blocks
            ' until the form is closed.
            My.Forms.InspectorResults.Errors = Errors
            My.Forms.InspectorResults.Warnings = Warnings
            My.Forms.InspectorResults.Infos = Infos
            My.Forms.InspectorResults.Level = Level
            My.Forms.InspectorResults.ShowDialog()
        Else
            MsgBox("The inspection is complete. No issues were detected.", MsgBoxStyle.Information)
        End If

        ' This call runs after the dialog or message box has closed, so the tool ends once the
        ' results have been seen.
        Response.CancelTool(False, True) 'clean up

    End Sub


    Public Overrides ReadOnly Property Name As String
        Get
            Return "Level Inspector"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As ToolShortcutKeys
        Get
            ' The key built here is L with the first modifier flag set, and it should stay in step
            ' with the "Ctrl+L" text returned by ShortcutText.
            Return New ToolShortcutKeys(Keys.L, True, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "Ctrl+L"
        End Get
    End Property

End Class
