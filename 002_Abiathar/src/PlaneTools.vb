' Provides two level-wide analysis tools that ignore clicks and do all their work when activated.
' Each StartUse scans every cell of the level once and reports its results in a message box. It
' then calls CancelTool, so the tool ends right after one run. The inspector checks size, tile
' animation, door and gem holder pointers, sprite placement, scroll dividers, sprite cost per
' difficulty and unique tile counts, filing each finding as a fatal problem or a warning. The
' resource counter sums typed resource values from the configured sprite entries and from
' foreground tile special effects. Both read sprite data through Help.Config(Response) and tile
' properties through Response.TileinfoAccessor.
Imports Abiathar.Interop

Public Class LevelInspectorTool
    Inherits StandardAbiatharLevelTool

    Public Overrides ReadOnly Property Icon As Image
        Get
            Return My.Resources.ToolInspectLevel
        End Get
    End Property

    Public Overrides Sub InLevelClick(ByVal X As System.UInt16, ByVal Y As System.UInt16, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        'Do nothing when the click occurs
    End Sub

    Public Sub New()
        MyBase.New(False, False, False, False, False)
    End Sub

    ''' <summary>
    ''' Runs the whole inspection. FatalProblems collects findings reported as crashes and Problems
    ''' collects warnings, and the final message is built from both.
    ''' </summary>
    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        Dim Problems As New List(Of String)
        Dim FatalProblems As New List(Of String)

        ' These flags record the size results so that later checks can skip work that would be
        ' meaningless or too large.
        Dim WidthTooLarge As Boolean
        Dim HeightTooLarge As Boolean
        Dim WidthTooSmall As Boolean
        Dim HeightTooSmall As Boolean

        ' The 24 by 17 minimum matches the window size used by the animation scan further down.
        If Level.Width < 24 Then
            Problems.Add("Level's width is less than 24")
            WidthTooSmall = True
        End If
        If Level.Height < 17 Then
            Problems.Add("Level's height is less than 17")
            HeightTooSmall = True
        End If

        If Level.Width > 255 Then
            FatalProblems.Add("Level's width is greater than 255")
            WidthTooLarge = True
        End If
        If Level.Height > 255 Then
            FatalProblems.Add("Level's height is greater than 255")
            HeightTooLarge = True
        End If

        ' The area check is skipped when a dimension is already fatal. For example, 120 by 90
        ' gives 10800, so this warning is added.
        If Level.Width * Level.Height > 10000 And Not (WidthTooLarge Or HeightTooLarge) Then
            Problems.Add("Level's area is greater than 10000 tiles")
        End If

        ' Holds the summed sprite cost per difficulty, with index 0 easy, 1 normal and 2 hard, in
        ' the same order as DifficultyNames.
        Dim DifficultyCount(0 To 2) As Decimal
        Dim KeenCount As Integer = 0
        Dim VerticalDividersPresent As New List(Of UInt16)
        Dim HorizontalDividersPresent As New List(Of UInt16)

        ' The loops below are 1-based, so this converts to 0-based coordinates for messages;
        ' PointString(1, 1) gives "(0, 0)".
        Dim PointString = Function(x As Integer, y As Integer) String.Concat("(", x - 1, ", ", y - 1, ")")
        ' Adds Count to DiffSplit and every lower index when LessThan is set, otherwise to
        ' DiffSplit and every higher index up to 2. With DiffSplit 1, True touches indices 1 and
        ' 0, and False touches 1 and 2.
        Dim MultiPlace = Sub(DiffSplit As Byte, LessThan As Boolean, Count As Decimal)
                             Dim i As Integer = DiffSplit
                             If LessThan Then
                                 Do
                                     DifficultyCount(i) += Count
                                     i -= 1
                                 Loop While i >= 0
                             Else
                                 Do
                                     DifficultyCount(i) += Count
                                     If i < 3 Then i += 1
                                 Loop Until i = 3
                             End If
                         End Sub
        Dim MultiPlaceTotal = Sub(Count As Decimal)
                                  For i As Integer = 0 To 2
                                      DifficultyCount(i) += Count
                                  Next
                              End Sub

        ' Keeps the tile ID only where the background (0) or foreground (1) tile animates. Every
        ' other cell stays 0, which the animation scan treats as not animating.
        Dim Background(0 To Level.Width - 1, 0 To Level.Height - 1, 0 To 1) As UInt16
        Dim UnlinkedDoorCount As UInt16
        Dim UnlinkedDoorPos As New List(Of Point)
        ' Distinct background (0) and foreground (1) tile IDs, used for the tile score after the
        ' scan.
        Dim UniqueTiles As List(Of UInt16)() = {New List(Of UInt16), New List(Of UInt16)}

        For y As Integer = 1 To Level.Height
            For x As Integer = 1 To Level.Width
                Dim bgTile As UInt16 = Level.Data(x - 1, y - 1, 0)
                Dim bgProp As UInt16 = Response.TileinfoAccessor.BackgroundTileProp(bgTile)
                If Not UniqueTiles(0).Contains(bgTile) Then UniqueTiles(0).Add(bgTile)
                Dim bgAnim As Byte = bgProp.AnimTime
                If Not (bgAnim = 0 And bgProp.AnimTime = 0) Then
                    Background(x - 1, y - 1, 0) = bgTile
                End If

                Dim fgTile As UInt16 = Level.Data(x - 1, y - 1, 1)
                Dim fgProp As UInt64 = Response.TileinfoAccessor.ForegroundTileProp(fgTile)
                If Not UniqueTiles(1).Contains(fgTile) Then UniqueTiles(1).Add(fgTile)
                Dim fgAnim As Byte = fgProp.AnimTime
                If Not (fgAnim = 0 And fgProp.AnimTime = 0) Then
                    Background(x - 1, y - 1, 1) = fgTile
                End If
                ' A cell where both planes animate only produces a warning and does not stop the
                ' other checks.
                If bgAnim > 0 And fgAnim > 0 Then Problems.Add("Background and foreground both animate at " & PointString(x, y))

                Dim info As UInt16 = Level.Data(x - 1, y - 1, 2)
                If (bgAnim > 0 Or fgAnim > 0) And info > 0 Then Problems.Add("Infoplane value present over animating tile at " & PointString(x, y))

                Dim fgSpecial As FMod.GalaxyTileProps = fgProp.SpecialEffect
                ' A door whose infoplane value is 0 is unlinked. The count saturates at
                ' UInt16.MaxValue, but every position is still recorded.
                If fgSpecial = FMod.GalaxyTileProps.Door AndAlso info = 0 Then
                    If UnlinkedDoorCount < UInt16.MaxValue Then UnlinkedDoorCount += 1
                    UnlinkedDoorPos.Add(New Point(x, y))
                End If

                ' Special effects 7 to 10 are treated as gem holders whose infoplane value points
                ' at a target cell: high byte X, low byte Y. For example, info 773 points at (3,
                ' 5).
                If fgSpecial >= 7 AndAlso fgSpecial <= 10 Then
                    Dim pos As New Point(info \ 256, info Mod 256)
                    ' A target outside the level is fatal.
                    If pos.X < Level.Width AndAlso pos.Y < Level.Height Then
                        Dim info2 As UInt16 = Level.Data(pos.X, pos.Y, 2)
                        Dim ValidHolder As Boolean = True
                        ' The target and the two foreground tiles below it must each have a
                        ' nonzero AnimOffset and an AnimTime of 0. Running off the bottom of the
                        ' level or failing either test makes the pointer invalid.
                        For y2 As Integer = 0 To 2
                            If pos.Y + y2 >= Level.Height Then
                                ValidHolder = False
                                Exit For
                            End If
                            Dim p As UInt16 = Level.Data(pos.X, pos.Y + y2, 1)
                            Dim fgProp2 As UInt64 = Response.TileinfoAccessor.ForegroundTileProp(p)
                            If fgProp2.AnimOffset = 0 OrElse fgProp2.AnimTime <> 0 Then
                                ValidHolder = False
                                Exit For
                            End If
                        Next
                        If Not ValidHolder Then FatalProblems.Add("Gem holder has invalid pointer at " & PointString(x, y))
                    Else
                        FatalProblems.Add("Gem holder has out-of-level pointer at " & PointString(x, y))
                    End If
                End If

                ' Sprite checks run only when an infoplane inspector is configured; otherwise
                ' Sprite is Nothing for every cell.
                Dim Sprite = If(Help.Config(Response).InfoplaneInspector Is Nothing, Nothing, Help.Config(Response).InfoplaneInspector.GetEntry(info))
                If Sprite IsNot Nothing Then
                    If Sprite.Data.IsKeen Then
                        ' The warning is added once for each extra Keen, so three Keens produce it
                        ' twice unless the configuration allows multiple Keens.
                        If KeenCount > 0 And Not Help.Config(Response).InfoplaneInspector.AllowMultipleKeens Then Problems.Add("Multiple Keens are present")
                        KeenCount += 1
                    End If
                    ' CurLevelID 0 is treated as the map. InvalidInLevel is tested first, so each
                    ' cell yields at most one of the two messages.
                    If Sprite.Data.InvalidInLevel And Response.CurLevelID > 0 Then
                        FatalProblems.Add("Sprite is invalid in level at " & PointString(x, y))
                    ElseIf Sprite.Data.InvalidOnMap And Response.CurLevelID = 0 Then
                        FatalProblems.Add("Sprite is invalid on map at " & PointString(x, y))
                    End If
                    ' Divider rows and columns are stored 0-based without duplicates. They feed
                    ' the limit checks and cut off windows in the animation scan.
                    If Sprite.Data.IsHorizontalScroll AndAlso Not HorizontalDividersPresent.Contains(y - 1) Then HorizontalDividersPresent.Add(y - 1)
                    If Sprite.Data.IsVerticalScroll AndAlso Not VerticalDividersPresent.Contains(x - 1) Then VerticalDividersPresent.Add(x - 1)
                    Dim SpriteCost As Decimal = Sprite.Data.SpriteCost
                    ' The sprite's cost is spread over difficulties according to its split index
                    ' and direction.
                    MultiPlace(Sprite.Data.DifficultySplit, Sprite.Data.SplitDiffLE, SpriteCost)
                End If
            Next x
        Next y
        ' More than 20 unlinked doors collapse into one warning; otherwise each door gets its own
        ' line.
        If UnlinkedDoorCount > 20 Then
            Problems.Add("Many unlinked doors are present")
        Else
            For Each Point As Point In UnlinkedDoorPos
                Problems.Add("Door has null pointer at " & PointString(Point.X, Point.Y))
            Next
        End If

        ' A missing Keen is reported only when an inspector is configured, because without one
        ' KeenCount always stays 0.
        If Help.Config(Response).InfoplaneInspector IsNot Nothing AndAlso KeenCount < 1 Then Problems.Add("Keen is not present")
        If HorizontalDividersPresent.Count > 3 Then FatalProblems.Add("More than 3 horizontal pseudolevel dividers are present")
        If VerticalDividersPresent.Count > 3 Then FatalProblems.Add("More than 3 vertical pseudolevel dividers are present")

        ' Row 0 marks fatal difficulties and row 1 marks warnings, with one column per difficulty.
        ' A total of 100 or more is fatal; a total of 85 to 99 is a warning. For example, a hard
        ' total of 90 gives "High quantity of sprites present on { hard }".
        Dim DifficultyFlags(,) As Boolean = {{False, False, False}, {False, False, False}}
        For i As Integer = 0 To 2
            If DifficultyCount(i) >= 100 Then
                DifficultyFlags(0, i) = True
            ElseIf DifficultyCount(i) >= 85 Then
                DifficultyFlags(1, i) = True
            End If
        Next

        Dim DifficultyNames As String() = {"easy ", "normal ", "hard "}
        For Severity As Integer = 0 To 1
            Dim AnythingHere As Boolean = False
            Dim Text As String = "{ "
            For i As Integer = 0 To 2
                If DifficultyFlags(Severity, i) Then
                    AnythingHere = True
                    Text &= DifficultyNames(i)
                End If
            Next
            If AnythingHere Then
                ' Severity 0 goes to FatalProblems and severity 1 to Problems.
                IIf(Severity = 0, FatalProblems, Problems).Add(IIf(Severity = 0, "Too many sprites present on ", "High quantity of sprites present on ") & Text & "}")
            End If
        Next

        ' Background tiles weigh 0.8 each. For example, 500 background and 330 foreground tiles
        ' score 730, which is a warning.
        Dim TileScore As Decimal = UniqueTiles(0).Count * 0.8 + UniqueTiles(1).Count
        If TileScore > 750 Then
            FatalProblems.Add("Too many unique tiles are present")
        ElseIf TileScore > 700 Then
            Problems.Add("High quantities of unique tiles are present")
        End If

        ' The scan needs at least one full 24 by 17 window, so it is skipped for smaller levels.
        If Not (WidthTooSmall Or HeightTooSmall) Then
            Dim DoubleBreak As Boolean = False
            Dim AnimationMoreThan24 As Boolean = False
            ' Checks every 24 by 17 window whose 1-based top-left corner runs from (1, 1) to
            ' (Width - 23, Height - 16). A width of 30 gives 7 window positions per row.
            For y As Integer = 1 To Level.Height - 16
                For x As Integer = 1 To Level.Width - 23
                    Dim ScreenAnimTiles As Integer = 0
                    Dim ScreenAnimList As List(Of UInt16)() = {New List(Of UInt16), New List(Of UInt16)}
                    For y2 As Integer = 0 To 16
                        ' A divider ends the window early: rows stop at the first divider row, and
                        ' each row stops at its first divider column.
                        If HorizontalDividersPresent.Contains(y - 1 + y2) Then Exit For
                        For x2 As Integer = 0 To 23
                            If VerticalDividersPresent.Contains(x - 1 + x2) Then Exit For
                            For i As Integer = 0 To 1
                                Dim AnimTile As UInt16 = Background(x - 1 + x2, y - 1 + y2, i)
                                ' Counts distinct animating IDs per plane within the window, so
                                ' one ID that animates in both planes counts twice.
                                If AnimTile <> 0 And Not ScreenAnimList(i).Contains(AnimTile) Then
                                    ScreenAnimList(i).Add(AnimTile)
                                    ScreenAnimTiles += 1
                                End If
                            Next
                        Next
                    Next
                    ' More than 36 is fatal and ends the whole scan through DoubleBreak. More than
                    ' 24 warns only for the first such window.
                    If ScreenAnimTiles > 36 Then
                        FatalProblems.Add("Too many tiles animate in [" & PointString(x, y) & ", " & PointString(x + 23, y + 16) & "]")
                        DoubleBreak = True
                        Exit For
                    ElseIf ScreenAnimTiles > 24 AndAlso Not AnimationMoreThan24 Then
                        Problems.Add("Many tiles animate in [" & PointString(x, y) & ", " & PointString(x + 23, y + 16) & "]")
                        AnimationMoreThan24 = True
                    End If
                Next
                If DoubleBreak Then Exit For
            Next
        End If

        Dim HasProblems As Boolean = FatalProblems.Count > 0
        Dim HasWarnings As Boolean = Problems.Count > 0
        If HasProblems Or HasWarnings Then
            Dim MsgReply As String = "The inspection is complete." & vbNewLine & vbNewLine
            If HasProblems Then
                MsgReply &= "Problems:" & vbNewLine
                FatalProblems.ForEach(Sub(t As String) MsgReply &= "- " & t & vbNewLine)
                MsgReply &= vbNewLine
            End If
            If HasWarnings Then
                MsgReply &= "Warnings:" & vbNewLine
                Problems.ForEach(Sub(t As String) MsgReply &= "- " & t & vbNewLine)
                MsgReply &= vbNewLine
            End If
            ' A single fatal problem decides both the closing sentence and the Critical icon.
            MsgReply &= IIf(HasProblems, "Issues were detected that will cause a crash in-game.", "Issues were detected that may result in abnormal behavior in-game.")
            MsgBox(MsgReply, IIf(HasProblems, MsgBoxStyle.Critical, MsgBoxStyle.Exclamation))
        Else
            MsgBox("The inspection is complete. No issues were detected.", MsgBoxStyle.Information)
        End If
        ' Ends the tool right after the report, so each activation runs exactly one inspection.
        Response.CancelTool(False, True)
    End Sub


    Public Overrides ReadOnly Property Name As String
        Get
            Return "Level Inspector"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.L, True, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "Ctrl+L"
        End Get
    End Property

End Class

Public Class PointCounterTool
    Inherits StandardAbiatharLevelTool

    Public Overrides ReadOnly Property Icon As Image
        Get
            Return My.Resources.ToolPointCount
        End Get
    End Property

    Public Overrides Sub InLevelClick(ByVal X As UInt16, ByVal Y As UInt16, ByVal RightClick As Boolean, ByVal Response As Interop.IAbiatharState)
        'Do Nothing
    End Sub

    Public Overrides ReadOnly Property Name As String
        Get
            Return "Resource Accountant"
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            Return New Interop.ToolShortcutKeys(Keys.P, True, False, False)
        End Get
    End Property

    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "Ctrl+P"
        End Get
    End Property

    Public Sub New()
        MyBase.New(False, False, False, False, False)
    End Sub

    ''' <summary>
    ''' Totals resources for the whole level, from the infoplane sprite entry and the foreground
    ''' special effect of each cell.
    ''' </summary>
    Public Overrides Sub StartUse(ByVal Level As Interop.IAbiatharLevelWrapper, ByVal Response As Interop.IAbiatharState)
        Dim Resources As New Dictionary(Of String, Decimal)
        Dim UniqueResourcesCount As Integer = 0
        Dim ResourceObjectCount As Integer = 0
        ' Creates or adds to the total for Profile. ResourceObjectCount counts every call, so
        ' objects whose type sums to zero or less still count.
        Dim ResourceAdd = Sub(Profile As String, Value As Decimal)
                              If Resources.ContainsKey(Profile) Then
                                  Resources(Profile) += Value
                              Else
                                  Resources.Add(Profile, Value)
                              End If
                              ResourceObjectCount += 1
                          End Sub
        ' Cells with no entry or no resource list add nothing; otherwise each resource of the
        ' entry is added.
        Dim SingleCall = Sub(InfoData As AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry)
                             If InfoData Is Nothing OrElse InfoData.Resources Is Nothing Then Exit Sub
                             For Each Data In InfoData.Resources
                                 ResourceAdd(Data.ResType, Data.Value)
                             Next
                         End Sub

        For y As Integer = 1 To Level.Height
            For x As Integer = 1 To Level.Width
                Dim info As UInt16 = Level.Data(x - 1, y - 1, 2)
                Dim sprite = If(Help.Config(Response).InfoplaneInspector Is Nothing, Nothing, Help.Config(Response).InfoplaneInspector.GetEntry(info))
                SingleCall(sprite)

                Dim tile As UInt16 = Level.Data(x - 1, y - 1, 1)
                Dim special As Byte = Response.TileinfoAccessor.ForegroundTileProp(tile).SpecialEffect
                ' The foreground tile's special effect byte is the key into the resource counter
                ' configuration.
                Dim res = Help.Config(Response).ResourceCounter.GetEntry(special)
                If res IsNot Nothing Then
                    ResourceAdd(res.Data.ResType, res.Data.Value)
                End If
            Next
        Next
        Dim MsgReply As String = "The level contains the following resources: " & vbNewLine & vbNewLine
        ' Only types with a positive total are listed and counted as resource types.
        For Each Resource In Resources.Where(Function(k) k.Value > 0)
            MsgReply &= Resource.Key & ": " & Resource.Value & vbNewLine
            UniqueResourcesCount += 1
        Next
        MsgReply &= vbNewLine & "(" & UniqueResourcesCount & " resource types, " & ResourceObjectCount & " resource objects)"
        MsgBox(MsgReply, MsgBoxStyle.Information)
        Response.CancelTool(False, True)
    End Sub
End Class
