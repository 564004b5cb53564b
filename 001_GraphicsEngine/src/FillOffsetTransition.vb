''' <summary>
''' </summary>
<GraphicsAnimationBuilderXML("FillOffset", GraphicsAnimationBuilderType.Continuous, True)> _
Public Class FillOffsetTransition
    Inherits OffsetTransition

    ''' <summary>
    ''' </summary>
    Public Sub New(ByVal c As GraphicsCompositionBase)
        ' Behaves like OffsetTransition, except the base receives "Fill" as its second argument.
        MyBase.New(c, "Fill")
    End Sub
End Class
