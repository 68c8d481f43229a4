''' <summary>
''' Writes a small sample game folder for an episode-4 project (the K4 profile): EGAGRAPH/EGAHEAD/EGADICT with a few
''' tiles, GAMEMAPS/MAPHEAD with two levels, TILEINFO, and AUDIO/AUDIOHED/AUDIODCT with a PC speaker sound, an AdLib
''' sound and a song. The Huffman dictionaries are null-effect (every byte codes as itself), so coded data is plain.
''' </summary>
Public Module SampleGame
    Public Const BackTileStart As Integer = 523, BackTileCount As Integer = 1296
    Public Const ForeTileStart As Integer = 1819, ForeTileCount As Integer = 2916
    Public Const PcChunk As Integer = 0, AdlibChunk As Integer = 52, ImfChunk As Integer = 156, LastChunk As Integer = 161

    ''' <summary>
    ''' A full tree of depth 8, root node 254, in which bit i of a byte (lowest first) picks the branch at depth i
    ''' </summary>
    Public Function NullDictionary() As Byte()
        Dim Dict(1023) As Byte
        For Depth = 0 To 7
            For Prefix = 0 To (1 << Depth) - 1
                Dim Node As Integer = 256 - (2 << Depth) + Prefix
                For Bit = 0 To 1
                    Dim ChildPrefix As Integer = Prefix Or (Bit << Depth)
                    Dim Child As Integer = If(Depth = 7, ChildPrefix, 256 + 256 - (4 << Depth) + ChildPrefix)
                    BitConverter.GetBytes(CUShort(Child)).CopyTo(Dict, Node * 4 + Bit * 2)
                Next
            Next
        Next
        Return Dict
    End Function

    ''' <summary>Colour of pixel (X, Y) of tile T: its number's low hex digit on the left half, the next on the right</summary>
    Public Function TileColor(T As Integer, X As Integer, Y As Integer) As Integer
        Return If(X < 8, T Mod 16, (T \ 16) Mod 16)
    End Function

    ''' <summary>Whether pixel (X, Y) of a masked tile is transparent</summary>
    Public Function MaskBit(X As Integer, Y As Integer) As Boolean
        Return (X + Y) Mod 2 = 0
    End Function

    Private Function Planar(Color As Func(Of Integer, Integer, Integer), Mask As Func(Of Integer, Integer, Boolean)) As Byte()
        Dim Planes As New List(Of Func(Of Integer, Integer, Boolean))
        If Mask IsNot Nothing Then Planes.Add(Mask)
        For p = 0 To 3
            Dim Plane As Integer = p
            Planes.Add(Function(x, y) ((Color(x, y) >> Plane) And 1) = 1)
        Next
        Dim Data As New List(Of Byte)
        For Each Plane In Planes
            For y = 0 To 15
                For Half = 0 To 1
                    Dim b As Integer = 0
                    For x = 0 To 7
                        If Plane(Half * 8 + x, y) Then b = b Or (&H80 >> x)
                    Next
                    Data.Add(CByte(b))
                Next
            Next
        Next
        Return Data.ToArray()
    End Function

    Private Sub Word(Stream As Stream, Value As Integer)
        Stream.Write(BitConverter.GetBytes(CUShort(Value)), 0, 2)
    End Sub

    Private Sub DWord(Stream As Stream, Value As Integer)
        Stream.Write(BitConverter.GetBytes(Value), 0, 4)
    End Sub

    ''' <summary>The sample levels: ID, name, width, height; tile (x, y) of plane p is Level(ID, x, y, p)</summary>
    Public ReadOnly Levels As Tuple(Of Byte, String, Integer, Integer)() = {Tuple.Create(CByte(0), "Sample Level", 4, 3), Tuple.Create(CByte(3), "Second One", 16, 2)}

    Public Function LevelTile(ID As Integer, X As Integer, Y As Integer, Plane As Integer) As UShort
        If Plane = 0 And Y = 0 Then Return 7
        Return CUShort(Plane * 100 + Y * 16 + X + ID)
    End Function

    Public Sub Write(Folder As String)
        Directory.CreateDirectory(Folder)
        Dim Dict As Byte() = NullDictionary()
        ' Graphics: the first 64 unmasked tiles and 256 masked tiles (enough for the levels), the other chunks missing
        Dim Graph As New MemoryStream(), Head As New MemoryStream()
        For Chunk = 0 To ForeTileStart + ForeTileCount
            Dim Data As Byte() = Nothing
            If Chunk >= BackTileStart And Chunk < BackTileStart + 64 Then
                Dim T As Integer = Chunk - BackTileStart
                Data = Planar(Function(x, y) TileColor(T, x, y), Nothing)
            ElseIf Chunk >= ForeTileStart And Chunk < ForeTileStart + 256 Then
                Dim T As Integer = Chunk - ForeTileStart
                Data = Planar(Function(x, y) TileColor(T, x, y), AddressOf MaskBit)
            End If
            Dim Offset As Integer = If(Data Is Nothing And Chunk < ForeTileStart + ForeTileCount, &HFFFFFF, CInt(Graph.Length))
            Head.Write(BitConverter.GetBytes(Offset), 0, 3)
            If Data IsNot Nothing Then Graph.Write(Data, 0, Data.Length)
        Next
        File.WriteAllBytes(Path.Combine(Folder, "EGAGRAPH.CK4"), Graph.ToArray())
        File.WriteAllBytes(Path.Combine(Folder, "EGAHEAD.CK4"), Head.ToArray())
        File.WriteAllBytes(Path.Combine(Folder, "EGADICT.CK4"), Dict)

        ' Maps: each plane is Carmack (literal words) around RLEW (literal words, with one run for a repeated tile)
        Dim Maps As New MemoryStream(), MapHead As New MemoryStream()
        Maps.Write(Text.Encoding.ASCII.GetBytes("TED5v1.0"), 0, 8)
        Word(MapHead, &HABCD)
        Dim Offsets(99) As Integer
        For Each Level In Levels
            Dim Starts(2) As Integer, Lengths(2) As Integer
            For Plane = 0 To 2
                Dim Rlew As New MemoryStream()
                Word(Rlew, Level.Item3 * Level.Item4 * 2)
                Dim Tiles As New List(Of UShort)
                For y = 0 To Level.Item4 - 1
                    For x = 0 To Level.Item3 - 1
                        Tiles.Add(LevelTile(Level.Item1, x, y, Plane))
                    Next
                Next
                Dim i As Integer = 0
                While i < Tiles.Count
                    Dim Run As Integer = 1
                    While i + Run < Tiles.Count AndAlso Tiles(i + Run) = Tiles(i)
                        Run += 1
                    End While
                    If Run > 2 Then
                        Word(Rlew, &HABCD) : Word(Rlew, Run) : Word(Rlew, Tiles(i))
                        i += Run
                    Else
                        Word(Rlew, Tiles(i))
                        i += 1
                    End If
                End While
                Starts(Plane) = Maps.Length
                Word(Maps, Rlew.Length)
                Rlew.WriteTo(Maps)
                Lengths(Plane) = Maps.Length - Starts(Plane)
            Next
            Offsets(Level.Item1) = Maps.Length
            For Each Value In Starts
                DWord(Maps, Value)
            Next
            For Each Value In Lengths
                Word(Maps, Value)
            Next
            Word(Maps, Level.Item3)
            Word(Maps, Level.Item4)
            Dim Name(15) As Byte
            Text.Encoding.ASCII.GetBytes(Level.Item2).CopyTo(Name, 0)
            Maps.Write(Name, 0, 16)
            Maps.Write(Text.Encoding.ASCII.GetBytes("!ID!"), 0, 4)
        Next
        For Each Offset In Offsets
            DWord(MapHead, Offset)
        Next
        File.WriteAllBytes(Path.Combine(Folder, "GAMEMAPS.CK4"), Maps.ToArray())
        File.WriteAllBytes(Path.Combine(Folder, "MAPHEAD.CK4"), MapHead.ToArray())

        ' Tile info: background planes time, next; foreground planes top, right, bottom, left, next, misc, time
        Dim Info(BackTileCount * 2 + ForeTileCount * 7 - 1) As Byte
        Info(0) = 3 : Info(BackTileCount) = &HFF
        Dim Fore As Integer = BackTileCount * 2
        For p = 0 To 6
            Info(Fore + p * ForeTileCount + 1) = CByte(p + 1)
        Next
        Info(Fore + 5 * ForeTileCount + 1) = &H82
        File.WriteAllBytes(Path.Combine(Folder, "TILEINFO.CK4"), Info)

        ' Audio: chunk = expanded length and bytes
        Dim Chunks As New Dictionary(Of Integer, Byte()) From {
            {PcChunk, {5, 0, 0, 0, 7, 0, 10, 20, 30, 40, 50}},
            {AdlibChunk, {3, 0, 0, 0, 9, 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 4, 60, 61, 62}},
            {ImfChunk, {8, 0, &H20, 1, 5, 0, &HB0, &H30, 0, 0, &HFA, 83, 111, 110, 103}}}
        Dim Audio As New MemoryStream(), AudioHed As New MemoryStream()
        For Chunk = 0 To LastChunk
            DWord(AudioHed, Audio.Length)
            If Not Chunks.ContainsKey(Chunk) Then Continue For
            DWord(Audio, Chunks(Chunk).Length)
            Audio.Write(Chunks(Chunk), 0, Chunks(Chunk).Length)
        Next
        DWord(AudioHed, Audio.Length)
        File.WriteAllBytes(Path.Combine(Folder, "AUDIO.CK4"), Audio.ToArray())
        File.WriteAllBytes(Path.Combine(Folder, "AUDIOHED.CK4"), AudioHed.ToArray())
        File.WriteAllBytes(Path.Combine(Folder, "AUDIODCT.CK4"), Dict)
    End Sub
End Module
