' Shared disposal base: subclasses register owned IDisposable objects with AddDisp and
' DisposeInternal releases them. Releasing happens at most once, from an explicit Dispose, while
' finalization only marks the object disposed.
Imports System.Collections.Generic

Public MustInherit Class GraphicsBase
    Implements IDisposable
    Private m_Disposable As New List(Of IDisposable)
    Protected m_Lock As New GraphicsLock

    Protected Sub AddDisp(ByVal d As IDisposable)
        ' Nothing is ignored, so callers can pass a possibly missing resource without checking.
        If Not d Is Nothing Then m_Disposable.Add(d)
    End Sub

    Protected Overridable Sub DisposeInternal()
        If Not m_Disposable Is Nothing Then
            ' Disposes in reverse of registration, so later objects that may depend on earlier
            ' ones go first.
            For I = m_Disposable.Count - 1 To 0 Step -1
                Dim c = m_Disposable(I)
                If Not c Is Nothing Then c.Dispose()
            Next
            m_Disposable.Clear()
        End If
    End Sub

    Private disposedValue As Boolean

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return disposedValue
        End Get
    End Property

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Runs DisposeInternal at most once, from Dispose only: when the finalizer runs, the
        ' objects it would release may have been finalized already.
        If Not Me.disposedValue And disposing Then
            DisposeInternal()
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Protected Overrides Sub Finalize()
        Dispose(False)
        MyBase.Finalize()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Finalization is skipped because the owned objects have already been released.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
