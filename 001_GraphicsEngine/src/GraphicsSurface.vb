Imports System.IO
''' <summary>
''' Provides access to a surface
''' </summary>
Public MustInherit Class GraphicsSurface
    Inherits GraphicsBase
    ''' <summary>
    ''' Held as a structure copy, so the AlphaType setter changes only this surface's copy and not
    ''' the caller's.
    ''' </summary>
    Protected m_Properties As GraphicsSurfaceProperties
    ''' <summary>
    ''' Stride and Handle stay at zero unless a derived class sets them.
    ''' </summary>
    Protected m_Stride As Integer
    Protected m_Handle As IntPtr
    ''' <summary>
    ''' Creates a new instance of the class
    ''' </summary>
    ''' <param name="props">Surface properties</param>
    Public Sub New(ByVal props As GraphicsSurfaceProperties)
        m_Properties = props
    End Sub
    ''' <summary>
    ''' Gets the alpha type
    ''' </summary>
    ''' <value>Value</value>
    Public Property AlphaType As GraphicsAlphaType
        Get
            Return m_Properties.AlphaType
        End Get
        Set(ByVal value As GraphicsAlphaType)
            m_Properties.AlphaType = value
        End Set
    End Property
    ''' <summary>
    ''' Gets the surface properties
    ''' </summary>
    Public ReadOnly Property Properties As GraphicsSurfaceProperties
        Get
            Return m_Properties
        End Get
    End Property
    ''' <summary>
    ''' Gets the handle of the surface
    ''' </summary>
    Public ReadOnly Property Handle As IntPtr
        Get
            Return m_Handle
        End Get
    End Property
    ''' <summary>
    ''' Gets the stride of the surface
    ''' </summary>
    Public ReadOnly Property Stride As Integer
        Get
            Return m_Stride
        End Get
    End Property
    ''' <summary>
    ''' Locks the surface
    ''' </summary>
    ''' <returns>Pointer to surface memory</returns>
    Public Overridable Function Lock() As IntPtr
        ' The base class returns IntPtr.Zero, and its Unlock does nothing.
        Return IntPtr.Zero
    End Function
    ''' <summary>
    ''' Unlocks the surface
    ''' </summary>
    Public Overridable Sub Unlock()

    End Sub
    ''' <summary>
    ''' Gets the size of the surface
    ''' </summary>
    Public ReadOnly Property Size As GraphicsSize
        Get
            ' This is the size recorded in the properties when the surface was created.
            Return m_Properties.Size
        End Get
    End Property

    ''' <summary>
    ''' The base class writes nothing, so the stream stays empty unless a derived class overrides
    ''' this.
    ''' </summary>
    Public Overridable Sub ToStream(ByVal s As Stream)

    End Sub
End Class
