' Groups the changes made by one editor action under a description so they can be reverted as a
' unit. Apply runs them newest first, so each one is reverted against the state the later ones
' left behind; HasChanged, GetFriendlyName and Objects all aggregate over the same list.
Imports System

Public Class GraphicsEditorChangeSet
    Inherits GraphicsBase
    Private m_Changes As New List(Of GraphicsEditorChange)    'The array of changes
    Private m_Description As String

    Public Sub Add(ByVal c As GraphicsEditorChange)
        m_Changes.Add(c)
    End Sub

    Public ReadOnly Property Description() As String
        Get
            Return m_Description
        End Get
    End Property

    'Checks if anything actually changed
    Public Function HasChanged() As Boolean
        ' An empty set reports no change; otherwise the first entry that reports a change decides.
        If m_Changes.Count > 0 Then
            For Each c As GraphicsEditorChange In m_Changes
                If c.HasChanged Then Return True
            Next
        End If

        Return False
    End Function

    'Applies this change set (redo = what we are creating to undo this one)
    Public Sub Apply(ByVal redo As GraphicsEditorUndo)
        ' Reverse order: the last change added is reverted first.
        For i As Integer = m_Changes.Count - 1 To 0 Step -1
            m_Changes(i).Apply(redo)
        Next
    End Sub

    'Gets a name for this change set
    Public Function GetFriendlyName() As String
        Dim s As New System.Text.StringBuilder

        'Now append component names
        For Each c As GraphicsEditorChange In m_Changes
            ' Each name gets a trailing space, so description "Move" with changes "A" and "B"
            ' yields "Move (A B )".
            s.Append(c.Name + " ")
        Next

        If s.Length > 0 Then
            Return m_Description + " (" + s.ToString + ")"
        End If

        Return m_Description
    End Function


    Public ReadOnly Property Objects() As GraphicsObject()
        Get
            Dim l As New List(Of GraphicsObject)


            For Each c As GraphicsEditorChange In m_Changes
                ' Only object changes contribute, and entries whose object no longer resolves by
                ' name are left out.
                If TypeOf (c) Is GraphicsEditorChangeObject Then
                    Dim go As GraphicsObject = CType(c, GraphicsEditorChangeObject).GetObject
                    If go <> Nothing Then l.Add(go)
                End If
            Next

            Return l.ToArray
        End Get
    End Property


    Public Sub New(ByVal desc As String)
        m_Description = desc
    End Sub
End Class
