''' <summary>
''' The engine's link to the host's user interface: cursor, clipboard, messages, and the events
''' that tell it objects or the undo list changed.
''' </summary>
Public MustInherit Class GraphicsUserInterface
    Private m_Updating As Integer
    Private m_Changed As Boolean

    Public Event ObjectsChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ObjectsEdited(ByVal sender As Object, ByVal e As EventArgs)
    Public Event UndoApplied(ByVal sender As Object, ByVal e As EventArgs)
    Public Event UndoUpdated(ByVal sender As Object, ByVal e As EventArgs)
    Public Event ShowError(ByVal sender As Object, ByVal e As GraphicsUserInterfaceEventArgs)
    Public Event ShowConfirmation(ByVal sender As Object, ByVal e As GraphicsUserInterfaceEventArgs)

    Public MustOverride Sub SetCursor(ByVal c As GraphicsCursor)
    Public MustOverride Sub SetClipboard(ByVal value As String)
    Public MustOverride Function GetClipboard() As String

    ''' <summary>
    ''' Calls nest. Until the outermost EndObjectsUpdating, ObjectsChanged is held back, then
    ''' raised once if any change came in between.
    ''' </summary>
    Public Sub BeginObjectsUpdating()
        m_Updating += 1
    End Sub

    Public Sub EndObjectsUpdating()
        If m_Updating > 0 Then m_Updating -= 1
        If m_Updating = 0 AndAlso m_Changed Then
            m_Changed = False
            RaiseEvent ObjectsChanged(Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Objects were added, removed or reordered.
    ''' </summary>
    Public Sub OnObjectsChanged()
        If m_Updating > 0 Then
            m_Changed = True
        Else
            RaiseEvent ObjectsChanged(Me, EventArgs.Empty)
        End If
    End Sub

    ''' <summary>
    ''' Properties of the selected objects were edited.
    ''' </summary>
    Public Sub OnObjectsEdited()
        RaiseEvent ObjectsEdited(Me, EventArgs.Empty)
    End Sub

    Public Sub OnUndoApplied()
        RaiseEvent UndoApplied(Me, EventArgs.Empty)
    End Sub

    Public Sub OnUndoUpdated()
        RaiseEvent UndoUpdated(Me, EventArgs.Empty)
    End Sub

    Public Sub OnShowError(ByVal message As String, ByVal source As String)
        RaiseEvent ShowError(Me, New GraphicsUserInterfaceEventArgs(message, source))
    End Sub

    ''' <summary>
    ''' Returns the answer of the ShowConfirmation handler; False when there is none.
    ''' </summary>
    Public Function OnShowConfirmation(ByVal message As String) As Boolean
        Dim e As New GraphicsUserInterfaceEventArgs(message, Nothing)
        RaiseEvent ShowConfirmation(Me, e)
        Return e.Confirmed
    End Function
End Class
