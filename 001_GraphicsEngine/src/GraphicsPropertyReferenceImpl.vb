''' <summary>
''' A concrete property reference, tagged with the GraphicsXMLAttribute name PropertyReference.
''' </summary>
<GraphicsXMLAttribute("PropertyReference", False)> _
Public Class GraphicsPropertyReferenceImpl
    Inherits GraphicsPropertyReference

    Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
    End Sub
End Class
