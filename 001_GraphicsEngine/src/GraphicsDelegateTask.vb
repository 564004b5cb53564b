' Wraps a delegate as a graphics task, so work can be handed to a task processor and awaited from
' another thread. Process runs the delegate and then signals an event, even when the delegate
' throws. WaitForComplete blocks until that signal or a timeout.
Imports System.Threading

Public Class GraphicsDelegateTask : Inherits GraphicsBase
    Implements IGraphicsTask

    Private m_Task As ThreadStart
    Private m_Complete As AutoResetEvent

    Public Sub New(t As ThreadStart)
        m_Task = t
        m_Complete = New AutoResetEvent(False)
    End Sub

    Public Sub Process() Implements IGraphicsTask.Process
        Try
            m_Task.Invoke()
        Finally
            ' Signalling in Finally releases waiters even if the delegate throws; the exception
            ' still reaches the caller of Process.
            m_Complete.Set()
        End Try
    End Sub

    Public Function WaitForComplete(msTimeout As Integer) As Boolean
        ' Returns False on timeout; as an AutoResetEvent, each Set releases one wait.
        Return m_Complete.WaitOne(msTimeout)
    End Function

    Protected Overrides Sub DisposeInternal()
        If (m_Task IsNot Nothing) Then m_Task = Nothing
        If (m_Complete IsNot Nothing) Then m_Complete.Close() : m_Complete = Nothing

        MyBase.DisposeInternal()
    End Sub
End Class
