''' <summary>
''' Runs one data update across the data sets of the objects inside the composition's layer objects,
''' so that changed values are applied around DataChangeIn and DataChangeOut animations. BeginUpdate
''' opens the update on all those data sets, and EndUpdate schedules Process as a composition task.
''' Process is a state machine. It waits while any data set is loading, collects the changed field
''' names, starts or waits for the in and out storyboards, and finally ends the update on every data
''' set. Each time it must wait, it re-adds itself as a task.
''' </summary>
Public Class GraphicsDataComposition : Implements IGraphicsData
    Implements IGraphicsTask

    Private m_Composition As GraphicsComposition

    Public Sub New(c As GraphicsComposition)
        m_Composition = c
    End Sub

    Public ReadOnly Property Name As String Implements IGraphicsData.Name
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' States normally advance Begin, InTransition, InTransitionWait, OutTransition,
    ''' OutTransitionWait, Completed, and either wait state can be skipped. Begin has the value 0,
    ''' which is the default of a new PendingUpdate.
    ''' </summary>
    Private Enum PendingUpdateState
        Begin
        InTransition = 1
        InTransitionWait = 5
        OutTransition = 10
        OutTransitionWait = 15
        Completed = 20
    End Enum

    Private Class PendingUpdate
        Public State As PendingUpdateState
        Public Data() As IGraphicsData
        Public Fields() As String = New String() {}
        Public InTimeline As GraphicsTimeline
        Public OutTimeline As GraphicsTimeline
    End Class

    ''' <summary>
    ''' Set by BeginUpdate and cleared only when Process reaches Completed; while it is set, further
    ''' BeginUpdate calls do nothing.
    ''' </summary>
    Private m_PendingUpdate As PendingUpdate

    ''' <summary>
    ''' Gathers only objects nested inside LayerObject children; objects placed directly in this
    ''' composition are not included. The list is reversed, so the last object of the last layer
    ''' comes first.
    ''' </summary>
    Private Function GetAllData() As IGraphicsData()
        Dim ll As New List(Of IGraphicsData)

        For Each co As GraphicsObject In m_Composition.Objects
            If TypeOf co Is LayerObject Then
                Dim go() As GraphicsObject = CType(co, LayerObject).Composition.Objects()

                For Each o As GraphicsObject In go
                    Dim d As IGraphicsData = o.GetData

                    If (d IsNot Nothing) Then
                        ll.Add(d)
                    End If
                Next
            End If
        Next

        ll.Reverse()

        Return ll.ToArray()
    End Function

    Public Shadows Sub BeginUpdate() Implements IGraphicsData.BeginUpdate
        If (m_PendingUpdate Is Nothing) Then
            Dim p As New PendingUpdate()

            p.Data = GetAllData()

            For Each d As IGraphicsData In p.Data
                d.BeginUpdate()
            Next

            m_PendingUpdate = p
        End If
    End Sub

    Public Shadows Sub EndUpdate() Implements IGraphicsData.EndUpdate
        ' This only schedules the work; the data sets stay in update until Process ends them.
        m_Composition.AddTask(Me)
    End Sub

    Public ReadOnly Property Waiting As Boolean Implements IGraphicsData.Waiting
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property HasChanges As Boolean Implements IGraphicsData.HasChanges
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property EventsEnabled As Boolean Implements IGraphicsData.EventsEnabled
        Get
            Return True
        End Get
    End Property

    Public Sub Process() Implements IGraphicsTask.Process
        If (m_PendingUpdate IsNot Nothing) Then
            Dim pd As PendingUpdate = m_PendingUpdate

            ' Data sets whose object is hidden are ended on every pass, so their values apply at
            ' once instead of waiting for transitions.
            For Each i As IGraphicsData In pd.Data
                If Not i.EventsEnabled Then i.EndUpdate()
            Next

            Do While True
                Select Case pd.State
                    Case PendingUpdateState.InTransition
                        ' With the clock stopped no animation can play, so the in stage is
                        ' skipped.
                        If Not m_Composition.GetClock.Running Then
                            pd.State = PendingUpdateState.OutTransition
                        ElseIf m_Composition.TimelineState = GraphicsTimelineState.Running Then
                            If m_Composition.TimelineType = GraphicsEventType.DataChangeIn Then
                                pd.State = PendingUpdateState.InTransitionWait
                            Else
                                pd.State = PendingUpdateState.OutTransition
                            End If
                        Else
                            ' Both storyboards start in this one step: the in timeline first, then
                            ' the out timeline that OutTransitionWait later waits on.
                            If m_Composition.HasAnimations(GraphicsEventType.DataChangeIn, pd.Fields) Then
                                pd.InTimeline = m_Composition.BeginStoryboard(GraphicsEventType.DataChangeIn, pd.Fields)
                                pd.State = PendingUpdateState.InTransitionWait
                            Else
                                pd.State = PendingUpdateState.OutTransition
                            End If

                            If (m_Composition.HasAnimations(GraphicsEventType.DataChangeOut, pd.Fields)) Then
                                pd.OutTimeline = m_Composition.BeginStoryboard(GraphicsEventType.DataChangeOut, pd.Fields)
                            End If
                        End If

                    Case PendingUpdateState.Begin
                        Dim w As Boolean = False
                        Dim c As Boolean = False
                        Dim ll As New List(Of String)

                        ' Example: if data A is waiting, the scan stops at A and the task is
                        ' re-added. Once A no longer waits and B has changes, B's item names
                        ' become Fields and the state moves to InTransition.
                        For Each i As IGraphicsData In pd.Data
                            If i.Waiting Then
                                w = True
                                Exit For
                            ElseIf i.HasChanges Then
                                c = True
                                ll.AddRange(i.GetNames)
                            End If
                        Next

                        pd.Fields = ll.ToArray()

                        If w Then
                            Exit Do
                        ElseIf Not c Then
                            ' Changes that are only on hidden items count as none, so there is
                            ' nothing to animate.
                            pd.State = PendingUpdateState.Completed
                        Else
                            pd.State = PendingUpdateState.InTransition
                        End If

                    Case PendingUpdateState.InTransitionWait
                        If pd.InTimeline Is Nothing Then
                            ' Waiting on a DataChangeIn timeline this update did not start.
                            If m_Composition.TimelineState = GraphicsTimelineState.Running AndAlso m_Composition.TimelineType = GraphicsEventType.DataChangeIn Then
                                Exit Do
                            End If
                            pd.State = PendingUpdateState.OutTransition
                        ElseIf pd.InTimeline.StoppedOrHolding Then
                            pd.State = PendingUpdateState.OutTransition
                        Else
                            Exit Do
                        End If

                    Case PendingUpdateState.OutTransitionWait
                        ' While the out timeline plays, every data set is ended on each pass, so
                        ' the new values reach the objects before the animation finishes.
                        If pd.OutTimeline.StoppedOrHolding Then
                            pd.State = PendingUpdateState.Completed
                        Else
                            For Each d As IGraphicsData In pd.Data : d.EndUpdate() : Next
                            Exit Do
                        End If

                    Case PendingUpdateState.OutTransition
                        If (pd.OutTimeline <> Nothing) Then
                            pd.State = PendingUpdateState.OutTransitionWait
                        Else
                            pd.State = PendingUpdateState.Completed
                        End If

                    Case PendingUpdateState.Completed
                        Exit Do

                    Case Else
                        ' A state value outside the enum ends the update.
                        pd.State = PendingUpdateState.Completed

                End Select
            Loop

            ' Rescheduling keeps m_PendingUpdate alive. Only the Completed branch ends the data
            ' sets a final time and clears it, which allows a new BeginUpdate.
            If (pd.State <> PendingUpdateState.Completed) Then
                m_Composition.AddTask(Me)
            ElseIf pd.State = PendingUpdateState.Completed Then
                For Each d As IGraphicsData In pd.Data : d.EndUpdate() : Next
                m_PendingUpdate = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compares full item names, so name must include the owning data set's prefix; the first match
    ''' in GetAllData order is returned.
    ''' </summary>
    Public Function GetItem(name As String) As IGraphicsDataItem Implements IGraphicsData.GetItem
        For Each g As IGraphicsData In GetAllData()
            For Each n As String In g.GetNames()
                If n = name Then Return g.GetItem(n)
            Next
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Names are concatenated in GetAllData order, and duplicates across data sets are kept.
    ''' </summary>
    Public Function GetNames() As String() Implements IGraphicsData.GetNames
        Dim l As New List(Of String)

        For Each g As IGraphicsData In GetAllData()
            l.AddRange(g.GetNames)
        Next

        Return l.ToArray()
    End Function
End Class
