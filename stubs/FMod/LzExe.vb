' Stand-in for the FMod library: unpacking of DOS executables packed with LZEXE (0.90 and 0.91).

''' <summary>
''' Unpacks an LZEXE-packed DOS executable. The packed file's entry point is the unpacker, whose first 16 bytes hold
''' the original IP, CS, SP and SS, the packed image's size in paragraphs, and the unpacker's size; the packed image
''' ends where the unpacker begins, and the relocations follow the unpacker's code.
''' </summary>
Public Module LzExe
    Public Function IsPacked(Exe As Byte()) As Boolean
        Return Exe.Length > &H20 AndAlso BitConverter.ToUInt16(Exe, 0) = &H5A4D AndAlso
            {"LZ09", "LZ91"}.Contains(Text.Encoding.ASCII.GetString(Exe, &H1C, 4))
    End Function

    Public Function Unpack(Exe As Byte()) As Byte()
        If Not IsPacked(Exe) Then Throw New InvalidDataException("The file is not packed with LZEXE")
        Dim Word = Function(At As Integer) CInt(BitConverter.ToUInt16(Exe, At))
        Dim HeaderParas As Integer = Word(8)
        Dim Unpacker As Integer = (HeaderParas + Word(&H16)) * 16
        Dim PackedStart As Integer = (HeaderParas + Word(&H16) - Word(Unpacker + 8)) * 16

        ' The image: a literal is flagged by a 1 bit; a 0 bit starts a copy from earlier output
        Dim Image As New List(Of Byte)
        Dim Pos As Integer = PackedStart
        Dim Bits As Integer = Word(Pos), BitsLeft As Integer = 16
        Pos += 2
        Dim GetBit = Function() As Integer
                         Dim Bit As Integer = Bits And 1
                         BitsLeft -= 1
                         If BitsLeft = 0 Then
                             Bits = Word(Pos)
                             Pos += 2
                             BitsLeft = 16
                         Else
                             Bits >>= 1
                         End If
                         Return Bit
                     End Function
        Do
            If GetBit() = 1 Then
                Image.Add(Exe(Pos))
                Pos += 1
                Continue Do
            End If
            Dim Length As Integer, Span As Integer
            If GetBit() = 0 Then
                Length = GetBit() * 2
                Length += GetBit() + 2
                Span = Exe(Pos) - 256
                Pos += 1
            Else
                Span = Exe(Pos)
                Length = Exe(Pos + 1)
                Pos += 2
                Span = (Span Or ((Length And &HF8) << 5) Or &HE000) - &H10000
                Length = (Length And 7) + 2
                If Length = 2 Then
                    Length = Exe(Pos)
                    Pos += 1
                    If Length = 0 Then Exit Do
                    If Length = 1 Then Continue Do
                    Length += 1
                End If
            End If
            For i = 1 To Length
                Image.Add(Image(Image.Count + Span))
            Next
        Loop

        ' Relocations, as segment:offset pairs
        Dim Relocations As New List(Of Integer)
        If Text.Encoding.ASCII.GetString(Exe, &H1C, 4) = "LZ91" Then
            Pos = Unpacker + &H158
            Dim Segment As Integer = 0, Offset As Integer = 0
            Do
                Dim Span As Integer = Exe(Pos)
                Pos += 1
                If Span = 0 Then
                    Span = Word(Pos)
                    Pos += 2
                    If Span = 0 Then
                        Segment += &HFFF
                        Continue Do
                    ElseIf Span = 1 Then
                        Exit Do
                    End If
                End If
                Offset += Span
                Segment += (Offset And Not &HF) >> 4
                Offset = Offset And &HF
                Relocations.Add(Offset)
                Relocations.Add(Segment And &HFFFF)
            Loop
        Else
            Pos = Unpacker + &H19D
            For Segment = 0 To &HF000 Step &H1000
                Dim Count As Integer = Word(Pos)
                Pos += 2
                For i = 1 To Count
                    Relocations.Add(Word(Pos))
                    Relocations.Add(Segment)
                    Pos += 2
                Next
            Next
        End If

        ' The unpacked file: a header with the original registers and the relocations, then the image
        Dim NewHeaderParas As Integer = (&H1C + Relocations.Count * 2 + 15) \ 16
        Dim FileSize As Integer = NewHeaderParas * 16 + Image.Count
        Dim ImageParas As Integer = (Image.Count + 15) \ 16
        Dim MinAlloc As Integer = Math.Max(0, (Exe.Length - HeaderParas * 16 + 15) \ 16 + Word(&HA) - ImageParas)
        Dim Header As New MemoryStream()
        For Each Value In {&H5A4D, FileSize Mod 512, (FileSize + 511) \ 512, Relocations.Count \ 2, NewHeaderParas,
                Math.Min(MinAlloc, &HFFFF), Math.Max(Word(&HC), Math.Min(MinAlloc, &HFFFF)), Word(Unpacker + 6), Word(Unpacker + 4), 0,
                Word(Unpacker), Word(Unpacker + 2), &H1C, 0}
            WriteUShort(Header, CUShort(Value))
        Next
        For Each Value In Relocations
            WriteUShort(Header, CUShort(Value))
        Next
        Header.SetLength(NewHeaderParas * 16)
        Return Header.ToArray().Concat(Image).ToArray()
    End Function
End Module
