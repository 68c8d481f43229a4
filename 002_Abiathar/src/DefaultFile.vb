''' <summary>
''' Byte-valued identifiers for the default files. The values do not follow declaration order; for
''' example, EgaDict is 0 and EgaGraph is 1.
''' </summary>
Public Enum DefaultFile As Byte
    EgaGraph = 1
    EgaHead = 2
    EgaDict = 0
    GameMaps = 3
    MapHead = 5
    MapDict = 4
    TileInfo = 6
    Patch = 7
    Audio = 8
    Head_Audio = 9
    Head_AudioDict = 10
    Head_UBMP = 11
    Head_MBMP = 12
End Enum
