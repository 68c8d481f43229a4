' Stand-in for the FMod library: little-endian reads and writes, and byte conversions.

Public Module BaseOps
    Private Function ReadBytes(Stream As Stream, Count As Integer) As Byte()
        Dim Buffer(Count - 1) As Byte
        Dim Done As Integer = 0
        While Done < Count
            Dim Got As Integer = Stream.Read(Buffer, Done, Count - Done)
            If Got = 0 Then Throw New EndOfStreamException()
            Done += Got
        End While
        Return Buffer
    End Function

    Public Function ReadUShort(Stream As Stream) As UShort
        Return BitConverter.ToUInt16(ReadBytes(Stream, 2), 0)
    End Function

    Public Function ReadUInteger(Stream As Stream) As UInteger
        Return BitConverter.ToUInt32(ReadBytes(Stream, 4), 0)
    End Function

    Public Sub WriteUShort(Stream As Stream, Value As UShort)
        Stream.Write(BitConverter.GetBytes(Value), 0, 2)
    End Sub

    Public Sub WriteUInteger(Stream As Stream, Value As UInteger)
        Stream.Write(BitConverter.GetBytes(Value), 0, 4)
    End Sub

    ''' <summary>Two's complement: 200 is -56</summary>
    Public Function ByteToSByte(Value As Byte) As SByte
        Return CSByte(If(Value > 127, CInt(Value) - 256, CInt(Value)))
    End Function

    Public Function SByteToByte(Value As SByte) As Byte
        Return CByte(CInt(Value) And &HFF)
    End Function
End Module
