' Carries which kind of invalidation was requested; the type is fixed when constructed.
Imports System

Public Class InvalidatedEventArgs
    Inherits EventArgs
    Private m_Type As InvalidatedType

    Public ReadOnly Property Type() As InvalidatedType
        Get
            Return m_Type
        End Get
    End Property

    Public Sub New(ByVal t As InvalidatedType)
        m_Type = t
    End Sub

End Class
