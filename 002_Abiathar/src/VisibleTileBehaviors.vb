''' <summary>
''' Bit flags with one power of two each, so behaviors combine with Or; for example, Kill Or Water
''' is 17.
''' </summary>
<Flags()>
Public Enum VisibleTileBehaviors As Integer
    Kill = 1
    Door = 2
    Moon = 4
    Ampton = 8
    Water = 16
    Switchable = 32
    Foreground = 64
End Enum
