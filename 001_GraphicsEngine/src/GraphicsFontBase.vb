''' <summary>
''' Font families identified by family name and stretch, with a precomputed display name that serves
''' as their lookup key. The comparer sorts fonts alphabetically by that display name. The shared
''' helpers build display names and find fonts by them.
''' </summary>
Public Class GraphicsFontBaseSorter
    Implements IComparer(Of GraphicsFontBase)

    Public Function Compare(ByVal x As GraphicsFontBase, ByVal y As GraphicsFontBase) As Integer Implements IComparer(Of GraphicsFontBase).Compare
        ' String.Compare uses the current culture's ordering.
        Return String.Compare(x.DisplayName, y.DisplayName)
    End Function

End Class

Public Class GraphicsFontBase

    Private m_FamilyName As String
    Private m_Stretch As GraphicsFontStretch
    Private m_DisplayName As String

    Public Sub New(ByVal szFamilyName As String, ByVal sStretch As GraphicsFontStretch)
        m_FamilyName = szFamilyName
        m_Stretch = sStretch
        m_DisplayName = GetDisplayName(m_FamilyName, m_Stretch)
    End Sub

    Public ReadOnly Property FamilyName As String
        Get
            Return m_FamilyName
        End Get
    End Property

    Public ReadOnly Property Stretch As GraphicsFontStretch
        Get
            Return m_Stretch
        End Get
    End Property

    Public ReadOnly Property DisplayName As String
        Get
            Return m_DisplayName
        End Get
    End Property

    ''' <summary>
    ''' A linear search that returns the first exact match. When nothing matches, including for an
    ''' empty array, it builds a new entry whose family is the display name itself and whose stretch
    ''' is Normal, so callers get a font object even for unknown names.
    ''' </summary>
    Public Shared Function GetFontByDisplayName(ByVal szDisplayName As String, ByVal f As GraphicsFontBase()) As GraphicsFontBase
        For Each fi As GraphicsFontBase In f
            If fi.DisplayName = szDisplayName Then
                Return fi
            End If
        Next
        Return New GraphicsFontBase(szDisplayName, GraphicsFontStretch.Normal)
    End Function

    Public Shared Function GetDisplayName(ByVal szFamilyName As String, ByVal iStretch As GraphicsFontStretch) As String
        ' Only positive stretches other than Normal add a suffix. The result is the family name, a
        ' space, and the enum member's name.
        If iStretch <> GraphicsFontStretch.Normal And iStretch > 0 Then
            Return szFamilyName & " " & iStretch.ToString()
        Else
            Return szFamilyName
        End If
    End Function

End Class
