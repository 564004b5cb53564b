''' <summary>
''' Shows the X, Y and Z of a vector property as properties of their own, so an animation or
''' reference can address a path such as "Location.Y". A change to one of them is written back
''' into the vector.
''' </summary>
<GraphicsXMLAttribute("VectorProperties", False)> _
Public Class GraphicsVectorProperties
    Inherits GraphicsProperties
    Private m_Property As GraphicsProperty

    Public Sub New(ByVal p As GraphicsProperty)
        m_Property = p
        Dim v As GraphicsVector = p.Value
        AddProperty("X", v.X)
        AddProperty("Y", v.Y)
        AddProperty("Z", v.Z)
    End Sub

    ''' <summary>
    ''' Reads the vector again on each change and replaces only the changed component, so
    ''' animations of X, Y and Z through separate wrappers do not undo each other. An animated
    ''' change goes into the live value with its source; a change without a source (an edit, or an
    ''' animation letting go) goes into the static value.
    ''' </summary>
    Public Overrides Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs)
        Dim v As GraphicsVector = If(e.Source Is Nothing, m_Property.StaticValue, m_Property.Value)
        Dim c As Single = e.Property.Value
        Select Case e.Property.Name
            Case "X" : v.X = c
            Case "Y" : v.Y = c
            Case "Z" : v.Z = c
        End Select
        m_Property.SetValue(v, e.Source)
        MyBase.OnPropertyChanged(e)
    End Sub
End Class
