''' <summary>
''' Base for property sets whose property lookups resolve to the composition given at construction.
''' </summary>
Public MustInherit Class GraphicsCompositionProperties
 Inherits GraphicsProperties
 'The GraphicsCompositionProperties class contains a link to the owning composition
 Protected m_Composition As GraphicsCompositionBase


 Public Sub New(c As GraphicsCompositionBase)
  m_Composition = c
 End Sub

 Protected Overrides Function GetCompositionForProperty(p As GraphicsProperty) As GraphicsCompositionBase
  Return m_Composition
 End Function


End Class
