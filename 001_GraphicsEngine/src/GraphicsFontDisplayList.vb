''' <summary>
''' Pre-renders each display font's name as a small image strip for a font picker. It keeps a normal
''' copy (black on white) and an inverted copy (white on black), and both caches have the same index
''' as Fonts. EnsureRender does the drawing once, on the graphics dispatcher. Initialize lazily
''' creates a composition and one shared render target that is one item tall. Each item is drawn
''' into that target and then copied into its own readable surface. Disposal releases the surfaces,
''' the composition and the device given to the constructor.
''' </summary>
Public Class GraphicsFontDisplayList
    Inherits GraphicsBase

    Private m_Fonts() As GraphicsFontBase = {}
    Private m_Composition As GraphicsCompositionRenderBase
    Private m_Device As GraphicsDevice

    Public Const ITEM_HEIGHT As Single = 30.0F
    Private Const PADDING As Single = 4.0F
    Private m_RenderTarget As GraphicsSurface
    Private m_Size As GraphicsSize

    ''' <summary>
    ''' Filled in font order, one surface per font each; position n in either list belongs to
    ''' Fonts(n).
    ''' </summary>
    Private m_Cache As New List(Of GraphicsSurface)
    Private m_CacheInv As New List(Of GraphicsSurface)

    ''' <summary>
    ''' Keeps the caches from being filled twice; repeated rendering would append duplicate
    ''' surfaces.
    ''' </summary>
    Private m_Rendered As Boolean = False

    Public Sub New(ByVal dev As GraphicsDevice, ByVal sz As GraphicsSize)
        m_Device = dev
        m_Size = sz
        m_Fonts = m_Device.GetDisplayFonts()
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return m_Fonts.Count
        End Get
    End Property

    Public ReadOnly Property Fonts As GraphicsFontBase()
        Get
            Return m_Fonts
        End Get
    End Property

    ''' <summary>
    ''' Only valid after EnsureRender; before that the list is empty and any position is out of
    ''' range.
    ''' </summary>
    Public Function GetSurface(ByVal position As Integer) As GraphicsSurface
        Return m_Cache(position)
    End Function

    Public Function GetSurfaceInverted(ByVal position As Integer) As GraphicsSurface
        Return m_CacheInv(position)
    End Function

    Public Sub EnsureRender()
        ' The flag is set after Invoke returns, so the caches are filled before later calls skip
        ' this step.
        If Not m_Rendered Then
            GraphicsDispatcher.Current.Invoke(Sub() RenderCache())
            m_Rendered = True
        End If
    End Sub

    Private Sub RenderCache()
        Initialize()
        Dim ctx As GraphicsContext = m_Device.GetContext
        Dim surf_prop As GraphicsSurfaceProperties
        ' Each copy gets the render target's size, which is the list width by ITEM_HEIGHT, and is
        ' readable.
        surf_prop = New GraphicsSurfaceProperties With {
            .Size = m_RenderTarget.Size,
            .Type = GraphicsSurfaceType.Read
        }

        Using brs As New GraphicsBrush(m_Composition), str_s As New GraphicsStrokeStyle(m_Composition), txt_b As New GraphicsBrush(m_Composition)
            txt_b.Type = GraphicsBrushType.Color

            ' Text uses size 18 and a layout box one item tall; the family is replaced for each
            ' font inside the loop.
            Dim text_prop As New GraphicsTextProperties("Arial", 18, GraphicsFontWeight.Regular, GraphicsFontStyle.Normal, GraphicsFontStretch.Normal, brs, str_s, 0, txt_b, m_RenderTarget.Size.Width, ITEM_HEIGHT)
            text_prop.IgnoreOverhang = True

            ' Each pass draws the font's own name in that font twice: black on a white background
            ' for m_Cache and white on black for m_CacheInv.
            For i = 0 To m_Fonts.Length - 1
                Dim fi As GraphicsFontBase = m_Fonts(i)
                text_prop.FontFamily = fi.DisplayName
                text_prop.FontStretch = fi.Stretch

                txt_b.Color = ColorF.Black
                Using txt As GraphicsText = m_Device.CreateText(text_prop)
                    txt.Text = fi.DisplayName

                    Dim b As GraphicsSurface
                    b = m_Device.CreateSurface(surf_prop)

                    ' The single render target is reused, so it is cleared first and copied out
                    ' after drawing, before the next item overwrites it.
                    ctx.Clear(m_RenderTarget, ColorF.White)

                    ctx.BeginRender(m_RenderTarget)
                    ' PADDING offsets the text 4 units from the left and top edges of the strip.
                    ctx.DrawText(txt, PADDING, PADDING)
                    ctx.EndRender()


                    ctx.CopySurface(m_RenderTarget, b)
                    m_Cache.Add(b)
                End Using

                txt_b.Color = ColorF.White
                Using txt As GraphicsText = m_Device.CreateText(text_prop)
                    txt.Text = fi.DisplayName

                    Dim b As GraphicsSurface
                    b = m_Device.CreateSurface(surf_prop)

                    ctx.Clear(m_RenderTarget, ColorF.Black)

                    ctx.BeginRender(m_RenderTarget)
                    ctx.DrawText(txt, PADDING, PADDING)
                    ctx.EndRender()

                    ctx.CopySurface(m_RenderTarget, b)
                    m_CacheInv.Add(b)
                End Using

            Next
        End Using
    End Sub

    Private Sub Initialize()
        ' Runs once; later calls find the composition already set and keep the existing render
        ' target.
        If m_Composition = Nothing Then
            m_Composition = New GraphicsComposition(m_Device, m_Size)
            Dim rt_prop As New GraphicsSurfaceProperties With {
                .Type = GraphicsSurfaceType.RenderTarget,
                .Size = New GraphicsSize(m_Size.Width, ITEM_HEIGHT)
            }
            m_RenderTarget = m_Device.CreateSurface(rt_prop)
        End If
    End Sub


    Protected Overrides Sub DisposeInternal()
        If m_RenderTarget IsNot Nothing Then
            m_RenderTarget.Dispose()
            m_RenderTarget = Nothing
        End If

        If m_Cache IsNot Nothing Then
            For Each c As GraphicsSurface In m_Cache
                c.Dispose()
            Next
            m_Cache = Nothing
        End If

        If m_CacheInv IsNot Nothing Then
            For Each c As GraphicsSurface In m_CacheInv
                c.Dispose()
            Next
            m_CacheInv = Nothing
        End If

        If (m_Composition <> Nothing) Then
            m_Composition.Dispose()
            m_Composition = Nothing
        End If

        If (Not m_Device Is Nothing) Then
            ' The device passed into the constructor is disposed here as well, so this list owns
            ' it.
            m_Device.Dispose()
            m_Device = Nothing
        End If
        MyBase.DisposeInternal()
    End Sub

End Class
