''' <summary>
''' Refers to another object of a composition and serializes under the XML name Mask. Clone copies
''' only the Object string into a new mask on the same composition. In editor builds, InitializeMask
''' calls RefreshObject when the resolved object and the Object string disagree: a non-empty string
''' with no object, or an object with an empty string.
''' </summary>
<GraphicsXMLAttribute("Mask", True)> Public Class GraphicsMask
    Inherits GraphicsObjectReference
    Implements ICloneable

    Public Sub New(c As GraphicsCompositionBase)
        MyBase.New(c)
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim nm As New GraphicsMask(m_Composition)
        nm.Object = Me.Object
        Return nm
    End Function

#If GRAPHICS_EDITOR = 1 Then
    Public Sub InitializeMask()
        If m_Object Is Nothing Then
            If String.IsNullOrEmpty(Me.Object) = False Then
                RefreshObject()
            End If
        Else
            If String.IsNullOrEmpty(Me.Object) Then
                RefreshObject()
            End If
        End If
    End Sub
#End If

End Class
