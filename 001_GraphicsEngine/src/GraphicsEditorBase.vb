''' <summary>
''' Declares an abstract editor tied to one composition that subclasses must compose and render,
''' plus an abstract named change that can report whether it changed and apply itself.
''' </summary>
Public MustInherit Class GraphicsEditorBase
  Inherits GraphicsBase
  ''' <summary>
  ''' Assigned only by the constructor; the derived editor uses it for hit testing, finding the undo
  ''' log and invalidating.
  ''' </summary>
  Protected m_Composition As GraphicsCompositionRenderBase


  Public MustOverride Sub Render(ctx As GraphicsContext)
  Public MustOverride Sub Compose(ctx As GraphicsContext)

  Public Sub New(c As GraphicsCompositionRenderBase)
    m_Composition = c
  End Sub

End Class

Public MustInherit Class GraphicsEditorChange
  Inherits GraphicsBase

  Protected m_Name As String

  Public MustOverride ReadOnly Property HasChanged() As Boolean
  Public MustOverride Sub Apply(redo As GraphicsEditorUndo)

  Protected Sub New()
  End Sub

  Public ReadOnly Property Name() As String
    Get
      Return m_Name
    End Get
  End Property

End Class
