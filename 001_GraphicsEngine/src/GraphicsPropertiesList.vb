' An ordered list of property objects that acts as their parent in the change chain. A change in
' any item passes straight through OnPropertyChanged to the list's own parent. Add, Insert and
' Move also notify that parent, passing Nothing as the event. For XML, each child element is one
' item, created by element name. Remove, Clear and disposal dispose the items, while Clone copies
' only the references to them.
Imports System.Xml

Public Class GraphicsPropertiesList
    Inherits GraphicsBase
    Implements ICloneable
    Implements IChangeEvent

    Private m_Parent As IChangeEvent

#Region "Implement IChangeEvent"
    ''' <summary>
    ''' Exposed through SyncRoot; none of this class's own methods take this lock.
    ''' </summary>
    Private m_Sync As New GraphicsLock

    ReadOnly Property SyncRoot() As GraphicsLock
        Get
            Return m_Sync
        End Get
    End Property

    Public Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs) Implements IChangeEvent.OnPropertyChanged
        ' This forwards the event unwrapped and raises no event of its own, so the list adds no
        ' segment to a change's dotted source path.
        If Not Me.m_Parent Is Nothing Then
            m_Parent.OnPropertyChanged(e)
        End If
    End Sub

    Public Sub SetParent(ByVal e As IChangeEvent) Implements IChangeEvent.SetParent
        m_Parent = e
    End Sub
#End Region

#Region "Properties"
    Private m_Properties As New List(Of GraphicsProperties)
    ''' <summary>
    ''' The item is reparented to this list and the change is signalled with Nothing. A parent that
    ''' receives this must allow the event to be Nothing.
    ''' </summary>
    Public Sub Add(ByVal p As GraphicsProperties)
        m_Properties.Add(p)
        p.SetParent(Me)
        OnPropertyChanged(Nothing)
    End Sub

    Public Sub Insert(ByVal index As Integer, ByVal p As GraphicsProperties)
        m_Properties.Insert(index, p)
        p.SetParent(Me)
        OnPropertyChanged(Nothing)
    End Sub

    Public Sub Move(ByVal p As GraphicsProperties, ByVal toIndex As Integer)
        ' Move removes the item and then inserts it, so toIndex counts positions after the
        ' removal. For example, in the list A,B,C,D, moving A to index 2 gives B,C,A,D.
        Me.m_Properties.Remove(p)
        Me.m_Properties.Insert(toIndex, p)
        Me.OnPropertyChanged(Nothing)
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return m_Properties.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As GraphicsProperties
        Get
            Return m_Properties(index)
        End Get
    End Property

    Public Sub Remove(ByVal p As GraphicsProperties)
        ' The list owns its items: a removed item is unlinked, reported and then disposed, so the
        ' caller must not use it afterwards.
        Me.m_Properties.Remove(p)
        p.SetParent(Nothing)
        OnPropertyChanged(Nothing)
        p.Dispose()
    End Sub

    ''' <summary>
    ''' Clear disposes the items but raises no change event and leaves their parent links in place.
    ''' </summary>
    Public Sub Clear()
        If Not m_Properties Is Nothing Then
            For Each p As GraphicsProperties In m_Properties
                p.Dispose()
            Next
            m_Properties.Clear()
        End If
    End Sub

    Public Function Contains(ByVal p As GraphicsProperties) As Boolean
        Return m_Properties.Contains(p)
    End Function

#End Region

#Region "Load/Save XML"
    Public Sub FromXML(ByVal n As XmlNode, ByVal c As GraphicsCompositionBase)
        ' Each child element becomes one item, created by name with composition c and then loaded.
        ' Elements that create Nothing are skipped. New items are appended after any items the
        ' list already holds.
        For Each xp As XmlNode In n.ChildNodes
            Dim prop As GraphicsProperties = GraphicsXML.CreateByName(xp.Name, c)
            If prop <> Nothing Then
                prop.FromXML(xp)
                Me.Add(prop)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The element is named by the caller, for example TypeName.PropertyName. Items are written
    ''' with default flags, so they write only their non-default entries even under FullProperties.
    ''' </summary>
    Public Overridable Overloads Function ToXML(ByVal x As XmlDocument, ByVal name As String) As XmlNode
        'we are going to combine all of the 
        Dim nx As XmlNode = x.CreateElement(name)
        For Each prop As GraphicsProperties In m_Properties
            Dim pn As XmlNode = prop.ToXML(x)
            nx.AppendChild(pn)
        Next
        Return nx
    End Function
#End Region

#Region "Casting"
    ''' <summary>
    ''' Converts each item with CType, so an item that can't convert to T throws. With no declared
    ''' return type, the T array comes back as an Object.
    ''' </summary>
    Public Function ToArray(Of T)()
        Dim l As New List(Of T)
        For i As Integer = 0 To m_Properties.Count - 1
            Dim p As Object = m_Properties(i)
            l.Add(CType(p, T))
        Next
        Return l.ToArray
    End Function
#End Region

    Public Shared Operator <>(ByVal x As GraphicsPropertiesList, ByVal y As GraphicsPropertiesList) As Boolean
        Return Not (x = y)
    End Operator

    ''' <summary>
    ''' Same rules as the GraphicsProperties operator: the counts must match and the items must be
    ''' equal in order, with each pair compared by the GraphicsProperties operator.
    ''' </summary>
    Public Shared Operator =(ByVal x As GraphicsPropertiesList, ByVal y As GraphicsPropertiesList) As Boolean
        If x Is Nothing AndAlso y Is Nothing Then
            Return True
        ElseIf x Is Nothing AndAlso Not y Is Nothing Then
            Return False
        ElseIf Not x Is Nothing AndAlso y Is Nothing Then
            Return False
        End If
        If x.Count = y.Count Then
            For i As Integer = 0 To x.Count - 1
                Dim px As GraphicsProperties = x.Item(i)
                Dim py As GraphicsProperties = y.Item(i)
                If px <> py Then
                    Return False
                End If
            Next
            Return True
        Else
            Return False
        End If
    End Operator

#Region "ICloneable"
    ''' <summary>
    ''' The copy is shallow. It shares the same item instances and parent, and the items still
    ''' report to the original list.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim obj As New GraphicsPropertiesList
        obj.SetParent(Me.m_Parent)
        obj.m_Properties.AddRange(Me.m_Properties.ToArray)
        Return obj
    End Function
#End Region

    Public Overrides Function ToString() As String
        Return Me.Count & " Items"
    End Function

    Protected Overrides Sub DisposeInternal()
        ' Clear disposes the items before the parent link is dropped.
        Me.Clear()
        m_Parent = Nothing
        MyBase.DisposeInternal()
    End Sub
End Class
