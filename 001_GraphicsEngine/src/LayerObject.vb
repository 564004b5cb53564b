' Hosts a nested GraphicsCompositionLayer whose objects render into this object's surface. The
' layer is created and owned here, exposed as Composition, kept at the object's Width and Height,
' and disposed along with the object. Edit moves shift the children the opposite way so they keep
' their place in the parent. CropLayer shrinks the layer to the extent of its children.
Imports System
Imports System.ComponentModel

<GraphicsXMLAttribute("Layer", False)> _
Public Class LayerObject
    Inherits GraphicsObject
    Public Const COMPOSITION_PROPERTY As String = "Composition"

    Private m_CompositionRender As GraphicsCompositionLayer
    Private m_SurfaceInvalidated As Boolean = False

    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        AddProperty(COMPOSITION_PROPERTY, GetType(GraphicsCompositionLayer))
        m_CompositionRender = New GraphicsCompositionLayer(c)
        m_CompositionRender.SetOwner(Me)
        m_CompositionRender.Resize(New GraphicsSize(CInt(Width), CInt(Height)))
        ' This assignment raises the Composition change, which re-reads the same layer and flags
        ' the surface for rebuilding.
        GetProperty(COMPOSITION_PROPERTY).Value = m_CompositionRender
    End Sub

    ''' <summary>
    ''' New layers start locked.
    ''' </summary>
    Protected Overrides Function GetDefaultLockedValue() As Boolean
        Return True
    End Function

    Protected Overrides Sub CreateSurface()
        ' The surface is handed to the layer to rebuild only when it is missing, when the
        ' composition was replaced, or when its size differs from the layer's.
        If m_Surface Is Nothing OrElse m_SurfaceInvalidated OrElse m_Surface.Size <> m_CompositionRender.Size Then
            m_SurfaceInvalidated = False
            m_CompositionRender.UpdateRenderTarget(m_Surface)
        End If
    End Sub

    Public ReadOnly Property Composition() As GraphicsCompositionLayer
        Get
            Return m_CompositionRender
        End Get
    End Property

    Public Overrides Function GetEditBounds() As GraphicsCubeF
        Return MyBase.GetEditBounds()
    End Function

    Public Overrides Sub SetEditBounds(ByVal c As GraphicsCubeF)
        ' A locked layer ignores edit bounds entirely, and the base is not called.
        If Not Locked Then
            Location = c.Location
            Dimensions = c.Dimensions
        End If
    End Sub

    Public Overrides Sub EditResize(ByVal c As GraphicsCubeF)
        If Not Locked Then
            Dim existing As GraphicsCubeF = GetEditBounds()
            Dim delta As GraphicsCubeF = New GraphicsCubeF(New GraphicsVector(c.X - existing.X, c.Y - existing.Y, c.Z - existing.Z), New GraphicsVector(c.Width - existing.Width, c.Height - existing.Height, c.Depth - existing.Depth))
            Dim objs As GraphicsObject() = m_CompositionRender.Objects

            ' Only a change of location shifts the children; a size-only resize leaves them where
            ' they are.
            If delta.Location <> GraphicsVector.Zero Then
                For Each go As GraphicsObject In objs
                    ' Each child's lock is lifted for the move and then restored, so locked
                    ' children are shifted too. For example, moving the layer from X 100 to 120
                    ' moves a child from 30 to 10, which keeps it at 130 in the parent. Z is not
                    ' applied to the children.
                    Dim lock As Boolean = go.Locked
                    go.Locked = False
                    Dim loc As GraphicsVector = go.Location
                    loc.X -= delta.X
                    loc.Y -= delta.Y
                    go.SetEditLocation(loc)
                    go.Locked = lock
                Next
            End If

            MyBase.EditResize(c)
        End If
    End Sub

    Protected Overrides Sub OnRender(ByVal ctx As GraphicsContext)
        ' Rendering is delegated entirely to the nested composition; the base OnRender is not
        ' called.
        If m_CompositionRender IsNot Nothing Then
            m_CompositionRender.Render()
        End If
    End Sub

    Protected Overrides Sub OnCompose(ByVal ctx As GraphicsContext)
        MyBase.OnCompose(ctx)
    End Sub

    Public Overrides Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs)
        Dim p As GraphicsProperty = e.Property
        If p.Name = DIMENSIONS_PROPERTY Then
            m_CompositionRender.Resize(New GraphicsSize(CInt(Width), CInt(Height)))
        ElseIf p.Name = COMPOSITION_PROPERTY Then
            m_CompositionRender = CType(GetProperty(COMPOSITION_PROPERTY).Value, GraphicsCompositionLayer)
            ' The surface is rebuilt for the new layer on the next CreateSurface call.
            m_SurfaceInvalidated = True
        End If

        MyBase.OnPropertyChanged(e)
    End Sub

    Protected Overrides Sub DisposeInternal()
        ' The base is disposed before the layer that this object owns.
        MyBase.DisposeInternal()
        If Not m_CompositionRender Is Nothing Then
            m_CompositionRender.Dispose()
            m_CompositionRender = Nothing
        End If
    End Sub

    Public Sub CropLayer()
        Dim c As GraphicsComposition = CType(m_Composition.GetRootComposition(), GraphicsComposition)
        ' Flush any pending moves in the composition before getting
        ' the extent.
        If c IsNot Nothing Then
            ' Waits up to 500 for pending moves to render, so that the extent includes them.
            c.Editor.WaitForRender(500)
        End If

        Dim e As GraphicsRectangleF = GraphicsObject.GetExtent(m_CompositionRender.Objects, True)
        ' The extent's origin is clamped to zero, so the layer never grows left or up; anything at
        ' negative coordinates is cut off. An extent at X -10 with width 50 becomes X 0 with width
        ' 40.
        If e.X < 0 Then
            e.Width += e.X
            e.X = 0
        End If
        If e.Y < 0 Then
            e.Height += e.Y
            e.Y = 0
        End If

        ' The layer moves by the extent's origin and takes the extent's size, and the children
        ' move back by the same amount. With an extent of (20, 30, 100, 50), the layer shifts by
        ' 20 and 30 and becomes 100x50, and a child at (20, 30) goes to (0, 0).
        X = X + e.X
        Y = Y + e.Y
        Width = e.Width
        Height = e.Height

        For Each go As GraphicsObject In m_CompositionRender.Objects
            go.X -= e.X
            go.Y -= e.Y
        Next
    End Sub
End Class
