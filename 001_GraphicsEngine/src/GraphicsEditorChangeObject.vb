' Records one undoable edit to a graphics object and replays it: either a single property value,
' or a whole-object operation (add, remove, move, update, change, rename) chosen by m_Type. The
' object is held by name through a property reference on the root composition, plus a reference to
' its owning layer when there is one, so Apply looks it up again each time instead of keeping the
' instance. The constructors snapshot the state to restore: a property value, a previous name, or
' an XML copy from CreateUndoXML. Apply hands the inverse change to the redo collector and then
' writes that snapshot back, while HasChanged lets callers skip entries whose snapshot still
' matches the live object.
Imports System
Imports System.Xml

#Region "Specific Change implementations"
Public Class GraphicsEditorChangeObject
    Inherits GraphicsEditorChange
    ''' <summary>
    ''' Name-based reference to the object and, when a property name was given, its property;
    ''' GetObject and Apply reach the live object only through it.
    ''' </summary>
    Private m_Property As GraphicsPropertyReferenceImpl
    Private m_Composition As GraphicsCompositionRenderBase
    ''' <summary>
    ''' Set only when the object's composition is owned by a LayerObject; otherwise it stays Nothing
    ''' and GetComposition falls back to the root.
    ''' </summary>
    Private m_Layer As GraphicsObjectReference
    ''' <summary>
    ''' Holds what Apply restores: a property value, the old name for renames, or an undo XML node
    ''' for remove, update, move and change.
    ''' </summary>
    Private m_Value As Object
    Private m_Type As GraphicsEditorChangeType
    ''' <summary>
    ''' Filled only when a removed object is reinserted in Apply.
    ''' </summary>
    Private m_ZIndex As Integer = 0
    Private m_ZObject As GraphicsObject = Nothing

    ''' <summary>
    ''' Snapshots the property's current value so Apply can put it back, and throws
    ''' GraphicsException when the object has no property with that name; m_Type keeps its default
    ''' value here.
    ''' </summary>
    Public Sub New(ByVal o As GraphicsObject, ByVal propertyName As String)
        SetFromProperty(o, propertyName)
        If m_Property.CurrentProperty Is Nothing Then
            Throw New GraphicsException("Invalid Property: " + propertyName)
        End If
        m_Value = m_Property.CurrentProperty.StaticValue
        m_Name = o.Name
    End Sub

    Private Sub SetFromProperty(ByVal o As GraphicsObject, ByVal p As String)
        ' References resolve against the root composition, even when the object lives inside a
        ' layer's nested composition.
        m_Composition = CType(o.OwnerComposition.GetRootComposition, GraphicsCompositionRenderBase)
        m_Property = New GraphicsPropertyReferenceImpl(m_Composition)

        m_Property.Object = o.Name
        m_Property.Property = p

        'Get the layer
        Dim oo As LayerObject = CType(o.OwnerComposition.GetOwner, LayerObject)
        If oo <> Nothing Then
            m_Layer = New GraphicsObjectReferenceImpl(m_Composition)
            m_Layer.Object = oo.Name
        End If
    End Sub


    ''' <summary>
    ''' Returns the composition a removed object should go back into: the layer's composition,
    ''' looked up again through the layer reference, or the root composition when there is no layer.
    ''' </summary>
    Private Function GetComposition() As GraphicsCompositionRenderBase
        If m_Layer <> Nothing Then
            m_Layer.RefreshObject()
            Return CType(m_Layer.CurrentObject, LayerObject).Composition
        End If

        Return m_Composition
    End Function

    Public Sub New(ByVal o As GraphicsObject, ByVal p As String, ByVal value As Object)
        SetFromProperty(o, p)
        m_Value = value
        m_Name = o.Name
    End Sub

    Public Sub New(ByVal o As GraphicsObject, ByVal t As GraphicsEditorChangeType, ByVal value As Object)
        ' No property name is passed, so only the object part of the reference is used.
        SetFromProperty(o, Nothing)
        m_Type = t
        m_Value = value
        m_Name = o.Name

        ' For these four types the passed value is discarded and replaced by an XML snapshot of
        ' the object as it is now; for renames it becomes the Name property's previous value.
        If t = GraphicsEditorChangeType.RemoveObject Or t = GraphicsEditorChangeType.UpdateObject Or t = GraphicsEditorChangeType.MoveObject Or t = GraphicsEditorChangeType.ChangeObject Then
            m_Value = CreateUndoXML(o)
        ElseIf t = GraphicsEditorChangeType.RenameObject Then
            Dim gpv As GraphicsProperty = o.GetProperty("Name")
            m_Value = gpv.PreviousValue
        End If
    End Sub


    ''' <summary>
    ''' Wraps the object's full XML in an "undo" element whose "index" attribute keeps its z-order;
    ''' an object at ZIndex 3 gives &lt;undo index="3"&gt; with the object element as its only
    ''' child, which Apply later reads back with FromXML.
    ''' </summary>
    Private Function CreateUndoXML(ByVal o As GraphicsObject) As XmlNode
        Dim doc As New XmlDocument
        Dim un As XmlNode = doc.CreateElement("undo")

        Dim att As XmlNode = doc.CreateAttribute("index")
        att.InnerText = CStr(o.ZIndex)
        un.Attributes.Append(CType(att, XmlAttribute))
        Dim n As XmlNode = o.ToXML(doc, GraphicsXMLFlags.IncludeAll)
        un.AppendChild(n)
        doc.AppendChild(un)

        Return un
    End Function


    ''' <summary>
    ''' Returns Nothing when there is no reference or no object with the stored name can be found.
    ''' </summary>
    Public Function GetObject() As GraphicsObject
        If m_Property IsNot Nothing Then
            m_Property.RefreshObject()
            Return m_Property.CurrentObject
        End If

        Return Nothing
    End Function


    Private Sub RefreshProperty()
        If m_Property IsNot Nothing Then
            m_Property.RefreshObject()
            m_Property.RefreshProperty()
        End If
    End Sub

    ''' <summary>
    ''' ChangeObject compares the serialized snapshot with a fresh one; PropertyValue reports no
    ''' change when the property can't be resolved or its value equals the snapshot; every other
    ''' type always counts as changed.
    ''' </summary>
    Public Overrides ReadOnly Property HasChanged() As Boolean
        Get
            Select Case m_Type
                Case GraphicsEditorChangeType.ChangeObject
                    Dim updateXML As XmlNode = CType(m_Value, XmlNode)
                    Dim checkXMl As XmlNode = CreateUndoXML(GetObject)
                    If (updateXML.OuterXml <> checkXMl.OuterXml) Then Return True
                Case GraphicsEditorChangeType.PropertyValue
                    Call RefreshProperty()
                    If m_Property Is Nothing OrElse m_Property.CurrentProperty Is Nothing OrElse GraphicsProperty.ValueEquals(m_Property.CurrentProperty.StaticValue, m_Value) Then
                    Else
                        Return True
                    End If
                Case Else
                    Return True
            End Select

            Return False
        End Get
    End Property


    Public Overrides Sub Apply(ByVal redo As GraphicsEditorUndo)
        ' Looks up object and property by name first, since the instance may have been replaced
        ' since the change was recorded.
        RefreshProperty()

        Dim o As GraphicsObject = Nothing
        Dim gpv As GraphicsProperty = Nothing
        If m_Property IsNot Nothing Then o = m_Property.CurrentObject : gpv = m_Property.CurrentProperty

        Select Case m_Type
            Case GraphicsEditorChangeType.AddObject
                If o <> Nothing Then
                    ' In most cases the inverse is handed to redo before the object is altered, so
                    ' it is built from the state this step is about to overwrite.
                    If redo IsNot Nothing Then redo.Add(o, GraphicsEditorChangeType.RemoveObject)
                    Dim c As GraphicsCompositionRenderBase = CType(o.OwnerComposition, GraphicsCompositionRenderBase)
                    If c <> Nothing Then
                        c.Remove(o, False, False)   'Don't update references
                    End If
                End If

            Case GraphicsEditorChangeType.RemoveObject, GraphicsEditorChangeType.MoveObject
                ' When undoing a removal the object is gone, so the target composition comes from
                ' the layer or root reference instead.
                Dim tc As GraphicsCompositionRenderBase = GetComposition()
                If tc <> Nothing Then
                    Dim un As XmlNode = CType(m_Value, XmlNode)
                    Dim index As XmlNode = un.Attributes.GetNamedItem("index")
                    If index IsNot Nothing Then
                        If m_Type = GraphicsEditorChangeType.RemoveObject Then
                            Try
                                ' The reinserted object may share a name with one that exists now;
                                ' Finally resets the flag even if creating, parsing or inserting
                                ' throws.
                                GraphicsCompositionRenderBase.AllowDuplicateNames = True 'Insert even if name already exists
                                Dim ucn As XmlNode = un.ChildNodes(0)
                                ' The element name of the stored child decides which object class
                                ' is created.
                                o = CType(GraphicsXML.CreateByName(ucn.Name, tc), GraphicsObject)
                                o.FromXML(ucn, Nothing, Nothing)
                                m_ZIndex = CInt(index.InnerText)
                                m_ZObject = o
                                tc.Insert(m_ZIndex, m_ZObject, False)
                                If redo IsNot Nothing Then redo.Add(m_ZObject, GraphicsEditorChangeType.AddObject)
                            Finally
                                GraphicsCompositionRenderBase.AllowDuplicateNames = False
                            End Try
                        Else
                            ' The move inverse is recorded while the object still has its current
                            ' index.
                            If redo IsNot Nothing Then redo.Add(o, GraphicsEditorChangeType.MoveObject)
                            o.ZIndex = CInt(index.InnerText)
                        End If
                    End If
                End If

            Case GraphicsEditorChangeType.UpdateObject
                If o <> Nothing Then
                    Dim un As XmlNode = CType(m_Value, XmlNode)
                    Dim ucn As XmlNode = un.ChildNodes(0)
                    If redo IsNot Nothing Then redo.Add(o, GraphicsEditorChangeType.UpdateObject)
                    o.FromXML(ucn, Nothing, Nothing)
                End If
            Case GraphicsEditorChangeType.ChangeObject
                If o <> Nothing Then
                    Dim un As XmlNode = CType(m_Value, XmlNode)
                    Dim ucn As XmlNode = un.ChildNodes(0)
                    If redo IsNot Nothing Then redo.Add(o, GraphicsEditorChangeType.ChangeObject)
                    o.FromXML(ucn, Nothing, Nothing)
                End If

            Case GraphicsEditorChangeType.RenameObject
                If o <> Nothing Then
                    Dim curName As String = o.Name
                    Dim newName As String = CStr(m_Value)

                    ' Unlike the other cases, the inverse is recorded after the rename.
                    o.Name = newName
                    If redo IsNot Nothing Then redo.Add(o, GraphicsEditorChangeType.RenameObject)

                    'Need to change references
                    If m_Composition <> Nothing AndAlso TypeOf (m_Composition) Is GraphicsComposition Then
                        CType(m_Composition, GraphicsComposition).UpdateReferences(curName, newName)
                    End If
                End If

            Case Else
                ' Plain property values are written only when both object and property were found;
                ' otherwise nothing changes and no redo is recorded.
                If (o <> Nothing And gpv IsNot Nothing) Then
                    If redo IsNot Nothing Then redo.Add(o, m_Property.Property)
                    gpv.SetValue(m_Value, Nothing, False)
                End If
        End Select
    End Sub
End Class
#End Region
