''' <summary>
''' Text effects, combined as bits.
''' </summary>
<Flags()> _
Public Enum GraphicsTextEffect
    None = 0
    Uppercase = 1
    SingleLine = 2
End Enum
