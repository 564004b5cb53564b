''' <summary>
''' Holds one named string value of a GraphicsDataImpl, with flags and attached interfaces. Setting
''' Value to a different string notifies the owner so the item is batched as pending, while
''' SetInitialValue assigns without notifying. The public name is built on each read from the
''' owner's name and the short name.
''' </summary>
Public Class GraphicsDataItemImpl : Implements IGraphicsDataItem

    Private m_Name As String
    Private m_Type As GraphicsDataType
    Private m_Value As String
    Private m_Owner As GraphicsDataImpl
    Private m_Flags As GraphicsDataFlags
    Private m_Interfaces As New List(Of IGraphicsInterface)

    Public Sub New(owner As GraphicsDataImpl, szName As String, t As GraphicsDataType, initialValue As String)
        m_Owner = owner
        m_Name = szName
        m_Type = t
        m_Value = initialValue
    End Sub

    Public ReadOnly Property Type As GraphicsDataType Implements IGraphicsDataItem.Type
        Get
            Return m_Type
        End Get
    End Property

    Public ReadOnly Property Name As String Implements IGraphicsDataItem.Name
        Get
            ' Example: owner "Logo" and short name "Source" give "Logo.Source"; an empty owner
            ' name gives "Source".
            Dim dn As String = m_Owner.Name

            If (Not String.IsNullOrEmpty(dn)) Then
                Return dn + "." + m_Name
            End If

            Return m_Name
        End Get
    End Property

    Public Sub SetInitialValue(value As String) Implements IGraphicsDataItem.SetInitialValue
        ' Raises no change and adds nothing to the owner's pending list.
        m_Value = value
    End Sub

    Protected Sub OnItemChanged()
        m_Owner.OnItemChanged(Me)
    End Sub

    Public Property Value() As String Implements IGraphicsDataItem.Value
        Get
            Return m_Value
        End Get
        Set(value As String)
            ' VB string comparison treats Nothing and "" as equal, so changing between them raises
            ' no change.
            If (value <> m_Value) Then
                m_Value = value
                OnItemChanged()
            End If
        End Set
    End Property

    Public Sub SetFlags(f As GraphicsDataFlags)
        ' Overwrites the flags; the owner copies its object's DataFlags here on Add and in
        ' SetFlags.
        m_Flags = f
    End Sub

    Public Sub AddInterface(i As IGraphicsInterface)
        m_Interfaces.Add(i)
    End Sub

    Public Function GetInterface(t As Type) As IGraphicsInterface
        For Each v In m_Interfaces
            ' Matches when the interface's runtime type is t or derives from or implements it; the
            ' first added match wins, and Nothing is returned if none fits.
            If t.IsAssignableFrom(v.GetType) Then Return v
        Next

        Return Nothing
    End Function

    Public ReadOnly Property Flags As GraphicsDataFlags Implements IGraphicsDataItem.Flags
        Get
            Return m_Flags
        End Get
    End Property
End Class
