''' <summary>
''' Packs tile properties into one number: a foreground tile's into a ULong (one byte each for the right, left,
''' top and bottom sides, then the special effect with the foreground flag in its top bit, the animation offset
''' and the animation time), a background tile's into a UShort (offset in the low byte, time in the high byte)
''' </summary>
Public NotInheritable Class PropertyAssemblyHelper
    Public Shared Function AssembleForegroundProperty(Right As Byte, Left As Byte, Top As Byte, Bottom As Byte, Special As Byte, IsForeground As Boolean, AnimOffset As SByte, AnimTime As Byte) As ULong
        Return CULng(Right) Or (CULng(Left) << 8) Or (CULng(Top) << 16) Or (CULng(Bottom) << 24) Or
            (CULng(Special And &H7F) << 32) Or (If(IsForeground, 1UL, 0UL) << 39) Or
            (CULng(AnimOffset And &HFF) << 40) Or (CULng(AnimTime) << 48)
    End Function

    Public Shared Function AssembleBackgroundProperty(AnimOffset As SByte, AnimTime As Byte) As UShort
        Return CUShort(AnimOffset And &HFF) Or (CUShort(AnimTime) << 8)
    End Function
End Class

''' <summary>
''' Unpacks a foreground tile's properties
''' </summary>
Public NotInheritable Class TileinfoHelper
    Private Shared Function Field(Prop As ULong, Index As Integer) As Byte
        Return CByte((Prop >> (Index * 8)) And &HFFUL)
    End Function

    Public Shared Function RightProperty(Prop As ULong) As Byte
        Return Field(Prop, 0)
    End Function

    Public Shared Function LeftProperty(Prop As ULong) As Byte
        Return Field(Prop, 1)
    End Function

    Public Shared Function TopProperty(Prop As ULong) As Byte
        Return Field(Prop, 2)
    End Function

    Public Shared Function BottomProperty(Prop As ULong) As Byte
        Return Field(Prop, 3)
    End Function

    Public Shared Function SpecialEffect(Prop As ULong) As Byte
        Return Field(Prop, 4) And &H7F
    End Function

    Public Shared Function IsForeground(Prop As ULong) As Boolean
        Return (Field(Prop, 4) And &H80) <> 0
    End Function

    Public Shared Function AnimOffset(Prop As ULong) As SByte
        Dim Value As Byte = Field(Prop, 5)
        Return CSByte(If(Value > 127, CInt(Value) - 256, Value))
    End Function

    Public Shared Function AnimTime(Prop As ULong) As Byte
        Return Field(Prop, 6)
    End Function
End Class

''' <summary>
''' Unpacks a background tile's properties
''' </summary>
Public NotInheritable Class BackgroundAnimHelper
    ''' <summary>
    ''' Set for projects whose tile info stores the background animation time and offset the other way round
    ''' </summary>
    Public Shared SwapFields As Boolean

    Public Shared Function AnimOffset(Prop As UShort) As SByte
        Dim Value As Integer = Prop And &HFF
        Return CSByte(If(Value > 127, Value - 256, Value))
    End Function

    Public Shared Function AnimTime(Prop As UShort) As Byte
        Return CByte(Prop >> 8)
    End Function
End Class
