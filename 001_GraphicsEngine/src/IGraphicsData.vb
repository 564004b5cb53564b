''' <summary>
''' A set of named data items that a host writes and the composition reads.
''' </summary>
Public Interface IGraphicsData
    ReadOnly Property Name As String
    ''' <summary>Changes made until EndUpdate are applied together.</summary>
    Sub BeginUpdate()
    Sub EndUpdate()
    ReadOnly Property Waiting As Boolean
    ReadOnly Property HasChanges As Boolean
    ReadOnly Property EventsEnabled As Boolean
    ''' <summary>Returns Nothing when no item has that name.</summary>
    Function GetItem(ByVal name As String) As IGraphicsDataItem
    Function GetNames() As String()
End Interface
