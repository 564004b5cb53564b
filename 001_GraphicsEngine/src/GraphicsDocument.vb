''' <summary>
''' Holds a document's fixed pixel width and height. Size wraps them in a new GraphicsSize on each
''' read, and Format derives the format from that size through GraphicsHelper. The protected
''' parameterless constructor lets subclasses set the fields themselves.
''' </summary>
Public Class GraphicsDocument : Inherits GraphicsBase

    Protected Sub New()
    End Sub

    Protected m_Width As Integer
    Protected m_Height As Integer

    Public Sub New(w As Integer, he As Integer)
        m_Width = w
        m_Height = he
    End Sub

    Public ReadOnly Property Width() As Integer
        Get
            Return m_Width
        End Get
    End Property

    Public ReadOnly Property Height() As Integer
        Get
            Return m_Height
        End Get
    End Property

    Public ReadOnly Property Size() As GraphicsSize
        Get
            Return New GraphicsSize(m_Width, m_Height)
        End Get
    End Property

    Public ReadOnly Property Format() As GraphicsFormat
        Get
            Return GraphicsHelper.GetFormatFromSize(Size)
        End Get
    End Property
End Class
