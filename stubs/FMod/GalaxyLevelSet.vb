' Stand-in for the FMod library: the levels of GAMEMAPS and MAPHEAD.

''' <summary>
''' The levels of a GAMEMAPS file and its MAPHEAD. MapType says how the planes are stored: "Carmack" (Carmack, then
''' RLEW), "Huffman" (Huffman with a MAPDICT, then RLEW) or "MapTemp" (RLEW only).
''' </summary>
Public Class GalaxyLevelSet
    Implements INextGenLevelSet

    Private ReadOnly LevelList As New Dictionary(Of Byte, GalaxyLevel)
    ''' <summary>The RLEW tag, the first word of MAPHEAD</summary>
    Public RlewTag As UShort = &HABCD

    Public ReadOnly Property Levels As Dictionary(Of Byte, GalaxyLevel) Implements INextGenLevelSet.Levels
        Get
            Return LevelList
        End Get
    End Property

    ''' <summary>MAPDICT is read for "Huffman" only</summary>
    Public Shared Function FromFiles(GameMaps As String, MapHead As String, MapType As String, Optional MapDict As String = Nothing) As GalaxyLevelSet
        Return FromBytes(File.ReadAllBytes(GameMaps), File.ReadAllBytes(MapHead), MapType, If(MapType = "Huffman", File.ReadAllBytes(MapDict), Nothing))
    End Function

    Public Shared Function FromBytes(GameMaps As Byte(), MapHead As Byte(), MapType As String, Optional MapDict As Byte() = Nothing) As GalaxyLevelSet
        Dim LevelSet As New GalaxyLevelSet
        LevelSet.RlewTag = BitConverter.ToUInt16(MapHead, 0)
        Dim Dict As HuffmanDictionary = If(MapDict Is Nothing, Nothing, New HuffmanDictionary(MapDict))
        For ID = 0 To 99
            Dim Offset As Integer = BitConverter.ToInt32(MapHead, 2 + ID * 4)
            If Offset <= 0 Then Continue For
            Dim Width As UShort = BitConverter.ToUInt16(GameMaps, Offset + 18)
            Dim Height As UShort = BitConverter.ToUInt16(GameMaps, Offset + 20)
            Dim Level As New GalaxyLevel(Width, Height)
            Level.Name = Text.Encoding.ASCII.GetString(GameMaps, Offset + 22, 16).Split(ChrW(0))(0)
            If Offset + 42 <= GameMaps.Length Then Level.Sig = Text.Encoding.ASCII.GetString(GameMaps, Offset + 38, 4)
            For Plane = 0 To 2
                Dim PlaneStart As Integer = BitConverter.ToInt32(GameMaps, Offset + Plane * 4)
                Dim Rlewed As Byte() = GameMaps
                Dim RlewStart As Integer = PlaneStart
                Select Case MapType
                    Case "Carmack"
                        Rlewed = Carmack.Expand(GameMaps, PlaneStart + 2, BitConverter.ToUInt16(GameMaps, PlaneStart))
                        RlewStart = 0
                    Case "Huffman"
                        Rlewed = Dict.Expand(GameMaps, PlaneStart + 4, BitConverter.ToInt32(GameMaps, PlaneStart))
                        RlewStart = 0
                End Select
                Dim Words As UShort() = Rlew.Expand(Rlewed, RlewStart + 2, BitConverter.ToUInt16(Rlewed, RlewStart) \ 2, LevelSet.RlewTag)
                For Y = 0 To Height - 1
                    For X = 0 To Width - 1
                        Level.Data(X, Y, Plane) = Words(Y * Width + X)
                    Next
                Next
            Next
            LevelSet.Levels.Add(ID, Level)
        Next
        Return LevelSet
    End Function

    ''' <summary>
    ''' Writes GAMEMAPS and MAPHEAD (402 bytes: the tag and 100 level offsets), and for "Huffman" a MAPDICT built
    ''' for the levels
    ''' </summary>
    Public Sub ToFiles(GameMaps As String, MapHead As String, MapType As String, Optional MapDict As String = Nothing)
        Dim Rlewed As New Dictionary(Of Byte, Byte()())
        For Each Entry In Levels
            Dim Planes(2)() As Byte
            For Plane = 0 To 2
                Dim Words(Entry.Value.Width * Entry.Value.Height - 1) As UShort
                For Y = 0 To Entry.Value.Height - 1
                    For X = 0 To Entry.Value.Width - 1
                        Words(Y * Entry.Value.Width + X) = Entry.Value.Data(X, Y, Plane)
                    Next
                Next
                Dim Plain As New MemoryStream()
                WriteUShort(Plain, CUShort(Words.Length * 2))
                Dim Packed As Byte() = Rlew.Compress(Words, RlewTag)
                Plain.Write(Packed, 0, Packed.Length)
                Planes(Plane) = Plain.ToArray()
            Next
            Rlewed.Add(Entry.Key, Planes)
        Next
        Dim Dict As HuffmanDictionary = Nothing
        If MapType = "Huffman" Then
            Dict = HuffmanDictionary.Build(Rlewed.Values.SelectMany(Function(p) p.SelectMany(Function(b) b)))
            File.WriteAllBytes(MapDict, Dict.ToBytes())
        End If
        Dim Maps As New MemoryStream()
        Dim Head As New MemoryStream()
        Maps.Write(Text.Encoding.ASCII.GetBytes("TED5v1.0"), 0, 8)
        WriteUShort(Head, RlewTag)
        Dim Offsets(99) As Integer
        For Each Entry In Rlewed
            Dim Starts(2) As Integer, Lengths(2) As Integer
            For Plane = 0 To 2
                Dim Stored As New MemoryStream()
                Select Case MapType
                    Case "Carmack"
                        WriteUShort(Stored, CUShort(Entry.Value(Plane).Length))
                        Dim Packed As Byte() = Carmack.Compress(Entry.Value(Plane))
                        Stored.Write(Packed, 0, Packed.Length)
                    Case "Huffman"
                        WriteUInteger(Stored, CUInt(Entry.Value(Plane).Length))
                        Dim Packed As Byte() = Dict.Compress(Entry.Value(Plane))
                        Stored.Write(Packed, 0, Packed.Length)
                    Case Else
                        Stored.Write(Entry.Value(Plane), 0, Entry.Value(Plane).Length)
                End Select
                Starts(Plane) = CInt(Maps.Length)
                Lengths(Plane) = CInt(Stored.Length)
                Stored.WriteTo(Maps)
            Next
            Offsets(Entry.Key) = CInt(Maps.Length)
            Dim Level As GalaxyLevel = Levels(Entry.Key)
            For Plane = 0 To 2
                WriteUInteger(Maps, CUInt(Starts(Plane)))
            Next
            For Plane = 0 To 2
                WriteUShort(Maps, CUShort(Lengths(Plane)))
            Next
            WriteUShort(Maps, Level.Width)
            WriteUShort(Maps, Level.Height)
            Dim Name(15) As Byte
            Dim NameBytes As Byte() = Text.Encoding.ASCII.GetBytes(If(Level.Name, ""))
            Array.Copy(NameBytes, Name, Math.Min(16, NameBytes.Length))
            Maps.Write(Name, 0, 16)
            Maps.Write(Text.Encoding.ASCII.GetBytes(Left(If(Level.Sig, "") & "    ", 4)), 0, 4)
        Next
        For Each Offset In Offsets
            WriteUInteger(Head, CUInt(Offset))
        Next
        File.WriteAllBytes(GameMaps, Maps.ToArray())
        File.WriteAllBytes(MapHead, Head.ToArray())
    End Sub
End Class
