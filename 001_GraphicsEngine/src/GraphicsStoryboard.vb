''' <summary>
''' Holds a list of animation builders, each tagged with an object name, together with an event type
''' and a data name, and turns them into timeline content. Build hands every builder the timeline
''' and the event type, in list order. A builder is addressed by its position among the entries for
''' the same object, and SetAnimationBuilderByIndex pads with "None" builders to keep those
''' positions filled. CopyTo fills another storyboard with clones flagged for forward or reverse
''' playback.
''' </summary>
<GraphicsXMLAttribute("Storyboard", True)> _
Public Class GraphicsStoryboard
        Inherits GraphicsCompositionProperties

        Public Const ANIMATIONS_PROPERTY As String = "Animations"
        Public Const TYPE_PROPERTY As String = "Type"
        Public Const DATA_NAME_PROPERTY As String = "DataName"
        Public Const NONE_BUILDER As String = "None"

        Public Sub New(ByVal c As GraphicsCompositionBase)
            MyBase.New(c)
            AddProperty(ANIMATIONS_PROPERTY, New GraphicsPropertiesList())
            AddProperty(TYPE_PROPERTY, GraphicsEventType.TransitionIn)
            AddProperty(DATA_NAME_PROPERTY, "")
        End Sub
        ''' <summary>
        ''' Gets a list of the available types of animations
        ''' </summary>
        ''' <param name="t">The animation type</param>
        ''' <returns>List of types</returns>
        Public Shared Function GetCompatibleAnimationBuilders(ByVal t As GraphicsEventType) As GraphicsType()
            Dim result As New List(Of GraphicsType)
            For Each builderType As GraphicsType In GraphicsXML.GetTypes(GetType(GraphicsAnimationBuilder))
                If TypeOf (builderType.Attribute) Is GraphicsAnimationBuilderXMLAttribute Then
                    Dim ga As GraphicsAnimationBuilderXMLAttribute = CType(builderType.Attribute, GraphicsAnimationBuilderXMLAttribute)
                    ' Keeps a builder type whose attribute matches the category derived from t or
                    ' is marked All. For example, TransitionIn maps to Fixed, so Fixed and All
                    ' builders are returned.
                    If ga.Type = GraphicsStoryboard.GetAnimationBuilderType(t) Or ga.Type = GraphicsAnimationBuilderType.All Then
                        result.Add(builderType)
                    End If
                End If
            Next
            Return result.ToArray()
        End Function
        ''' <summary>
        ''' Gets the specified builder type.
        ''' </summary>
        ''' <param name="t">Type of event</param>
        ''' <returns>type</returns>
        Public Shared Function GetAnimationBuilderType(ByVal t As GraphicsEventType) As GraphicsAnimationBuilderType
            If t = GraphicsEventType.Continuous Then
                Return GraphicsAnimationBuilderType.Continuous
            Else
                Return GraphicsAnimationBuilderType.Fixed
            End If
        End Function
        ''' <summary>
        ''' Returns True at the first entry that is not a NoneTransition, so an empty list or a list
        ''' of only NoneTransition entries counts as having no animations.
        ''' </summary>
        Public Function HasAnimations() As Boolean
            For n As Integer = 0 To Me.Animations.Count - 1
                If Not TypeOf (Me.Animations.Item(n)) Is NoneTransition Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' newt.Object must already be set, because it selects which builders are counted. An
        ''' existing builder at the index passes its settings to newt and is removed, and count then
        ''' holds how many of the object's builders remain. Indexes above 1 are appended to the end
        ''' of the list.
        ''' </summary>
        Public Sub SetAnimationBuilderByIndex(ByVal index As Integer, ByVal newt As GraphicsAnimationBuilder)
            Dim existingbuilders() As GraphicsAnimationBuilder = Me.GetAnimationBuildersForObject(newt.Object)
            Dim count As Integer = existingbuilders.Length
            If count > index Then
                'copy data from the existing builder
                existingbuilders(index).CopyTo(newt)
                Me.Animations.Remove(existingbuilders(index))
                count -= 1
            End If
            ' Index 0 goes to the head of the whole Animations list; index 1 right after the
            ' object's first builder, wherever other objects' builders put it.
            If index = 0 Then
                Me.Animations.Insert(0, newt)
            ElseIf index = 1 Then
                If count = 0 Then
                    Me.Animations.Insert(0, Create(NONE_BUILDER, newt.Object))
                End If
                Me.Animations.Insert(Array.IndexOf(Of GraphicsProperties)(Me.Animations.ToArray(Of GraphicsProperties)(), Me.GetAnimationBuildersForObject(newt.Object)(0)) + 1, newt)

            Else
                ' Pads so the object has two entries before newt: count 0 gets two placeholders
                ' and count 1 gets one, so index 2 with no builders appends None, None, newt.
                If count = 0 Or count = 1 Then
                    Me.Animations.Add(Create(NONE_BUILDER, newt.Object))
                End If
                If count = 0 Then
                    Me.Animations.Add(Create(NONE_BUILDER, newt.Object))
                End If
                Me.Animations.Add(newt)
            End If
        End Sub
        ''' <summary>
        ''' Creates a builder by name and assigns it to the given object; SetAnimationBuilderByIndex
        ''' uses it for the None placeholders.
        ''' </summary>
        Private Function Create(ByVal transitionName As String, ByVal obj As String) As GraphicsAnimationBuilder
            Dim result As GraphicsAnimationBuilder = Create(transitionName)
            result.Object = obj
            Return result
        End Function


        Public Function Create(ByVal transitionName As String) As GraphicsAnimationBuilder
            ' Instantiates a builder by its registered XML name on this storyboard's composition;
            ' a result that is not a builder makes the cast throw.
            Return CType(GraphicsXML.CreateByName(transitionName, m_Composition), GraphicsAnimationBuilder)
        End Function
        ''' <summary>
        ''' Filters the list by object name while keeping list order, so position n in the result is
        ''' the per-object index the index-based methods use. An unknown name gives an empty array.
        ''' </summary>
        Public Function GetAnimationBuildersForObject(ByVal objectName As String) As GraphicsAnimationBuilder()
            Dim result As New List(Of GraphicsAnimationBuilder)
            Dim list As GraphicsPropertiesList = Me.Animations
            For n As Integer = 0 To list.Count - 1
                Dim builder As GraphicsAnimationBuilder = CType(list.Item(n), GraphicsAnimationBuilder)
                If builder.Object = objectName Then
                    result.Add(builder)
                End If
            Next
            Return result.ToArray()
        End Function
        Public Function GetAnimationBuilderByIndex(ByVal objectName As String, ByVal index As Integer) As GraphicsAnimationBuilder
            Dim builders() As GraphicsAnimationBuilder = Me.GetAnimationBuildersForObject(objectName)
            ' An index past the object's last builder returns Nothing instead of throwing.
            If builders IsNot Nothing AndAlso builders.Length > index Then
                Return builders(index)
            Else
                Return Nothing
            End If

        End Function

        Public Property Type As GraphicsEventType
            Get
                Return CType(Me.GetProperty(TYPE_PROPERTY).Value, GraphicsEventType)
            End Get
            Set(ByVal value As GraphicsEventType)
                Me.GetProperty(TYPE_PROPERTY).Value = value
            End Set
        End Property
        Public Property DataName As String
            Get
                Return CType(Me.GetProperty(DATA_NAME_PROPERTY).Value, String)
            End Get
            Set(ByVal value As String)
                ' Stores Nothing as an empty string.
                If value Is Nothing Then value = ""
                Me.GetProperty(DATA_NAME_PROPERTY).Value = value
            End Set
        End Property
        Public Property Animations As GraphicsPropertiesList
            Get
                Return CType(Me.GetProperty(ANIMATIONS_PROPERTY).Value, GraphicsPropertiesList)
            End Get
            Set(ByVal value As GraphicsPropertiesList)
                Me.GetProperty(ANIMATIONS_PROPERTY).Value = value
            End Set
        End Property

        Public Sub Build(ByVal t As GraphicsTimeline)
            Dim eventType As GraphicsEventType = Me.Type
            Dim list As GraphicsPropertiesList = Me.Animations
            For n As Integer = 0 To list.Count - 1
                CType(list.Item(n), GraphicsAnimationBuilder).Build(t, eventType)
            Next
        End Sub

        ''' <summary>
        ''' Clears dst first, so its earlier builders are discarded. Each clone gets Reverse set to
        ''' the given flag, whatever the source builder's own setting.
        ''' </summary>
        Public Sub CopyTo(ByVal dst As GraphicsStoryboard, ByVal reverse As Boolean)
            dst.Animations.Clear()
            Dim list As GraphicsPropertiesList = Me.Animations
            For n As Integer = 0 To list.Count - 1
                Dim builder As GraphicsAnimationBuilder = CType(list.Item(n), GraphicsAnimationBuilder)
                Dim cloned As GraphicsAnimationBuilder = CType(builder.Clone(), GraphicsAnimationBuilder)
                cloned.Reverse = reverse
                dst.Animations.Add(cloned)
            Next
        End Sub


    End Class
