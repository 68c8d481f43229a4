' Stand-in for the FMod library: id Software's Huffman coding, RLEW and Carmack compression.

''' <summary>
''' id's Huffman coding: a dictionary of 255 nodes, each a pair of UInt16 children (bit 0, bit 1); a child below
''' 256 is a byte, else node (child - 256). Node 254 is the root. Bits are read from each byte's lowest bit up.
''' </summary>
Public Class HuffmanDictionary
    Private ReadOnly Nodes(254, 1) As UShort

    Public Sub New(Data As Byte())
        For n = 0 To 254
            Nodes(n, 0) = BitConverter.ToUInt16(Data, n * 4)
            Nodes(n, 1) = BitConverter.ToUInt16(Data, n * 4 + 2)
        Next
    End Sub

    Public Shared Function FromFile(FileName As String) As HuffmanDictionary
        Return New HuffmanDictionary(File.ReadAllBytes(FileName))
    End Function

    ''' <summary>
    ''' Builds the optimal dictionary for the data (every byte value gets a code)
    ''' </summary>
    Public Shared Function Build(Data As IEnumerable(Of Byte)) As HuffmanDictionary
        Dim Counts(255) As Long
        For Each b In Data
            Counts(b) += 1
        Next
        ' Pending subtrees: (weight, child value as stored in a node)
        Dim Pending As New List(Of Tuple(Of Long, UShort))
        For b = 0 To 255
            Pending.Add(Tuple.Create(Counts(b) + 1, CUShort(b)))
        Next
        Dim Bytes(1019) As Byte
        For n = 0 To 254
            Dim Pair = Pending.OrderBy(Function(p) p.Item1).Take(2).ToList()
            Pending.Remove(Pair(0))
            Pending.Remove(Pair(1))
            BitConverter.GetBytes(Pair(0).Item2).CopyTo(Bytes, n * 4)
            BitConverter.GetBytes(Pair(1).Item2).CopyTo(Bytes, n * 4 + 2)
            Pending.Add(Tuple.Create(Pair(0).Item1 + Pair(1).Item1, CUShort(256 + n)))
        Next
        Return New HuffmanDictionary(Bytes)
    End Function

    ''' <summary>
    ''' The dictionary as stored in a file: 1024 bytes, the last four zero
    ''' </summary>
    Public Function ToBytes() As Byte()
        Dim Bytes(1023) As Byte
        For n = 0 To 254
            BitConverter.GetBytes(Nodes(n, 0)).CopyTo(Bytes, n * 4)
            BitConverter.GetBytes(Nodes(n, 1)).CopyTo(Bytes, n * 4 + 2)
        Next
        Return Bytes
    End Function

    Public Function Expand(Source As Byte(), Start As Integer, Length As Integer) As Byte()
        Dim Output(Length - 1) As Byte
        Dim Done As Integer = 0
        Dim Node As Integer = 254
        Dim Pos As Integer = Start
        While Done < Length
            Dim Current As Byte = Source(Pos)
            Pos += 1
            For Bit = 0 To 7
                Dim NextNode As UShort = Nodes(Node, (Current >> Bit) And 1)
                If NextNode < 256 Then
                    Output(Done) = CByte(NextNode)
                    Done += 1
                    Node = 254
                    If Done = Length Then Exit For
                Else
                    Node = NextNode - 256
                End If
            Next
        End While
        Return Output
    End Function

    Public Function Compress(Data As Byte()) As Byte()
        Dim Codes(255) As List(Of Byte)
        Dim Walk As Action(Of Integer, List(Of Byte)) = Nothing
        Walk = Sub(Node, Path)
                   For Bit As Byte = 0 To 1
                       Dim Child As UShort = Nodes(Node, Bit)
                       Dim ChildPath As New List(Of Byte)(Path)
                       ChildPath.Add(Bit)
                       If Child < 256 Then Codes(Child) = ChildPath Else Walk(Child - 256, ChildPath)
                   Next
               End Sub
        Walk(254, New List(Of Byte))
        Dim Output As New List(Of Byte)
        Dim Current As Integer = 0, Used As Integer = 0
        For Each b In Data
            For Each Bit In Codes(b)
                Current = Current Or (CInt(Bit) << Used)
                Used += 1
                If Used = 8 Then
                    Output.Add(CByte(Current))
                    Current = 0
                    Used = 0
                End If
            Next
        Next
        If Used > 0 Then Output.Add(CByte(Current))
        Return Output.ToArray()
    End Function
End Class

''' <summary>
''' RLEW: a word equal to the tag is followed by a count and a value; every other word is itself
''' </summary>
Public Module Rlew
    Public Function Expand(Source As Byte(), Start As Integer, WordCount As Integer, Tag As UShort) As UShort()
        Dim Output(WordCount - 1) As UShort
        Dim Done As Integer = 0
        Dim Pos As Integer = Start
        While Done < WordCount
            Dim Word As UShort = BitConverter.ToUInt16(Source, Pos)
            Pos += 2
            If Word = Tag Then
                Dim Count As UShort = BitConverter.ToUInt16(Source, Pos)
                Dim Value As UShort = BitConverter.ToUInt16(Source, Pos + 2)
                Pos += 4
                For i = 1 To Count
                    Output(Done) = Value
                    Done += 1
                Next
            Else
                Output(Done) = Word
                Done += 1
            End If
        End While
        Return Output
    End Function

    Public Function Compress(Words As UShort(), Tag As UShort) As Byte()
        Dim Output As New MemoryStream()
        Dim i As Integer = 0
        While i < Words.Length
            Dim Run As Integer = 1
            While i + Run < Words.Length AndAlso Words(i + Run) = Words(i) AndAlso Run < 65535
                Run += 1
            End While
            If Run > 3 OrElse Words(i) = Tag Then
                WriteUShort(Output, Tag)
                WriteUShort(Output, CUShort(Run))
                WriteUShort(Output, Words(i))
            Else
                For r = 1 To Run
                    WriteUShort(Output, Words(i))
                Next
            End If
            i += Run
        End While
        Return Output.ToArray()
    End Function
End Module

''' <summary>
''' Carmack compression of a stream of words: a word whose high byte is A7 (near) or A8 (far) is a pointer, its low
''' byte a count of words to copy from a back offset in words (near, one byte) or an absolute word offset (far, one
''' word); a count of 0 escapes a literal word whose high byte is A7 or A8, its low byte following.
''' </summary>
Public Module Carmack
    Private Const Near As Byte = &HA7
    Private Const Far As Byte = &HA8

    Public Function Expand(Source As Byte(), Start As Integer, ByteLength As Integer) As Byte()
        Dim Output(ByteLength \ 2 - 1) As UShort
        Dim Done As Integer = 0
        Dim Pos As Integer = Start
        While Done < Output.Length
            Dim Count As Byte = Source(Pos)
            Dim Kind As Byte = Source(Pos + 1)
            If Kind = Near Or Kind = Far Then
                If Count = 0 Then
                    Output(Done) = CUShort(Source(Pos + 2)) Or (CUShort(Kind) << 8)
                    Done += 1
                    Pos += 3
                Else
                    Dim From As Integer
                    If Kind = Near Then
                        From = Done - Source(Pos + 2)
                        Pos += 3
                    Else
                        From = BitConverter.ToUInt16(Source, Pos + 2)
                        Pos += 4
                    End If
                    For i = 0 To Count - 1
                        Output(Done) = Output(From + i)
                        Done += 1
                    Next
                End If
            Else
                Output(Done) = BitConverter.ToUInt16(Source, Pos)
                Done += 1
                Pos += 2
            End If
        End While
        Dim Bytes(ByteLength - 1) As Byte
        Buffer.BlockCopy(Output, 0, Bytes, 0, ByteLength)
        Return Bytes
    End Function

    ''' <summary>
    ''' Writes the words as literals, escaping those whose high byte is A7 or A8
    ''' </summary>
    Public Function Compress(Data As Byte()) As Byte()
        Dim Output As New MemoryStream()
        For i = 0 To Data.Length - 2 Step 2
            If Data(i + 1) = Near Or Data(i + 1) = Far Then
                Output.Write({0, Data(i + 1), Data(i)}, 0, 3)
            Else
                Output.Write(Data, i, 2)
            End If
        Next
        Return Output.ToArray()
    End Function
End Module
