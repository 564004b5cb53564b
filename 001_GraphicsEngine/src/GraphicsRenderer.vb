' Runs one background thread that drives every registered GraphicsInstance in a fixed-rate loop.
' Each pass renders all instances, then composes all of them, then presents all of them. The list
' lock is held across all three phases, so AddInstance and RemoveInstance wait until a pass
' finishes. The pass length comes from the device frame rate converted to ticks. A pass adds to
' the frame counter only when at least one Present returns True. Disposal sets the exit flag and
' joins the thread.
Imports System.Threading

Public Class GraphicsRenderer
    Inherits GraphicsBase
    Private m_Instances As New List(Of GraphicsInstance)
    Private m_Thread As Thread
    Private m_ThreadExit As Boolean = False
    Private m_FPS As Integer = 0
    Private m_Interval As Integer
    Public Sub New(ByVal d As GraphicsDevice)
        m_Interval = d.FrameRate.ToInterval()
        m_Thread = New Thread(AddressOf RenderThread)
        m_Thread.IsBackground = True
        m_Thread.Start()
    End Sub
    Public Sub AddInstance(ByVal i As GraphicsInstance)
        SyncLock (m_Instances)
            m_Instances.Add(i)
        End SyncLock
    End Sub
    Public Sub RemoveInstance(ByVal i As GraphicsInstance)
        SyncLock (m_Instances)
            m_Instances.Remove(i)
        End SyncLock
    End Sub
    Public ReadOnly Property FPS As Integer
        Get
            ' Reads and clears the counter in one atomic step, so each read returns the frames
            ' presented since the previous read; reading once a second gives frames per second.
            Return Interlocked.Exchange(m_FPS, 0)
        End Get
    End Property
    Private Sub RenderThread()

        Try
            Dim ticks As Long = 0
            Dim sw As Stopwatch = Stopwatch.StartNew
            Dim attached As Boolean = False
            While Not m_ThreadExit
                attached = False
                SyncLock (m_Instances)
                    For Each i As GraphicsInstance In m_Instances
                        i.Render()
                    Next

                    For Each i As GraphicsInstance In m_Instances
                        i.Compose()
                    Next
                    For Each i As GraphicsInstance In m_Instances
                        If i.Present() Then
                            attached = True
                        End If

                    Next
                End SyncLock
                If attached Then
                    Interlocked.Increment(m_FPS)
                End If
                ' ticks is an absolute schedule in 100 ns units, compared against total stopwatch
                ' time, so a late pass shortens the following wait instead of shifting every later
                ' frame. For example, with an interval of 333,333 the second pass waits until 34
                ' ms have elapsed, because 33 ms is only 330,000 ticks.
                ticks += (m_Interval)
                While ticks > (sw.ElapsedMilliseconds * TimeSpan.TicksPerMillisecond)
                    System.Threading.Thread.Sleep(1)
                End While
            End While

        Catch ex As Exception
            GraphicsLogging.WriteError(ex, "GraphicsRenderer.Thread")
        End Try

    End Sub
    Protected Overrides Sub DisposeInternal()
        If m_Thread IsNot Nothing Then
            m_ThreadExit = True
            m_Thread.Join()
            m_Thread = Nothing
        End If
        MyBase.DisposeInternal()
    End Sub
End Class
