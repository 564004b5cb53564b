' Defines the abstract rendering device, which subclasses implement as a factory for surfaces,
' vertex buffers, transforms, bitmaps, text, brushes, stroke styles, effects and shapes. The base
' keeps the frame rate passed to the constructor and a quality level that starts at High. It also
' owns one bitmap cache per device, through which data bindings load images by source string.
' Installed font families are enumerated once and cached for GetDisplayFonts.
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Text

Public MustInherit Class GraphicsDevice : Inherits GraphicsBase

    ''' <summary>
    ''' Shadows hides any base members with these names; CENTER lies midway between NEAR at 0 and
    ''' FAR at 2.
    ''' </summary>
    Public Shadows Const NEAR As Single = 0.0F
    Public Shadows Const FAR As Single = 2.0F
    Public Shadows Const CENTER As Single = 1.0F

    ''' <summary>
    ''' Field initializers run before the constructor body, so the cache exists when New registers
    ''' it with AddDisp.
    ''' </summary>
    Private m_BitmapCache As New GraphicsBitmapCache(Me)

    'Returns the current frame rate.
    Public ReadOnly Property FrameRate() As GraphicsRational
        Get
            Return m_FPS
        End Get
    End Property

    Public ReadOnly Property Quality() As GraphicsQuality
        Get
            Return m_Quality
        End Get
    End Property

    Private m_FPS As GraphicsRational
    Protected m_Quality As GraphicsQuality

    Public Function GetDisplayFonts() As GraphicsFontBase()
        ' Built only on the first call. Later calls return the same array, so font families
        ' installed afterwards are not listed.
        If (m_DisplayFonts Is Nothing) Then
            Dim t As New List(Of GraphicsFontBase)
            Dim b As New InstalledFontCollection()

            For Each f As System.Drawing.FontFamily In b.Families
                ' Families without a Regular style are left out, and each kept family gets Normal
                ' stretch.
                If (f.IsStyleAvailable(FontStyle.Regular)) Then
                    t.Add(New GraphicsFontBase(f.Name, GraphicsFontStretch.Normal))
                End If
            Next

            t.Sort(New GraphicsFontBaseSorter())
            m_DisplayFonts = t.ToArray()
        End If

        Return m_DisplayFonts
    End Function

    Public Sub New(fps As GraphicsRational)
        m_FPS = fps
        ' m_Quality is protected, so subclasses can change this default.
        m_Quality = GraphicsQuality.High
        AddDisp(m_BitmapCache)
    End Sub

    Public MustOverride Function CreateSurface(props As GraphicsSurfaceProperties) As GraphicsSurface

    Public MustOverride Function CreateVertexBuffer(v As GraphicsVertexDescription) As GraphicsVertexBufferResource

    Public MustOverride Function CreateTransform(props As GraphicsTransformProperties) As GraphicsTransformResource

    Public MustOverride Function GetContext() As GraphicsContext

    ''' <summary>
    ''' CreateBitmap is overloaded to take a file name, a file name with its stream, an existing
    ''' surface, or generator properties.
    ''' </summary>
    Public MustOverride Function CreateBitmap(filename As String) As GraphicsBitmapResource
    Public MustOverride Function CreateBitmap(filename As String, s As Stream) As GraphicsBitmapResource

    Public MustOverride Function CreateText(props As GraphicsTextProperties) As GraphicsText

    Public MustOverride Function CreateBrush(props As GraphicsBrushProperties) As GraphicsBrushResource

    Public MustOverride Function CreateSwapChain(w As GraphicsWindow) As GraphicsSwapChain

    Public MustOverride Function CreateStrokeStyle(props As GraphicsStrokeStyleProperties) As GraphicsStrokeStyleResource

    Public MustOverride Function CreateEffect(props As GraphicsEffectProperties) As GraphicsEffectResource

    Public MustOverride Function CreateBitmap(s As GraphicsSurface) As GraphicsBitmapResource

    Public MustOverride Function CreateEffectsSurface(s As GraphicsSurface) As GraphicsEffectSurface

    Public MustOverride Function GetFontFamilyNames() As String()

    Public MustOverride Function GetFonts() As GraphicsFont()

    Public MustOverride Function CreateTextVertex(props As GraphicsTextPropertiesBase, text As String) As GraphicsVertexDescription

    Public MustOverride Function GetUserInterface() As GraphicsUserInterface

    Public MustOverride Function CreateShape(props As GraphicsShapeProperties) As GraphicsShapeResource

    Public MustOverride Function CreateBitmap(props As GraphicsBitmapGeneratorProperties) As GraphicsBitmapResource

    Public ReadOnly Property BitmapCache As GraphicsBitmapCache
        Get
            Return m_BitmapCache
        End Get
    End Property

    Private m_DisplayFonts() As GraphicsFontBase
End Class
