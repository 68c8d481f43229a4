' Checks an open level against size, tile, sprite and animation limits, then shows the findings in
' a message box. Problems are issues reported as crash-causing, and warnings are issues that may
' cause abnormal behavior. A shared table maps infoplane values to entries, and each entry's
' profile classifies the value as Keen, sprite or scroll block. StartUse reads the level once,
' using tile properties and that table, then runs level-wide checks on the totals and a
' sliding-window animation scan. The table and the Configured flag are shared by all instances and
' filled only on first use, so later config changes don't reach them.
Imports System.Drawing.Point

Imports FMod
Imports Abiathar.Interop

Public Class LevelInspectorTool
    Inherits StandardAbiatharLevelTool

    ''' <summary>
    ''' Maps each infoplane value to its entry, and several values may share one entry object. When
    ''' config is missing it is empty rather than Nothing, so the lookups in StartUse still work.
    ''' </summary>
    Private Shared Counters As Dictionary(Of UInt16, InfoplaneCountEntry)
    ''' <summary>
    ''' Set only after both config lists were present and fully parsed. It gates the "Keen is not
    ''' present" warning.
    ''' </summary>
    Private Shared Configured As Boolean
    ''' <summary>
    ''' Parses two comma-separated config lists. Profiles are "name:definition", and tile rules are
    ''' "tiles:profile args", where tiles are joined with "+" and may be ranges "a-b". Example: the
    ''' profile list "sp:S 2" with the rule "3-5+9:sp D&lt;1" maps values 3, 4, 5 and 9 to one
    ''' sprite entry with an average of 2 children and split D&lt;1.
    ''' </summary>
    Shared Sub InitializeCounters(ByVal Config As Xml.XmlDocument)
        ' Created before the config check, so an empty config still leaves a usable, empty table.
        Counters = New Dictionary(Of UInt16, InfoplaneCountEntry)
        Dim Configs = ConfigHelper.GetOrCreateElement(Config, "Core/InfoplaneInspector/Tiles", "")
        Dim Profiles As Dictionary(Of String, InfoplaneCountProfile) = New Dictionary(Of String, InfoplaneCountProfile)
        Dim Loop1 = ConfigHelper.GetOrCreateElement(Config, "Core/InfoplaneInspector/Profiles", "")
        ' Both lists must be non-empty; otherwise nothing is parsed and Configured stays False.
        If Loop1 <> "" And Configs <> "" Then
            For Each DefString As String In Split(Loop1, ",")
                'Build profile
                Dim Building As String() = Split(DefString, ":", 2)
                ' A repeated profile name makes Dictionary.Add throw, and a definition without a
                ' colon has no Building(1).
                Profiles.Add(Building(0), New InfoplaneCountProfile(Building(1)))
            Next
            'Parse builder
            For Each DefString As String In Split(Configs, ",")
                'Which tiles?
                Dim WhichTiles As String() = Split(DefString, ":", 2)
                ' The first space-separated token names the profile. The entry receives the whole
                ' right side and skips that token itself.
                Dim WhichProfile As String() = Split(WhichTiles(1), " ", 2)
                'Split tiles
                Dim TilesList As New List(Of UInt16)
                Dim TilesListIDX As String() = Split(WhichTiles(0), "+")
                For Each Entry As String In TilesListIDX
                    If Entry.Contains("-") Then
                        'Ranged
                        Dim temp As String() = Split(Entry, "-", 2)
                        Dim RangeStart As UInt16
                        Dim RangeEnd As UInt16
                        ' The texts convert implicitly to UInt16, and the range includes both
                        ' ends, so "3-5" yields 3, 4 and 5.
                        RangeStart = temp(0)
                        RangeEnd = temp(1)
                        For counter As UInt16 = RangeStart To RangeEnd
                            TilesList.Add(counter)
                        Next
                    Else
                        'Singular
                        TilesList.Add(Entry)
                    End If
                Next
                ' A profile name not defined in the profile list throws KeyNotFoundException here.
                Dim Entity As New InfoplaneCountEntry(WhichTiles(1), Profiles(WhichProfile(0)))
                For Each Key As UInt16 In TilesList
                    ' All values of one rule share a single entry. A value listed twice anywhere
                    ' makes Add throw.
                    Counters.Add(Key, Entity)
                Next
            Next
            Configured = True
        End If
    End Sub

    Sub New()
        MyBase.New(False, False, False, False, False)
    End Sub

    Public Overrides ReadOnly Property Icon As System.Drawing.Image
        Get
            Return My.Resources.ToolInspectLevel
        End Get
    End Property
    ''' <summary>
    ''' Clicks are ignored; the whole inspection runs in StartUse.
    ''' </summary>
    Public Overrides Sub InLevelClick(X As UInt16, Y As UInt16, RightClick As Boolean, Response As Interop.IAbiatharState)
        'Blank
    End Sub
    Public Overrides Sub StartUse(Level As Interop.IAbiatharLevelWrapper, Response As Interop.IAbiatharState)
        ' The table is built lazily from the current file's config, and only on the first
        ' inspection.
        If Counters Is Nothing Then InitializeCounters(Response.FileConfig)

        Dim ProblemsList As List(Of String) = New List(Of String)
        Dim WarningsList As List(Of String) = New List(Of String)
        ' BigBlowup first marks a level smaller than one 24x17 window, which skips the animation
        ' scan. Later it doubles as that scan's stop flag.
        Dim BigBlowup As Boolean = False
        ' Set for oversized dimensions so that the area warning is not added on top of those
        ' problems.
        Dim Russian As Boolean = False
        ' The loops run 1-based, so this prints 0-based coordinates; for example, loop position
        ' (1, 1) appears as "(0, 0)".
        Dim ProblemsTripped As Func(Of Integer, Integer, String) = Function(RawX As Integer, RawY As Integer) "(" & RawX - 1 & ", " & RawY - 1 & ")"
        If Level.Width < 24 Then
            'Catch small levels
            WarningsList.Add("Level's width is less than 24")
            BigBlowup = True
        End If
        If Level.Height < 17 Then
            'Catch small levels
            WarningsList.Add("Level's height is less than 17")
            BigBlowup = True
        End If
        If Level.Width > 255 Then
            'Catch big levels
            ProblemsList.Add("Level's width is greater than 255")
            Russian = True
        End If
        If Level.Height > 255 Then
            'Catch big levels
            ProblemsList.Add("Level's height is greater than 255")
            Russian = True
        End If
        ' Example: 120 x 90 = 10800 tiles warns, while 100 x 100 = 10000 does not.
        If Level.Width * Level.Height > 10000 And Not Russian Then
            'Catch areas
            WarningsList.Add("Level's area is greater than 10000 tiles")
        End If
        Dim HasKeen As Boolean = False
        Dim Horizontal As New List(Of UInt16)
        Dim Vertical As New List(Of UInt16)

        ' Running sprite weights for the three difficulties, indexed 0 easy, 1 normal and 2 hard,
        ' matching DeclareSplit below.
        Dim TotalSplitcount(2) As Decimal
        ' With LessThan, Count goes to DiffSplit and every easier index; otherwise it goes to
        ' DiffSplit and every harder one. Example: DiffSplit 1 adds to 1 and 0 when LessThan, and
        ' to 1 and 2 when not. DiffSplit 0 without LessThan reaches all three.
        Dim TotalSpriteAdd As Action(Of Byte, Boolean, Decimal) = Sub(DiffSplit As Byte, LessThan As Boolean, Count As Decimal)
                                                                      If LessThan Then
                                                                          Do
                                                                              TotalSplitcount(DiffSplit) += Count
                                                                              If DiffSplit = 0 Then Exit Do
                                                                              DiffSplit -= 1
                                                                          Loop
                                                                      Else
                                                                          Do
                                                                              TotalSplitcount(DiffSplit) += Count
                                                                              If DiffSplit < 3 Then DiffSplit += 1
                                                                          Loop While DiffSplit <> 3
                                                                      End If
                                                                  End Sub
        ' Adds Count to all three difficulties regardless of split; Keen entries use this.
        Dim TotalSpritePercentileAdd As Action(Of Decimal) = Sub(Count As Decimal)
                                                                 For i As Integer = 0 To 2
                                                                     TotalSplitcount(i) += Count
                                                                 Next
                                                             End Sub

        Dim AnimationWarned As Boolean = False
        ' Holds, per layer (0 background, 1 foreground), the tile number of each animating cell
        ' and 0 elsewhere. The window scan reads this instead of looking up tile properties again.
        Dim bg_anm(,,) As UInt16 = New UInt16(Level.Width - 1, Level.Height - 1, 1) {}
        ' Distinct tile numbers seen on each layer, which feed the unique-tile weight further
        ' down.
        Dim TotalTypes As List(Of UInt16)() = {New List(Of UInt16), New List(Of UInt16)}
        ' Loop-based (1-based) positions of doors with no target. HolderIdx counts them and stops
        ' rising at 65535.
        Dim Holders As New List(Of Point)
        Dim HolderIdx As UInt16
        For y As Integer = 1 To Level.Height
            For x As Integer = 1 To Level.Width
                Dim TileData As UInt16 = Level.Data(x - 1, y - 1, 0)
                Dim BackgroundData As UInt16 = Response.TileinfoAccessor.BackgroundTileProp(TileData)
                If Not TotalTypes(0).Contains(TileData) Then TotalTypes(0).Add(TileData)
                Dim BackgroundAnim As Byte = BackgroundAnimHelper.AnimTime(BackgroundData)
                ' True whenever the background animation time is nonzero.
                If Not (BackgroundAnim = 0 And BackgroundAnimHelper.AnimTime(BackgroundData) = 0) Then
                    bg_anm(x - 1, y - 1, 0) = TileData
                End If
                Dim ForegroundTileData As UInt16 = Level.Data(x - 1, y - 1, 1)
                Dim ForegroundData As UInt64 = Response.TileinfoAccessor.ForegroundTileProp(ForegroundTileData)
                If Not TotalTypes(1).Contains(ForegroundTileData) Then TotalTypes(1).Add(ForegroundTileData)
                Dim ForegroundAnim As Byte = TileinfoHelper.AnimTime(ForegroundData)
                If Not (ForegroundAnim = 0 And TileinfoHelper.AnimTime(ForegroundData) = 0) Then
                    bg_anm(x - 1, y - 1, 1) = ForegroundTileData
                End If
                If BackgroundAnim > 0 And ForegroundAnim > 0 Then
                    WarningsList.Add("Background and foreground both animate at " & ProblemsTripped(x, y))
                End If
                Dim InfoData As UInt16 = Level.Data(x - 1, y - 1, 2)
                ' Flags any nonzero infoplane value on a cell where either layer animates.
                If (BackgroundAnim > 0 Or ForegroundAnim > 0) And InfoData > 0 Then
                    WarningsList.Add("Infoplane value present over animating tile at " & ProblemsTripped(x, y))
                End If
                Dim Addendum As GalaxyTileProps = TileinfoHelper.SpecialEffect(ForegroundData)
                ' A door whose infoplane value is 0 has no link to follow.
                If Addendum = GalaxyTileProps.DoorOpen And InfoData = 0 Then
                    If HolderIdx < 65535US Then HolderIdx += 1
                    Holders.Add(New Point(x, y))
                End If
                ' For the holder range of special effects, the infoplane value packs the target as
                ' high byte X and low byte Y. Example: 2565 = 10 * 256 + 5 targets (10, 5).
                If Addendum >= GalaxyTileProps.HolderEmpty And Addendum <= GalaxyTileProps.HolderSharktooth Then
                    'Ensure that the target is present
                    Dim TargetTest As Point = New Point(InfoData \ 256, InfoData Mod 256)
                    ' Target coordinates are 0-based and must lie inside the level; otherwise the
                    ' holder is reported as out-of-level.
                    If TargetTest.X < Level.Width And TargetTest.Y < Level.Height Then
                        Dim TargetTile As UInt16 = Level.Data(TargetTest.X, TargetTest.Y, 2)
                        Dim LinkedPresent As Boolean = True
                        ' The three foreground tiles from the target downward must each have a
                        ' nonzero animation offset and zero animation time. Running off the bottom
                        ' or any failing tile marks the pointer invalid. Example: target (10, 5)
                        ' checks rows 5, 6 and 7, so the level needs a height of at least 8.
                        For counter As Integer = 0 To 2
                            If TargetTest.Y + counter >= Level.Height Then
                                LinkedPresent = False
                                Exit For
                            End If
                            Dim FGTile As UInt16 = Level.Data(TargetTest.X, CInt(TargetTest.Y + counter), 1)
                            Dim FGTileData As UInt64 = Response.TileinfoAccessor.ForegroundTileProp(FGTile)
                            If TileinfoHelper.AnimOffset(FGTileData) = 0 Or Not TileinfoHelper.AnimTime(FGTileData) = 0 Then
                                LinkedPresent = False
                                Exit For
                            End If
                        Next
                        If Not LinkedPresent Then
                            ProblemsList.Add("Gem holder has invalid pointer at " & ProblemsTripped(x, y))
                        End If
                    Else
                        ProblemsList.Add("Gem holder has out-of-level pointer at " & ProblemsTripped(x, y))
                    End If
                End If
                ' Only values listed in the tile rules count here; values with Unknown profiles
                ' match but do nothing.
                If Counters.ContainsKey(InfoData) Then
                    Dim InfoCounter As InfoplaneCountEntry = Counters(InfoData)
                    Select Case InfoCounter.Type
                        Case InfoplaneCountTileType.Keen
                            Dim Dat As InfoplaneCountEntry.KeenExtraData = CType(InfoCounter.Data, InfoplaneCountEntry.KeenExtraData)
                            Dim Profile As InfoplaneCountProfile.KeenData = CType(InfoCounter.Base.ExtraData, InfoplaneCountProfile.KeenData)
                            ' The crash flag is checked first. Otherwise the Keen kind must fit
                            ' the level, with level ID 0 treated as the world map, and only a
                            ' fitting Keen sets HasKeen.
                            If Dat.Crash Then
                                ProblemsList.Add("""I Keen"" is present at " & ProblemsTripped(x, y))
                            ElseIf Response.CurLevelID = 0 And Not Profile.IsMapKeen Then
                                WarningsList.Add("In-level Keen is present on the world map at " & ProblemsTripped(x, y))
                            ElseIf Not Response.CurLevelID = 0 And Profile.IsMapKeen Then
                                WarningsList.Add("World map Keen is present in-level at " & ProblemsTripped(x, y))
                            Else
                                'Give Keen a break
                                HasKeen = True
                            End If
                            ' Every Keen, valid or not, weighs 1 on all three difficulties.
                            TotalSpritePercentileAdd.Invoke(1)
                        Case InfoplaneCountTileType.Sprite
                            Dim Dat As InfoplaneCountEntry.SpriteExtraData = CType(InfoCounter.Data, InfoplaneCountEntry.SpriteExtraData)
                            Dim Profile As InfoplaneCountProfile.SpriteData = CType(InfoCounter.Base.ExtraData, InfoplaneCountProfile.SpriteData)
                            ' Adds the sprite plus its average children; for example, average 2
                            ' with split D>1 adds 3 to normal and hard.
                            TotalSpriteAdd.Invoke(Dat.SplitDiff, Dat.SplitDiffLE, 1 + Profile.AverageChildren)
                        Case InfoplaneCountTileType.ScrollBlock
                            Dim Dat As InfoplaneCountEntry.ScrollBarExtraData = CType(InfoCounter.Data, InfoplaneCountEntry.ScrollBarExtraData)
                            ' Divider positions are stored 0-based and without repeats: a vertical
                            ' block records its column, and a horizontal block records its row.
                            If Dat.Vertical Then
                                If Not Vertical.Contains(x - 1) Then Vertical.Add(x - 1)
                            Else
                                If Not Horizontal.Contains(y - 1) Then Horizontal.Add(y - 1)
                            End If
                    End Select
                End If
            Next
        Next
        ' More than 20 unlinked doors collapse into one warning instead of one line per door.
        If HolderIdx > 20 Then
            WarningsList.Add("Many unlinked doors are present")
        Else
            For Each Test As Point In Holders
                WarningsList.Add("Door has null pointer at " & ProblemsTripped(Test.X, Test.Y))
            Next
        End If
        ' Checked only when config was parsed, because without profiles no Keen can be recognised.
        If Configured And Not HasKeen Then
            WarningsList.Add("Keen is not present")
        End If
        ' Counts distinct rows or columns, not blocks, so several blocks on one row count once.
        If Horizontal.Count > 3 Then
            ProblemsList.Add("More than 3 horizontal pseudolevel dividers are present")
        End If
        If Vertical.Count > 3 Then
            ProblemsList.Add("More than 3 vertical pseudolevel dividers are present")
        End If
        ' Row 0 marks difficulties at or above 100, which become a problem. Row 1 marks those from
        ' 85 up to just under 100, which become a warning. Each difficulty lands in at most one
        ' row.
        Dim TooManySplits(,) As Boolean = {{False, False, False}, {False, False, False}}
        For i As Integer = 0 To 2
            If TotalSplitcount(i) >= 100 Then
                TooManySplits(0, i) = True
            ElseIf TotalSplitcount(i) >= 85 Then
                TooManySplits(1, i) = True
            End If
        Next
        Dim DeclareSplit() As String = {"easy ", "normal ", "hard "}
        ' Builds one message per row listing its flagged difficulties, for example "{ normal hard
        ' }".
        For Array As Integer = 0 To 1
            Dim New1 As Boolean = False
            Dim List1String As String = "{ "
            For Entry As Integer = 0 To 2
                If TooManySplits(Array, Entry) Then
                    New1 = True
                    List1String += DeclareSplit(Entry)
                End If
            Next
            If New1 Then
                ' IIf evaluates both choices and returns Object, so the target list and text are
                ' picked at run time and Add is late-bound.
                IIf(Array = 0, ProblemsList, WarningsList).Add(IIf(Array = 0, "Too many sprites present on ", "High quantity of sprites present on ") & List1String & "}")
            End If
        Next
        ' Background tiles weigh 0.8 each. Example: 500 background and 350 foreground give 400 +
        ' 350 = 750, which only warns; one more foreground tile makes it a problem.
        Dim TotalSum As Decimal = CDec(TotalTypes(0).Count * 0.8 + TotalTypes(1).Count)
        If TotalSum > 750 Then
            ProblemsList.Add("Too many unique tiles are present")
        ElseIf TotalSum > 700 Then
            WarningsList.Add("High quantities of unique tiles are present")
        End If

        If Not BigBlowup Then
            ' Slides a window 24 wide and 17 tall over every position that fits inside the level.
            ' A 24x17 level gives exactly one window.
            For BeginY As Integer = 1 To Level.Height - 16
                For BeginX As Integer = 1 To Level.Width - 23
                    Dim Count As Integer = 0
                    Dim SpecialTypes As List(Of UInt16)() = {New List(Of UInt16), New List(Of UInt16)}
                    For y As Integer = 0 To 16
                        ' A horizontal divider row cuts off the rest of the window below it. A
                        ' vertical divider column cuts off the rest of that row to its right.
                        If Horizontal.Contains((BeginY + y) - 1) Then Exit For
                        For x As Integer = 0 To 23
                            If Vertical.Contains(BeginX + x - 1) Then Exit For
                            For EachLayer As Integer = 0 To 1
                                Dim CurrentTile As UInt16 = bg_anm(BeginX + x - 1, BeginY + y - 1, EachLayer)
                                ' Distinct animating tile numbers are counted per layer, so one
                                ' number animating on both layers counts twice.
                                If Not CurrentTile = 0 And Not SpecialTypes(EachLayer).Contains(CurrentTile) Then
                                    SpecialTypes(EachLayer).Add(CurrentTile)
                                    Count += 1
                                End If
                            Next
                        Next
                    Next
                    ' The first window above 36 adds a problem and stops the whole scan through
                    ' BigBlowup. Above 24, only the first such window adds a warning.
                    If Count > 36 Then
                        ProblemsList.Add("Too many tiles animate in [" & ProblemsTripped(BeginX, BeginY) & ", " & ProblemsTripped(BeginX + 23, BeginY + 16) & "]")
                        BigBlowup = True
                        Exit For
                    ElseIf Count > 24 And Not AnimationWarned Then
                        WarningsList.Add("Many tiles animate in [" & ProblemsTripped(BeginX, BeginY) & ", " & ProblemsTripped(BeginX + 23, BeginY + 16) & "]")
                        AnimationWarned = True
                    End If
                Next
                If BigBlowup Then Exit For
            Next
        End If

        Dim WarningDraw As Boolean = WarningsList.Count > 0
        Dim ProblemDraw As Boolean = ProblemsList.Count > 0
        ' Problems are listed before warnings. Any problem makes the box critical and chooses the
        ' crash wording.
        If WarningDraw Or ProblemDraw Then
            Dim str As String = "The inspection is complete." & vbNewLine & vbNewLine
            If ProblemDraw Then
                str &= "Problems:" & vbNewLine
                ProblemsList.ForEach(Sub(t) str &= "- " & t & vbNewLine)
                str &= vbNewLine
            End If
            If WarningDraw Then
                str &= "Warnings:" & vbNewLine
                WarningsList.ForEach(Sub(t) str &= "- " & t & vbNewLine)
                str &= vbNewLine
            End If
            str &= IIf(ProblemDraw, "Issues were detected that will cause a crash in-game.", "Issues were detected that may result in abnormal behavior in-game.")
            MsgBox(str, IIf(ProblemDraw, MsgBoxStyle.Critical, MsgBoxStyle.Exclamation))
        Else
            MsgBox("The inspection is complete. No issues were detected.", MsgBoxStyle.Information)
        End If
        ' Called after the modal box is closed, so each use of the tool runs one inspection and
        ' then hands control back.
        Response.CancelTool(False, True)
    End Sub
    Public Overrides ReadOnly Property Name As String
        Get
            Return "Level Inspector"
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutKey As Interop.ToolShortcutKeys
        Get
            ' ShortcutText below is separate text, so update it together with this key.
            Return New Interop.ToolShortcutKeys(Keys.L, True, False, False)
        End Get
    End Property
    Public Overrides ReadOnly Property ShortcutText As String
        Get
            Return "Ctrl+L"
        End Get
    End Property

    ''' <summary>
    ''' The kind of a profile. It selects how the entry constructor parses arguments and how
    ''' StartUse handles a matching value.
    ''' </summary>
    Friend Enum InfoplaneCountTileType
        Unknown
        Keen
        Sprite
        ScrollBlock
    End Enum

    ''' <summary>
    ''' One tile rule: a profile plus arguments parsed according to the profile's type. Data holds a
    ''' KeenExtraData, SpriteExtraData or ScrollBarExtraData, and stays Nothing for Unknown
    ''' profiles.
    ''' </summary>
    Friend Class InfoplaneCountEntry
        Public ReadOnly Property Type As InfoplaneCountTileType
            Get
                Return Base.Type
            End Get
        End Property

        Friend Class KeenExtraData
            Public ReadOnly Property Type As InfoplaneCountTileType
                Get
                    Return InfoplaneCountTileType.Keen
                End Get
            End Property
            Public Team As Byte
            Public Crash As Boolean
        End Class
        Friend Class SpriteExtraData
            Public ReadOnly Property Type As InfoplaneCountTileType
                Get
                    Return InfoplaneCountTileType.Sprite
                End Get
            End Property
            Public Values As New Dictionary(Of Char, Decimal)
            ''' <summary>
            ''' SplitDiff indexes 0 easy to 2 hard. SplitDiffLE chooses whether TotalSpriteAdd
            ''' spreads the weight to easier or to harder difficulties.
            ''' </summary>
            Public SplitDiff As Byte
            Public SplitDiffLE As Boolean
        End Class
        Friend Class ScrollBarExtraData
            Public ReadOnly Property Type As InfoplaneCountTileType
                Get
                    Return InfoplaneCountTileType.ScrollBlock
                End Get
            End Property
            Public Vertical As Boolean
        End Class

        Public ReadOnly Data As Object
        Public ReadOnly Base As InfoplaneCountProfile

        ''' <summary>
        ''' ConfigString is the rule's right side after the colon. Its first token names the profile
        ''' and is skipped here.
        ''' </summary>
        Public Sub New(ConfigString As String, Profile As InfoplaneCountProfile)
            Base = Profile
            Dim Args As String() = Split(ConfigString, " ").Skip(1).ToArray
            Select Case Base.Type
                Case InfoplaneCountTileType.Keen
                    ' Keen rules need two arguments: a team converted to Byte, and a flag whose
                    ' leading X marks a crashing Keen.
                    Data = New KeenExtraData With {.Team = Args(0), .Crash = Args(1).Chars(0) = "X"c}
                ' A first argument starting with V makes a vertical divider; any other first
                ' letter makes a horizontal one.
                Case InfoplaneCountTileType.ScrollBlock
                    'Scroll block only has vertical axis.
                    Data = New ScrollBarExtraData With {.Vertical = Args(0).Chars(0) = "V"c}
                Case InfoplaneCountTileType.Sprite
                    'Sprite data. Clever little man. Saves the problem that another flag (actually optional) becomes present in the array.
                    Dim ResultData As New SpriteExtraData
                    ' Tokens may come in any order. "D<n" sets split n toward easier difficulties,
                    ' and D followed by any other character points toward harder ones. Any other
                    ' token is a letter key followed by a decimal, so "a1.5" stores 1.5 under 'a'.
                    ' Without a D token the split stays 0 and not LessThan, so the sprite counts
                    ' on all three difficulties.
                    For Each Param As String In Args
                        '[k]val[+]val...
                        If Param.Chars(0) = "D"c Then
                            'Set split diff
                            ResultData.SplitDiffLE = (Param.Chars(1) = "<"c)
                            ResultData.SplitDiff = New String(Param.Skip(2).ToArray)
                        Else
                            'Values here always have less than or equal to decimal places than the maximum children (3)
                            ResultData.Values.Add(Param.Chars(0), CDec(New String(Param.Skip(1).ToArray)))
                        End If
                    Next
                    Data = ResultData
            End Select
        End Sub
    End Class
    ''' <summary>
    ''' Parses one definition from the profile list. The first token is the type code, and sprites
    ''' may add an average children count. Type is read late-bound from whichever nested class
    ''' ExtraData holds.
    ''' </summary>
    Friend Class InfoplaneCountProfile

        Friend Class KeenData
            Public ReadOnly Property Type As InfoplaneCountTileType
                Get
                    Return InfoplaneCountTileType.Keen
                End Get
            End Property
            Public IsMapKeen As Boolean
        End Class
        Friend Class ScrollBlockData
            Public ReadOnly Property Type As InfoplaneCountTileType
                Get
                    Return InfoplaneCountTileType.ScrollBlock
                End Get
            End Property
        End Class
        Friend Class SpriteData
            Public ReadOnly Property Type As InfoplaneCountTileType
                Get
                    Return InfoplaneCountTileType.Sprite
                End Get
            End Property
            Public AverageChildren As Decimal
        End Class
        Friend Class UnknownData
            Public ReadOnly Property Type As InfoplaneCountTileType
                Get
                    Return InfoplaneCountTileType.Unknown
                End Get
            End Property
        End Class

        Public ReadOnly Property Type As InfoplaneCountTileType
            Get
                Return ExtraData.Type
            End Get
        End Property
        Public ReadOnly ExtraData As Object

        Public Sub New(ConfigString As String)
            Dim Extra As String() = Split(ConfigString, " ")
            Select Case Extra(0)
                Case "K"
                    'Keeen. Also can be map keen
                    ExtraData = New KeenData
                Case "MK"
                    ExtraData = New KeenData With {.IsMapKeen = True}
                Case "B"
                    'ScrollBlock
                    ExtraData = New ScrollBlockData
                ' Without a count, AverageChildren keeps the Decimal default of 0, so StartUse
                ' weighs each such sprite as 1 + 0. "S 2" weighs it 3.
                Case "S"
                    'Ordinary, squidlet.
                    If Extra.Length = 1 Then
                        'Average children stays Nothing since no average number of children is present.
                        'This Nothing is interpreted at 1 elsewhere.
                        ExtraData = New SpriteData
                    Else
                        ExtraData = New SpriteData With {.AverageChildren = CDec(Extra(1))}
                    End If
                ' Unrecognised codes give Unknown profiles. Their values still match in StartUse
                ' but add nothing.
                Case Else
                    ExtraData = New UnknownData
            End Select
        End Sub
    End Class

End Class
