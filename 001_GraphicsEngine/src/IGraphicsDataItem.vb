''' <summary>
''' One named data value, such as the text of a text object.
''' </summary>
Public Interface IGraphicsDataItem
    ReadOnly Property Type As GraphicsDataType
    ReadOnly Property Name As String
    ''' <summary>Sets the value without marking a change.</summary>
    Sub SetInitialValue(ByVal value As String)
    Property Value As String
    ReadOnly Property Flags As GraphicsDataFlags
End Interface
