''' <summary>
''' A nested composition owned by an object, which renders its children into its own render target.
''' </summary>
<GraphicsXMLAttribute("Composition", True)> _
Public Class GraphicsCompositionLayer
 Inherits GraphicsCompositionRenderBase
 Private m_Owner As GraphicsObject
 Protected m_RenderTarget As GraphicsRenderTarget

 Protected m_AlwaysCreateRenderTarget As Boolean = False


 Public Sub New(c As GraphicsCompositionBase)
  MyBase.New(c)
 End Sub

 Public Sub SetOwner(l As GraphicsObject)
  m_Owner = l
 End Sub

 Public Property AlwaysCreateRenderTarget() As Boolean
  'This property control whether the layer should always create the
  'RenderTarget.  This is true should only be true for the top level composition
  Get
   Return m_AlwaysCreateRenderTarget
  End Get
  Set(value As Boolean)
   m_AlwaysCreateRenderTarget = value
  End Set
 End Property


 ''' <summary>
 ''' Equality is reference identity. &lt;&gt; is defined through = so the two always agree.
 ''' </summary>
 Public Shared Operator <>(x As GraphicsCompositionLayer, y As GraphicsCompositionLayer) As Boolean
  Return Not x = y
 End Operator

 Public Shared Operator =(x As GraphicsCompositionLayer, y As GraphicsCompositionLayer) As Boolean
  Return x Is y
 End Operator

 Public Overrides Function GetOwner() As GraphicsObject
  Return m_Owner
 End Function

 Public Sub UpdateRenderTarget(ByRef s As GraphicsSurface)
  ' Zero or negative sizes never get a render target.
  If Width <= 0 OrElse Height <= 0 Then Return

  'Create a render target for this layer or update the existing one if this parent has changed
  'Only setup render targets if there are objects in the composition that may require them

  Dim l = m_Objects

  ' Without AlwaysCreateRenderTarget, an empty layer never gets a render target. Each call makes a
  ' new target even when one exists.
  If m_AlwaysCreateRenderTarget OrElse (l IsNot Nothing AndAlso l.Length) Then
   Dim prevRT = m_RenderTarget

   m_RenderTarget = CreateRenderTarget(GraphicsPixelFormat.BGRA)
   'Set the size of the render target
   m_RenderTarget.ViewPortSize = m_Parent.Size

   s = m_RenderTarget.Surface

   'Dispose of the old render target
   If prevRT IsNot Nothing Then prevRT.Dispose()


   Invalidate() 'We need to render
   If m_Owner IsNot Nothing Then
    m_Owner.Invalidate(InvalidatedType.Render)
   End If

  End If


 End Sub

 Public Sub Render()

  ' Layers without a render target render nothing.
  If m_RenderTarget Is Nothing Then Return
  'Render all of the child objects within the layer
  'Don't include the composition linking to the top level composition

  RenderObjects()

  ' Composing into the target happens only when something was invalidated.
  If Not m_Invalidated = 0 Then
   BeginCompose(m_RenderTarget)
   ComposeObjects()
   EndCompose()
  End If

 End Sub

 Protected Overrides Sub DisposeInternal()
  If m_RenderTarget IsNot Nothing Then m_RenderTarget.Dispose() : m_RenderTarget = Nothing
  MyBase.DisposeInternal()
 End Sub
End Class
