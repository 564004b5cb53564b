' Records an undoable edit to one animation builder, identified by object name and slot index
' within the storyboard of an event item. The constructor snapshots whatever builder is in that
' slot as XML, together with its type name. Apply then either loads the snapshot into the existing
' builder or creates a new builder of the saved type and puts it in the slot, each time first
' handing the opposite operation to the redo collector.
Imports System
Imports System.Xml

Public Class GraphicsEditorChangeStoryboard
    Inherits GraphicsEditorChange
    Private m_EventItem As GraphicsEventItem
    Private m_Index As Integer
    Private m_Composition As GraphicsComposition
    Private m_ChangeType As GraphicsEditorChangeStoryboardType

    Private m_BuildType As String   'The type of animation original builder
    Private m_XML As XmlNode        'The XML for this storyboard

    Public Sub New(ByVal c As GraphicsComposition, ByVal objectName As String, ByVal et As GraphicsEventItem, ByVal index As Integer, ByVal st As GraphicsEditorChangeStoryboardType)

        m_Name = objectName
        m_Index = index
        m_Composition = c
        m_EventItem = et
        m_ChangeType = st


        'Now, get XML for this item
        Dim uh As GraphicsAnimationBuilder = GetBuilder()   'The original holder
        ' When the slot holds no builder, m_BuildType and m_XML stay Nothing, which the Add case
        ' in Apply checks for.
        If uh <> Nothing Then
            'Write the XML
            m_BuildType = uh.XMLAttribute.TypeName
            Dim doc As New XmlDocument
            m_XML = uh.ToXML(doc, GraphicsXMLFlags.IncludeDefault)
        End If
    End Sub

    'Gets the builder in question
    Private Function GetBuilder() As GraphicsAnimationBuilder
        Return m_Composition.GetStoryboard(m_EventItem).GetAnimationBuilderByIndex(m_Name, m_Index)
    End Function

    ''' <summary>
    ''' Always true, so a change set containing one of these always counts as changed.
    ''' </summary>
    Public Overrides ReadOnly Property HasChanged() As Boolean
        Get
            Return True
        End Get
    End Property


    Public Overrides Sub Apply(ByVal redo As GraphicsEditorUndo)
        Dim s As GraphicsStoryboard = m_Composition.GetStoryboard(m_EventItem)
        ' Nothing happens, and no redo is recorded, when the event item has no storyboard.
        If s <> Nothing Then
            Select Case m_ChangeType
                Case GraphicsEditorChangeStoryboardType.Update
                    Dim gsbh As GraphicsAnimationBuilder = GetBuilder()
                    If gsbh <> Nothing Then
                        ' The redo entry is added before FromXML, so it is built while the builder
                        ' still has its present settings.
                        If redo IsNot Nothing Then redo.Add(m_Composition, m_Name, m_EventItem, m_Index, GraphicsEditorChangeStoryboardType.Update)
                        gsbh.FromXML(m_XML, Nothing, Nothing)
                    End If

                Case GraphicsEditorChangeStoryboardType.Add

                    'Remove!
                    If redo IsNot Nothing Then redo.Add(m_Composition, m_Name, m_EventItem, m_Index, GraphicsEditorChangeStoryboardType.Remove)
                    If m_XML IsNot Nothing Then
                        'Create the builder
                        Dim sbOld As GraphicsAnimationBuilder = s.Create(m_BuildType)
                        If sbOld <> Nothing Then
                            sbOld.FromXML(m_XML, Nothing, Nothing)
                            s.SetAnimationBuilderByIndex(m_Index, sbOld)
                        End If
                    Else
                        ' Without a snapshot the slot gets a new "None" builder bound to the
                        ' object name.
                        Dim sbOld As GraphicsAnimationBuilder = s.Create("None")
                        If sbOld <> Nothing Then
                            sbOld.Object = m_Name
                            s.SetAnimationBuilderByIndex(m_Index, sbOld)
                        End If
                    End If

                Case GraphicsEditorChangeStoryboardType.Remove
                    'Create the object
                    Dim sbOld As GraphicsAnimationBuilder = s.Create(m_BuildType)
                    If sbOld <> Nothing Then
                        If redo IsNot Nothing Then redo.Add(m_Composition, m_Name, m_EventItem, m_Index, GraphicsEditorChangeStoryboardType.Add)
                        sbOld.FromXML(m_XML, Nothing, Nothing)
                        s.SetAnimationBuilderByIndex(m_Index, sbOld)
                    End If

            End Select
        End If
    End Sub
End Class
