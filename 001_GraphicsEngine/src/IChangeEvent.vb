''' <summary>
''' A node of the property tree that passes property changes up to its parent.
''' </summary>
Public Interface IChangeEvent
    Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs)
    Sub SetParent(ByVal e As IChangeEvent)
End Interface
