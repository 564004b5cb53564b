Imports System.ComponentModel

''' <summary>
''' Undo history made of change sets. The redo stack is a second instance of this class. Undo
''' applies sets while recording their reverse into that instance, and redo does the same with the
''' roles swapped.
''' </summary>
Public Class GraphicsEditorUndo
    ''' <summary>
    ''' Pending set between Begin and Commit. Add calls made with no pending set are ignored.
    ''' </summary>
    Private m_Change As GraphicsEditorChangeSet
    Private m_UndoList As New System.Collections.Generic.List(Of GraphicsEditorChangeSet)
    Private m_Redo As GraphicsEditorUndo
    Private m_UI As GraphicsUserInterface
    ''' <summary>
    ''' Number of sets committed to this list since the last Checkpoint, including sets put back by
    ''' Redo. Undo does not lower it.
    ''' </summary>
    Private m_CheckpointCount As Integer = 0
    Sub New(ByVal u As GraphicsUserInterface)
        m_UI = u
    End Sub

    ' pending change, or Nothing
    Public ReadOnly Property Pending() As GraphicsEditorChangeSet
        Get
            Return (m_Change)
        End Get
    End Property

    ' called to begin an undo
    Public Sub Begin(ByVal szDescription As String)
        BeginInternal(szDescription, True)
    End Sub

    ' internal function used by Redo to specify that we should not clear redo when a new begin occurs
    Protected Sub BeginInternal(ByVal szDescription As String, ByVal clearRedo As Boolean)
        ' A new user change discards the redo chain. Undo and redo pass False so that replaying
        ' does not wipe the other stack.
        If (clearRedo = True) Then
            m_Redo = Nothing
        End If
        ' Calling Begin again before Commit replaces the pending set and drops what was added to
        ' it.
        m_Change = New GraphicsEditorChangeSet(szDescription)
    End Sub

    ' adds an object
    Public Sub Add(ByVal o As GraphicsObject, ByVal p As String)
        If (Not m_Change Is Nothing) Then
            m_Change.Add(New GraphicsEditorChangeObject(o, p))
        End If
    End Sub
    Public Sub Add(ByVal o As GraphicsObject, ByVal p As String, ByVal value As Object)
        If (Not m_Change Is Nothing) Then
            m_Change.Add(New GraphicsEditorChangeObject(o, p, value))
        End If
    End Sub
    Public Sub Add(ByVal o As GraphicsObject, ByVal t As GraphicsEditorChangeType)
        If (Not m_Change Is Nothing) Then
            m_Change.Add(New GraphicsEditorChangeObject(o, t, Nothing))
        End If
    End Sub
    Public Sub Add(ByVal c As GraphicsComposition, ByVal objectName As String, ByVal et As GraphicsEventItem, ByVal index As Integer, ByVal st As GraphicsEditorChangeStoryboardType)
        If (Not m_Change Is Nothing) Then
            m_Change.Add(New GraphicsEditorChangeStoryboard(c, objectName, et, index, st))
        End If
    End Sub

    ' called to specify that the change should be committed to the undo list
    Public Sub Commit(Optional ByVal forceChange As Boolean = False)
        If (Not m_Change Is Nothing) Then
            ' A set with no changes is dropped unless forced. Either way the pending set is
            ' cleared and the UI is notified.
            If (m_Change.HasChanged = True Or forceChange) Then
                m_UndoList.Add(m_Change)
                m_CheckpointCount += 1
            End If
            m_Change = Nothing
            m_UI.OnUndoUpdated()
        End If
    End Sub

    ' checkpoint counts 'safe' changes while moving forward in time via redo
    Public Sub Checkpoint()
        m_CheckpointCount = 0
    End Sub
    Public ReadOnly Property CheckpointCount() As Integer
        Get
            Return (m_CheckpointCount)
        End Get
    End Property


    ' returns the current undo buffer items
    Public Function GetItems() As GraphicsEditorChangeSet()
        Return (m_UndoList.ToArray)
    End Function

    ' When calling this function, any current changes you are working on are 
    ' undone, and any previous modification is undone. This function will also copy the previous unlimited the Redo item
    ' so that invoking Redo() will undo the current change
    Public Sub Undo()
        ' The redo stack is created on first undo.
        If (m_Redo Is Nothing) Then
            m_Redo = New GraphicsEditorUndo(m_UI)
        End If
        UndoInternal(m_Redo)
    End Sub
    ' undoes the current item
    Protected Sub UndoInternal(ByVal r As GraphicsEditorUndo)
        If (m_UndoList.Count > 0) Then
            Dim c As GraphicsEditorChangeSet = m_UndoList.Item(m_UndoList.Count - 1)
            UndoInternal(c, r)
        End If
    End Sub
    ' undoes the specified change
    Protected Sub UndoInternal(ByVal s As GraphicsEditorChangeSet, ByVal r As GraphicsEditorUndo)
        ' Sets are undone from the newest down to and including s, so undoing an older entry also
        ' undoes every later one. Each reversed set is committed to r for redo. If s is not in the
        ' list, nothing is undone but OnUndoApplied still fires.
        If (m_UndoList.Contains(s)) Then
            ' EndObjectsUpdating runs in Finally, so it always pairs with this call even if Apply
            ' throws.
            m_UI.BeginObjectsUpdating()
            Try
                For i As Integer = m_UndoList.Count - 1 To 0 Step -1
                    Dim c As GraphicsEditorChangeSet = m_UndoList.Item(i)
                    ' apply undo
                    r.BeginInternal(c.Description, False)
                    c.Apply(r)
                    r.Commit()
                    m_UndoList.RemoveAt(i)
                    If (c Is s) Then
                        Exit For
                    End If
                Next
            Finally
                m_UI.EndObjectsUpdating()
            End Try
        End If
        m_UI.OnUndoApplied()
    End Sub
    ' undo specific change
    Public Sub Undo(ByVal s As GraphicsEditorChangeSet)
        If (m_Redo Is Nothing) Then
            m_Redo = New GraphicsEditorUndo(m_UI)
        End If
        UndoInternal(s, m_Redo)
    End Sub


    ' redo
    Public Sub Redo()
        If (Not m_Redo Is Nothing) Then
            ' Redo reuses the undo logic: the redo stack undoes its newest set and records the
            ' reverse back into this instance.
            m_Redo.UndoInternal(Me)
        End If
    End Sub
    ' redo specific
    Public Sub Redo(ByVal s As GraphicsEditorChangeSet)
        If (Not m_Redo Is Nothing) Then
            m_Redo.UndoInternal(s, Me)
        End If
    End Sub
    ' returns true if redo is available
    Public Function CanRedo() As Boolean
        If (Not m_Redo Is Nothing) Then
            Return (m_Redo.CanUndo)
        Else
            Return (False)
        End If
    End Function

    ' returns true if any undo chain is available
    Public Function CanUndo() As Boolean
        Return (m_UndoList.Count > 0)
    End Function

    ' returns the current redo buffer so it can be displayed
    Public Function GetRedo() As GraphicsEditorUndo
        Return (m_Redo)
    End Function
End Class

' class to implement IDisposable for object undo handling
Public Class GraphicsEditorUndoMonitor
    Implements IDisposable
    Private m_Undo As GraphicsEditorUndo
    Public WithEvents m_Object As GraphicsObject

    ' constructor
    Sub New(ByVal u As GraphicsEditorUndo, ByVal szDescription As String, ByVal o As GraphicsObject, ByVal xml As Boolean)
        m_Undo = u
        u.Begin(szDescription)
        If (xml) Then
            u.Add(o, GraphicsEditorChangeType.ChangeObject)
        Else
            ' Assigning the WithEvents field hooks PropertyChanged. Setting it to Nothing in
            ' Dispose unhooks it.
            m_Object = o
        End If
    End Sub

    ' property changed
    Private Sub m_Object_PropertyChanged(ByVal sender As Object, ByVal e As GraphicsPropertyEventArgs) Handles m_Object.PropertyChanged
        Dim p As GraphicsProperty = Nothing
        Dim szName As String = e.GetSourceName(p)
        Dim pp As GraphicsProperty = e.GetProperty
        ' Changes with no source name or no property are not recorded.
        If (Not String.IsNullOrEmpty(szName) AndAlso Not pp Is Nothing) Then
            m_Undo.Add(m_Object, szName, pp.PreviousValue)
        End If
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The commit happens only once, and later Dispose calls do nothing. The object is released
        ' first so no property changes are recorded after the commit.
        If Not Me.disposedValue Then
            m_Object = Nothing
            m_Undo.Commit()
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
#End Region
#End Region
End Class
