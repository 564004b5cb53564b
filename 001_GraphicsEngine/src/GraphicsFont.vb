''' <summary>
''' A concrete installed font face, adding face name, weight and style to the family and stretch
''' kept by the base.
''' </summary>
Public Class GraphicsFont
    Inherits GraphicsFontBase

    Private m_Name As String
    Private m_Weight As GraphicsFontWeight
    Private m_Style As GraphicsFontStyle

    Public Sub New(ByVal szFamilyName As String, ByVal szName As String, ByVal iWeight As GraphicsFontWeight, ByVal iStyle As GraphicsFontStyle, ByVal iStretch As GraphicsFontStretch)
        MyBase.New(szFamilyName, iStretch)
        m_Name = szName
        m_Weight = iWeight
        m_Style = iStyle
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return m_Name
        End Get
    End Property

    Public ReadOnly Property Weight As Integer
        Get
            ' Exposes the weight as its underlying enum number and not as the enum type.
            Return CType(m_Weight, Integer)
        End Get
    End Property

    Public ReadOnly Property Style As GraphicsFontStyle
        Get
            Return m_Style
        End Get
    End Property

End Class
