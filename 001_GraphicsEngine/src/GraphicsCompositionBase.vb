''' <summary>
''' Width and Height are stored as properties. m_Size and m_AspectRatio are derived from them in
''' OnPropertyChanged.
''' </summary>
<GraphicsXMLAttribute("CompositionBase", True)> _
Public Class GraphicsCompositionBase
 Inherits GraphicsProperties
 Protected m_Device As GraphicsDevice
 Protected m_Size As GraphicsSize
 Protected m_AspectRatio As Single
 Protected m_Context As GraphicsContext

 Public Const WIDTH_PROPERTY = "Width"
 Public Const HEIGHT_PROPERTY = "Height"
 Public Event Resized(sender As Object, e As EventArgs)

 ''' <summary>
 ''' Properties registered on this composition resolve to the composition itself.
 ''' </summary>
 Protected Overrides Function GetCompositionForProperty(p As GraphicsProperty) As GraphicsCompositionBase
  Return Me
 End Function


 Protected m_Parent As GraphicsCompositionBase
 Public ReadOnly Property Parent() As GraphicsCompositionBase
  Get
   Return m_Parent
  End Get
 End Property

 ''' <summary>
 ''' Follows the parents up to the composition that has none.
 ''' </summary>
 Public Function GetRootComposition() As GraphicsCompositionBase
  If m_Parent IsNot Nothing Then
   Return m_Parent.GetRootComposition
  Else
   Return Me
  End If
 End Function

 Public Overridable Function GetOwner() As GraphicsObject
  ' Walks up the parent chain, so a composition without a parent reports no owner unless a
  ' subclass overrides this.
  If m_Parent IsNot Nothing Then Return m_Parent.GetOwner() Else Return Nothing
 End Function


 Public Overridable Function GetClock() As GraphicsClock
  ' Delegates upward in the same way as GetOwner, ending in Nothing at a root that does not
  ' override it.
  If m_Parent IsNot Nothing Then Return m_Parent.GetClock Else Return Nothing
 End Function


 Public Sub New(dev As GraphicsDevice)
  m_Device = dev
  ' dev must not be Nothing, since GetContext is called on it here. The context is fetched once
  ' and kept for the composition's lifetime.
  m_Context = dev.GetContext
  ' Both dimensions start at 0. m_Size and m_AspectRatio keep their defaults until
  ' OnPropertyChanged sees a Width or Height change.
  AddProperty(WIDTH_PROPERTY, 0)
  AddProperty(HEIGHT_PROPERTY, 0)
 End Sub

 Public ReadOnly Property Device() As GraphicsDevice
  Get
   Return m_Device
  End Get
 End Property

 Public ReadOnly Property Size() As GraphicsSize
  Get
   Return m_Size
  End Get
 End Property

 Public ReadOnly Property Width() As Integer
  Get
   Return CInt(GetProperty(WIDTH_PROPERTY).Value)
  End Get
 End Property

 Public ReadOnly Property Height() As Integer
  Get
   Return CInt(GetProperty(HEIGHT_PROPERTY).Value)
  End Get
 End Property

 Public ReadOnly Property AspectRatio() As Single
  Get
   Return m_AspectRatio
  End Get
 End Property

 Public Overridable Sub Resize(sz As GraphicsSize)
  GetProperty(WIDTH_PROPERTY).Value = sz.Width
  GetProperty(HEIGHT_PROPERTY).Value = sz.Height
 End Sub

 Protected Overridable Sub OnResize()
  ' An override of OnResize that skips the base call stops Resized from being raised.
  RaiseEvent Resized(Me, EventArgs.Empty)
 End Sub

 Public Overrides Sub OnPropertyChanged(e As GraphicsPropertyEventArgs)
  Dim p = e.Property
  ' The base handling runs before m_Size and m_AspectRatio are recomputed, so it still sees the
  ' previous derived values.
  MyBase.OnPropertyChanged(e)
  ' Each event carries one property, so Width and Height changes are handled separately, and
  ' Resized is raised for each one.
  If p.Name = WIDTH_PROPERTY Or p.Name = HEIGHT_PROPERTY Then
   m_Size = New GraphicsSize(Width, Height)
   ' Integer division in VB yields Double: 1920 by 1080 gives 1.7778. A zero Height gives Infinity
   ' or NaN rather than an exception.
   m_AspectRatio = CSng(Width / Height)
   OnResize()
  End If
 End Sub
End Class
