''' <summary>
''' Flags of an object's data item. Transit and Hidden items get no data-change events.
''' </summary>
<Flags()> _
Public Enum GraphicsDataFlags
    None = 0
    Hidden = 1
    ''' <summary>Passes its data without events.</summary>
    Transit = 2
    Visible = 4
End Enum
