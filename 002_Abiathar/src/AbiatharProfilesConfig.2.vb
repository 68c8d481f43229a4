' Builds the default list of editor profiles, each pairing a display name with candidate resource
' file names and a default AbiatharFileConfig. The constructor creates five entries in a fixed
' order. For each one it fills the graphics tile ranges, patch-generator settings and map tile
' numbers inline, then hands the entry's new InfoplaneInspector and ResourceCounter to one
' per-profile helper (ConfD, Conf4, Conf5, Conf6 or ConfNk). Those helpers share two building
' blocks: ConfGeneralTli fills the counter with numbered resource rows, and ConfGeneralPoints adds
' the extra-life, ammo and six point-value rows to the inspector. Each helper then appends its own
' rows. ApplyPaths gives only the last three profiles a direction table, and since every helper
' appends to the objects it is given, those objects must exist before the call.
Partial Public Class AbiatharProfilesConfig
    Inherits Interop.BriberiaConfig

    Public Sub New()
        ' Every freshly built configuration is stamped with the current version name; the profiles
        ' below are the defaults that go with it.
        LastSavedVersion = Versioning.CurrentVersionName
        ' Starts from an empty list, so the five entries below are the whole default set, held in
        ' the order they are added.
        Profiles = New List(Of ProfileConfigEntry)
        ' One variable is reused for every profile, but each block assigns a New entry before
        ' filling it; without that, all five list items would be the same object and hold only the
        ' last profile's values.
        Dim NewEntry As ProfileConfigEntry

        'Dreams

        NewEntry = New ProfileConfigEntry()
        ' Name is also what ToString returns, so it is the text shown wherever an entry is
        ' converted to a string.
        NewEntry.Name = "Dreams"
        ' SuggestNames must be created before the With block below writes its lists into it.
        NewEntry.SuggestNames = New ProfileConfigEntry.ProfileConfigNameSet
        With NewEntry.SuggestNames
            ' Each property gets its own list of candidate file names for that resource kind;
            ' NULL.DCT appears in the EgaDict list of this profile and of the next three.
            .EgaDict = {"EGADICT.KDR", "EGADICT.DRE", "EGADCT.KDR", "NULL.DCT"}.ToList
            .EgaGraph = {"KDREAMS.EGA", "EGAGRAPH.KDR", "EGAGRAPH.DRE"}.ToList
            .EgaHead = {"EGAHEAD.KDR", "EGAHEAD.DRE"}.ToList
            .GameMaps = {"KDREAMS.MAP", "GAMEMAPS.KDR", "GAMEMAPS.CK7", "GAMEMAPS.DRE"}.ToList
            .MapDict = {"MAPDICT.KDR", "MAPDICT.CK7", "MAPDCT.KDR", "MAPDICT.DRE"}.ToList
            .MapHead = {"MAPHEAD.KDR", "MAPHEAD.CK7", "MAPHEAD.DRE"}.ToList
            .TileInfo = {"KDREAMS.TLI", "DREAMS.TLI", "KEEN7.TLI", "KEEND.TLI", "TILES.KDR", "TILEINFO.KDR", "TILES.DRE"}.ToList
        End With
        ' Defaults holds the file settings this profile starts with; HuffCompressedMaps is set to
        ' True only in this profile.
        NewEntry.Defaults = New AbiatharFileConfig
        NewEntry.Defaults.HuffCompressedMaps = True
        ' Background tiles start at 370 and run for 1440 entries, ending just before 1810, where
        ' the foreground tiles start; every profile keeps ForeTileStart equal to BackTileStart
        ' plus BackTileCount. EgaHeadEntryLength is 4 here and 3 in all other profiles.
        NewEntry.Defaults.EgaSettings = New AbiatharFileConfig.GraphSettings With
            {
            .BackTileStart = 370,
            .BackTileCount = 1440,
            .ForeTileStart = 1810,
            .ForeTileCount = 1206,
            .EgaHeadEntryLength = 4
        }
        NewEntry.Defaults.DefaultSet = "D"
        ' Only this profile sets MapDictCommand and BypassStart; each command here is a %patchfile
        ' prefix with a fixed hex offset and a trailing space.
        NewEntry.Defaults.PatchGenerator = New AbiatharFileConfig.PatchConfig With
            {
            .CKPatchExtension = "KDR",
            .MapDictCommand = "%patchfile $29C46 ",
            .MapHeadCommand = "%patchfile $1FA50 ",
            .TileInfoCommand = "%patchfile $1FC46 ",
            .BypassStart = True
        }
        ' InfoplaneTileCount and MapEdgeTile differ per profile: 72 and 76 here, 108 and 973 in
        ' the next, and 126 and 1008 in the last three.
        NewEntry.Defaults.InfoplaneTileCount = 72
        NewEntry.Defaults.MapEdgeTile = 76
        ' Both objects are created empty here and must exist before ConfD runs, because it only
        ' appends rows to their Data collections.
        NewEntry.Defaults.InfoplaneInspector = New AbiatharFileConfig.LevelInspectorConfig
        NewEntry.Defaults.ResourceCounter = New AbiatharFileConfig.ResCounterConfig
        ' This profile never calls ApplyPaths, so its Paths stays whatever a new
        ' AbiatharFileConfig holds.
        ConfD(NewEntry.Defaults.InfoplaneInspector, NewEntry.Defaults.ResourceCounter)
        Profiles.Add(NewEntry)

        'Keen 4

        NewEntry = New ProfileConfigEntry()
        NewEntry.Name = "Keen 4"
        NewEntry.SuggestNames = New ProfileConfigEntry.ProfileConfigNameSet
        With NewEntry.SuggestNames
            ' Unlike the first profile, no MapDict list is assigned here.
            .EgaDict = {"EGADICT.CK4", "EGADCT.CK4", "NULL.DCT"}.ToList
            .EgaGraph = {"EGAGRAPH.CK4", "KEEN4.EGA"}.ToList
            .EgaHead = {"EGAHEAD.CK4"}.ToList
            .GameMaps = {"GAMEMAPS.CK4", "CUSTMAPS.CK4", "EDITMAPS.CK4"}.ToList
            .MapHead = {"MAPHEAD.CK4"}.ToList
            .TileInfo = {"KEEN4.TLI", "TILEINFO.CK4", "TILES.CK4"}.ToList
        End With
        NewEntry.Defaults = New AbiatharFileConfig
        ' 523 + 1296 = 1819, so again the foreground range starts where the background range ends.
        NewEntry.Defaults.EgaSettings = New AbiatharFileConfig.GraphSettings With
            {
            .BackTileStart = 523,
            .BackTileCount = 1296,
            .ForeTileStart = 1819,
            .ForeTileCount = 2916,
            .EgaHeadEntryLength = 3
        }
        NewEntry.Defaults.DefaultSet = "K4"
        ' Only three values are set here: the extension, a %maphead prefix for MapHead, and a
        ' %patchfile prefix with this profile's own offset for TileInfo.
        NewEntry.Defaults.PatchGenerator = New AbiatharFileConfig.PatchConfig With {
            .CKPatchExtension = "CK4",
            .MapHeadCommand = "%maphead ",
            .TileInfoCommand = "%patchfile $249C2 "
        }
        NewEntry.Defaults.InfoplaneTileCount = 108
        NewEntry.Defaults.MapEdgeTile = 973
        NewEntry.Defaults.InfoplaneInspector = New AbiatharFileConfig.LevelInspectorConfig
        NewEntry.Defaults.ResourceCounter = New AbiatharFileConfig.ResCounterConfig
        ' Conf4 adds the shared rows, then doors, signs, keycards and keygems split by difficulty.
        Conf4(NewEntry.Defaults.InfoplaneInspector, NewEntry.Defaults.ResourceCounter)
        Profiles.Add(NewEntry)

        'Keen 5

        NewEntry = New ProfileConfigEntry()
        NewEntry.Name = "Keen 5"
        NewEntry.SuggestNames = New ProfileConfigEntry.ProfileConfigNameSet
        With NewEntry.SuggestNames
            .EgaDict = {"EGADICT.CK5", "EGADCT.CK5", "NULL.DCT"}.ToList
            .EgaGraph = {"EGAGRAPH.CK5", "KEEN5.EGA"}.ToList
            .EgaHead = {"EGAHEAD.CK5"}.ToList
            .GameMaps = {"GAMEMAPS.CK5", "CUSTMAPS.CK5", "EDITMAPS.CK5"}.ToList
            .MapHead = {"MAPHEAD.CK5"}.ToList
            .TileInfo = {"KEEN5.TLI", "TILEINFO.CK5", "TILES.CK5"}.ToList
        End With
        NewEntry.Defaults = New AbiatharFileConfig
        ' 450 + 1512 = 1962; the same two counts, 1512 and 2952, reappear in the last profile at a
        ' later start.
        NewEntry.Defaults.EgaSettings = New AbiatharFileConfig.GraphSettings With
        {
            .BackTileStart = 450,
            .BackTileCount = 1512,
            .ForeTileStart = 1962,
            .ForeTileCount = 2952,
            .EgaHeadEntryLength = 3
        }
        NewEntry.Defaults.DefaultSet = "K5"
        NewEntry.Defaults.PatchGenerator = New AbiatharFileConfig.PatchConfig With {
            .CKPatchExtension = "CK5",
            .MapHeadCommand = "%maphead ",
            .TileInfoCommand = "%patchfile $25B22 "
        }
        NewEntry.Defaults.InfoplaneTileCount = 126
        NewEntry.Defaults.MapEdgeTile = 1008
        NewEntry.Defaults.InfoplaneInspector = New AbiatharFileConfig.LevelInspectorConfig
        NewEntry.Defaults.ResourceCounter = New AbiatharFileConfig.ResCounterConfig
        ' ApplyPaths replaces Paths with a new table; its order relative to Conf5 does not matter,
        ' since Conf5 touches only the inspector and counter.
        ApplyPaths(NewEntry.Defaults)
        Conf5(NewEntry.Defaults.InfoplaneInspector, NewEntry.Defaults.ResourceCounter)
        Profiles.Add(NewEntry)

        'Keen 6

        NewEntry = New ProfileConfigEntry()
        NewEntry.Name = "Keen 6"
        NewEntry.SuggestNames = New ProfileConfigEntry.ProfileConfigNameSet
        With NewEntry.SuggestNames
            .EgaDict = {"EGADICT.CK6", "EGADCT.CK6", "NULL.DCT"}.ToList
            .EgaGraph = {"EGAGRAPH.CK6", "KEEN6.EGA"}.ToList
            .EgaHead = {"EGAHEAD.CK6"}.ToList
            .GameMaps = {"GAMEMAPS.CK6", "CUSTMAPS.CK6", "EDITMAPS.CK6"}.ToList
            .MapHead = {"MAPHEAD.CK6"}.ToList
            .TileInfo = {"KEEN6.TLI", "TILEINFO.CK6", "TILES.CK6"}.ToList
        End With
        NewEntry.Defaults = New AbiatharFileConfig
        ' 438 + 2376 = 2814; this is the largest background range of the five profiles.
        NewEntry.Defaults.EgaSettings = New AbiatharFileConfig.GraphSettings With
        {
            .BackTileStart = 438,
            .BackTileCount = 2376,
            .ForeTileStart = 2814,
            .ForeTileCount = 2736,
            .EgaHeadEntryLength = 3
        }
        NewEntry.Defaults.DefaultSet = "K6"
        NewEntry.Defaults.PatchGenerator = New AbiatharFileConfig.PatchConfig With {
            .CKPatchExtension = "CK6",
            .MapHeadCommand = "%maphead ",
            .TileInfoCommand = "%patchfile $25212 "
        }
        NewEntry.Defaults.InfoplaneTileCount = 126
        NewEntry.Defaults.MapEdgeTile = 1008
        NewEntry.Defaults.InfoplaneInspector = New AbiatharFileConfig.LevelInspectorConfig
        NewEntry.Defaults.ResourceCounter = New AbiatharFileConfig.ResCounterConfig
        ApplyPaths(NewEntry.Defaults)
        Conf6(NewEntry.Defaults.InfoplaneInspector, NewEntry.Defaults.ResourceCounter)
        Profiles.Add(NewEntry)
        
        'NetKeen

        NewEntry = New ProfileConfigEntry()
        ' This entry sets no file-name lists, DefaultSet or PatchGenerator; its SuggestNames
        ' object is created but nothing is written into it.
        NewEntry.Name = "NetKeen"
        NewEntry.SuggestNames = New ProfileConfigEntry.ProfileConfigNameSet
        NewEntry.Defaults = New AbiatharFileConfig
        ' ModifySignature is set only in this profile.
        NewEntry.Defaults.ModifySignature = True
        ' 777 + 1512 = 2289, keeping the foreground range directly after the background range.
        NewEntry.Defaults.EgaSettings = New AbiatharFileConfig.GraphSettings With
        {
            .BackTileStart = 777,
            .BackTileCount = 1512,
            .ForeTileStart = 2289,
            .ForeTileCount = 2952,
            .EgaHeadEntryLength = 3
        }
        NewEntry.Defaults.InfoplaneTileCount = 126
        NewEntry.Defaults.MapEdgeTile = 1008
        NewEntry.Defaults.InfoplaneInspector = New AbiatharFileConfig.LevelInspectorConfig
        NewEntry.Defaults.ResourceCounter = New AbiatharFileConfig.ResCounterConfig
        ApplyPaths(NewEntry.Defaults)
        ' ConfNk is the only helper that lets the inspector accept several Keen tiles.
        ConfNk(NewEntry.Defaults.InfoplaneInspector, NewEntry.Defaults.ResourceCounter)
        Profiles.Add(NewEntry)

    End Sub

    ''' <summary>
    ''' Appends the same counter rows for every profile, keyed by the number in the first argument.
    ''' Row 4 is Health 5 when IsNetkeen is True and Lives 0.01 otherwise; rows 21 to 26 are Points
    ''' 100 to 5000; row 27 is Lives 1; row 28 is Ammo 5. Only ConfNk passes True.
    ''' </summary>
    Private Sub ConfGeneralTli(ByVal Counter As AbiatharFileConfig.ResCounterConfig, ByVal IsNetkeen As Boolean)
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
    ''' Overload for a single ammo tile: it wraps the tile in a one-element array and defers to the
    ''' array version, so both overloads add identical rows.
    ''' </summary>
    Private Sub ConfGeneralPoints(ByVal Inspector As AbiatharFileConfig.LevelInspectorConfig,
                                  ByVal PointsStart As Integer,
                                  ByVal Ammunition As Integer,
                                  ByVal ExtraLife As Integer)
        ConfGeneralPoints(Inspector, PointsStart, {Ammunition}, ExtraLife)
    End Sub

    ''' <summary>
    ''' Appends the inspector rows shared by all profiles, in this order: an optional extra-life
    ''' row, one ammo row listing every tile in Ammunition, then six point rows. Callers pass their
    ''' own tile numbers because these differ between profiles.
    ''' </summary>
    Private Sub ConfGeneralPoints(ByVal Inspector As AbiatharFileConfig.LevelInspectorConfig,
                                  ByVal PointsStart As Integer,
                                  ByVal Ammunition As Integer(),
                                  ByVal ExtraLife As Integer)
        ' A negative ExtraLife skips the extra-life row, which is how ConfNk leaves it out by
        ' passing -1; zero is still accepted as a tile number.
        If ExtraLife >= 0 Then
            Dim ELife As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
                .AppliesTo = {ExtraLife}.ToList,
                .Resources = {New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData With {
                                .ResType = "Lives",
                                .Value = 1
                }}.ToList
            }
            Inspector.Data.Add(ELife)
        End If
        ' All ammo tiles share one row worth 5 Ammo; an empty Ammunition array still adds this
        ' row, with an empty AppliesTo.
        Dim Ammo As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
                .AppliesTo = New List(Of Integer)
            }
        For Each i As Integer In Ammunition
            Ammo.AppliesTo.Add(i)
        Next
        Ammo.Resources = {New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData With {
                            .ResType = "Ammo",
                            .Value = 5
            }}.ToList
        Inspector.Data.Add(Ammo)
        ' Tiles PointsStart to PointsStart+5 map in order to 100, 200, 500, 1000, 2000 and 5000;
        ' with PointsStart 61, tile 61 is worth 100 and tile 66 is worth 5000. Each tile gets its
        ' own row.
        For i As Integer = 0 To 5
            Dim Points As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
                .AppliesTo = {PointsStart + i}.ToList,
                .Resources = {New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData With {
                                .ResType = "Points",
                                .Value = {100, 200, 500, 1000, 2000, 5000}(i)
                }}.ToList
            }
            Inspector.Data.Add(Points)
        Next
    End Sub

    ''' <summary>
    ''' Fills the first profile. Besides the shared rows, its tile-28 row carries two resources at
    ''' once (Lives 3 and Ammo 8), showing that one row's Resources may hold several entries.
    ''' </summary>
    Private Sub ConfD(ByVal Inspector As AbiatharFileConfig.LevelInspectorConfig,
                      ByVal Counter As AbiatharFileConfig.ResCounterConfig)
        ' False selects Lives 0.01 for row 4.
        ConfGeneralTli(Counter, False)
        ' Extra life is tile 27, ammo tile 30, and the point tiles run from 21 to 26; these shared
        ' rows land in Data ahead of the profile rows below.
        ConfGeneralPoints(Inspector, 21, 30, 27)
        'Cannot drop special tiles
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {1, 2}.ToList,
            .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                .InvalidOnMap = True,
                .IsKeen = True
            }
        })
        'Cannot drop keen on location 19 only
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {19}.ToList,
            .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                .InvalidInLevel = True,
                .IsKeen = True
            }
        })
        'Special tile for lives
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {28}.ToList,
            .Resources = {New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData With {
                            .ResType = "Lives",
                            .Value = 3
                         },
                          New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData With {
                            .ResType = "Ammo",
                            .Value = 8
                         }}.ToList
        })
        'Special tile for gems
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {29}.ToList,
            .Resources = {New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData With {
                            .ResType = "Ammo",
                            .Value = 1
                        }}.ToList
        })
        'Keycards
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {41, 42, 43, 45, 46, 47, 48, 57, 58, 59, 61}.ToList
        })
        'Ammo
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {31}.ToList,
            .Resources = {New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData With {
                            .ResType = "Bombs",
                            .Value = 1
                        }}.ToList
        })
        'Lollipop
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {49}.ToList,
            .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                .SpriteCost = 2
            }
        })
        'Popcorn, Fudgecicle, Balloon
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {50, 51, 52}.ToList,
            .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                .SpriteCost = 1
            }
        })
    End Sub

    ''' <summary>
    ''' Gives a profile its own direction table. X is 31; the four straight directions take 91 to 94
    ''' going clockwise from U (U 91, R 92, D 93, L 94), and the diagonals take 95 to 98 clockwise
    ''' from UR (UR 95, DR 96, DL 97, UL 98). Each call builds a new PathConfig, so profiles never
    ''' share one.
    ''' </summary>
    Private Sub ApplyPaths(ByVal FileConf As AbiatharFileConfig)
        FileConf.Paths = New AbiatharFileConfig.PathConfig With {
            .X = 31,
            .R = 92,
            .UR = 95,
            .U = 91,
            .UL = 98,
            .L = 94,
            .DL = 97,
            .D = 93,
            .DR = 96
        }
    End Sub

    ''' <summary>
    ''' Fills the second profile. Its ammo row covers two tiles, 34 and 68, and tile 42 joins 1 and
    ''' 2 in the row marked invalid on the map.
    ''' </summary>
    Private Sub Conf4(ByVal Inspector As AbiatharFileConfig.LevelInspectorConfig,
                      ByVal Counter As AbiatharFileConfig.ResCounterConfig)
        ConfGeneralTli(Counter, False)
        ' Points start at 61, so tiles 61 to 66 get 100 to 5000, and tile 67 is the extra life.
        ConfGeneralPoints(Inspector, 61, {34, 68}, 67)
        'Cannot drop special tiles
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {1, 2, 42}.ToList,
            .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                .InvalidOnMap = True,
                .IsKeen = True
            }
        })
        'Cannot drop keen on location 36 only (teleport in teleport out)
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {36}.ToList,
            .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                .InvalidOnMap = True,
                .InvalidInLevel = True
            }
        })
        'Cannot drop keen on location 3 only (Start level)
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {3}.ToList,
            .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                .InvalidInLevel = True,
                .IsKeen = True
            }
        })
        'Bad items
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {4, 6, 7, 8, 9, 10, 11, 12, 14, 15, 18, 19, 20, 21, 22, 27, 28, 29, 30, 32, 35, 57, 58, 59, 60, 69, 70, 71, 72}.ToList
        })
        'Normal door and sign
        For i As Integer = 0 To 1
            ' i = 0 gives tile 25 with horizontal scroll only, and i = 1 gives tile 26 with
            ' vertical scroll only; neither costs a sprite.
            Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
                    .AppliesTo = {25 + i}.ToList,
                    .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                        .SpriteCost = 0,
                        .IsHorizontalScroll = If(i = 0, True, False),
                        .IsVerticalScroll = If(i = 1, True, False)
                    }
            })
        Next
        'Keycards and doors
        Dim Keycards1 = {{5, 23, 24}, {17, 49, 50}, {53, 79, 83}}
        ' Each row of Keycards1 becomes one entry for difficulty split i, made of its three
        ' numbers plus the two after the last. Row 0 yields 5, 23, 24, 25, 26; row 1 yields 17,
        ' 49, 50, 51, 52; row 2 yields 53, 79, 83, 84, 85. Tiles 25 and 26 therefore also appear
        ' in the door and sign rows above.
        For i As Integer = 0 To 2
            ' A fresh entry and list for each row keep the three rows independent of one another.
            Dim Test As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry
            Dim ListForTest As New List(Of Integer)
            For j As Integer = 0 To 2
                ListForTest.Add(Keycards1(i, j))
                ' Only the last column is extended, by +1 and +2.
                If j = 2 Then
                    ListForTest.Add(Keycards1(i, j) + 1)
                    ListForTest.Add(Keycards1(i, j) + 2)
                End If
            Next
            Test.AppliesTo = ListForTest
            ' Every keycard row costs 1 sprite, and DifficultySplit equals the row index, 0 to 2.
            Test.Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                .SpriteCost = 1,
                .DifficultySplit = i
            }
            Inspector.Data.Add(Test)
        Next
        'Keygems
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {43, 45, 47, 51, 73, 77, 87}.ToList,
            .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                .DifficultySplit = 1
            }
        })
        ' This keygem set mirrors the one above, one tile higher (43 to 44, 45 to 46, up to 87 to
        ' 88), and takes split 2 instead of 1.
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {44, 46, 48, 52, 74, 78, 88}.ToList,
            .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                .DifficultySplit = 2
            }
        })
    End Sub

    ''' <summary>
    ''' Fills the third profile. Its ammo row covers 68 and 69, and unlike Conf4 it lists door and
    ''' keycard tiles directly rather than deriving them.
    ''' </summary>
    Private Sub Conf5(ByVal Inspector As AbiatharFileConfig.LevelInspectorConfig,
                      ByVal Counter As AbiatharFileConfig.ResCounterConfig)
        ConfGeneralTli(Counter, False)

        ConfGeneralPoints(Inspector, 61, {68, 69}, 67)
        'Cannot drop special tiles
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {1, 2}.ToList,
            .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                .InvalidOnMap = True,
                .IsKeen = True
            }
        })
        'Cannot drop keen on location 3, start level
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {3}.ToList,
            .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                .InvalidInLevel = True,
                .IsKeen = True
            }
        })
        'Bad Items
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {4, 10, 16, 19, 22, 27, 28, 29, 30, 32, 35, 36, 37, 38, 39, 40, 42, 45, 46, 47, 48, 57, 58, 59, 60, 70, 71, 74, 77, 80, 81, 82, 83, 84, 85, 86, 87, 105, 124}.ToList
        })
        'Sliding door and sliding door switch
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {25}.ToList,
            .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                .SpriteCost = 0,
                .IsHorizontalScroll = True
            }
        })
        'Keycards and doors
        Dim Keycards1 = {5, 11, 17, 20, 23, 43, 49, 50, 51, 52, 72, 75, 78, 106}
        ' Keycards1 and Keycards2 pair up position by position, usually with the second tile one
        ' higher (5 and 6, 106 and 107). The exceptions are 49 to 52, which pair with 53 to 56.
        ' The first set takes split 1 and the second split 2.
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = Keycards1.ToList,
            .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                .DifficultySplit = 1
            }
        })
        Dim Keycards2 = {6, 12, 18, 21, 24, 44, 53, 54, 55, 56, 73, 76, 79, 107}
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = Keycards2.ToList,
            .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                .DifficultySplit = 2
            }
        })
        'Keygems
        For i As Integer = 0 To 1
            For j As Integer = 0 To 2
                ' Builds six single-tile rows. For i = 0, tiles 13, 14 and 15 cost 11 sprites
                ' each; for i = 1, tiles 7, 8 and 9 cost 3. Within each group DifficultySplit is
                ' j, so 0, 1 and 2.
                Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
                    .AppliesTo = {{13, 7}(i) + j}.ToList,
                    .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                        .SpriteCost = {11, 3}(i),
                        .DifficultySplit = j
                    }
                })
            Next
        Next
        'Special Sprite Ammunition
        For i As Integer = 0 To 2
            ' Each pass covers three tiles at one split: i = 0 gives 88, 99, 102; i = 1 gives 89,
            ' 100, 103; i = 2 gives 90, 101, 104. Every tile costs 1 sprite.
            Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
                .AppliesTo = {88 + i, 99 + i, 102 + i}.ToList,
                .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                    .DifficultySplit = i,
                    .SpriteCost = 1
                }
            })
        Next
        'Battery
        For i As Integer = 0 To 1
            ' Tile 33 gets split 0 and tile 34 split 1, both with SplitDiffLE set; Conf6 adds the
            ' same two rows.
            Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
                .AppliesTo = {33 + i}.ToList,
                .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                    .DifficultySplit = i,
                    .SplitDiffLE = True
                }
            })
        Next
    End Sub

    ''' <summary>
    ''' Fills the fourth profile with the same shared calls and arguments as Conf5, then adds its
    ''' own scenery list, doors, keycards and batteries.
    ''' </summary>
    Private Sub Conf6(ByVal Inspector As AbiatharFileConfig.LevelInspectorConfig,
                      ByVal Counter As AbiatharFileConfig.ResCounterConfig)
        'Generic Lives and Points
        ConfGeneralTli(Counter, False)

        ConfGeneralPoints(Inspector, 61, {68, 69}, 67)
        'Cannot drop special tiles
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
           .AppliesTo = {1, 2}.ToList,
            .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
            .InvalidOnMap = True,
            .IsKeen = True
           }
        })
        'Cannot drop keen on location 3 (Start level)
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {3}.ToList,
            .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
               .InvalidInLevel = True,
               .IsKeen = True
           }
        })
        'And lo, shalt thou see bad thy scenery,
        'The furniture, and other things that Keen may not interact with.
        'The ledge behind the keycard also is broken.
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {4, 7, 8, 9, 10, 11, 12, 13, 14, 18, 24, 27, 28, 29, 30, 32, 35, 36, 37, 38, 39, 40, 47, 50, 57, 58, 59, 60, 70, 73, 76, 79, 82, 85, 88, 89, 99, 100, 101, 102}.ToList
       })
        'Horizontal Scroll Door and Button
        For i As Integer = 0 To 1
            ' Same pattern as Conf4: tile 25 scrolls horizontally, tile 26 scrolls vertically, and
            ' neither has a sprite cost.
            Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
                .AppliesTo = {25 + i}.ToList,
                .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                    .SpriteCost = 0,
                    .IsHorizontalScroll = If(i = 0, True, False),
                    .IsVerticalScroll = If(i = 1, True, False)
               }
            })
        Next
        ' The split-1 and split-2 lists pair up position by position, each second tile one higher
        ' than the first, from 5 and 6 through 103 and 104.
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
                .AppliesTo = {5, 19, 48, 51, 71, 74, 77, 80, 83, 86, 103}.ToList,
                .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {.DifficultySplit = 1}
        })
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {6, 20, 49, 52, 72, 75, 78, 81, 84, 87, 104}.ToList,
            .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {.DifficultySplit = 2}
       })

        'Battery
        For i As Integer = 0 To 1
            Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
                .AppliesTo = {33 + i}.ToList,
                .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                    .DifficultySplit = i,
                    .SplitDiffLE = True
               }
            })
        Next
        ' Tiles 41, 42 and 43 get splits 0, 1 and 2 (i − 41), with no sprite cost; only the
        ' split-0 row also covers tiles 53 to 56, so it applies to five tiles.
        For i As Integer = 41 To 43
            Dim CurrentEntry As New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
                    .AppliesTo = {i}.ToList,
                    .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                        .DifficultySplit = i - 41,
                        .SpriteCost = 0
                    }
            }
            If i = 41 Then
                For k As Integer = 53 To 56
                    CurrentEntry.AppliesTo.Add(k)
                Next
            End If
            Inspector.Data.Add(CurrentEntry)
        Next
    End Sub

    ''' <summary>
    ''' Fills the last profile. ExtraLife -1 leaves out the extra-life row, ammo is the single tile
    ''' 68, and passing True to ConfGeneralTli makes row 4 count as Health 5.
    ''' </summary>
    Private Sub ConfNk(ByVal Inspector As AbiatharFileConfig.LevelInspectorConfig,
                       ByVal Counter As AbiatharFileConfig.ResCounterConfig)
        Inspector.AllowMultipleKeens = True
        ConfGeneralTli(Counter, True)

        ConfGeneralPoints(Inspector, 61, 68, -1)

        ' Tiles 1 to 4 are all marked invalid on the map as Keen tiles, where the other profiles
        ' list 1 and 2 (plus 42 in Conf4).
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {1, 2, 3, 4}.ToList,
            .Data = New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry.LevelInspectorConfigEntryData With {
                .InvalidOnMap = True,
                .IsKeen = True
        }
        })
        ' Tile 70 gives 3 Bombs; the only other Bombs row is tile 31 in ConfD.
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {70}.ToList,
            .Resources = {New AbiatharFileConfig.ResCounterConfig.ResCounterConfigEntry.ResCounterConfigEntryData With {
                .ResType = "Bombs",
                .Value = 3
            }}.ToList
        })
        ' This row sets only AppliesTo and carries no Data or Resources, like the bad-item lists
        ' in the other helpers.
        Inspector.Data.Add(New AbiatharFileConfig.LevelInspectorConfig.LevelInspectorConfigEntry With {
            .AppliesTo = {27, 28, 29, 30, 32, 33, 34, 35, 36, 37, 38, 39, 40, 57, 58, 59, 60, 80, 81, 82, 83, 84, 85, 86, 87}.ToList
        })
    End Sub

    ''' <summary>
    ''' The body is empty, so calling it leaves the profiles unchanged.
    ''' </summary>
    Public Sub AdaptVersion()

    End Sub

    Partial Public Class ProfileConfigEntry
        Inherits Interop.BriberiaConfig

        ''' <summary>
        ''' Returns Name, so each entry shows its profile name wherever it is converted to text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function

        ''' <summary>
        ''' The constructor writes this type's candidate file-name lists (EgaDict, GameMaps,
        ''' TileInfo and the rest) per profile; the last profile leaves them all unset.
        ''' </summary>
        Public Class ProfileConfigNameSet
            Inherits Interop.BriberiaConfig
        End Class
    End Class
End Class
