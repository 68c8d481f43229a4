''' <summary>
''' Ordered stops of a guided tour, numbered consecutively from NoStop (0) to LastStop (16).
''' </summary>
Friend Enum TourStop As Integer
    NoStop = 0
    OpenProject = 1
    MoveAround = 2
    SwitchLevel = 3
    PickUpTile = 4
    PlaceTile = 5
    ChangePlaneState = 6
    PlaceRefinedTile = 7
    CallTileset = 8
    PickFromTileset = 9
    TryCopier = 10
    CopyTiles = 11
    PasteTiles = 12
    SwitchToolBack = 13
    UndoRedo = 14
    ContextHelp = 15
    LastStop = 16
End Enum
