''' <summary>
''' Plain data for bitmaps: generator settings (a type, a size and a value), and a bitmap resource
''' that carries its size, a source string that Rename can change, and optional raw source bytes,
''' which are released when the resource is disposed.
''' </summary>
Public Class GraphicsBitmapGeneratorProperties
    Public Type As GraphicsBitmapGeneratorType

    Public Size As GraphicsSize

    Public Value As String


End Class


Public Class GraphicsBitmapResource
    Inherits GraphicsResource

    Protected m_Size As GraphicsSize
    Public Overloads ReadOnly Property Size() As GraphicsSize
        Get
            Return m_Size
        End Get
    End Property
    Private m_Source As String
    Public Overloads ReadOnly Property Source() As String
        Get
            Return m_Source
        End Get
    End Property
    Public Sub Rename(ByVal newSource As String)
        m_Source = newSource
    End Sub


    ''' <summary>
    ''' Raw encoded bytes of the bitmap; GetPreviewFilename writes these bytes for the first frame
    ''' to a temp file.
    ''' </summary>
    Friend SourceData As Byte()

    Public Sub New(ByVal sz As GraphicsSize, ByVal src As String)
        m_Size = sz
        m_Source = src
    End Sub
    Protected Overrides Sub DisposeInternal()
        SourceData = Nothing
        MyBase.DisposeInternal()
    End Sub
End Class
