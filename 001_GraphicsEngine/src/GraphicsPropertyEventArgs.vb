''' <summary>
''' Carries the values for the events of a change
''' </summary>
Public Class GraphicsPropertyEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' Describes one property change as a chain. Property is the property at this level, and
    ''' SubProperty is the event from a nested property, so an outer event wraps inner ones down to
    ''' the property that actually changed. When an event is wrapped, Source is copied from it.
    ''' </summary>
    Public [Property] As GraphicsProperty
    Public SubProperty As GraphicsPropertyEventArgs
    Public Source As IChangeSource

    Sub New(ByVal p As GraphicsProperty, ByVal src As IChangeSource)
        Me.Property = p
        Me.Source = src
        Me.SubProperty = Nothing
    End Sub

    Sub New(ByVal p As GraphicsProperty)
        Me.Property = p
        Me.Source = Nothing
        Me.SubProperty = Nothing
    End Sub

    Sub New(ByVal p As GraphicsProperty, ByVal sb As GraphicsPropertyEventArgs)
        Me.Property = p
        If Not sb Is Nothing Then
            Me.Source = sb.Source
            Me.SubProperty = sb
        End If
    End Sub

    ''' <summary>
    ''' Follows the SubProperty links down to the innermost property, whose value actually changed.
    ''' </summary>
    Public Function GetProperty() As GraphicsProperty
        If SubProperty Is Nothing Then
            Return [Property]
        End If
        Return SubProperty.GetProperty
    End Function

    ''' <summary>
    ''' Builds a dotted path from the outer property to the inner one and returns the innermost
    ''' property through p. For example, Origin wrapping X gives Origin.X.
    ''' </summary>
    Public Function GetSourceName(ByRef p As GraphicsProperty) As String
        If SubProperty Is Nothing Then
            p = [Property]
            Return p.Name
        End If
        Return [Property].Name & "." & SubProperty.GetSourceName(p)
    End Function
End Class
