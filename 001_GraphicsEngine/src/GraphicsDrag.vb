''' <summary>
''' Tracks one drag gesture and reports movement as whole-unit deltas.
''' </summary>
Public Class GraphicsDrag
    Private m_Drag As Boolean = False
    Private m_DragLast As GraphicsVector2
    Private m_Moved As Boolean = False
    Private m_SW As Stopwatch
    Private m_Wait As Integer = 0

    Private Const THRESHOLD_MS As Integer = 100
    ''' <summary>Dragging has begun</summary>
    Public Sub Begin(ByVal v As GraphicsVector2, ByVal wait As Boolean)
        ' A second Begin during a drag is ignored, so the start point and timer are not reset.
        If m_Drag = False Then
            If wait Then
                ' With wait set, moves in the first 100 ms return zero and do not advance
                ' m_DragLast, so that movement shows up in the first delta after the delay.
                m_Wait = THRESHOLD_MS
            Else
                m_Wait = 0
            End If

            m_SW = Stopwatch.StartNew
            m_Drag = True
            m_DragLast = v
            m_Moved = False
        End If
    End Sub

    ''' <summary>Dragging has moved, returns the translation object by the user action</summary>
    Public Function Move(ByVal v As GraphicsVector2) As GraphicsVector2

        Move = New GraphicsVector2

        If m_Drag = True Then
            If m_SW.ElapsedMilliseconds < m_Wait Then
                Return GraphicsVector2.Zero
            End If

            ' m_DragLast only advances on a nonzero delta, so small moves add up. For example,
            ' moves of 0.3 and then 0.6 from the start give deltas of 0 and then 1.
            Dim dx As Single = CSng(Math.Round(v.X - m_DragLast.X, 0))
            Dim dy As Single = CSng(Math.Round(v.Y - m_DragLast.Y, 0))

            If dx <> 0 Or dy <> 0 Then
                m_Moved = True
                m_DragLast = New GraphicsVector2(m_DragLast.X + dx, m_DragLast.Y + dy)
            End If


            Return New GraphicsVector2(dx, dy)
        End If
    End Function

    ''' <summary>Dragging has ended, returns true (all clear)/false (we may have had a double click event which confused the gesture)</summary>
    Public Function [End]() As Boolean
        If m_Drag = True Then
            m_Drag = False
            ' End returns False when no drag was active or when no nonzero move was reported.
            Return m_Moved
        End If
    End Function

    ''' <summary>Returns whether the drag sequence has started</summary>
    Public ReadOnly Property Dragging() As Boolean
        Get
            Return m_Drag
        End Get
    End Property

    ''' <summary>Creates a new drag </summary>
    Public Sub New()
    End Sub

End Class
