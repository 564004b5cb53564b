''' <summary>
''' A concrete object reference, tagged with the GraphicsXMLAttribute name ObjectReference.
''' </summary>
<GraphicsXMLAttribute("ObjectReference", False)> _
Public Class GraphicsObjectReferenceImpl
    Inherits GraphicsObjectReference

    Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
    End Sub
End Class
