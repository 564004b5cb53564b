' Provides the abstract base for drawable objects in a composition. Each object keeps its state as
' named properties, such as name, location, dimensions, opacity, effects, mask, crop and bounding,
' and turns every property change into an invalidation level that drives a two-stage pipeline.
' Render redraws the object into its own surface only while a Render-level invalidation is
' pending, then runs the nested effects graph, whose output becomes a separate compose surface
' with location and size offsets. Compose draws whichever surface is current into the context as a
' model, applying mask, crop, transform, opacity and those offsets. Editing, docking, z-order and
' XML cloning go through the owning composition.
Imports System.Xml
Imports System.IO

Public MustInherit Class GraphicsObject
    Inherits GraphicsCompositionProperties
    Implements ICloneable,IGraphicsTask,IGraphicsObject,IGraphicsInterface
    Public Const NAME_PROPERTY As String = "Name"
    Public Const OPACITY_PROPERTY As String = "Opacity"
    Public Const DIMENSIONS_PROPERTY As String = "Dimensions"
    Public Const LOCATION_PROPERTY As String = "Location"
    Public Const VISIBLE_PROPERTY As String = "Visible"
    Public Const LOCKED_PROPERTY As String = "Locked"
    Public Const MAXIMUM_NAME_LENGTH = 15
    Public Const PERSPECTIVE_PROPERTY As String = "Perspective"
    Public Const TRANSFORM_PROPERTY As String = "Transform"
    Public Const GEOMETRY_PROPERTY As String = "Geometry"
    Public Const COMPOSITING_MODE_PROPERTY  As String = "CompositingMode"
    Public Const EFFECTS_PROPERTY As String = "Effects"
    Public Const CROP_PROPERTY As String = "Crop"
    Public Const MASK_PROPERTY As String = "Mask"
    Public Const BOUNDING_PROPERTY As String = "Bounding"
    Public Const DATA_FLAGS_PROPERTY As String = "DataFlags"
    ''' <summary>
    ''' Starts at Render so the first Render call always draws the object; Render lowers it to
    ''' Composition and Invalidate raises it again.
    ''' </summary>
    Private m_Invalidated As InvalidatedType = InvalidatedType.Render
    Private m_ReplaceSurface As GraphicsSurface
    Private m_ShadowSurface As GraphicsSurface
    Protected m_Surface As GraphicsSurface
    ''' <summary>
    ''' Holds the effects graph's output when the effects list is not empty; GetComposeSurface
    ''' prefers it over m_Surface, and OnRenderEffects disposes it once the list becomes empty.
    ''' </summary>
    Private m_ComposeSurface As GraphicsSurface
    ''' <summary>
    ''' Shift of the effects output relative to the plain bounds, set by EffectsGraph.Render and
    ''' reset to zero at the start of every OnRenderEffects; added to Location in OnCompose and
    ''' DisplayBounds.
    ''' </summary>
    Private m_ComposeLocationOffset As GraphicsVector
    ''' <summary>
    ''' Amount by which the effects output is wider, taller or deeper than the render size; added to
    ''' Dimensions in OnCompose and DisplayBounds.
    ''' </summary>
    Private m_ComposeDimensionsOffset As GraphicsVector
    ''' <summary>
    ''' Cached copy of the Visible property, refreshed in OnPropertyChanged and read by Render,
    ''' Compose and mask handling.
    ''' </summary>
    Private m_Visible As Boolean = True
    Private m_Editing As Boolean = False
    ''' <summary>
    ''' True only while another object is composing this one as its mask, which makes OnCompose
    ''' write to the mask instead of drawing normally.
    ''' </summary>
    Private m_Masking As Boolean = False
    Protected WithEvents m_Data As GraphicsDataImpl
    ''' <summary>
    ''' Rebuilt lazily: Build does nothing until Invalidate has been called, which happens when
    ''' Effects changes or the surface is replaced.
    ''' </summary>
    Private m_EffectsGraph As New EffectsGraph
    Public ReadOnly Property Invalidated As InvalidatedType
        Get
            Return m_Invalidated
        End Get
    End Property
    ''' <summary>
    ''' Called in pairs around Compose by the object that uses this one as its mask.
    ''' </summary>
    Public Sub BeginMasking()
        m_Masking = True
    End Sub
    Public Sub EndMasking()
        m_Masking = False
    End Sub
    ''' <summary>
    ''' Returns the composition that owns this object.
    ''' </summary>
    Public ReadOnly Property OwnerComposition As GraphicsCompositionBase
        Get
            Return Me.m_Composition
        End Get
    End Property

    ''' <summary>
    ''' Converts a composition point to object-local coordinates by subtracting the edit location,
    ''' and always returns True; for an object at (40,30), the point (50,45) becomes (10,15).
    ''' </summary>
    Public Overridable Function ConvertPoint(ByRef v As GraphicsVector2) As Boolean
        Dim loc = Me.GetEditBounds()
        v.X -= loc.X
        v.Y -= loc.Y
        Return True
    End Function
    ''' <summary>
    ''' Never downgrades a pending Render invalidation: once the level is Render, only Render itself
    ''' lowers it, so a later Composition request cannot skip a needed redraw. The composition is
    ''' notified with the resulting level, not with the requested one.
    ''' </summary>
    Public Sub Invalidate(Optional ByVal t As InvalidatedType = InvalidatedType.Render)
        If m_Invalidated <> InvalidatedType.Render Then m_Invalidated = t
        If Not m_Composition Is Nothing AndAlso TypeOf m_Composition Is GraphicsCompositionRenderBase Then
            DirectCast(m_Composition, GraphicsCompositionRenderBase).ObjectInvalidated(Me, New InvalidatedEventArgs(m_Invalidated))
        End If
    End Sub
    ''' <summary>
    ''' Gets or sets the visible state of the object.
    ''' </summary>
    <System.ComponentModel.Category("Appearance")> _
    Public Property Visible As Boolean
        Get
            Return CBool(GetProperty(VISIBLE_PROPERTY).Value)
        End Get
        Set(ByVal value As Boolean)
            GetProperty(VISIBLE_PROPERTY).Value = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the opacity of the object.
    ''' </summary>
    <System.ComponentModel.Category("Appearance")> _
    Public Property Opacity As Single
        Get
            Return GetPropertySingle(OPACITY_PROPERTY)
        End Get
        Set(ByVal value As Single)
            SetPropertySingle(OPACITY_PROPERTY, value)
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the perspective of this object.
    ''' </summary>
    <System.ComponentModel.Category("Appearance")> _
    Public Property Perspective As GraphicsPerspective
        Get
            Return CType(GetProperty(PERSPECTIVE_PROPERTY).Value, GraphicsPerspective)
        End Get
        Set(ByVal value As GraphicsPerspective)
            GetProperty(PERSPECTIVE_PROPERTY).Value = value
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the rendering effects.
    ''' </summary>
    <System.ComponentModel.Category("Appearance")> _
    Public Property Effects As GraphicsPropertiesList
        Get
            Return CType(GetProperty(EFFECTS_PROPERTY).Value, GraphicsPropertiesList)
        End Get
        Set(ByVal value As GraphicsPropertiesList)
            GetProperty(EFFECTS_PROPERTY).Value = value
        End Set
    End Property
    ''' <summary>
    ''' Called from the constructor, so an override runs before the derived class's own constructor
    ''' body and should not depend on its fields.
    ''' </summary>
    Protected Overridable Function GetDefaultLockedValue() As Boolean
        Return False
    End Function
    Public Overridable Sub Create()

    End Sub
    ''' <summary>
    ''' Registers every standard property with its default value; each subclass gets these before
    ''' adding its own. The initial name is the type name followed by "1"; uniqueness is checked
    ''' later in OnPropertyChanged when the name changes.
    ''' </summary>
    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        AddProperty(NAME_PROPERTY, GetType(String))
        GetProperty(NAME_PROPERTY).Value = m_TypeName & "1"
        AddProperty(VISIBLE_PROPERTY, True)
        AddProperty(OPACITY_PROPERTY, 1.0F)
        AddProperty(DIMENSIONS_PROPERTY, New GraphicsVector(100, 100, 0))
        AddProperty(LOCATION_PROPERTY, New GraphicsVector(0, 0, 0))
        AddProperty(PERSPECTIVE_PROPERTY, GraphicsPerspective.Offset)
        AddProperty(TRANSFORM_PROPERTY, New GraphicsTransform(c))
        AddProperty(GEOMETRY_PROPERTY, New GraphicsGeometry(c))
        AddProperty(EFFECTS_PROPERTY, New GraphicsPropertiesList())
        AddProperty(COMPOSITING_MODE_PROPERTY, GraphicsCompositingMode.Blend)
        AddProperty(LOCKED_PROPERTY, GetDefaultLockedValue())
        AddProperty(MASK_PROPERTY, New GraphicsMask(c))
        AddProperty(BOUNDING_PROPERTY, New GraphicsBounding(c))
        AddProperty(CROP_PROPERTY, New GraphicsCrop())
        AddProperty(DATA_FLAGS_PROPERTY, GraphicsDataFlags.None)
    End Sub
    Public Property DataFlags As GraphicsDataFlags
        Get
            Return CType(GetProperty(DATA_FLAGS_PROPERTY).Value, GraphicsDataFlags)
        End Get
        Set(ByVal value As GraphicsDataFlags)
            GetProperty(DATA_FLAGS_PROPERTY).Value = value
        End Set
    End Property
    Public Property Mask As GraphicsMask
        Get
            Return CType(GetProperty(MASK_PROPERTY).Value, GraphicsMask)
        End Get
        Set(ByVal value As GraphicsMask)
            GetProperty(MASK_PROPERTY).Value = value
        End Set
    End Property

    Public Property Bounding As GraphicsBounding
        Get
            Return CType(GetProperty(BOUNDING_PROPERTY).Value, GraphicsBounding)
        End Get
        Set(ByVal value As GraphicsBounding)
            GetProperty(BOUNDING_PROPERTY).Value = value
        End Set
    End Property

    Public Property Crop As GraphicsCrop
        Get
            Return CType(GetProperty(CROP_PROPERTY).Value, GraphicsCrop)
        End Get
        Set(ByVal value As GraphicsCrop)
            GetProperty(CROP_PROPERTY).Value = value
        End Set
    End Property

    <System.ComponentModel.Category("Rendering")> _
    Public Property CompositingMode As GraphicsCompositingMode
        Get
            Return CType(GetProperty(COMPOSITING_MODE_PROPERTY).Value, GraphicsCompositingMode)
        End Get
        Set(ByVal value As GraphicsCompositingMode)
            GetProperty(COMPOSITING_MODE_PROPERTY).Value = value
        End Set
    End Property

    <System.ComponentModel.Category("Rendering")> _
    Public Property Geometry As GraphicsGeometry
        Get
            Return CType(GetProperty(GEOMETRY_PROPERTY).Value, GraphicsGeometry)
        End Get
        Set(ByVal value As GraphicsGeometry)
            GetProperty(GEOMETRY_PROPERTY).Value = value
        End Set
    End Property
    ''' <summary>
    ''' Releases each owned surface and the effects graph before the base class disposes the
    ''' properties; each field is set to Nothing so a second call does nothing.
    ''' </summary>
    Protected Overrides Sub DisposeInternal()
        If Not m_Surface Is Nothing Then
            m_Surface.Dispose()
            m_Surface = Nothing
        End If
        If Not m_ReplaceSurface Is Nothing Then
            m_ReplaceSurface.Dispose()
            m_ReplaceSurface = Nothing
        End If
        If Not m_ShadowSurface Is Nothing Then
            m_ShadowSurface.Dispose()
            m_ShadowSurface = Nothing
        End If
        If Not m_ComposeSurface Is Nothing Then
            m_ComposeSurface.Dispose()
            m_ComposeSurface = Nothing
        End If
        If Not m_EffectsGraph Is Nothing Then
            m_EffectsGraph.Clear()
            m_EffectsGraph = Nothing
        End If
        MyBase.DisposeInternal()
    End Sub
    Public Overridable Sub BeginEdit(ByVal v As GraphicsVector2)
        m_Editing = True
    End Sub
    Public Overridable Sub EndEdit()
        m_Editing = False
    End Sub
    Public ReadOnly Property Editing As Boolean
        Get
            Return m_Editing
        End Get
    End Property
    ''' <summary>
    ''' Returns False by default; subclasses that handle the mouse and key methods below override
    ''' it.
    ''' </summary>
    Public Overridable Overloads Function InputSupport() As Boolean
        Return False
    End Function
    Public Overridable Overloads Sub MouseDown(p As GraphicsVector2)
    End Sub
    Public Overridable Overloads Sub MouseMove(p As GraphicsVector2)
    End Sub
    Public Overridable Overloads Sub MouseUp()
    End Sub
    Public Overridable Overloads Sub KeyPress(key As Char)
    End Sub
    Public Overridable Overloads Sub CommandPress(key As GraphicsCommandKey)
    End Sub
    ''' <summary>
    ''' An invisible object is never hit, whatever its bounds.
    ''' </summary>
    Public Overridable Overloads Function HitTest(p As GraphicsVector2) As Boolean
        If Me.Visible Then Return Me.GetEditBounds.Contains(p)
        Return False
    End Function
    ''' <summary>
    ''' Uses StaticValue rather than Value for location and dimensions, so edit bounds may differ
    ''' from the values the public Location and Dimensions properties return.
    ''' </summary>
    Public Overridable Overloads Function GetEditBounds() As GraphicsCubeF
        Return New GraphicsCubeF(CType(GetProperty(LOCATION_PROPERTY).StaticValue, GraphicsVector), CType(GetProperty(DIMENSIONS_PROPERTY).StaticValue, GraphicsVector))
    End Function
    ''' <summary>
    ''' Locked objects ignore the new bounds silently. Location and Dimensions are set separately,
    ''' so each one raises its own property change.
    ''' </summary>
    Public Overridable Overloads Sub SetEditBounds(ByVal c As GraphicsCubeF)
        If Not Me.Locked Then
            Me.Location = c.Location
            Me.Dimensions = c.Dimensions
        End If
    End Sub
    ''' <summary>
    ''' Delegates to SetEditBounds, so a subclass that overrides SetEditBounds changes resizing as
    ''' well.
    ''' </summary>
    Public Overridable Overloads Sub EditResize(ByVal c As GraphicsCubeF)
        If Not Me.Locked Then
            Me.SetEditBounds(c)
        End If
    End Sub
    Public Overridable Overloads Sub SetEditLocation(ByVal c As GraphicsVector)
        If Not Me.Locked Then Me.Location = c
    End Sub
    Public Property Locked As Boolean
        Get
            Return CBool(GetProperty(LOCKED_PROPERTY).Value)
        End Get
        Set(ByVal value As Boolean)
            Me.GetProperty(LOCKED_PROPERTY).Value = value
        End Set
    End Property
    ''' <summary>
    ''' Maps the changed property to an invalidation level. Dimensions, Bounding, Effects and
    ''' Visible switched on need a full redraw (Render); everything else, including Location,
    ''' Opacity and Transform, only needs recomposing. For example, changing X keeps the drawn
    ''' surface and only recomposes it, while changing Width redraws it. The object then invalidates
    ''' itself, lets the base class raise its event, and finally notifies the composition, in that
    ''' order.
    ''' </summary>
    Public Overrides Sub OnPropertyChanged(e As GraphicsPropertyEventArgs)
        Dim t As InvalidatedType = InvalidatedType.Composition
        Dim p As GraphicsProperty = e.Property
        If p.Name = DIMENSIONS_PROPERTY Then
            t = InvalidatedType.Render
        ElseIf p.Name = BOUNDING_PROPERTY Then
            t = InvalidatedType.Render
        ElseIf p.Name = TRANSFORM_PROPERTY Then
        ElseIf p.Name = EFFECTS_PROPERTY Then
            Me.m_EffectsGraph.Invalidate()
            t = InvalidatedType.Render
        ElseIf p.Name = VISIBLE_PROPERTY Then
            ' Hiding the object only needs recomposing, because Render and Compose both skip
            ' invisible objects; showing it needs a redraw, because Render skipped drawing while
            ' it was hidden.
            Me.m_Visible = CBool(p.Value)
            If Me.m_Visible Then
                t = InvalidatedType.Render
            End If
        ElseIf p.Name = NAME_PROPERTY Then
            ' An empty name is replaced by a unique name made from the type name, and a duplicate
            ' name by a unique variant of itself; this also covers names that arrive without going
            ' through the Name setter.
            If Not m_Composition Is Nothing AndAlso TypeOf m_Composition Is GraphicsCompositionRenderBase Then
                Dim c As GraphicsCompositionRenderBase = DirectCast(m_Composition, GraphicsCompositionRenderBase)
                If String.IsNullOrEmpty(CType(p.Value, String)) Then
                    p.SetValue(c.CreateUniqueName(m_TypeName, Me), Nothing, True)
                ElseIf Not c.CheckUniqueName(CType(p.Value, String), Me) Then
                    p.SetValue(c.CreateUniqueName(CType(p.Value, String), Me), Nothing, True)
                End If
            End If
        ElseIf p.Name = DATA_FLAGS_PROPERTY Then
            ' The data object exists only after CreateData, so flag changes made before that are
            ' just stored.
            If Not Me.m_Data Is Nothing Then
                Me.m_Data.SetFlags()
            End If
        End If
        Invalidate(t)
        MyBase.OnPropertyChanged(e)
        OnObjectPropertyChanged(e)
    End Sub
    Protected Overridable Sub OnProcessData(ByVal i As IGraphicsDataItem())
    End Sub
    ''' <summary>
    ''' Stores the flags, marks them as the property's default, and creates the data object on the
    ''' first call; later calls only refresh its flags.
    ''' </summary>
    Protected Sub CreateData(ByVal f As GraphicsDataFlags)
        Dim p As GraphicsProperty = GetProperty(DATA_FLAGS_PROPERTY)
        p.Value = f
        p.SetAsDefault()
        If Me.m_Data Is Nothing Then
            Me.m_Data = New GraphicsDataImpl(Me)
        Else
            Me.m_Data.SetFlags()
        End If
    End Sub
    ''' <summary>
    ''' Composition-level notification, sent after the invalidation and the base event have been
    ''' handled.
    ''' </summary>
    Private Sub OnObjectPropertyChanged(e As GraphicsPropertyEventArgs)
        If Not m_Composition Is Nothing AndAlso TypeOf m_Composition Is GraphicsCompositionRenderBase Then DirectCast(m_Composition, GraphicsCompositionRenderBase).OnObjectPropertyChanged(Me, e)
    End Sub
    <System.ComponentModel.Browsable(False)> _
    Public Property Dimensions As GraphicsVector
        Get
            Return GetPropertVector(DIMENSIONS_PROPERTY)
        End Get
        Set(ByVal value As GraphicsVector)
            SetPropertyVector(DIMENSIONS_PROPERTY, value)
        End Set
    End Property
    ''' <summary>
    ''' Gets or sets the location of the object.
    ''' </summary> 
    <System.ComponentModel.Browsable(False)> _
    Public Property Location As GraphicsVector
        Get
            Return GetPropertVector(LOCATION_PROPERTY)
        End Get
        Set(ByVal value As GraphicsVector)
            SetPropertyVector(LOCATION_PROPERTY, value)
        End Set
    End Property
    <System.ComponentModel.Category(" ")> _
    Public Property Name As String
        Get
            Return CType(GetProperty(NAME_PROPERTY).Value, String)
        End Get
        Set(ByVal value As String)
            ' Unlike OnPropertyChanged, which silently renames a duplicate, this setter throws a
            ' GraphicsException when another object already has the name; setting the current name
            ' again does nothing.
            Dim c As GraphicsCompositionRenderBase = m_Composition
            Dim p As GraphicsProperty = GetProperty(NAME_PROPERTY)
            If p.Value <> value Then
                'Check for unique name.
                If c.CheckUniqueName(value, Me) = False Then
                    Throw New GraphicsException("Object already exists with name """ & value & """")
                Else
                    p.Value = value
                End If
            End If

        End Set
    End Property
    <System.ComponentModel.Category("Layout")> _
    Public Property Width As Single
        Get
            Return GetPropertVector(DIMENSIONS_PROPERTY).X
        End Get
        Set(ByVal value As Single)
            ' Reads the whole vector, changes one component and writes it back, so only the
            ' Dimensions property changes, and that means a Render invalidation. Height and Depth
            ' work the same way, and X, Y and Z do the same on Location, which only triggers
            ' recomposing.
            Dim v As GraphicsVector = GetPropertVector(DIMENSIONS_PROPERTY)
            v.X = value
            SetPropertyVector(DIMENSIONS_PROPERTY, v)
        End Set
    End Property
    <System.ComponentModel.Category("Layout")> _
    Public Property Height As Single
        Get
            Return GetPropertVector(DIMENSIONS_PROPERTY).Y
        End Get
        Set(ByVal value As Single)
            Dim v As GraphicsVector = GetPropertVector(DIMENSIONS_PROPERTY)
            v.Y = value
            SetPropertyVector(DIMENSIONS_PROPERTY, v)
        End Set
    End Property
    <System.ComponentModel.Category("Layout")> _
    Public Property Depth As Single
        Get
            Return GetPropertVector(DIMENSIONS_PROPERTY).Z
        End Get
        Set(ByVal value As Single)
            Dim v As GraphicsVector = GetPropertVector(DIMENSIONS_PROPERTY)
            v.Z = value
            SetPropertyVector(DIMENSIONS_PROPERTY, v)
        End Set
    End Property
    <System.ComponentModel.Category("Layout")> _
    Public Property X As Single
        Get
            Return GetPropertVector(LOCATION_PROPERTY).X
        End Get
        Set(ByVal value As Single)
            Dim v As GraphicsVector = GetPropertVector(LOCATION_PROPERTY)
            v.X = value
            SetPropertyVector(LOCATION_PROPERTY, v)
        End Set
    End Property
    <System.ComponentModel.Category("Layout")> _
    Public Property Y As Single
        Get
            Return GetPropertVector(LOCATION_PROPERTY).Y
        End Get
        Set(ByVal value As Single)
            Dim v As GraphicsVector = GetPropertVector(LOCATION_PROPERTY)
            v.Y = value
            SetPropertyVector(LOCATION_PROPERTY, v)
        End Set
    End Property
    <System.ComponentModel.Category("Layout")> _
    Public Property Z As Single
        Get
            Return GetPropertVector(LOCATION_PROPERTY).Z
        End Get
        Set(ByVal value As Single)
            Dim v As GraphicsVector = GetPropertVector(LOCATION_PROPERTY)
            v.Z = value
            SetPropertyVector(LOCATION_PROPERTY, v)
        End Set
    End Property
    ''' <summary>
    ''' Plain two-dimensional location and size, without effect offsets or transform.
    ''' </summary>
    Public ReadOnly Property Bounds As GraphicsRectangleF
        Get
            Dim l As GraphicsVector = Me.Location
            Dim d As GraphicsVector = Me.Dimensions
            Return New GraphicsRectangleF(l.X, l.Y, d.X, d.Y)
        End Get
    End Property
    ''' <summary>
    ''' Expresses this object's bounds in the coordinate space of o. When the two objects have
    ''' different owning parents, the parent location of this object is added and that of o is
    ''' subtracted; layer objects count as having their parent at the origin. For example, with this
    ''' object's parent at (50,20) and o's parent at (10,0), the X is shifted by 50 - 10 = 40 and
    ''' the Y by 20.
    ''' </summary>
    Public Function GetRelativeBounds(ByVal o As GraphicsObject) As GraphicsRectangleF
        Dim c As GraphicsRectangleF = Me.Bounds
        Dim c0 As GraphicsCompositionRenderBase = Me.OwnerComposition
        Dim c1 As GraphicsCompositionRenderBase = o.OwnerComposition
        If c0 IsNot Nothing And c1 IsNot Nothing Then
            Dim parent0 As GraphicsObject = Nothing
            Dim parent1 As GraphicsObject = Nothing
            Dim loc0 As New GraphicsVector
            Dim loc1 As New GraphicsVector
            If Not TypeOf Me Is LayerObject Then
                parent0 = c0.GetOwner()
                loc0 = parent0.Location
            End If
            If Not TypeOf o Is LayerObject Then
                parent1 = c1.GetOwner()
                loc1 = parent1.Location
            End If
            If parent0 IsNot parent1 Then
                c.X += loc0.X
                c.Y += loc0.Y
                c.X -= loc1.X
                c.Y -= loc1.Y
            End If
        End If
        Return c
    End Function

    ''' <summary>
    ''' Bounds grown by the offsets of the last effects render, such as the extra area of a shadow;
    ''' equal to Bounds when no effects are applied.
    ''' </summary>
    Public ReadOnly Property DisplayBounds As GraphicsRectangleF
        Get
            Dim c As GraphicsRectangleF = Me.Bounds
            c.X += m_ComposeLocationOffset.X
            c.Y += m_ComposeLocationOffset.Y
            c.Width += m_ComposeDimensionsOffset.X
            c.Height += m_ComposeDimensionsOffset.Y
            Return c
        End Get
    End Property
    ''' <summary>
    ''' Union of the display bounds with the display bounds of every object whose Bounding points at
    ''' this object's name, giving the area affected when this object changes.
    ''' </summary>
    Public Function GetTransitionBounds() As GraphicsRectangleF
        Dim c As GraphicsRectangleF = Me.DisplayBounds
        Dim b As GraphicsBounding = Me.Bounding
        If b IsNot Nothing Then
            For Each bo As GraphicsObject In b.GetBoundedObjects()
                If bo.Bounding.Object = Me.Name Then
                    Dim c0 As GraphicsRectangleF = bo.DisplayBounds
                    c = GraphicsRectangleF.Union(c, c0)
                End If
            Next
        End If
        Return c
    End Function
    Public Function GetTransitionDisplayOffset() As GraphicsRectangleF
        Dim c As GraphicsRectangleF = Me.Bounds
        Dim t As GraphicsRectangleF = GetTransitionBounds()
        Return GraphicsRectangleF.Offsets(c, t)
    End Function

    ''' <summary>
    ''' Starts from DisplayBounds and, when the transform has a resource, shifts the location by the
    ''' projected rectangle's offset and replaces the size with the projected size. The projection
    ''' uses the composition size and the display size truncated to integers.
    ''' </summary>
    Public Function GetTransformedBounds() As GraphicsRectangleF
        Dim c As GraphicsRectangleF = Me.DisplayBounds
        Dim t As GraphicsTransform = Me.Transform
        If t IsNot Nothing Then
            Dim r As GraphicsTransformResource = CType(t.GetResource(), GraphicsTransformResource)
            If r IsNot Nothing then
                Dim c0 As GraphicsRectangleF = r.ProjectRectangle(m_Composition.Size, _
                                                                 New GraphicsSize(CInt(c.Width), CInt(c.Height)))
                c.X += c0.X
                c.Y += c0.Y
                c.Width = c0.Width
                c.Height = c0.Height
            End If

        End If
        Return c
    End Function
    ''' <summary>
    ''' Difference between the plain bounds and the effect-grown display bounds, as computed by
    ''' GraphicsRectangleF.Offsets.
    ''' </summary>
    Public ReadOnly Property DisplayOffset As GraphicsRectangleF
        Get
            Dim c As GraphicsRectangleF = Me.Bounds
            Dim c0 As GraphicsRectangleF = Me.DisplayBounds
            Return GraphicsRectangleF.Offsets(c, c0)
        End Get
    End Property
    ''' <summary>
    ''' Size of the surface that Render allocates; subclasses may override it to draw at a different
    ''' resolution than Width and Height.
    ''' </summary>
    Protected Overridable ReadOnly Property RenderWidth As Integer
        Get
            Return CInt(Me.Width)
        End Get
    End Property
    Protected Overridable ReadOnly Property RenderHeight As Integer
        Get
            Return CInt(Me.Height)
        End Get
    End Property
    Protected Overridable Sub CreateSurface()
        Me.CreateSurfaceInternal(Me.m_Surface, Me.RenderWidth, Me.RenderHeight)
        'Invalidate effects graph if new surface is created.
        If Me.m_EffectsGraph.Surface IsNot Me.m_Surface Then Me.m_EffectsGraph.Invalidate()
    End Sub
    ''' <summary>
    ''' Creates or replaces dest only when both sizes are positive and differ from its current size.
    ''' A zero or negative size leaves dest unchanged, possibly Nothing, in which case Render skips
    ''' drawing. The new surface is created before the old one is disposed, and the Render
    ''' invalidation that follows leaves the object marked for another redraw, even when this runs
    ''' inside Render.
    ''' </summary>
    Private Sub CreateSurfaceInternal(ByRef dest As GraphicsSurface, ByVal w As Integer, ByVal h As Integer)
        Dim s As New GraphicsSize(w, h)
        If s.Height > 0 And s.Width > 0 Then
            If dest Is Nothing OrElse s <> dest.Size Then
                Dim t As GraphicsSurface = dest
                Dim p As New GraphicsSurfaceProperties()
                p.Size = s
                p.Type = GraphicsSurfaceType.RenderTarget
                p.PixelFormat = GraphicsPixelFormat.BGRA
                dest = m_Composition.Device.CreateSurface(p)
                If Not t Is Nothing Then t.Dispose()
                Me.Invalidate(InvalidatedType.Render)
            End If
        End If
    End Sub
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property Surface As GraphicsSurface
        Get
            Return m_Surface
        End Get
    End Property
    <System.ComponentModel.Category("Rendering")> _
    Public ReadOnly Property Transform As GraphicsTransform
        Get
            Return CType(GetProperty(TRANSFORM_PROPERTY).Value, GraphicsTransform)
        End Get
    End Property
    ''' <summary>
    ''' Clears the Render flag before drawing, so invalidations raised while drawing, such as a
    ''' resized surface, mark the object again instead of being lost.
    ''' </summary>
    Public Sub Render(ByVal ctx As GraphicsContext)
        If m_Invalidated = InvalidatedType.Render Then
            m_Invalidated = InvalidatedType.Composition
            CreateSurface()
            If Not m_Surface Is Nothing Then
                If m_Visible Then
                    OnRender(ctx)
                    OnRenderEffects(ctx)
                End If
            End If
        End If
    End Sub

    
    ''' <summary>
    ''' Resets the compose offsets so they describe only the current effects. The list is locked
    ''' while the graph is built and rendered so it cannot change in the middle. With no effects,
    ''' the compose surface is released so composing falls back to m_Surface, and the graph is
    ''' cleared and flagged so a later effect forces a fresh build.
    ''' </summary>
    Protected Overridable Sub OnRenderEffects(ByVal ctx As GraphicsContext)
        m_ComposeLocationOffset = New GraphicsVector()
        m_ComposeDimensionsOffset = New GraphicsVector()
        Dim p As GraphicsPropertiesList = Me.Effects
        SyncLock p.SyncRoot
            If p.Count > 0 Then
                m_EffectsGraph.Build(m_Composition.Device, ctx, p, m_Surface)
                m_EffectsGraph.Render(Me, ctx)
            Else
                If Not m_ComposeSurface Is Nothing Then
                    m_ComposeSurface.Dispose()
                    m_ComposeSurface = Nothing
                End If
                m_EffectsGraph.Clear()
                m_EffectsGraph.Invalidate()
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Subclasses draw their content into m_Surface here; it is called only when the surface exists
    ''' and the object is visible.
    ''' </summary>
    Protected Overridable Sub OnRender(ByVal ctx As GraphicsContext)
    End Sub
    ''' <summary>
    ''' Draws nothing until a surface exists, which takes a Render with a positive size, and nothing
    ''' while hidden.
    ''' </summary>
    Public Sub Compose(ByVal ctx As GraphicsContext)
        If Not m_Surface Is Nothing Then
            If Me.m_Visible Then

                Me.OnCompose(ctx)

            End If
        End If
    End Sub
    Private Structure ComposeLayer
        Public Surface As GraphicsSurface
        Public LocationOffset As GraphicsVector
        Public DimensionsOffset As GraphicsVector
    End Structure
    ''' <summary>
    ''' Builds the model properties and draws them. A mask object is composed first, only when it
    ''' belongs to the same composition, so its shape is written before this object reads it; a
    ''' hidden mask disables masking, and a mask from another composition leaves the default mode. A
    ''' bounded object whose bounding render reports a change is marked for another redraw.
    ''' </summary>
    Protected Overridable Sub OnCompose(ByVal ctx As GraphicsContext)
        Dim p As New GraphicsModelProperties()
        If Me.m_Masking Then
            p.MaskMode = GraphicsMaskMode.Write
        Else
            Dim objMask As GraphicsMask = Me.Mask
            If objMask IsNot Nothing Then
                objMask.InitializeMask()
                Dim mo As GraphicsObject = objMask.CurrentObject
                If mo IsNot Nothing AndAlso mo.OwnerComposition Is m_Composition Then
                    If mo.m_Visible Then
                        mo.BeginMasking()
                        mo.Compose(ctx)
                        mo.EndMasking()
                        p.MaskMode = GraphicsMaskMode.Read
                    Else
                        p.MaskMode = GraphicsMaskMode.None
                    End If
                End If
            End If
        End If
        Dim bound As GraphicsBounding = Me.Bounding
        If bound IsNot Nothing AndAlso Not String.IsNullOrEmpty(bound.Object) Then
            If bound.Render(Me) Then Me.Invalidate(InvalidatedType.Render)
        End If
        p.Crop = Crop
        p.Buffer = CType(Me.Geometry.GetResource(), GraphicsVertexBufferResource)
        p.Surface = Me.GetComposeSurface()
        p.Opacity = Me.Opacity
        p.Transform = Me.Transform
        Dim d As GraphicsVector = Me.Dimensions
        Dim l As GraphicsVector = Me.Location
        p.Location = l + Me.m_ComposeLocationOffset
        p.Dimensions = d + Me.m_ComposeDimensionsOffset
        Dim cc As New GraphicsVector()
        ' Keeps the transform centred on the original content inside the larger effects surface.
        ' For example, with a width of 100 and a shadow adding 10 on each side (location offset
        ' -10, dimensions 120), the result is (60 - (50 + 10)) / 120 = 0, so the centre stays put.
        ' A zero or negative width or height leaves that component at 0.
        If d.X > 0 Then cc.X = ((p.Dimensions.X / 2) - ((d.X / 2) - Me.m_ComposeLocationOffset.X)) / p.Dimensions.X
        If d.Y > 0 Then cc.Y = ((p.Dimensions.Y / 2) - ((d.Y / 2) - Me.m_ComposeLocationOffset.Y)) / p.Dimensions.Y
        p.Transform.SetCenterOffset(cc)
        p.Perspective = Me.Perspective
        p.CompositingMode = Me.CompositingMode
        ctx.DrawModel(p)
    End Sub
    ''' <summary>
    ''' Effects output when there is any, otherwise the plain rendered surface.
    ''' </summary>
    Private Function GetComposeSurface() As GraphicsSurface
        If Not m_ComposeSurface Is Nothing Then
            Return m_ComposeSurface
        End If
        Return m_Surface
    End Function
    Public Overridable Function IsExportable() As Boolean
        Return True
    End Function
    Public Overridable Function IsSelected() As Boolean
        ' Returns False without consulting an editor when the composition is not a render
        ' composition.
        Return TypeOf m_Composition Is GraphicsCompositionRenderBase AndAlso DirectCast(m_Composition, GraphicsCompositionRenderBase).Editor.IsSelected(Me)
    End Function
    Public Overrides Function ToString() As String
        Return Name & " " & Me.GetType.Name
    End Function
    Public Overridable Function GenerateColor() As ColorF
        Return ColorF.White
    End Function
    ''' <summary>
    ''' Does nothing for locked objects. Fill, Top and Left set location and dimensions as whole
    ''' vectors and keep Depth; Right and Bottom change single components, each raising its own
    ''' change. For example, with a composition 1920 wide and an object 300 wide, Right puts X at
    ''' 1620.
    ''' </summary>
    Public Sub Dock(ByVal t As GraphicsDock)
        If Not Me.Locked Then
            Select Case t
                Case GraphicsDock.Fill
                    Me.Location = GraphicsVector.Zero
                    Me.Dimensions = New GraphicsVector(m_Composition.Width, _
                                Me.m_Composition.Height, Me.Depth)
                Case GraphicsDock.Top
                    Me.Location = GraphicsVector.Zero
                    Me.Dimensions = New GraphicsVector(m_Composition.Width, _
                                Me.Height, Me.Depth)
                Case GraphicsDock.Left
                    Me.Location = GraphicsVector.Zero
                    Me.Dimensions = New GraphicsVector(Me.Width, _
                                Me.m_Composition.Height, Me.Depth)
                Case GraphicsDock.Right
                    Me.Y = 0
                    Me.X = Me.m_Composition.Width - Me.Width
                    Me.Height = Me.m_Composition.Height
                Case GraphicsDock.Bottom
                    Me.X = 0
                    Me.Y = Me.m_Composition.Height - Me.Height
                    Me.Width = Me.m_Composition.Width
            End Select
        End If
    End Sub
    ''' <summary>
    ''' These z-order methods do nothing unless the object belongs to a render composition.
    ''' </summary>
    Public Sub MoveToBack()
        If Not m_Composition Is Nothing AndAlso TypeOf m_Composition Is GraphicsCompositionRenderBase Then DirectCast(m_Composition, GraphicsCompositionRenderBase).MoveToBack(Me)
    End Sub
    Public Sub MoveToFront()
        If Not m_Composition Is Nothing AndAlso TypeOf m_Composition Is GraphicsCompositionRenderBase Then DirectCast(m_Composition, GraphicsCompositionRenderBase).MoveToFront(Me)
    End Sub
    Public Sub MoveBack()
        If Not m_Composition Is Nothing AndAlso TypeOf m_Composition Is GraphicsCompositionRenderBase Then DirectCast(m_Composition, GraphicsCompositionRenderBase).MoveBack(Me)
    End Sub
    Public Sub MoveForward()
        If Not m_Composition Is Nothing AndAlso TypeOf m_Composition Is GraphicsCompositionRenderBase Then DirectCast(m_Composition, GraphicsCompositionRenderBase).MoveForward(Me)
    End Sub
    ''' <summary>
    ''' Copies through XML: serialises this object, creates a new instance of the same type name in
    ''' the same composition and loads the XML into it. Animations are not copied because ToXML is
    ''' called without the IncludeAnimations flag.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim x As New XmlDocument()
        Dim n As XmlNode = Me.ToXML(x)
        Dim o As GraphicsObject = GraphicsXML.CreateByName(Me.m_TypeName, Me.m_Composition)
        o.FromXML(n)
        Return o
    End Function

    Friend Overridable Function GetData() As IGraphicsData
        Return m_Data
    End Function
    ''' <summary>
    ''' Drains the data object's pending items in batches until none are pending, passing each
    ''' non-Nothing batch to OnProcessData; it does nothing before CreateData.
    ''' </summary>
    Public Sub Process() Implements IGraphicsTask.Process
        If m_Data IsNot Nothing Then
            While m_Data.IsPending()
                Dim i As IGraphicsDataItem() = m_Data.GetNextPendingItems()
                If i IsNot Nothing Then Me.OnProcessData(i)
            End While

        End If
    End Sub

    ''' <summary>
    ''' Requires a render composition; with any other composition type, DirectCast throws an
    ''' InvalidCastException.
    ''' </summary>
    Public Property ZIndex As Integer
        Get
            Return DirectCast(Me.m_Composition, GraphicsCompositionRenderBase).GetObjectZIndex(Me)
        End Get
        Set(ByVal value As Integer)
            DirectCast(Me.m_Composition, GraphicsCompositionRenderBase).SetObjectZIndex(Me, value)
        End Set
    End Property

    ''' <summary>
    ''' The interface getter reads StaticValue, while the public Visible property reads Value.
    ''' </summary>
    Private Property IGraphicsObject_Visible As Boolean Implements IGraphicsObject.Visible
        Get
            Return CBool(GetProperty(VISIBLE_PROPERTY).StaticValue)
        End Get
        Set(ByVal value As Boolean)
            Visible = value
        End Set
    End Property

    ''' <summary>
    ''' Bounding box of the given objects, using either transformed display bounds or plain bounds.
    ''' The first rectangle is taken as is, and each later one only stretches edges outward. For
    ''' example, (0,0,100,50) and then (-20,10,50,100) give (-20,0,120,110). An empty array returns
    ''' an empty rectangle.
    ''' </summary>
    Public Shared Function GetExtent(ByVal oo As GraphicsObject(), ByVal displayRect As Boolean) As GraphicsRectangleF
        Dim c As GraphicsRectangleF = GraphicsRectangleF.Empty()
        For Each o In oo
            Dim c0 As New GraphicsRectangleF
            If displayRect Then
                c0 = o.GetTransformedBounds()
            Else
                c0 = o.Bounds
            End If

            If c = GraphicsRectangleF.Empty Then
                c = c0
            Else
                If c0.X < c.X Then
                    c.Width += c.X - c0.X
                    c.X = c0.X
                End If
                If c0.Y < c.Y Then
                    c.Height += c.Y - c0.Y
                    c.Y = c0.Y
                End If
                If c0.Right > c.Right Then
                    c.Width += c0.Right - c.Right
                End If
                If c0.Bottom > c.Bottom Then
                    c.Height += c0.Bottom - c.Bottom
                End If
            End If
        Next
        Return c
    End Function

    ''' <summary>
    ''' Renders if a redraw is pending, copies the current compose surface into a temporary readable
    ''' surface and writes it to a new MemoryStream, which the caller owns. Returns Nothing when no
    ''' surface exists yet; the temporary surface is disposed when the Using block exits.
    ''' </summary>
    Public Function RenderToStream() As Stream
        Dim ctx As GraphicsContext = Me.m_Composition.Device.GetContext()
        Me.Render(ctx)
        Dim surface As GraphicsSurface = Me.GetComposeSurface()
        If surface IsNot Nothing Then
            Dim p As GraphicsSurfaceProperties = surface.Properties
            p.Type = GraphicsSurfaceType.Read
            Using s As GraphicsSurface = Me.m_Composition.Device.CreateSurface(p)
                ctx.CopySurface(surface, s)
                Dim g As MemoryStream = New MemoryStream()
                s.ToStream(g)
                Return g
            End Using
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Animations live in the root composition, not in this object's properties, so they are
    ''' written as an extra "Animations" child only when asked for.
    ''' </summary>
    Public Overrides Function ToXML(ByVal x As XmlDocument, Optional ByVal flags As GraphicsXMLFlags = GraphicsXMLFlags.None) As XmlNode
        Dim node As XmlNode = MyBase.ToXML(x, flags)
        If (flags And GraphicsXMLFlags.IncludeAnimations) = GraphicsXMLFlags.IncludeAnimations Then
            Dim c As GraphicsComposition = Me.m_Composition.GetRootComposition()
            Dim l As GraphicsPropertiesList = c.GetAllAnimationBuildersForObject(Me)
            Dim n As XmlNode = l.ToXML(x, "Animations")
            node.AppendChild(n)
        End If
        Return node
    End Function

    ''' <summary>
    ''' When an "Animations" child is present, it replaces every animation builder the root
    ''' composition holds for this object; without one, the existing animations are kept.
    ''' </summary>
    Public Overrides Sub FromXML(ByVal n As XmlNode, Optional ByVal excludedProperties() As GraphicsProperty = Nothing, Optional ByVal typeName As String = Nothing)
        MyBase.FromXML(n, excludedProperties, typeName)
        Dim node As XmlNode = n.SelectSingleNode("Animations")
        If Not node Is Nothing Then
            Dim c As GraphicsComposition = Me.m_Composition.GetRootComposition()
            Dim l As New GraphicsPropertiesList()
            l.FromXML(node, c)
            c.ReplaceAllAnimationBuildersForObject(Me, l)
        End If
    End Sub

    ''' <summary>
    ''' Chains the object's effects into three stages: Replace effects work on the rendered surface,
    ''' Shadow effects work on that result and are composited beneath it, and Finish effects work on
    ''' the combined result and are composited again. Build wires the chain once per invalidation,
    ''' and Render draws its output into the object's compose surface.
    ''' </summary>
    Private Class EffectsGraph
        Public Surface As GraphicsSurface
        Public PrimarySurface As GraphicsEffectSurface
        Public DestinationSurface As GraphicsEffectSurface
        Public RootEffect As GraphicsEffectResource
        Public CompositeEffect1 As GraphicsEffectResource
        Public CompositeEffect2 As GraphicsEffectResource
        ''' <summary>
        ''' Rectangle of the final output, used to derive the object's compose offsets.
        ''' </summary>
        Public Bounds As GraphicsRectangleF
        Public Invalidated As Boolean = True
        Public Effects As GraphicsPropertiesList
        Public Sub Invalidate()
            If Not Me.Invalidated Then Me.Invalidated = True
        End Sub
        ''' <summary>
        ''' Surface is not disposed here because it is m_Surface, which the object owns. Effect
        ''' resources from the list belong to their effects, and so do their outputs: the
        ''' destination is disposed only when a composite made it.
        ''' </summary>
        Public Sub Clear()
            Me.Surface = Nothing
            Me.Bounds = New GraphicsRectangleF
            If Not Me.PrimarySurface Is Nothing Then
                Me.PrimarySurface.Dispose()
                Me.PrimarySurface = Nothing
            End If
            If Not Me.DestinationSurface Is Nothing Then
                If Me.CompositeEffect1 IsNot Nothing OrElse Me.CompositeEffect2 IsNot Nothing Then Me.DestinationSurface.Dispose()
                Me.DestinationSurface = Nothing
            End If
            If Not Me.CompositeEffect1 Is Nothing Then
                Me.CompositeEffect1.Dispose()
                Me.CompositeEffect1 = Nothing
            End If
            If Not Me.CompositeEffect2 Is Nothing Then
                Me.CompositeEffect2.Dispose()
                Me.CompositeEffect2 = Nothing
            End If
        End Sub
        ''' <summary>
        ''' Links, in list order, every effect of the given mode that is not of type None and has a
        ''' resource, each one taking the previous output as input. Returns Nothing when no effect
        ''' matched, so callers can tell that the stage is absent; for example, two Replace effects
        ''' give input, then first, then second, and the second's output is returned.
        ''' </summary>
        Private Function BuildEffectsGraph(ByVal l As GraphicsPropertiesList, _
                                           ByVal input As GraphicsEffectSurface, _
                                           ByVal mode As GraphicsEffectMode) As GraphicsEffectSurface
            Dim c As GraphicsEffectSurface = Nothing
            For i = 0 To l.Count - 1
                Dim e As GraphicsEffect = CType(l.Item(i), GraphicsEffect)
                If e.Type <> GraphicsEffectType.None AndAlso e.Mode = mode Then
                    Dim r As GraphicsEffectResource = e.GetResource()
                    If r IsNot Nothing Then
                        If c Is Nothing Then c = input
                        r.SetInput(0, c)
                        c = r.GetOutput()
                    End If
                End If
            Next
            Return c
        End Function
        ''' <summary>
        ''' Renders the resource of every effect in the list, whatever its mode, before the graph's
        ''' output is drawn.
        ''' </summary>
        Private Sub RenderEffectsResources(ByVal l As GraphicsPropertiesList)
            For i = 0 To l.Count - 1
                Dim r As GraphicsEffectResource = CType(l.Item(i), GraphicsEffect).GetResource()
                If r IsNot Nothing Then r.Render()
            Next
        End Sub
        ''' <summary>
        ''' Sizes the output to the input's rectangle, through the same positive-size rule as the
        ''' object's surface, clears it to transparent and draws the effect chain into it.
        ''' </summary>
        Private Sub RenderEffectsGraph(ByVal o As GraphicsObject, ByVal ctx As GraphicsContext, ByVal input As GraphicsEffectSurface, ByRef output As GraphicsSurface)
            Dim c As GraphicsRectangleF = input.GetRectangle()
            o.CreateSurfaceInternal(output, CInt(c.Width), CInt(c.Height))
            ctx.Clear(output, ColorF.Transparent)
            ctx.BeginRender(output)
            ctx.DrawEffect(New GraphicsDrawEffectProperties() With {.Surface = input})
            ctx.EndRender()
        End Sub

        ''' <summary>
        ''' Only acts when invalidated; otherwise the existing chain is reused, even with a
        ''' different list or surface. In the shadow stage, the shadow chain is input 0 and the
        ''' replaced image input 1 of the composite. When no effect of any stage applies, the
        ''' destination is the primary surface itself.
        ''' </summary>
        Public Sub Build(ByVal dev As GraphicsDevice, ByVal ctx As GraphicsContext, ByVal l As GraphicsPropertiesList, ByVal s As GraphicsSurface)
            If Me.Invalidated Then
                Me.Invalidated = False
                Me.Clear()
                Me.Surface = s
                Me.Effects = l
                Me.PrimarySurface = dev.CreateEffectsSurface(Me.Surface)
                Dim pe As GraphicsEffectSurface = Me.BuildEffectsGraph(l, Me.PrimarySurface, GraphicsEffectMode.Replace)
                Dim pr As GraphicsEffectSurface = pe
                If pr Is Nothing Then pr = Me.PrimarySurface
                Dim se As GraphicsEffectSurface = Me.BuildEffectsGraph(l, pr, GraphicsEffectMode.Shadow)
                Dim op As GraphicsEffectSurface = pe
                If se IsNot Nothing Then
                    Me.CompositeEffect1 = dev.CreateEffect(New GraphicsEffectProperties() With {.Type = GraphicsEffectType.Composite, .Mode = GraphicsEffectMode.Replace})
                    Me.CompositeEffect1.SetInput(0, se)
                    Me.CompositeEffect1.SetInput(1, pr)
                    op = Me.CompositeEffect1.GetOutput()
                End If
                If op Is Nothing Then op = Me.PrimarySurface
                Dim de As GraphicsEffectSurface = Me.BuildEffectsGraph(l, op, GraphicsEffectMode.Finish)
                Me.DestinationSurface = op
                If de IsNot Nothing Then
                    Me.CompositeEffect2 = dev.CreateEffect(New GraphicsEffectProperties() With {.Type = GraphicsEffectType.Composite, .Mode = GraphicsEffectMode.Replace})
                    Me.CompositeEffect2.SetInput(0, de)
                    Me.CompositeEffect2.SetInput(1, op)
                    Me.DestinationSurface = Me.CompositeEffect2.GetOutput()
                End If
                Me.Bounds = Me.DestinationSurface.GetRectangle()
            End If
        End Sub
        ''' <summary>
        ''' Does nothing until Build has set a destination. The offsets are the position of the
        ''' output rectangle and how much it exceeds the render size; for example, a rectangle of
        ''' (-10,-10,120,120) for a 100 by 100 object gives offsets of (-10,-10) and (20,20).
        ''' </summary>
        Public Sub Render(ByVal o As GraphicsObject, ByVal ctx As GraphicsContext)
            If Not Me.DestinationSurface Is Nothing Then
                Me.RenderEffectsResources(Effects)
                Me.RenderEffectsGraph(o, ctx, Me.DestinationSurface, o.m_ComposeSurface)
                o.m_ComposeLocationOffset = New GraphicsVector(Me.Bounds.X, Me.Bounds.Y, 0)
                o.m_ComposeDimensionsOffset = New GraphicsVector(Me.Bounds.Width - o.RenderWidth, Me.Bounds.Height - o.RenderHeight, 0)
            End If
        End Sub

    End Class
End Class
