Public Enum DefaultFile As Byte
    EgaGraph = 1
    EgaHead = 2
    EgaDict = 0
    GameMaps = 3
    MapHead = 5
    MapDict = 4
    TileInfo = 6
    CKPatch = 7
    Audio = 8
    AudioHed = 9
    AudioDct = 10
    UnmaskedBmp = 11
    MaskedBmp = 12
End Enum
