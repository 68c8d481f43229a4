' Turns a short file set name into one of four episodes and returns a DefaultFileSet that holds
' in-memory streams over that episode's embedded resources. It also builds graphics and audio
' chunk settings from a file config and gathers suggested file names per file kind from a profile
' entry. The functions share no state: each call builds and returns a new object, and the caller
' owns the streams and dictionaries it gets back.
Imports System.IO
Imports FMod

Friend Module DefaultResxLookup

    ''' <summary>
    ''' String lookup for default file resources
    ''' </summary>
    Public Function GetFileSet(ByVal FileSetName As String) As DefaultFileSet
        ' The episode is resolved in two stages: first the name picks an enum value, then the enum
        ' picks the resources. An unrecognized name returns Nothing before any stream is created,
        ' so callers must test for Nothing.
        Dim Episode As Interop.AbiatharStandardEpisode
        Select Case FileSetName
            Case "D"
                Episode = Interop.AbiatharStandardEpisode.D
            Case "K4"
                Episode = Interop.AbiatharStandardEpisode._4
            Case "K5"
                Episode = Interop.AbiatharStandardEpisode._5
            Case "K6"
                Episode = Interop.AbiatharStandardEpisode._6
            Case Else
                Return Nothing
        End Select

        ' Every call wraps each resource in a new MemoryStream positioned at 0, so two calls never
        ' share stream positions, and disposal is up to the caller.
        Dim res = New DefaultFileSet
        Select Case Episode
            Case Interop.AbiatharStandardEpisode.D
                With res.File
                    ' Only the D set adds a MapDict entry: it holds eleven entries, the other
                    ' three sets hold ten. No set adds EgaHead or EgaGraph. Read those keys with
                    ' ContainsKey or TryGetValue, because the indexer throws KeyNotFoundException
                    ' for absent keys.
                    .Add(DefaultFile.MapHead, New MemoryStream(My.Resources.D_MAPHEAD))
                    .Add(DefaultFile.MapDict, New MemoryStream(My.Resources.D_MAPDICT))
                    .Add(DefaultFile.GameMaps, New MemoryStream(My.Resources.D_GAMEMAPS))
                    .Add(DefaultFile.TileInfo, New MemoryStream(My.Resources.D_TILES))
                    .Add(DefaultFile.Patch, New MemoryStream(My.Resources.KDRPATCH))
                    .Add(DefaultFile.Audio, New MemoryStream(My.Resources.D_AUDIO))
                    .Add(DefaultFile.Head_Audio, New MemoryStream(My.Resources.D_AUDIOHED))
                    .Add(DefaultFile.Head_AudioDict, New MemoryStream(My.Resources.D_AUDIODCT))
                    .Add(DefaultFile.Head_UBMP, New MemoryStream(My.Resources.D_UBMP))
                    .Add(DefaultFile.Head_MBMP, New MemoryStream(My.Resources.D_MBMP))
                    .Add(DefaultFile.EgaDict, New MemoryStream(My.Resources.D_EGADICT))
                End With
            Case Interop.AbiatharStandardEpisode._4
                With res.File
                    .Add(DefaultFile.MapHead, New MemoryStream(My.Resources._4_MAPHEAD))
                    .Add(DefaultFile.GameMaps, New MemoryStream(My.Resources._4_GAMEMAPS))
                    .Add(DefaultFile.TileInfo, New MemoryStream(My.Resources._4_TILES))
                    .Add(DefaultFile.Patch, New MemoryStream(My.Resources.CK4PATCH))
                    .Add(DefaultFile.Audio, New MemoryStream(My.Resources._4_AUDIO))
                    .Add(DefaultFile.Head_Audio, New MemoryStream(My.Resources._4_AUDIOHED))
                    .Add(DefaultFile.Head_AudioDict, New MemoryStream(My.Resources._4_AUDIODCT))
                    .Add(DefaultFile.Head_UBMP, New MemoryStream(My.Resources._4_UBMP))
                    .Add(DefaultFile.Head_MBMP, New MemoryStream(My.Resources._4_MBMP))
                    .Add(DefaultFile.EgaDict, New MemoryStream(My.Resources._4_EGADICT))
                End With
            Case Interop.AbiatharStandardEpisode._5
                With res.File
                    .Add(DefaultFile.MapHead, New MemoryStream(My.Resources._5_MAPHEAD))
                    .Add(DefaultFile.GameMaps, New MemoryStream(My.Resources._5_GAMEMAPS))
                    .Add(DefaultFile.TileInfo, New MemoryStream(My.Resources._5_TILES))
                    .Add(DefaultFile.Patch, New MemoryStream(My.Resources.CK5PATCH))
                    .Add(DefaultFile.Audio, New MemoryStream(My.Resources._5_AUDIO))
                    .Add(DefaultFile.Head_Audio, New MemoryStream(My.Resources._5_AUDIOHED))
                    .Add(DefaultFile.Head_AudioDict, New MemoryStream(My.Resources._5_AUDIODCT))
                    .Add(DefaultFile.Head_UBMP, New MemoryStream(My.Resources._5_UBMP))
                    .Add(DefaultFile.Head_MBMP, New MemoryStream(My.Resources._5_MBMP))
                    .Add(DefaultFile.EgaDict, New MemoryStream(My.Resources._5_EGADICT))
                End With
            Case Interop.AbiatharStandardEpisode._6
                With res.File
                    .Add(DefaultFile.MapHead, New MemoryStream(My.Resources._6_MAPHEAD))
                    .Add(DefaultFile.GameMaps, New MemoryStream(My.Resources._6_GAMEMAPS))
                    .Add(DefaultFile.TileInfo, New MemoryStream(My.Resources._6_TILES))
                    .Add(DefaultFile.Patch, New MemoryStream(My.Resources.CK6PATCH))
                    .Add(DefaultFile.Audio, New MemoryStream(My.Resources._6_AUDIO))
                    .Add(DefaultFile.Head_Audio, New MemoryStream(My.Resources._6_AUDIOHED))
                    .Add(DefaultFile.Head_AudioDict, New MemoryStream(My.Resources._6_AUDIODCT))
                    .Add(DefaultFile.Head_UBMP, New MemoryStream(My.Resources._6_UBMP))
                    .Add(DefaultFile.Head_MBMP, New MemoryStream(My.Resources._6_MBMP))
                    .Add(DefaultFile.EgaDict, New MemoryStream(My.Resources._6_EGADICT))
                End With
        End Select
        Return res
    End Function

    Public Function ChunkSettings(ByVal Config As AbiatharFileConfig) As GalaxyGraphicsChunkSettings
        Dim Chunk = New GalaxyGraphicsChunkSettings
        ' Both flags are fixed to True whatever the config says.
        Chunk._LevelTilesOnly = True
        Chunk._TilesOnly = True

        ' Start and end are inclusive, so the end is start plus count minus one: BackTileStart 100
        ' with BackTileCount 50 gives TileStart 100 and TileEnd 149.
        Chunk.TileStart = CUShort(Config.EgaSettings.BackTileStart)
        Chunk.TileEnd = CUShort(Chunk.TileStart + Config.EgaSettings.BackTileCount - 1)
        Chunk.MaskTileStart = CUShort(Config.EgaSettings.ForeTileStart)
        Chunk.MaskTileEnd = CUShort(Chunk.MaskTileStart + Config.EgaSettings.ForeTileCount - 1)
        Chunk._HeaderEntryLength = CUShort(Config.EgaSettings.EgaHeadEntryLength)

        ' The decompression range runs from the first back tile to the last mask tile and includes
        ' any chunks between the two ranges. For example, back tiles 100–149 and mask tiles
        ' 200–219 give a range of 100–219.
        Chunk._DecompStart = Chunk.TileStart
        Chunk._DecompEnd = Chunk.MaskTileEnd

        Return Chunk

    End Function

    Public Function AudioSettings(ByVal Config As AbiatharFileConfig) As GalaxyAudioChunkSettings
        Dim Chunk = New GalaxyAudioChunkSettings
        ' Only ImfEnd is assigned, taking the largest of the three configured end values: PcEnd
        ' 60, AdlibEnd 120 and ImfEnd 150 give 150. Every other field keeps its default.
        Chunk.ImfEnd = (From e In New Integer() {Config.AudioSettings.PcEnd, Config.AudioSettings.AdlibEnd, Config.AudioSettings.ImfEnd} Select e).Max
        Return Chunk

    End Function

    ''' <summary>
    ''' Copies seven suggested-name entries from the profile into a dictionary keyed by file kind.
    ''' Audio, patch and header kinds get no entry here.
    ''' </summary>
    Public Function FileNameOptionSet(ByVal Config As AbiatharProfilesConfig.ProfileConfigEntry) As FileNameSet
        Dim res As New FileNameSet
        With res.Names
            .Add(DefaultFile.EgaDict, Config.SuggestNames.EgaDict)
            .Add(DefaultFile.EgaHead, Config.SuggestNames.EgaHead)
            .Add(DefaultFile.EgaGraph, Config.SuggestNames.EgaGraph)
            .Add(DefaultFile.MapHead, Config.SuggestNames.MapHead)
            .Add(DefaultFile.MapDict, Config.SuggestNames.MapDict)
            .Add(DefaultFile.GameMaps, Config.SuggestNames.GameMaps)
            .Add(DefaultFile.TileInfo, Config.SuggestNames.TileInfo)
        End With
        Return res
    End Function

End Module

Friend Class DefaultFileSet

    ''' <summary>
    ''' Filled by GetFileSet with one stream per file kind. Which keys are present depends on the
    ''' episode.
    ''' </summary>
    Public File As Dictionary(Of DefaultFile, IO.Stream)

    Public Sub New()
        File = New Dictionary(Of DefaultFile, Stream)
    End Sub

End Class

Friend Class FileNameSet
    ''' <summary>
    ''' Maps each file kind to the candidate file names suggested by the profile.
    ''' </summary>
    Public Names As Dictionary(Of DefaultFile, List(Of String))

    Public Sub New()
        Names = New Dictionary(Of DefaultFile, List(Of String))
    End Sub
End Class
