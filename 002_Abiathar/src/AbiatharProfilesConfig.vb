' Builds the built-in set of per-game editor profiles and upgrades a saved profile list to the
' current program version. The constructor gives each profile its suggested file names and its
' graphics, audio, patch and map defaults. It then hands freshly made inspector and counter
' objects to one of the Conf* helpers, and last fills the profile's four tile-property lists from
' shared ID/name/filter tables. ConfGeneralTli and ConfGeneralPoints hold the entries that several
' Conf* helpers repeat. AdaptVersion reads LastSavedVersion and runs, in ascending order, every
' upgrade step whose threshold lies above it. It pulls replacement values from a freshly built
' default instance and then stamps the current version name.
Imports Abiathar.TileProperty
Imports Abiathar.Interop

''' <summary>
''' Root of the saved profile settings: the version name the settings were last written under, plus
''' the list of profiles.
''' </summary>
<BriberiaConfHost()> _
Public Class AbiatharProfilesConfig
    Inherits BriberiaConfig

    ''' <summary>
    ''' Both constructors and the end of AdaptVersion set this to the current version name;
    ''' AdaptVersion compares it against fixed thresholds to choose which upgrade steps run.
    ''' </summary>
    Public LastSavedVersion As String
    ''' <summary>
    ''' Kept in the order profiles were added. AdaptVersion matches entries to the built-in defaults
    ''' by Name alone, so a renamed or user-made profile is passed over by every copy step.
    ''' </summary>
    Public Profiles As List(Of ProfileConfigEntry)

    ''' <summary>
    ''' One named profile: candidate file names plus the per-file defaults it supplies.
    ''' </summary>
    <BriberiaConfHost()> _
    Public Class ProfileConfigEntry
        Inherits BriberiaConfig

        ''' <summary>
        ''' Doubles as the key AdaptVersion uses to pair a profile with its built-in default, and is
        ''' what ToString returns.
        ''' </summary>
        Public Name As String
        ''' <summary>
        ''' Several built-in profiles leave some of these lists unset, and nk sets none of them, so
        ''' any list here can be Nothing.
        ''' </summary>
        Public SuggestNames As ProfileConfigNameSet
        ''' <summary>
        ''' AdaptVersion replaces parts of this object, such as audio, patch, inspector and
        ''' tile-property settings, when upgrading older saves.
        ''' </summary>
        Public Defaults As AbiatharFileConfig

        ''' <summary>
        ''' Returns Name, so anything that shows the entry as text shows the profile name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function


        ''' <summary>
        ''' Candidate file names for each of the seven kinds of data file a profile can open.
        ''' </summary>
        <BriberiaConfHost()> _
        Public Class ProfileConfigNameSet
            Inherits BriberiaConfig

            Public EgaDict As List(Of String)
            Public EgaGraph As List(Of String)
            Public EgaHead As List(Of String)
            Public GameMaps As List(Of String)
            Public MapDict As List(Of String)
            Public MapHead As List(Of String)
            Public TileInfo As List(Of String)
        End Class
    End Class

    ''' <summary>
    ''' Parameterless construction always builds the full built-in profile set; AdaptVersion relies
    ''' on this for its reference copy.
    ''' </summary>
    Public Sub New()
        Me.New(True)
    End Sub

    ''' <summary>
    ''' With CreateAllProfiles False, the result holds only the current version name and an empty
    ''' Profiles list. With True, eight built-in profiles are appended in a fixed order: kd, k4, k5,
    ''' k6, nk, bm1, bm2, bm3.
    ''' </summary>
    Public Sub New(ByVal CreateAllProfiles As Boolean)
        LastSavedVersion = Versioning.CurrentVersionName
        Profiles = New List(Of ProfileConfigEntry)

        ' Returning here keeps the list empty; everything below runs only when the built-in
        ' profiles are wanted.
        If Not CreateAllProfiles Then Return

        ' Turns a flat table of triples (ID text, display name, game filter) into PropertyEntry
        ' items for one profile. It stores them in the list chosen by ListID: 0 Top, 1 Special, 2
        ' Bottom, 3 Side. Any other ListID builds the list and then drops it.
        ' Profile.Defaults.TilePropertyValues must already exist, which CreateBaseProfile ensures.
        ' Each call builds a new list, so no two profiles share one.
        Dim CreateProperties = Sub(Profile As ProfileConfigEntry, ListID As Integer, FullList() As String, GameID As Char)
                                   Dim Members As New List(Of TileProperty.PropertyEntry)
                                   ' Walks the table one triple at a time: i runs from 1 to
                                   ' Length/3 and Index = (i-1)*3, so i = 3 reads elements 6, 7
                                   ' and 8. If the length were not a multiple of three, the bound
                                   ' would be fractional and the trailing partial triple would be
                                   ' skipped.
                                   For i As Double = 1 To FullList.Length / 3
                                       Dim Index As Integer = (i - 1) * 3
                                       ' Filter rule: '*' keeps the row for every game; otherwise
                                       ' the filter text must contain the profile's one-letter
                                       ' GameID. For GameID '6' the top table keeps 0 to 7, 9, 17,
                                       ' 33, 37, 41 and 49 (14 rows) and drops 57, whose filter is
                                       ' '5'. For 'B', only the eight '*' rows remain.
                                       If FullList(Index + 2) <> "*" AndAlso Not FullList(Index + 2).Contains(GameID) Then
                                           Continue For
                                       End If

                                       Dim Member As New PropertyEntry()
                                       ' CInt throws on an ID that is not numeric, so the first
                                       ' column of every row must stay a whole-number string.
                                       Member.ID = CInt(FullList(Index))
                                       Member.Name = FullList(Index + 1)
                                       Members.Add(Member)
                                   Next

                                   Select Case ListID
                                       Case 0
                                           Profile.Defaults.TilePropertyValues.Top = Members
                                       Case 1
                                           Profile.Defaults.TilePropertyValues.Special = Members
                                       Case 2
                                           Profile.Defaults.TilePropertyValues.Bottom = Members
                                       Case 3
                                           Profile.Defaults.TilePropertyValues.Side = Members
                                   End Select
                               End Sub

        ' Rows are ID, name, filter. The filter letters line up with the GameID chars the
        ' constructor passes: 'D', '4', '5', '6', 'N' and 'B'. A letter that no profile passes
        ' would leave its row unused.
        Dim Ck4ToCk6TopProps() As String = New String() _
                                       {"0", "Nothing", "*", _
                                        "1", "Flat", "*", _
                                        "2", "Slope: top→middle", "*", _
                                        "3", "Slope: middle→bottom", "*", _
                                        "4", "Slope: top→bottom", "*", _
                                        "5", "Slope: middle→top", "*", _
                                        "6", "Slope: bottom→middle", "*", _
                                        "7", "Slope: bottom→top", "*", _
                                        "9", "Kill", "456DN", _
                                        "17", "Flat with pole", "456DN", _
                                        "33", "Big switch (on)", "6", _
                                        "37", "Bizarre jolting", "456", _
                                        "41", "Conveyor belt (right)", "456N", _
                                        "49", "Conveyor belt (left)", "456N", _
                                        "57", "Fuse", "5"}
        ' Several IDs appear two or three times with different names; for example, 1 is 'Pole' for
        ' 456DN and 'Ladder' for B. As written, the filters on a repeated ID share no letter, so
        ' each profile receives at most one name per ID. Keeping the filters disjoint when adding
        ' a row keeps that true.
        Dim Ck4ToCk6SpecialProps() As String = New String() _
                                       {"0", "Nothing", "*", _
                                        "1", "Pole", "456DN", _
                                        "1", "Ladder", "B", _
                                        "2", "Door", "456N", _
                                        "2", "Flames", "D", _
                                        "2", "Hurt", "B", _
                                        "3", "Kill", "456DN", _
                                        "3", "Computer chip slot", "B", _
                                        "4", "1/100 life", "456", _
                                        "4", "Health", "N", _
                                        "4", "Special/unobtainable keycard slot", "B", _
                                        "5", "Infoplane switch (off)", "45N", _
                                        "6", "Infoplane switch (on)", "45N", _
                                        "6", "Door handle", "B", _
                                        "7", "Gem holder: red", "456N", _
                                        "7", "Opened door (passage)", "B", _
                                        "8", "Gem holder: yellow", "456N", _
                                        "8", "Secret door", "B", _
                                        "9", "Gem holder: blue", "456N", _
                                        "9", "Shard slot: blue", "B", _
                                        "10", "Gem holder: green", "456N", _
                                        "10", "Shard slot: green", "B", _
                                        "11", "Enter water from top", "4", _
                                        "11", "Shard slot: red", "B", _
                                        "12", "Enter water from right", "4", _
                                        "12", "Shard slot: cyan", "B", _
                                        "13", "Enter water from bottom", "4", _
                                        "13", "Radioactive zone", "B", _
                                        "14", "Enter water from left", "4", _
                                        "14", "Bomb slot", "B", _
                                        "15", "Bridge switch", "45N", _
                                        "15", "Keycard slot", "B", _
                                        "16", "Moon floor", "4", _
                                        "16", "Instant death", "B", _
                                        "17", "Nothing (pathing arrow icon)", "56", _
                                        "17", "Opened door (bonus)", "B", _
                                        "18", "Nothing (bridge tile)", "56", _
                                        "18", "Bridge switch", "B", _
                                        "19", "Switchable zapper top (on)", "6", _
                                        "19", "Infoplane switch", "B", _
                                        "20", "Teleporter entrance", "56", _
                                        "21", "Points: 100", "456DN", _
                                        "22", "Points: 200", "456DN", _
                                        "23", "Points: 500", "456DN", _
                                        "23", "Combination switch", "B", _
                                        "24", "Points: 1000", "456DN", _
                                        "24", "Slime-ify", "B", _
                                        "25", "Points: 2000", "456DN", _
                                        "26", "Points: 5000", "456DN", _
                                        "26", "Un-slime-ify", "B", _
                                        "27", "Extra life", "456D", _
                                        "28", "Ammo", "456N", _
                                        "30", "Switchable zapper top (off)", "6", _
                                        "31", "Ampton console", "5", _
                                        "32", "Security door", "5", _
                                        "33", "Map elevator (left side)", "5", _
                                        "34", "Map elevator (right side)", "5", _
                                        "127", "Nothing (exit sign top)", "D"}
        ' Same layout as the top table. For IDs 2 to 7, the slope names pair with different
        ' numbers than in the top table, and 33 names the switch's other state.
        Dim Ck4ToCk6BottomProps() As String = New String() _
                                       {"0", "Nothing", "*", _
                                        "1", "Flat", "*", _
                                        "2", "Slope: bottom→middle", "*", _
                                        "3", "Slope: middle→top", "*", _
                                        "4", "Slope: bottom→top", "*", _
                                        "5", "Slope: middle→bottom", "*", _
                                        "6", "Slope: top→middle", "*", _
                                        "7", "Slope: top→bottom", "*", _
                                        "17", "Flat with pole", "456DN", _
                                        "33", "Big switch (off)", "6"}
        ' Both rows apply to every game, so every profile's Side list holds exactly 0 and 1.
        Dim Side As String() = New String() _
                                       {"0", "Blank", "*", _
                                        "1", "Solid", "*"}

        ' Replaces TilePropertyValues with a new TileinfoConfig, then fills its four lists from
        ' the shared tables filtered by GameID. Defaults must already be assigned, which is why
        ' each profile block calls this last, just before adding the profile to Profiles.
        Dim CreateBaseProfile As Action(Of ProfileConfigEntry, Char) = _
            Sub(Profile As ProfileConfigEntry, GameID As Char)
                ' Creating the container first is what lets CreateProperties assign Top, Special,
                ' Bottom and Side without a null reference.
                Profile.Defaults.TilePropertyValues = New AbiatharFileConfig.TileinfoConfig()
                CreateProperties(Profile, 0, Ck4ToCk6TopProps, GameID)
                CreateProperties(Profile, 1, Ck4ToCk6SpecialProps, GameID)
                CreateProperties(Profile, 2, Ck4ToCk6BottomProps, GameID)
                CreateProperties(Profile, 3, Side, GameID)
            End Sub

        ' Every profile block below follows the same order: name, suggested file names, a new
        ' AbiatharFileConfig, graphics, audio and patch settings, map tile numbers, then inspector
        ' and counter filled by a Conf* helper. Tile properties and the Add come last.
        Dim kd As New ProfileConfigEntry()

        kd.Name = "Keen Dreams"
        kd.SuggestNames = New ProfileConfigEntry.ProfileConfigNameSet()
        ' This profile suggests names for all seven kinds of file; k4 to k6 leave MapDict unset,
        ' and nk sets none.
        kd.SuggestNames.EgaDict = New List(Of String) From {"EGADICT.KDR", "EGADICT.DRE", "EGADCT.KDR", "NULL.DCT"}
        kd.SuggestNames.EgaGraph = New List(Of String) From {"KDREAMS.EGA", "EGAGRAPH.KDR", "EGAGRAPH.DRE"}
        kd.SuggestNames.EgaHead = New List(Of String) From {"EGAHEAD.KDR", "EGAHEAD.DRE"}
        kd.SuggestNames.GameMaps = New List(Of String) From {"KDREAMS.MAP", "GAMEMAPS.KDR", "GAMEMAPS.CK7", "GAMEMAPS.DRE"}
        kd.SuggestNames.MapDict = New List(Of String) From {"MAPDICT.KDR", "MAPDICT.CK7", "MAPDCT.KDR", "MAPDICT.DRE"}
        kd.SuggestNames.MapHead = New List(Of String) From {"MAPHEAD.KDR", "MAPHEAD.CK7", "MAPHEAD.DRE"}
        kd.SuggestNames.TileInfo = New List(Of String) From {"KDREAMS.TLI", "DREAMS.TLI", "KEEN7.TLI", "KEEND.TLI", "TILES.KDR", "TILEINFO.KDR", "TILES.DRE"}

        ' Defaults must be a new AbiatharFileConfig before any of its members are set below.
        kd.Defaults = New AbiatharFileConfig()
        kd.Defaults.MapType = "Huffman"
        ' In every built-in profile, BackTileStart + BackTileCount equals ForeTileStart, so the
        ' foreground tiles begin directly after the background ones. Here 370 + 1440 = 1810.
        ' Changing one of the three values without the others breaks that relation.
        kd.Defaults.EgaSettings = New AbiatharFileConfig.GraphSettings() _
                                   With {.BackTileStart = 370, .BackTileCount = 1440, .ForeTileStart = 1810, .ForeTileCount = 1206, .EgaHeadEntryLength = 4}
        ' The PC and AdLib ranges are adjacent and of equal size: 0–27 and 28–55, 28 chunks each.
        ' ImfStart 84 lies another 28 past 56. AllowMappings is turned off here and in nk; the
        ' other profiles leave it as a new AudioChunkConfig holds it.
        kd.Defaults.AudioSettings = New AbiatharFileConfig.AudioChunkConfig() _
                                   With {.PcStart = 0, .PcEnd = 27, .AdlibStart = 28, .AdlibEnd = 55, .ImfStart = 84, .ImfEnd = 83, .AllowMappings = False}
        kd.Defaults.DefaultSet = "D"
        ' Only this profile sets MapDictCommand and BypassStart. The three profiles after it use
        ' '%maphead ' as MapHeadCommand and add music-related commands instead. Command text is
        ' kept exactly as written, including the trailing space that some commands have and others
        ' lack.
        kd.Defaults.PatchGenerator = New AbiatharFileConfig.PatchConfig() _
                                   With {.CKPatchExtension = "KDR", .MapDictCommand = "%patchfile $29C46 ", .MapHeadCommand = "%patchfile $1FA50 ", .TileInfoCommand = "%patchfile $1FC46 ", .BypassStart = True, .AudioHedCommand = "%patchfile $22880", .AudioDctCommand = "%patchfile $2A042"}
        kd.Defaults.InfoplaneTileCount = 72
        kd.Defaults.MapEdgeTile = 76

        ' The inspector and counter are created here and handed to ConfD, which only appends to
        ' their Data lists. Creating them after the call, or sharing them with another profile,
        ' would put the entries in the wrong place.
        kd.Defaults.InfoplaneInspector = New AbiatharFileConfig.LevelInspectorConfig()
        kd.Defaults.ResourceCounter = New AbiatharFileConfig.ResCounterConfig()
        ConfD(kd.Defaults.InfoplaneInspector, kd.Defaults.ResourceCounter)

        ' 'D' selects the table rows whose filter is '*' or contains D.
        CreateBaseProfile(kd, "D")
        Profiles.Add(kd)


        ' Unlike kd, no MapDict names are suggested, so SuggestNames.MapDict stays Nothing for
        ' this profile and the two after it.
        Dim k4 As New ProfileConfigEntry()

        k4.Name = "Keen 4"
        k4.SuggestNames = New ProfileConfigEntry.ProfileConfigNameSet()
        k4.SuggestNames.EgaDict = New List(Of String) From {"EGADICT.CK4", "EGADCT.CK4", "NULL.DCT"}
        k4.SuggestNames.EgaGraph = New List(Of String) From {"EGAGRAPH.CK4", "KEEN4.EGA"}
        k4.SuggestNames.EgaHead = New List(Of String) From {"EGAHEAD.CK4"}
        k4.SuggestNames.GameMaps = New List(Of String) From {"GAMEMAPS.CK4", "CUSTMAPS.CK4", "EDITMAPS.CK4"}
        k4.SuggestNames.MapHead = New List(Of String) From {"MAPHEAD.CK4"}
        k4.SuggestNames.TileInfo = New List(Of String) From {"KEEN4.TLI", "TILEINFO.CK4", "TILES.CK4"}

        k4.Defaults = New AbiatharFileConfig()
        k4.Defaults.MapType = "Carmack"
        ' 523 + 1296 = 1819 = ForeTileStart, the same background-then-foreground rule as kd.
        k4.Defaults.EgaSettings = New AbiatharFileConfig.GraphSettings() _
                                   With {.BackTileStart = 523, .BackTileCount = 1296, .ForeTileStart = 1819, .ForeTileCount = 2916, .EgaHeadEntryLength = 3}
        ' 52 PC chunks (0–51) and 52 AdLib chunks (52–103). ImfStart 156 lies 52 past 104,
        ' following the same gap rule as kd, and the IMF range 156–161 holds six entries.
        k4.Defaults.AudioSettings = New AbiatharFileConfig.AudioChunkConfig() _
                                   With {.PcStart = 0, .PcEnd = 51, .AdlibStart = 52, .AdlibEnd = 103, .ImfStart = 156, .ImfEnd = 161}
        k4.Defaults.DefaultSet = "K4"
        ' OriginalMusicPtr is a plain number, while the other members are command strings.
        ' FirstImfAdjustCommands is the only list, with three commands. The same member set recurs
        ' in k5 and k6 with their own values.
        k4.Defaults.PatchGenerator = New AbiatharFileConfig.PatchConfig() _
                                   With {.CKPatchExtension = "CK4", .MapHeadCommand = "%maphead ", .TileInfoCommand = "%patchfile $249C2 ", _
                                                                                                                           .FirstImfAdjustCommands = New List(Of String) From {"%patch $8C75", "%patch $8C83", "%patch $8D83"}, _
                                                                                                                           .ImfStartCommand = "%patch $8CEF", _
                                                                                                                           .MusicCountCommand = "%patch $8C91", _
                                                                                                                           .MusicMappingCommand = "%patch $2F206", _
                                                                                                                           .MusicMappingLengthCommand = "%patch $8CA4", _
                                                                                                                           .OriginalMusicPtr = 51349, _
                                                                                                                           .AudioHedCommand = "%patchfile $20DF0", .AudioDctCommand = "%patchfile $354F6"}
        k4.Defaults.InfoplaneTileCount = 108
        k4.Defaults.MapEdgeTile = 973

        k4.Defaults.InfoplaneInspector = New AbiatharFileConfig.LevelInspectorConfig()
        k4.Defaults.ResourceCounter = New AbiatharFileConfig.ResCounterConfig()
        ' Conf4 is the only helper that adds a flag entry and builds its per-difficulty entries
        ' from a small table.
        Conf4(k4.Defaults.InfoplaneInspector, k4.Defaults.ResourceCounter)

        CreateBaseProfile(k4, "4")
        Profiles.Add(k4)

        Dim k5 As New ProfileConfigEntry()

        k5.Name = "Keen 5"
        k5.SuggestNames = New ProfileConfigEntry.ProfileConfigNameSet()
        k5.SuggestNames.EgaDict = New List(Of String) From {"EGADICT.CK5", "EGADCT.CK5", "NULL.DCT"}
        k5.SuggestNames.EgaGraph = New List(Of String) From {"EGAGRAPH.CK5", "KEEN5.EGA"}
        k5.SuggestNames.EgaHead = New List(Of String) From {"EGAHEAD.CK5"}
        k5.SuggestNames.GameMaps = New List(Of String) From {"GAMEMAPS.CK5", "CUSTMAPS.CK5", "EDITMAPS.CK5"}
        k5.SuggestNames.MapHead = New List(Of String) From {"MAPHEAD.CK5"}
        k5.SuggestNames.TileInfo = New List(Of String) From {"KEEN5.TLI", "TILEINFO.CK5", "TILES.CK5"}

        k5.Defaults = New AbiatharFileConfig()
        k5.Defaults.MapType = "Carmack"
        ' 450 + 1512 = 1962, keeping foreground right after background.
        k5.Defaults.EgaSettings = New AbiatharFileConfig.GraphSettings() _
                                   With {.BackTileStart = 450, .BackTileCount = 1512, .ForeTileStart = 1962, .ForeTileCount = 2952, .EgaHeadEntryLength = 3}
        ' 64 PC and 64 AdLib chunks; the IMF range starts at 192, 64 past 128, and ends at 205.
        k5.Defaults.AudioSettings = New AbiatharFileConfig.AudioChunkConfig() _
                                   With {.PcStart = 0, .PcEnd = 63, .AdlibStart = 64, .AdlibEnd = 127, .ImfStart = 192, .ImfEnd = 205}
        k5.Defaults.DefaultSet = "K5"
        ' Only this profile sets EgaDictOverrideCommand. AdaptVersion's last step copies exactly
        ' this one member onto older saved profiles of the same name.
        k5.Defaults.PatchGenerator = New AbiatharFileConfig.PatchConfig() _
                                   With {.CKPatchExtension = "CK5", .MapHeadCommand = "%maphead ", .TileInfoCommand = "%patchfile $25B22 ", _
                                                                                                                           .FirstImfAdjustCommands = New List(Of String) From {"%patch $8BF1", "%patch $8BFF", "%patch $8CF5"}, _
                                                                                                                           .ImfStartCommand = "%patch $8C61", _
                                                                                                                           .MusicCountCommand = "%patch $8C0D", _
                                                                                                                           .MusicMappingCommand = "%patch $3067A", _
                                                                                                                           .MusicMappingLengthCommand = "%patch $8C20", _
                                                                                                                           .OriginalMusicPtr = 48965, _
                                                                                                                           .AudioHedCommand = "%patchfile $21C80", .AudioDctCommand = "%patchfile $35EC4", _
                                                                                                                           .EgaDictOverrideCommand = "%patchfile $362C4"}
        k5.Defaults.InfoplaneTileCount = 126
        k5.Defaults.MapEdgeTile = 1008

        k5.Defaults.InfoplaneInspector = New AbiatharFileConfig.LevelInspectorConfig()
        k5.Defaults.ResourceCounter = New AbiatharFileConfig.ResCounterConfig()
        ' ApplyPaths replaces Paths wholesale. It is applied to this profile, k6 and nk only; the
        ' others keep whatever Paths a new AbiatharFileConfig holds.
        ApplyPaths(k5.Defaults)
        Conf5(k5.Defaults.InfoplaneInspector, k5.Defaults.ResourceCounter)

        CreateBaseProfile(k5, "5")
        Profiles.Add(k5)

        Dim k6 As New ProfileConfigEntry()

        k6.Name = "Keen 6"
        k6.SuggestNames = New ProfileConfigEntry.ProfileConfigNameSet()
        k6.SuggestNames.EgaDict = New List(Of String) From {"EGADICT.CK6", "EGADCT.CK6", "NULL.DCT"}
        k6.SuggestNames.EgaGraph = New List(Of String) From {"EGAGRAPH.CK6", "KEEN6.EGA"}
        k6.SuggestNames.EgaHead = New List(Of String) From {"EGAHEAD.CK6"}
        k6.SuggestNames.GameMaps = New List(Of String) From {"GAMEMAPS.CK6", "CUSTMAPS.CK6", "EDITMAPS.CK6"}
        k6.SuggestNames.MapHead = New List(Of String) From {"MAPHEAD.CK6"}
        k6.SuggestNames.TileInfo = New List(Of String) From {"KEEN6.TLI", "TILEINFO.CK6", "TILES.CK6"}

        k6.Defaults = New AbiatharFileConfig()
        k6.Defaults.MapType = "Carmack"
        ' 438 + 2376 = 2814, keeping foreground right after background.
        k6.Defaults.EgaSettings = New AbiatharFileConfig.GraphSettings() _
                                   With {.BackTileStart = 438, .BackTileCount = 2376, .ForeTileStart = 2814, .ForeTileCount = 2736, .EgaHeadEntryLength = 3}
        ' 60 PC and 60 AdLib chunks; the IMF range starts at 180, 60 past 120, and ends at 188.
        k6.Defaults.AudioSettings = New AbiatharFileConfig.AudioChunkConfig() _
                                   With {.PcStart = 0, .PcEnd = 59, .AdlibStart = 60, .AdlibEnd = 119, .ImfStart = 180, .ImfEnd = 188}
        k6.Defaults.DefaultSet = "K6"
        k6.Defaults.PatchGenerator = New AbiatharFileConfig.PatchConfig() _
                                   With {.CKPatchExtension = "CK6", .MapHeadCommand = "%maphead ", .TileInfoCommand = "%patchfile $25212 ", _
                                                                                                                           .FirstImfAdjustCommands = New List(Of String) From {"%patch $8A59", "%patch $8A67", "%patch $8B5D"}, _
                                                                                                                           .ImfStartCommand = "%patch $8AC9", _
                                                                                                                           .MusicCountCommand = "%patch $8A75", _
                                                                                                                           .MusicMappingCommand = "%patch $3103E", _
                                                                                                                           .MusicMappingLengthCommand = "%patch $8A88", _
                                                                                                                           .OriginalMusicPtr = 51795, _
                                                                                                                           .AudioHedCommand = "%patchfile $20C50", .AudioDctCommand = "%patchfile $36EEE"}
        k6.Defaults.InfoplaneTileCount = 126
        k6.Defaults.MapEdgeTile = 1008

        k6.Defaults.InfoplaneInspector = New AbiatharFileConfig.LevelInspectorConfig()
        k6.Defaults.ResourceCounter = New AbiatharFileConfig.ResCounterConfig()
        ApplyPaths(k6.Defaults)
        Conf6(k6.Defaults.InfoplaneInspector, k6.Defaults.ResourceCounter)

        CreateBaseProfile(k6, "6")
        Profiles.Add(k6)

        ' No suggested file names, default set or patch generator are assigned for this profile,
        ' and it is the only one that turns ModifySignature on.
        Dim nk As New ProfileConfigEntry()

        nk.Name = "NetKeen"
        nk.SuggestNames = New ProfileConfigEntry.ProfileConfigNameSet()

        nk.Defaults = New AbiatharFileConfig()
        nk.Defaults.MapType = "Carmack"
        nk.Defaults.ModifySignature = True
        nk.Defaults.EgaSettings = New AbiatharFileConfig.GraphSettings() _
                                   With {.BackTileStart = 777, .BackTileCount = 1512, .ForeTileStart = 2289, .ForeTileCount = 2952, .EgaHeadEntryLength = 3}
        ' Unlike the other profiles, ImfStart 128 follows AdlibEnd 127 directly with no gap;
        ' mappings are off, as in kd.
        nk.Defaults.AudioSettings = New AbiatharFileConfig.AudioChunkConfig() _
                                   With {.PcStart = 0, .PcEnd = 63, .AdlibStart = 64, .AdlibEnd = 127, .ImfStart = 128, .ImfEnd = 187, .AllowMappings = False}

        nk.Defaults.InfoplaneTileCount = 126
        nk.Defaults.MapEdgeTile = 1008

        nk.Defaults.InfoplaneInspector = New AbiatharFileConfig.LevelInspectorConfig()
        nk.Defaults.ResourceCounter = New AbiatharFileConfig.ResCounterConfig()
        ApplyPaths(nk.Defaults)
        ' ConfNk also turns on AllowMultipleKeens, which no other helper sets.
        ConfNk(nk.Defaults.InfoplaneInspector, nk.Defaults.ResourceCounter)

        ' 'N' picks rows marked N, so Special ID 4 is named 'Health' here, matching the Health
        ' counter entry ConfGeneralTli adds for this profile.
        CreateBaseProfile(nk, "N")
        Profiles.Add(nk)

        ' The three profiles from here on set no MapDict or TileInfo names and no audio, patch,
        ' inspector or counter settings, and each turns on SwapBackgroundTileinfoFields.
        Dim bm1 As New ProfileConfigEntry()

        bm1.Name = "Bio Menace 1"
        bm1.SuggestNames = New ProfileConfigEntry.ProfileConfigNameSet()
        bm1.SuggestNames.EgaDict = New List(Of String) From {"EGADICT.BM1"}
        bm1.SuggestNames.EgaGraph = New List(Of String) From {"EGAGRAPH.BM1"}
        bm1.SuggestNames.EgaHead = New List(Of String) From {"EGAHEAD.BM1"}
        bm1.SuggestNames.GameMaps = New List(Of String) From {"MAPTEMP.BM1"}
        bm1.SuggestNames.MapHead = New List(Of String) From {"MAPHEAD.BM1"}

        bm1.Defaults = New AbiatharFileConfig()
        bm1.Defaults.MapType = "MapTemp"
        ' 413 + 1512 = 1925, keeping foreground right after background.
        bm1.Defaults.EgaSettings = New AbiatharFileConfig.GraphSettings() _
                                   With {.BackTileStart = 413, .BackTileCount = 1512, .ForeTileStart = 1925, .ForeTileCount = 2682, .EgaHeadEntryLength = 3}
        bm1.Defaults.InfoplaneTileCount = 90
        bm1.Defaults.MapEdgeTile = 93
        bm1.Defaults.SwapBackgroundTileinfoFields = True

        ' All three of these profiles pass GameID 'B', so they get identical property lists; for
        ' example, Special ID 1 is named 'Ladder'.
        CreateBaseProfile(bm1, "B")
        Profiles.Add(bm1)

        Dim bm2 As New ProfileConfigEntry()

        bm2.Name = "Bio Menace 2"
        bm2.SuggestNames = New ProfileConfigEntry.ProfileConfigNameSet()
        bm2.SuggestNames.EgaDict = New List(Of String) From {"EGADICT.BM2"}
        bm2.SuggestNames.EgaGraph = New List(Of String) From {"EGAGRAPH.BM2"}
        bm2.SuggestNames.EgaHead = New List(Of String) From {"EGAHEAD.BM2"}
        bm2.SuggestNames.GameMaps = New List(Of String) From {"MAPTEMP.BM2"}
        bm2.SuggestNames.MapHead = New List(Of String) From {"MAPHEAD.BM2"}

        bm2.Defaults = New AbiatharFileConfig()
        bm2.Defaults.MapType = "MapTemp"
        ' 442 + 1728 = 2170, keeping foreground right after background.
        bm2.Defaults.EgaSettings = New AbiatharFileConfig.GraphSettings() _
                                   With {.BackTileStart = 442, .BackTileCount = 1728, .ForeTileStart = 2170, .ForeTileCount = 2466, .EgaHeadEntryLength = 3}
        bm2.Defaults.InfoplaneTileCount = 90
        bm2.Defaults.MapEdgeTile = 93
        bm2.Defaults.SwapBackgroundTileinfoFields = True

        CreateBaseProfile(bm2, "B")
        Profiles.Add(bm2)

        Dim bm3 As New ProfileConfigEntry()

        bm3.Name = "Bio Menace 3"
        bm3.SuggestNames = New ProfileConfigEntry.ProfileConfigNameSet()
        bm3.SuggestNames.EgaDict = New List(Of String) From {"EGADICT.BM3"}
        bm3.SuggestNames.EgaGraph = New List(Of String) From {"EGAGRAPH.BM3"}
        bm3.SuggestNames.EgaHead = New List(Of String) From {"EGAHEAD.BM3"}
        bm3.SuggestNames.GameMaps = New List(Of String) From {"MAPTEMP.BM3"}
        bm3.SuggestNames.MapHead = New List(Of String) From {"MAPHEAD.BM3"}

        bm3.Defaults = New AbiatharFileConfig()
        bm3.Defaults.MapType = "MapTemp"
        ' 457 + 1080 = 1537, keeping foreground right after background.
        bm3.Defaults.EgaSettings = New AbiatharFileConfig.GraphSettings() _
                                   With {.BackTileStart = 457, .BackTileCount = 1080, .ForeTileStart = 1537, .ForeTileCount = 2682, .EgaHeadEntryLength = 3}
        bm3.Defaults.InfoplaneTileCount = 90
        bm3.Defaults.MapEdgeTile = 93
        bm3.Defaults.SwapBackgroundTileinfoFields = True

        CreateBaseProfile(bm3, "B")
        Profiles.Add(bm3)
    End Sub

    ''' <summary>
    ''' Adds the resource-counter entries shared by all four Conf* helpers; each entry is a tile ID,
    ''' a resource name and an amount per tile. The IDs mirror the special-property table, where 21
    ''' to 26 are the six point values, 27 is an extra life and 28 is ammo. Entries are appended, so
    ''' calling this twice on one counter duplicates them.
    ''' </summary>
    Private Shared Sub ConfGeneralTli(ByVal Counter As AbiatharFileConfig.ResCounterConfig, IsNetkeen As Boolean)
        ' Only ID 4 differs. With IsNetkeen True it counts 5 Health. Otherwise it counts 0.01
        ' Lives, matching the '1/100 life' name, so 100 such tiles add up to one life.
        If IsNetkeen Then
            Counter.Data.Add(New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry(4, "Health", 5))
        Else
            Counter.Data.Add(New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry(4, "Lives", 0.01D))
        End If
        Counter.Data.Add(New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry(21, "Points", 100))
        Counter.Data.Add(New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry(22, "Points", 200))
        Counter.Data.Add(New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry(23, "Points", 500))
        Counter.Data.Add(New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry(24, "Points", 1000))
        Counter.Data.Add(New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry(25, "Points", 2000))
        Counter.Data.Add(New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry(26, "Points", 5000))
        Counter.Data.Add(New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry(27, "Lives", 1))
        Counter.Data.Add(New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry(28, "Ammo", 5))
    End Sub

    ''' <summary>
    ''' Wraps a single ammo ID in a one-element array and forwards to the array overload; ConfD and
    ''' ConfNk use this form.
    ''' </summary>
    Private Shared Sub ConfGeneralPoints(ByVal Inspector As AbiatharFileConfig.LevelInspectorConfig, PointsStart As Integer, Ammunition As Integer, ExtraLife As Integer)
        ConfGeneralPoints(Inspector, PointsStart, New Integer() {Ammunition}, ExtraLife)
    End Sub

    ''' <summary>
    ''' Appends inspector entries for an extra life, ammo and the six point values. PointsStart is
    ''' the first of six consecutive IDs, and Ammunition lists every ID that gives ammo. A negative
    ''' ExtraLife skips the life entry, which ConfNk uses by passing -1.
    ''' </summary>
    Private Shared Sub ConfGeneralPoints(ByVal Inspector As AbiatharFileConfig.LevelInspectorConfig, PointsStart As Integer, Ammunition() As Integer, ExtraLife As Integer)
        ' Zero still counts as an ID here; only values below zero skip the entry.
        If Not ExtraLife < 0 Then
            Dim elEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
            elEntry.AppliesTo = New List(Of Integer) From {ExtraLife}
            elEntry.Resources = New List(Of AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData)({New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData() With {.ResType = "Lives", .Value = 1}})
            Inspector.Data.Add(elEntry)
        End If

        ' All ammo IDs share this one entry worth 5 Ammo, so Conf4's {34, 68} yields a single
        ' entry covering both.
        Dim keensEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        keensEntry.AppliesTo = New List(Of Integer)
        For Each Id As Integer In Ammunition
            keensEntry.AppliesTo.Add(Id)
        Next
        keensEntry.Resources = New List(Of AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData)({New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData() With {.ResType = "Ammo", .Value = 5}})
        Inspector.Data.Add(keensEntry)

        ' IDs PointsStart to PointsStart+5 each get their own entry, worth 100, 200, 500, 1000,
        ' 2000 and 5000 Points in that order. With PointsStart 61 that is 61 for 100 up to 66 for
        ' 5000; ConfD's 21 gives 21 to 26. The value array and the loop bound of 5 must keep
        ' matching lengths.
        For i As Integer = 0 To 5
            Dim pointsEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
            pointsEntry.AppliesTo = New List(Of Integer) From {PointsStart + i}
            pointsEntry.Resources = New List(Of AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData)({New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData() With {.ResType = "Points", .Value = {100, 200, 500, 1000, 2000, 5000}(i)}})
            Inspector.Data.Add(pointsEntry)
        Next
    End Sub

    ''' <summary>
    ''' Fills the kd inspector and counter. Besides the shared entries, it marks player-start and
    ''' special tiles and gives several IDs their own resources or sprite costs.
    ''' </summary>
    Private Shared Sub ConfD(ByVal Inspector As AbiatharFileConfig.LevelInspectorConfig, ByVal Counter As AbiatharFileConfig.ResCounterConfig)
        ' =========
        ' Set up main resources
        ' =========

        ConfGeneralTli(Counter, False)

        ' =========
        ' Set up points and extra life (keens and ammo provided later)
        ' =========

        ConfGeneralPoints(Inspector, 21, 30, 27)

        ' Set up Keen-only tiles
        Dim keenEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        ' IDs 1 and 2 are flagged IsKeen and InvalidOnMap; Conf5 and Conf6 use the same pair,
        ' Conf4 adds 42, and ConfNk extends it to 4.
        keenEntry.AppliesTo = New List(Of Integer) From {1, 2}
        keenEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.InvalidOnMap = True, .IsKeen = True}
        Inspector.Data.Add(keenEntry)


        ' =========
        ' Set up object tiles
        ' =========
        Dim compEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        ' ID 19 is IsKeen as well but flagged InvalidInLevel instead of InvalidOnMap; Conf4 to
        ' Conf6 give ID 3 the same pair of flags.
        compEntry.AppliesTo = New List(Of Integer) From {19}
        compEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.InvalidInLevel = True, .IsKeen = True}
        Inspector.Data.Add(compEntry)


        Dim egEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        egEntry.AppliesTo = New List(Of Integer) From {28}
        ' One entry may list several resources: ID 28 counts 3 Lives, 8 Ammo and 10000 Points
        ' together.
        egEntry.Resources = New List(Of AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData)({New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData() With {.ResType = "Lives", .Value = 3}, _
                                                                               New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData() With {.ResType = "Ammo", .Value = 8}, _
                                                                               New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData() With {.ResType = "Points", .Value = 10000}})
        Inspector.Data.Add(egEntry)

        Dim gemEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        gemEntry.AppliesTo = New List(Of Integer) From {61}
        gemEntry.Resources = New List(Of AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData)({New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData() With {.ResType = "Points", .Value = 100000}})
        ' Unlike the neighbouring entries, this one does not assign a new Data object; it sets
        ' SpriteCost on the Data the fresh entry already carries, alongside 100000 Points.
        gemEntry.Data.SpriteCost = 6
        Inspector.Data.Add(gemEntry)

        Dim poleEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        poleEntry.AppliesTo = New List(Of Integer) From {29}
        poleEntry.Resources = New List(Of AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData)({New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData() With {.ResType = "Ammo", .Value = 1}})
        Inspector.Data.Add(poleEntry)

        Dim signEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        ' These IDs get an entry with neither Resources nor Data assigned, so they carry only what
        ' a new entry holds; the generalObjEntry lists in the other helpers are built the same
        ' way.
        signEntry.AppliesTo = New List(Of Integer) From {41, 42, 43, 45, 46, 47, 48, 57, 58, 59}
        Inspector.Data.Add(signEntry)

        Dim zapEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        zapEntry.AppliesTo = New List(Of Integer) From {31}
        ' Bombs is a resource name ConfGeneralTli never uses; ConfNk uses it too, at 3 per tile
        ' for ID 70.
        zapEntry.Resources = New List(Of AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData)({New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData() With {.ResType = "Bombs", .Value = 1}})
        Inspector.Data.Add(zapEntry)

        Dim gdEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        gdEntry.AppliesTo = New List(Of Integer) From {49}
        ' A cost of 2 sprites for ID 49, against 1 for each of the flame IDs 50 to 52 below.
        gdEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.SpriteCost = 2}
        Inspector.Data.Add(gdEntry)

        Dim flamesEntries As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        flamesEntries.AppliesTo = New List(Of Integer) From {50, 51, 52}
        flamesEntries.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.SpriteCost = 1}
        Inspector.Data.Add(flamesEntries)

        ' Fire effects would have to be handled in a special way!
    End Sub

    ''' <summary>
    ''' Gives FileConf a new PathConfig and fills all nine fields. X gets 31, and the other eight
    ''' get each of 91 to 98 exactly once. Every profile that calls this gets the same numbers.
    ''' </summary>
    Private Shared Sub ApplyPaths(ByVal FileConf As AbiatharFileConfig)
        FileConf.Paths = New AbiatharFileConfig.PathConfig()
        FileConf.Paths.X = 31
        FileConf.Paths.R = 92
        FileConf.Paths.UR = 95
        FileConf.Paths.U = 91
        FileConf.Paths.UL = 98
        FileConf.Paths.L = 94
        FileConf.Paths.DL = 97
        FileConf.Paths.D = 93
        FileConf.Paths.DR = 96
    End Sub

    ''' <summary>
    ''' Fills the k4 inspector and counter. Points go at 61 to 66, ammo at 34 and 68 and an extra
    ''' life at 67, followed by player, flag and object tiles, two scroll markers and per-difficulty
    ''' sprite entries.
    ''' </summary>
    Private Shared Sub Conf4(ByVal Inspector As AbiatharFileConfig.LevelInspectorConfig, ByVal Counter As AbiatharFileConfig.ResCounterConfig)
        ' =========
        ' Set up main resources
        ' =========

        ConfGeneralTli(Counter, False)

        ' =========
        ' Set up points and extra life (keens and ammo provided later)
        ' =========

        ConfGeneralPoints(Inspector, 61, {34, 68}, 67)

        ' Set up Keen-only tiles
        Dim keenEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        ' 42 joins 1 and 2 as a player-start tile, in this profile only.
        keenEntry.AppliesTo = New List(Of Integer) From {1, 2, 42}
        keenEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.InvalidOnMap = True, .IsKeen = True}
        Inspector.Data.Add(keenEntry)


        Dim flagEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        ' ID 36 is flagged both InvalidOnMap and InvalidInLevel, without IsKeen.
        flagEntry.AppliesTo = New List(Of Integer) From {36}
        flagEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.InvalidOnMap = True, .InvalidInLevel = True}
        Inspector.Data.Add(flagEntry)

        Dim compEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        compEntry.AppliesTo = New List(Of Integer) From {3}
        compEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.InvalidInLevel = True, .IsKeen = True}
        Inspector.Data.Add(compEntry)

        ' Set up object tiles
        Dim generalObjEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        ' IDs registered with no data; none of them also appears in any other entry this helper
        ' adds.
        generalObjEntry.AppliesTo = New List(Of Integer) From {4, 6, 7, 8, 9, 10, 11, 12, 14, 15, 18, 19, 20, 21, 22, 27, 28, 29, 30, 32, 35, 57, 58, 59, 60, 69, 70, 71, 72}
        Inspector.Data.Add(generalObjEntry)

        ' Scrolls
        For i As Integer = 0 To 1
            ' i = 0 makes ID 25 a horizontal scroll and i = 1 makes ID 26 a vertical one, both at
            ' SpriteCost 0.
            Dim scrEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
            scrEntry.AppliesTo = New List(Of Integer) From {25 + i}
            scrEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.SpriteCost = 0, _
                                                                                                                                   .IsHorizontalScroll = (i = 0), _
                                                                                                                                   .IsVerticalScroll = (i = 1)}
            Inspector.Data.Add(scrEntry)
        Next

        ' Difficulty handling
        Dim normalIDs(,) As Integer = {{5, 17, 53}, {23, 49, 79}, {24, 50, 83}}
        For sDiff As Integer = 0 To 2
            Dim normalEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
            Dim normalAppliesTo As New List(Of Integer)
            For sType As Integer = 0 To 2
                normalAppliesTo.Add(normalIDs(sDiff, sType))
                ' Row 0 covers 5, 17, 53, 54 and 55; row 1 covers 23, 49, 79, 80 and 81; row 2
                ' covers 24, 50, 83, 84 and 85. Each entry costs one sprite and carries a
                ' DifficultySplit equal to its row.
                If sType = 2 Then
                    normalAppliesTo.Add(normalIDs(sDiff, sType) + 1)
                    normalAppliesTo.Add(normalIDs(sDiff, sType) + 2)
                End If
            Next
            normalEntry.AppliesTo = normalAppliesTo
            normalEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.SpriteCost = 1, .DifficultySplit = sDiff}
            Inspector.Data.Add(normalEntry)
        Next

        Dim medEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        ' The medium and hard lists pair up by position (43 with 44 and so on), each hard ID one
        ' above its medium partner; neither entry sets SpriteCost.
        medEntry.AppliesTo = New List(Of Integer) From {43, 45, 47, 51, 73, 77, 87}
        medEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.DifficultySplit = 1}
        Inspector.Data.Add(medEntry)

        Dim hardEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        hardEntry.AppliesTo = New List(Of Integer) From {44, 46, 48, 52, 74, 78, 88}
        hardEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.DifficultySplit = 2}
        Inspector.Data.Add(hardEntry)
    End Sub

    ''' <summary>
    ''' Same shared setup as Conf4, but with ammo at 68 and 69. It then adds player and special
    ''' tiles, plain object IDs, one scroll marker and medium and hard lists. Loops add two star
    ''' groups, three per-difficulty sprite groups and a pair flagged SplitDiffLE.
    ''' </summary>
    Private Shared Sub Conf5(ByVal Inspector As AbiatharFileConfig.LevelInspectorConfig, ByVal Counter As AbiatharFileConfig.ResCounterConfig)
        ' =========
        ' Set up main resources
        ' =========

        ConfGeneralTli(Counter, False)

        ' =========
        ' Set up points and extra life (keens and ammo provided later)
        ' =========

        ConfGeneralPoints(Inspector, 61, {68, 69}, 67)

        ' Set up Keen-only tiles
        Dim keenEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        keenEntry.AppliesTo = New List(Of Integer) From {1, 2}
        keenEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.InvalidOnMap = True, .IsKeen = True}
        Inspector.Data.Add(keenEntry)

        Dim compEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        compEntry.AppliesTo = New List(Of Integer) From {3}
        compEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.InvalidInLevel = True, .IsKeen = True}
        Inspector.Data.Add(compEntry)

        ' Set up object tiles
        Dim generalObjEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        generalObjEntry.AppliesTo = New List(Of Integer) From {4, 10, 16, 19, 22, 27, 28, 29, 30, 32, 35, 36, 37, 38, 39, 40, _
                                                               42, 45, 46, 47, 48, 57, 58, 59, 60, 70, 71, 74, 77, 80, 81, _
                                                               82, 83, 84, 85, 86, 87, 105, 124}

        Inspector.Data.Add(generalObjEntry)

        Dim verScrollEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        ' Only ID 25 gets a scroll entry here, and it is flagged IsHorizontalScroll, not
        ' IsVerticalScroll.
        verScrollEntry.AppliesTo = New List(Of Integer) From {25}
        verScrollEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.SpriteCost = 0, _
                                                                                                                               .IsHorizontalScroll = True}
        Inspector.Data.Add(verScrollEntry)


        Dim medEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        ' The medium and hard lists hold 14 IDs each and pair up by position. Most hard IDs sit
        ' one above their medium partner, while 49 to 52 pair with 53 to 56.
        medEntry.AppliesTo = New List(Of Integer) From {5, 11, 17, 20, 23, 43, 49, 50, 51, 52, 72, 75, 78, 106}
        medEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.DifficultySplit = 1}
        Inspector.Data.Add(medEntry)

        Dim hardEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        hardEntry.AppliesTo = New List(Of Integer) From {6, 12, 18, 21, 24, 44, 53, 54, 55, 56, 73, 76, 79, 107}
        hardEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.DifficultySplit = 2}
        Inspector.Data.Add(hardEntry)

        ' i = 0 covers 13, 14 and 15 at sprite cost 11, and i = 1 covers 7, 8 and 9 at cost 3.
        ' Within a group, j is the difficulty, so ID 14 gets cost 11 and DifficultySplit 1.
        For i As Integer = 0 To 1
            Dim starIDBase As Integer = {13, 7}(i)
            For j As Integer = 0 To 2
                Dim starEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
                starEntry.AppliesTo = New List(Of Integer) From {starIDBase + j}
                starEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.SpriteCost = {11, 3}(i), _
                                                                                                                                           .DifficultySplit = j}
                Inspector.Data.Add(starEntry)
            Next
        Next

        ' monster things are at 88+ but they are only god entities.
        For i As Integer = 0 To 2
            Dim gdEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
            ' Difficulty i applies to three IDs at once, each at sprite cost 1: i = 0 gives 88, 99
            ' and 102, and i = 2 gives 90, 101 and 104.
            gdEntry.AppliesTo = New List(Of Integer) From {88 + i, 99 + i, 102 + i}
            gdEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.DifficultySplit = i, _
                                                                                                                   .SpriteCost = 1}
            Inspector.Data.Add(gdEntry)
        Next

        For i As Integer = 0 To 1
            Dim ampEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
            ' IDs 33 and 34 get DifficultySplit 0 and 1 with SplitDiffLE set; Conf6 repeats this
            ' pair.
            ampEntry.AppliesTo = New List(Of Integer) From {33 + i}
            ampEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.DifficultySplit = i, _
                                                                                                                                        .SplitDiffLE = True}
            Inspector.Data.Add(ampEntry)
        Next
    End Sub

    ''' <summary>
    ''' Same shape as Conf5, except that both scroll markers are added as in Conf4 and a three-entry
    ''' loop covers IDs 41 to 43; there are no star or sprite-group loops.
    ''' </summary>
    Private Shared Sub Conf6(ByVal Inspector As AbiatharFileConfig.LevelInspectorConfig, ByVal Counter As AbiatharFileConfig.ResCounterConfig)
        ' =========
        ' Set up main resources
        ' =========

        ConfGeneralTli(Counter, False)

        ' =========
        ' Set up points and extra life (keens and ammo provided later)
        ' =========

        ConfGeneralPoints(Inspector, 61, {68, 69}, 67)

        ' Set up Keen-only tiles
        Dim keenEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        keenEntry.AppliesTo = New List(Of Integer) From {1, 2}
        keenEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.InvalidOnMap = True, .IsKeen = True}
        Inspector.Data.Add(keenEntry)

        Dim compEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        compEntry.AppliesTo = New List(Of Integer) From {3}
        compEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.InvalidInLevel = True, .IsKeen = True}
        Inspector.Data.Add(compEntry)

        ' Set up object tiles
        Dim generalObjEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        generalObjEntry.AppliesTo = New List(Of Integer) From {4, 7, 8, 9, 10, 11, 12, 13, 14, 18, 24, 27, 28, 29, 30, 32, 35, 36, _
                                                               37, 38, 39, 40, 47, 50, 57, 58, 59, 60, 70, 73, 76, 79, 82, _
                                                               85, 88, 89, 99, 100, 101, 102}

        Inspector.Data.Add(generalObjEntry)

        For i As Integer = 0 To 1
            Dim scrEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
            scrEntry.AppliesTo = New List(Of Integer) From {25 + i}
            scrEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.SpriteCost = 0, _
                                                                                                                   .IsHorizontalScroll = (i = 0), _
                                                                                                                   .IsVerticalScroll = (i = 1)}
            Inspector.Data.Add(scrEntry)
        Next

        Dim medEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        ' Eleven medium and eleven hard IDs, each hard ID directly above its partner, for example
        ' 103 and 104.
        medEntry.AppliesTo = New List(Of Integer) From {5, 19, 48, 51, 71, 74, 77, 80, 83, 86, 103}
        medEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.DifficultySplit = 1}
        Inspector.Data.Add(medEntry)

        Dim hardEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        hardEntry.AppliesTo = New List(Of Integer) From {6, 20, 49, 52, 72, 75, 78, 81, 84, 87, 104}
        hardEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.DifficultySplit = 2}
        Inspector.Data.Add(hardEntry)

        For i As Integer = 0 To 1
            Dim ampEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
            ampEntry.AppliesTo = New List(Of Integer) From {33 + i}
            ampEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.DifficultySplit = i, _
                                                                                                                                        .SplitDiffLE = True}
            Inspector.Data.Add(ampEntry)
        Next

        ' i = 0 gives 41 plus 53 to 56 at difficulty 0, i = 1 gives 42 at difficulty 1, and i = 2
        ' gives 43 at difficulty 2, all at SpriteCost 0.
        For i As Integer = 0 To 2
            Dim gorpEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
            gorpEntry.AppliesTo = New List(Of Integer) From {41 + i}
            If i = 0 Then
                For j As Integer = 53 To 56
                    gorpEntry.AppliesTo.Add(j)
                Next
            End If
            gorpEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.DifficultySplit = i, _
                                                                                                                    .SpriteCost = 0}
            Inspector.Data.Add(gorpEntry)
        Next
    End Sub

    ''' <summary>
    ''' Sets up nk: multiple player starts allowed, the Health variant of the counter, points at 61
    ''' to 66 and ammo at 68 with no extra-life entry. It adds four player-start IDs, a bomb pickup
    ''' and plain object IDs, and no difficulty entries.
    ''' </summary>
    Private Shared Sub ConfNk(ByVal Inspector As AbiatharFileConfig.LevelInspectorConfig, ByVal Counter As AbiatharFileConfig.ResCounterConfig)
        Inspector.AllowMultipleKeens = True


        ' =========
        ' Set up main resources
        ' =========

        ConfGeneralTli(Counter, True)

        ' =========
        ' Set up points and extra life (keens and ammo provided later)
        ' =========

        ConfGeneralPoints(Inspector, 61, 68, -1)

        ' Set up Keen-only tiles
        Dim keenEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        ' Four start tiles instead of two, in line with AllowMultipleKeens above.
        keenEntry.AppliesTo = New List(Of Integer) From {1, 2, 3, 4}
        keenEntry.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData() With {.InvalidOnMap = True, .IsKeen = True}
        Inspector.Data.Add(keenEntry)

        ' Set up object tiles
        Dim bombEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        bombEntry.AppliesTo = New List(Of Integer) From {70}
        bombEntry.Resources = New List(Of AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData)({New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData() With {.ResType = "Bombs", .Value = 3}})
        Inspector.Data.Add(bombEntry)

        Dim generalObjEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry()
        generalObjEntry.AppliesTo = New List(Of Integer) From {27, 28, 29, 30, 32, 33, 34, 35, 36, 37, 38, 39, 40, 57, 58, _
                                                               59, 60, 80, 81, 82, 83, 84, 85, 86, 87}
        Inspector.Data.Add(generalObjEntry)

    End Sub

    ''' <summary>
    ''' Upgrades settings loaded from an older version in place. Each If compares the stored version
    ''' with one threshold, so a file older than V2Point6 passes through every later step in order.
    ''' Replacement values come from a full default instance built at most once, by the first step
    ''' that needs it.
    ''' </summary>
    Public Sub AdaptVersion()
        ' The enum order of VersionID is what every comparison below depends on.
        Dim LastVersion As Versioning.VersionID = Versioning.GetVersionByName(LastSavedVersion).ID

        If LastVersion < Versioning.VersionID.V2Point6 Then
            For Each Profile In Profiles
                ' Renaming first lets the name-based lookups in later steps find this profile
                ' under its current name.
                If Profile.Name = "Dreams" Then
                    Profile.Name = "Keen Dreams"
                End If
                ' Each profile's own defaults are upgraded from the old version ID before any step
                ' below replaces parts of them.
                Profile.Defaults.AdaptVersion(LastVersion)
            Next
        End If

        ' Reference copy of the built-in profiles, created lazily by InitDefaultConfig so that
        ' nothing is built when no step applies. Every step that reads it invokes
        ' InitDefaultConfig first.
        Dim KDDefaultConfig As AbiatharProfilesConfig = Nothing
        Dim InitDefaultConfig As Action =
            Sub()
                If KDDefaultConfig Is Nothing Then KDDefaultConfig = New AbiatharProfilesConfig()
            End Sub

        ' Appends every default profile whose name starts with the tested prefix, taking the
        ' objects straight from the reference copy.
        If LastVersion < Versioning.VersionID.V2Point8Beta1 Then
            InitDefaultConfig.Invoke()
            For Each Profile In KDDefaultConfig.Profiles
                If Profile.Name.StartsWith("Bio Menace") Then
                    Me.Profiles.Add(Profile)
                End If
            Next
        End If

        ' Profiles are matched by exact Name. Each match takes the default's AudioSettings and
        ' PatchGenerator; a profile with no default of that name keeps its own.
        If LastVersion < Versioning.VersionID.V2Point8Point3 Then
            InitDefaultConfig.Invoke()
            For Each Profile In Profiles
                Dim DefaultEntry = KDDefaultConfig.Profiles.Find(Function(prof) prof.Name = Profile.Name)
                If DefaultEntry IsNot Nothing Then
                    Profile.Defaults.AudioSettings = DefaultEntry.Defaults.AudioSettings
                    Profile.Defaults.PatchGenerator = DefaultEntry.Defaults.PatchGenerator
                End If
            Next
        End If

        If LastVersion < Versioning.VersionID.V2Point8Point5 Then
            InitDefaultConfig.Invoke()
            ' Repeats the previous copy for the kd profile alone. If no saved profile has that
            ' name, nothing changes. The default lookup finds it because the full constructor
            ' always adds kd.
            Dim KeenDreamsEntry As ProfileConfigEntry = Profiles.Find(Function(pe) pe.Name = "Keen Dreams")
            If KeenDreamsEntry IsNot Nothing Then
                Dim KeenDreamsDefaultEntry As ProfileConfigEntry = KDDefaultConfig.Profiles.Find(Function(pe) pe.Name = "Keen Dreams")
                KeenDreamsEntry.Defaults.AudioSettings = KeenDreamsDefaultEntry.Defaults.AudioSettings
                KeenDreamsEntry.Defaults.PatchGenerator = KeenDreamsDefaultEntry.Defaults.PatchGenerator
            End If
        End If

        If LastVersion < Versioning.VersionID.V2Point9Point1 Then
            InitDefaultConfig.Invoke()
            Dim KeenDreamsEntry As ProfileConfigEntry = Profiles.Find(Function(pe) pe.Name = "Keen Dreams")
            If KeenDreamsEntry IsNot Nothing Then
                Dim KeenDreamsDefaultEntry As ProfileConfigEntry = KDDefaultConfig.Profiles.Find(Function(pe) pe.Name = "Keen Dreams")
                ' Only the inspector settings are replaced; that profile's counter is left as
                ' saved.
                KeenDreamsEntry.Defaults.InfoplaneInspector = KeenDreamsDefaultEntry.Defaults.InfoplaneInspector
            End If
        End If

        ' Two parts: first the nk profile's audio settings, then the tile-property lists and swap
        ' flag of every name-matched profile, so earlier edits to property names are replaced by
        ' the built-in tables.
        If LastVersion < Versioning.VersionID.V2Point10 Then
            InitDefaultConfig.Invoke()

            Dim NetkeenEntry As ProfileConfigEntry = Profiles.Find(Function(pe) pe.Name = "NetKeen")
            If NetkeenEntry IsNot Nothing Then
                Dim NetkeenDefaultEntry As ProfileConfigEntry = KDDefaultConfig.Profiles.Find(Function(pe) pe.Name = "NetKeen")
                NetkeenEntry.Defaults.AudioSettings = NetkeenDefaultEntry.Defaults.AudioSettings
            End If

            For Each Profile In Profiles
                Dim DefaultEntry = KDDefaultConfig.Profiles.Find(Function(prof) prof.Name = Profile.Name)
                If DefaultEntry IsNot Nothing Then
                    Profile.Defaults.TilePropertyValues = DefaultEntry.Defaults.TilePropertyValues
                    Profile.Defaults.SwapBackgroundTileinfoFields = DefaultEntry.Defaults.SwapBackgroundTileinfoFields
                End If
            Next
        End If

        If LastVersion < Versioning.VersionID.V2Point11 Then
            InitDefaultConfig.Invoke()

            Dim K5Entry As ProfileConfigEntry = Profiles.Find(Function(pe) pe.Name = "Keen 5")
            If K5Entry IsNot Nothing Then
                Dim K5DefaultEntry As ProfileConfigEntry = KDDefaultConfig.Profiles.Find(Function(pe) pe.Name = "Keen 5")
                ' Copies only EgaDictOverrideCommand into the existing PatchGenerator instead of
                ' replacing the whole object, so the saved profile's PatchGenerator must be set.
                K5Entry.Defaults.PatchGenerator.EgaDictOverrideCommand = K5DefaultEntry.Defaults.PatchGenerator.EgaDictOverrideCommand
            End If
        End If

        ' Set to latest version
        LastSavedVersion = Versioning.CurrentVersionName
    End Sub
End Class
