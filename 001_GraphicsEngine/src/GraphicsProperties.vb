' Base for objects described as a table of named GraphicsProperty values. Subclasses register
' their entries in the constructor with AddProperty. Each entry reports its changes to this
' object, and OnPropertyChanged forwards them to the parent given by SetParent before raising
' PropertyChanged, so changes in nested objects bubble up to their owners. FromXML and ToXML map
' the table onto XML: nested property objects and lists become child elements named
' TypeName.PropertyName, and simple values become attributes. The equality operators compare the
' tables entry by entry rather than comparing references.
Imports System.Xml

''' <summary>
''' A list of properties with values
''' </summary>
Public MustInherit Class GraphicsProperties
    Inherits GraphicsBase
    Implements IChangeEvent

    ''' <summary>
    ''' Keyed by property name, so adding the same name twice throws from Dictionary.Add. Adds,
    ''' lookups, listing and disposal all lock on this dictionary.
    ''' </summary>
    Private m_Properties As New Dictionary(Of String, GraphicsProperty)
    Protected m_XMLAttribute As GraphicsXMLAttribute
    Protected m_TypeName As String

    Sub New()
        ' The element name used by ToXML and the default prefix used by FromXML both come from the
        ' class's GraphicsXMLAttribute, which is read once here.
        m_XMLAttribute = GraphicsXMLAttribute.GetAttribute(Me)
        m_TypeName = m_XMLAttribute.TypeName
    End Sub

    Public ReadOnly Property XMLAttribute() As GraphicsXMLAttribute
        Get
            Return m_XMLAttribute
        End Get
    End Property

    ''' <summary>
    ''' The new entry takes its type from the runtime type of value, and value also becomes its
    ''' default. Value must therefore not be Nothing.
    ''' </summary>
    Protected Sub AddProperty(ByVal name As String, ByVal value As Object)
        SyncLock m_Properties
            Dim p As New GraphicsProperty(Me, name, value)
            m_Properties.Add(name, p)
        End SyncLock
    End Sub

    ''' <summary>
    ''' For entries that start as Nothing: the type is given explicitly and the default stays
    ''' Nothing, so IsDefault holds until a value is set.
    ''' </summary>
    Protected Sub AddProperty(ByVal name As String, ByVal t As System.Type)
        SyncLock m_Properties
            Dim p As New GraphicsProperty(Me, name, t)
            m_Properties.Add(name, p)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Returns Nothing for a name that was never added. The typed helpers below dereference the
    ''' result directly, so they need a registered name.
    ''' </summary>
    Public Function GetProperty(ByVal name As String) As GraphicsProperty
        SyncLock m_Properties
            If m_Properties.ContainsKey(name) Then
                Return m_Properties(name)
            End If
        End SyncLock
        Return Nothing
    End Function

    Public Function GetPropertySingle(ByVal name As String) As Single
        ' Converts the stored Object to Single. While a change source is linked, this reads the
        ' dynamic value rather than the static one.
        Return GetProperty(name).Value
    End Function

    Public Sub SetPropertySingle(ByVal name As String, ByVal value As Single)
        GetProperty(name).Value = value
    End Sub

    Public Function GetPropertVector(ByVal name As String) As GraphicsVector
        Dim o As Object = GetProperty(name).Value
        If o Is Nothing Then
            Return Nothing
        End If
        Return o
    End Function

    Public Sub SetPropertyVector(ByVal name As String, ByVal value As GraphicsVector)
        GetProperty(name).Value = value
    End Sub

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As GraphicsPropertyEventArgs)

    ''' <summary>
    ''' The parent is notified first, so owners see a change before this object's own
    ''' PropertyChanged subscribers do.
    ''' </summary>
    Public Overridable Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs) Implements IChangeEvent.OnPropertyChanged
        If Not m_Parent Is Nothing Then
            m_Parent.OnPropertyChanged(e)
        End If
        RaiseEvent PropertyChanged(Me, e)
    End Sub

    Private m_Parent As IChangeEvent
    Public Sub SetParent(ByVal e As IChangeEvent) Implements IChangeEvent.SetParent
        m_Parent = e
    End Sub

    Protected Sub OnSubPropertyChanged(ByVal p As GraphicsProperty, ByVal e As GraphicsPropertyEventArgs)
        ' Wraps a child's event in a new one that names p. This builds the chain that
        ' GraphicsPropertyEventArgs.GetSourceName turns into a dotted path.
        OnPropertyChanged(New GraphicsPropertyEventArgs(p, e))
    End Sub

    ''' <summary>
    ''' Gets an array of all properties
    ''' </summary>
    Public Function GetProperties() As GraphicsProperty()
        SyncLock m_Properties
            ' Returns a new array, so callers can loop over it without holding the lock.
            Return m_Properties.Values.ToArray
        End SyncLock
    End Function

    ''' <summary>
    ''' Override this to supply the composition used when FromXML creates nested property objects or
    ''' list items for p. The base version supplies Nothing.
    ''' </summary>
    Protected Overridable Function GetCompositionForProperty(ByVal p As GraphicsProperty) As GraphicsCompositionBase
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads the properties from the xml node
    ''' </summary>
    Public Overridable Sub FromXML(ByVal n As XmlNode, Optional ByVal excludedProperties() As GraphicsProperty = Nothing, Optional ByVal typeName As String = Nothing)
        ' The prefix for nested elements defaults to this object's own type name. A caller can
        ' pass another name to read elements written under a different type.
        If typeName Is Nothing Then
            typeName = Me.m_TypeName
        End If
        For Each p As GraphicsProperty In Me.GetProperties
            Dim skip As Boolean = False
            'first we see if we skip the property
            If Not excludedProperties Is Nothing Then
                ' Exclusion matches by instance, not by name, so the array must hold this object's
                ' own GraphicsProperty objects.
                For i As Integer = 0 To excludedProperties.Length - 1
                    If excludedProperties(i) Is p Then
                        skip = True
                        Exit For
                    End If
                Next
            End If
            If skip = False Then
                ' A nested object is read from a child element named TypeName.PropertyName, and
                ' only that element's first child is used. For example, the entry Origin on type
                ' Shape is read from the element Shape.Origin, and the name of that element's
                ' first child picks the class to create.
                If p.Type.IsSubclassOf(GetType(GraphicsProperties)) Then 'Property stored as a property
                    Dim pl As XmlNode = n.SelectSingleNode(typeName & "." & p.Name)
                    If Not pl Is Nothing Then
                        Dim pn As XmlNode = pl.ChildNodes(0) 'so the property subclasses will just have the first child
                        If Not pn Is Nothing Then
                            Dim compForProperty As GraphicsCompositionBase = Me.GetCompositionForProperty(p)
                            ' If creation yields Nothing, the entry keeps its current value.
                            Dim gp As GraphicsProperties = GraphicsXML.CreateByName(pn.Name, compForProperty)
                            If gp <> Nothing Then
                                gp.FromXML(pn)

                                If TypeOf (gp) Is GraphicsCompositionLayer Then 'then we can import objects into it
                                    'we have to kill the default one
                                    Dim tp As GraphicsProperties = p.Value
                                    If tp <> Nothing Then
                                        tp.Dispose()
                                    End If

                                    ' The new layer gets this object as its owner before importing
                                    ' objects from the same element, after the layer it replaces
                                    ' has been disposed.
                                    Dim obp As GraphicsCompositionLayer = gp
                                    obp.SetOwner(Me)
                                    obp.ImportObjects(pn)
                                End If

                                ' The assignment goes through GraphicsProperty.SetValue. It only
                                ' takes effect if ValueEquals finds a difference, and it then
                                ' reparents gp and raises a change event.
                                p.Value = gp
                            End If
                        End If
                    End If
                ElseIf p.Type.Name = GetType(GraphicsPropertiesList).Name Then 'List of properties stored as a property
                    Dim pl As XmlNode = n.SelectSingleNode(typeName & "." & p.Name)
                    If Not pl Is Nothing Then
                        Dim compForProperty As GraphicsCompositionBase = Me.GetCompositionForProperty(p)
                        Dim l As New GraphicsPropertiesList
                        l.FromXML(pl, compForProperty)
                        p.Value = l
                    End If
                Else 'Property value is stored as an attribute
                    ' Simple values are read from an attribute named after the property and parsed
                    ' into the entry's type. If the attribute is missing, the value is left
                    ' unchanged.
                    Dim pa As XmlAttribute = n.Attributes.GetNamedItem(p.Name)
                    If Not pa Is Nothing Then
                        Dim value As Object = GraphicsXML.CreateFromString(p.Type, pa.InnerText)
                        p.Value = value
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Stores these properites in an XmlDocument object
    ''' </summary>
    Public Overridable Overloads Function ToXML(ByVal x As XmlDocument, Optional ByVal flags As GraphicsXMLFlags = GraphicsXMLFlags.None) As XmlNode
        ' Entries still equal to their defaults are left out unless FullProperties is set. Loading
        ' such XML therefore relies on the defaults set in the constructor.
        Dim xn As XmlNode = x.CreateElement(Me.m_TypeName)

        Dim fp As Boolean = False

        If flags And GraphicsXMLFlags.FullProperties Then fp = True

        For Each p As GraphicsProperty In Me.GetProperties
            If fp OrElse p.IsDefault = False Then 'we are only going to add them if they differ from their defaults
                ' The static value is written, so a value currently driven by a change source is
                ' stored as its underlying static value. Entries whose value is Nothing are
                ' skipped.
                Dim val As Object = p.StaticValue
                If Not val Is Nothing Then
                    If TypeOf (val) Is GraphicsProperties Then
                        Dim ng As XmlNode = x.CreateElement(Me.m_TypeName & "." & p.Name)
                        Dim on_ As XmlNode = DirectCast(val, GraphicsProperties).ToXML(x, flags)
                        ng.AppendChild(on_)
                        ' A nested element with no attributes and no children is dropped unless
                        ' FullProperties asks for every entry.
                        If on_.Attributes.Count > 0 Or on_.ChildNodes.Count > 0 Or fp Then
                            xn.AppendChild(ng)
                        End If
                    ElseIf TypeOf (val) Is GraphicsPropertiesList Then
                        Dim ln As XmlNode = DirectCast(val, GraphicsPropertiesList).ToXML(x, Me.m_TypeName & "." & p.Name)
                        If ln.Attributes.Count > 0 Or ln.ChildNodes.Count > 0 Or fp Then
                            xn.AppendChild(ln)
                        End If
                    Else
                        Dim xa As XmlAttribute = x.CreateAttribute(p.Name)
                        xa.InnerText = GraphicsXML.ObjectToString(val)
                        xn.Attributes.Append(xa)
                    End If
                End If
            End If
        Next

        Return xn
    End Function

#Region "Equality"
    ''' <summary>
    ''' The number of properties
    ''' </summary>
    <ComponentModel.Browsable(False)> _
    Public ReadOnly Property PropertyCount() As Integer
        Get
            Return m_Properties.Count
        End Get
    End Property

    <ComponentModel.Browsable(False)> _
    Public ReadOnly Property PropertyItem(ByVal index As Integer) As GraphicsProperty
        Get
            ' Indexes by position in the order the dictionary enumerates its values, which is the
            ' order the equality operator relies on.
            Return m_Properties.Values(index)
        End Get
    End Property

    Public Shared Operator <>(ByVal x As GraphicsProperties, ByVal y As GraphicsProperties) As Boolean
        Return Not (x = y)
    End Operator

    ''' <summary>
    ''' Two Nothing references are equal, and one Nothing with one object is not. Otherwise both
    ''' tables must have the same count, and the entries at each position must match in name and
    ''' current value, so the comparison also depends on the order in which entries were added.
    ''' </summary>
    Public Shared Operator =(ByVal x As GraphicsProperties, ByVal y As GraphicsProperties) As Boolean
        If x Is Nothing AndAlso y Is Nothing Then
            Return True
        ElseIf x Is Nothing AndAlso Not y Is Nothing Then
            Return False
        ElseIf Not x Is Nothing AndAlso y Is Nothing Then
            Return False
        End If
        If x.PropertyCount = y.PropertyCount Then
            For i As Integer = 0 To x.PropertyCount - 1
                Dim px As GraphicsProperty = x.PropertyItem(i)
                Dim py As GraphicsProperty = y.PropertyItem(i)
                If px <> py Then
                    Return False
                End If
            Next
            Return True
        Else
            Return False
        End If
    End Operator
#End Region

    Protected Overrides Sub DisposeInternal()
        ' Each entry's disposal also disposes its current, previous and default values. The table
        ' is emptied under the lock before the base disposal runs.
        SyncLock m_Properties
            For Each p As GraphicsProperty In m_Properties.Values
                p.Dispose()
            Next
            m_Properties.Clear()
        End SyncLock
        MyBase.DisposeInternal()
    End Sub

End Class
