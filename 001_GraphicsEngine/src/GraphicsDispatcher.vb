' Runs queued callbacks one at a time, in arrival order, on a single background MTA thread. Invoke
' blocks the caller until its callback finishes or 15 seconds pass, then rethrows any exception
' the callback raised. BeginInvoke returns at once, and any exception it causes is only logged.
' Current returns one shared instance created with the type, and disposing an instance stops its
' thread after the running callback.
Imports System.Threading

Public Class GraphicsDispatcher : Inherits GraphicsBase
    ''' <summary>
    ''' Lets callers check whether they are on an STA thread, since the dispatcher's own thread is
    ''' MTA.
    ''' </summary>
    Public Shared Function IsThreadSTA() As Boolean
        Return (Thread.CurrentThread.GetApartmentState() = ApartmentState.STA)
    End Function

    Public Sub New()
        m_Thread = New Thread(New ThreadStart(AddressOf ThreadLoop))
        m_Thread.IsBackground = True
        m_Thread.SetApartmentState(ApartmentState.MTA)
        m_Thread.Start()
    End Sub

    Public Sub Invoke(w As WaitCallback)
        Dim d As New GraphicsDispatch(w, False)
        SyncLock m_Queue : m_Queue.Enqueue(d) : End SyncLock
        ' Several enqueues before the thread wakes collapse into one signal of the AutoResetEvent,
        ' which is why the thread drains the whole queue on each wake.
        m_QueueReady.Set()
        ' Must not be called from a callback already running on the dispatcher thread: the new
        ' item cannot start until that callback returns, so Wait can end only by timeout.
        d.Wait()
    End Sub

    Public Sub BeginInvoke(w As WaitCallback)
        Dim d As New GraphicsDispatch(w, True)
        SyncLock m_Queue : m_Queue.Enqueue(d) : End SyncLock
        m_QueueReady.Set()
    End Sub

    Private m_Thread As Thread = Nothing
    Private m_ThreadExit As Boolean = False
    Private m_Queue As New Queue(Of GraphicsDispatch)
    Private m_QueueReady As New AutoResetEvent(False)

    Private Sub ThreadLoop()
        GraphicsLogging.WriteInfo("Begin", "Dispatcher")

        Do Until m_ThreadExit
            m_QueueReady.WaitOne()

            ' Drains the queue until it is empty, then goes back to waiting for the next signal.
            Do Until m_ThreadExit
                Dim itm As GraphicsDispatch = Nothing

                SyncLock m_Queue
                    If (m_Queue.Count > 0) Then
                        itm = m_Queue.Dequeue()
                    End If
                End SyncLock

                If (itm Is Nothing) Then Exit Do
                itm.Invoke()
            Loop
        Loop

        GraphicsLogging.WriteInfo("End", "Dispatcher")
    End Sub

    Private Class GraphicsDispatch

        Public Sub New(c As WaitCallback, aSync As Boolean)
            m_Callback = c
            ' Only synchronous dispatches get an event, since only Invoke waits.
            If (Not aSync) Then
                m_Complete = New AutoResetEvent(False)
            End If
        End Sub

        Public Sub Invoke()
            Try
                m_Callback.Invoke(Nothing)
            Catch ex As Exception
                ' The exception is kept so that Wait can rethrow it to an Invoke caller; for
                ' BeginInvoke the log entry is the only trace.
                m_Exception = ex
                GraphicsLogging.WriteError(ex, "Dispatch.Invoke")
            Finally
                If (m_Complete IsNot Nothing) Then m_Complete.Set()
            End Try
        End Sub

        Public Sub Wait()
            ' After 15 seconds this returns even though the callback may still be running.
            ' The handle is closed only once signalled; after a timeout the dispatcher still sets it.
            If (m_Complete.WaitOne(15000)) Then m_Complete.Close()
            ' Rethrows, on the caller's thread, the exception raised on the dispatcher thread.
            If (m_Exception IsNot Nothing) Then Throw m_Exception
        End Sub

        Private m_Callback As WaitCallback
        Private m_Complete As AutoResetEvent
        Private m_Exception As Exception
    End Class

    ''' <summary>
    ''' Current always returns this instance; instances created with New get threads of their own.
    ''' </summary>
    Private Shared m_Dispatcher As GraphicsDispatcher = New GraphicsDispatcher()

    ' Returns the shared Graphics dispatcher
    Public Shared ReadOnly Property Current() As GraphicsDispatcher
        Get
            Return m_Dispatcher
        End Get
    End Property

    Protected Overrides Sub DisposeInternal()
        ' The flag is set before the signal so that the woken thread sees it and leaves both
        ' loops; queued items that have not started are not run.
        m_ThreadExit = True
        If (m_QueueReady IsNot Nothing) Then m_QueueReady.Set()
        If (m_Thread IsNot Nothing) Then
            ' Join waits for a running callback to finish before the event is closed.
            m_Thread.Join()
            m_Thread = Nothing
        End If
        If (m_QueueReady IsNot Nothing) Then
            m_QueueReady.Close()
            m_QueueReady = Nothing
        End If

        MyBase.DisposeInternal()
    End Sub
End Class
