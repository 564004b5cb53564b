''' <summary>
''' A source of dynamic values, such as a running animation.
''' </summary>
Public Interface IChangeSource
    ''' <summary>Raised when the source starts or stops supplying a value.</summary>
    Event ActiveChanged(ByVal sender As Object, ByVal e As EventArgs)
    Function IsActive() As Boolean
End Interface
