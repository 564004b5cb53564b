''' <summary>
''' Keeps an editable string with a selection, stored as a start index and a length, and turns
''' keyboard, clipboard and mouse input into edits of it. Input is acted on only while editing is
''' on. BeginEdit turns it on, and EndEdit or an Escape key press turns it off; Paste and Copy
''' themselves do not check it. Edits write through the Text property and then call
''' OnTextChangedEvent, and DeleteSelection is the shared removal step that also serves as
''' backspace. Subclasses supply GetDimensions and can override HitTestPosition, MoveUpDown and the
''' change hooks; the base versions return 0 or do nothing.
''' </summary>
Public MustInherit Class GraphicsText
    Inherits GraphicsBase
    Protected m_Properties As GraphicsTextProperties

    Private m_Text As String = ""

    Private m_SelectionStart As Integer
    Private m_SelectionLength As Integer

    ''' <summary>
    ''' Anchor of a mouse selection, set in MouseDown; MouseMove spans the selection from it to the
    ''' pointer in either direction.
    ''' </summary>
    Private m_InitialPosition As Integer

    Private m_Editing As Boolean = False
    Protected m_CursorBlink As Boolean = False

    Public Event TextChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event EditingChanged(ByVal sender As Object, ByVal e As EventArgs)

    Protected m_Drag As New GraphicsDrag()

    Public MustOverride Function GetDimensions() As GraphicsVector2

    Public Sub New(ByVal prop As GraphicsTextProperties)
        m_Properties = prop
    End Sub

    Public Property CursorBlink() As Boolean
        Get
            Return m_CursorBlink
        End Get
        Set(ByVal blink As Boolean)
            m_CursorBlink = blink
        End Set
    End Property

    Public ReadOnly Property Editing() As Boolean
        Get
            Return m_Editing
        End Get
    End Property

    ''' <summary>
    ''' Selects the whole text on entering edit mode; a call while already editing keeps the current
    ''' selection.
    ''' </summary>
    Public Overridable Sub BeginEdit(ByVal v As GraphicsVector2)
        If (m_Editing = False) Then
            m_Editing = True

            Dim txt As String = m_Text

            m_SelectionStart = 0
            m_SelectionLength = txt.Length
        End If
    End Sub

    ''' <summary>
    ''' The selection is left as it is; subclasses are only told through OnSelectionChanged.
    ''' </summary>
    Public Overridable Sub EndEdit()
        m_Editing = False

        OnSelectionChanged()
    End Sub

    ''' <summary>
    ''' Selection indices are copied only when both hold the same text, so they point to the same
    ''' characters in the target.
    ''' </summary>
    Public Sub CopyTo(ByVal t As GraphicsText)
        If (t.m_Text = m_Text) Then
            t.m_SelectionStart = m_SelectionStart
            t.m_SelectionLength = m_SelectionLength
            t.m_Editing = m_Editing

            t.OnSelectionChanged()
        End If
    End Sub

    ''' <summary>
    ''' Replaces the selection with the clipboard text and puts the caret after it. Example: "abc"
    ''' with start 1 and length 1, pasting "XY", gives "aXYc" with start 3.
    ''' </summary>
    Public Sub Paste(ByVal u As GraphicsUserInterface)
        Using clip As GraphicsClipboard = GraphicsClipboard.FromClipboard(u)
            Dim str As String = clip.GetText()

            If (Not String.IsNullOrEmpty(str)) Then
                Dim txt As String = m_Text

                ' Text can shrink without the selection being clamped, and Insert throws for an
                ' index past the end.
                If (m_SelectionStart > txt.Length) Then
                    m_SelectionStart = txt.Length
                End If

                ' Only a real selection is removed; with length 0, DeleteSelection would also
                ' delete the character before the caret.
                If (m_SelectionLength > 0) Then
                    txt = DeleteSelection(txt)
                End If

                txt = txt.Insert(m_SelectionStart, str)

                m_SelectionStart += str.Length

                Text = txt

                OnTextChangedEvent()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Does nothing when the selection is empty. A cut removes exactly the selection, since its
    ''' length is above 0.
    ''' </summary>
    Public Sub Copy(ByVal u As GraphicsUserInterface, ByVal cut As Boolean)
        If (m_SelectionLength > 0) Then
            Dim str As String = SelectedText

            If (Not String.IsNullOrEmpty(str)) Then
                Dim clip As New GraphicsClipboard()
                clip.SetText(str)

                clip.ToClipboard(u)
            End If

            If (cut = True) Then
                Dim txt As String = m_Text

                txt = DeleteSelection(txt)

                Text = txt

                OnTextChangedEvent()
            End If
        End If
    End Sub

    Public Sub CommandPress(ByVal u As GraphicsUserInterface, ByVal a As GraphicsCommandKey)
        If (Editing) Then
            ' Left and Right write the fields directly and collapse the selection, so
            ' OnSelectionChanged is not called for them.
            Select Case a
                Case GraphicsCommandKey.Left
                    If (m_SelectionStart > 0) Then
                        m_SelectionStart -= 1
                    End If
                    m_SelectionLength = 0
                Case GraphicsCommandKey.Right
                    If (m_SelectionStart < m_Text.Length) Then
                        m_SelectionStart += 1
                    End If
                    m_SelectionLength = 0
                Case GraphicsCommandKey.Up
                    MoveUpDown(True)
                Case GraphicsCommandKey.Down
                    MoveUpDown(False)
                Case GraphicsCommandKey.Delete
                    ' With no selection, length 1 removes the character at the caret and keeps
                    ' DeleteSelection from acting as backspace.
                    If (m_SelectionLength = 0) Then
                        m_SelectionLength = 1
                    End If

                    Text = DeleteSelection(m_Text)

                    OnTextChangedEvent()
            End Select
        End If
    End Sub

    Public Sub KeyPress(ByVal u As GraphicsUserInterface, ByVal key As Char)
        If (Editing) Then
            Dim txt As String = m_Text

            If (m_SelectionStart > txt.Length) Then
                m_SelectionStart = txt.Length
            End If

            ' Codes 1, 3, 22 and 24 are the control characters for Ctrl+A, Ctrl+C, Ctrl+V and
            ' Ctrl+X, and 25 and 26 are dropped. Code 23 leaves the Select and reaches the check
            ' below, which rejects it as a control character.
            Select Case AscW(key)
                Case 1
                    m_SelectionStart = 0
                    m_SelectionLength = txt.Length
                    Return
                Case 3
                    Copy(u, False)
                    Return
                Case 22
                    Paste(u)
                    Return
                Case 24
                    Copy(u, True)
                    Return
                Case 25, 26
                    Return
                Case 27
                    EndEdit()
                    RaiseEvent EditingChanged(Me, EventArgs.Empty)

                    Return
                Case 8
                    If ((m_SelectionStart > 0) Or (m_SelectionLength > 0)) Then
                        Text = DeleteSelection(txt)

                        OnTextChangedEvent()
                    End If

                    Return
                Case 23
            End Select

            ' Printable characters and Enter are inserted, and Enter becomes CRLF, so a line break
            ' is two characters. Example: "ab" with the caret at 1, typing "x", gives "axb" with
            ' the caret at 2.
            If (Not Char.IsControl(key) Or key = vbCr) Then
                Dim str As String = key

                If (key = vbCr) Then
                    str = vbCrLf
                End If

                If (m_SelectionLength > 0) Then
                    txt = DeleteSelection(txt)
                End If

                txt = txt.Insert(m_SelectionStart, str)

                m_SelectionStart += str.Length

                Text = txt

                OnTextChangedEvent()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the selection and returns the new string, leaving the caret at its start with length
    ''' 0. With no selection it deletes the character before the caret, or both halves of a CRLF
    ''' pair, and a caret at 0 returns the string unchanged. Example: "a" CR LF "b" with the caret
    ''' at 3 moves start to 2, finds CRLF at 1, and removes two characters from 1, giving "ab".
    ''' </summary>
    Public Function DeleteSelection(ByVal t As String) As String
        Dim l As Integer = m_SelectionLength

        If (l = 0) Then
            If (m_SelectionStart > 0) Then
                m_SelectionStart -= 1

                l = 1

                If (m_SelectionStart > 0) Then
                    If (t.Length > m_SelectionStart AndAlso t.Substring(m_SelectionStart - 1, 2) = vbCrLf) Then
                        m_SelectionStart -= 1

                        l = 2
                    ElseIf (t.Length > m_SelectionStart + 1 AndAlso t.Substring(m_SelectionStart, 2) = vbCrLf) Then
                        l = 2
                    End If
                End If
            Else
                Return t
            End If
        End If
        m_SelectionLength = 0

        If (t.Length > m_SelectionStart) Then
            ' The removal count is capped at the remaining characters, and a start at or past the
            ' end removes nothing.
            Return t.Remove(m_SelectionStart, Math.Min(l, t.Length - m_SelectionStart))
        Else
            Return t
        End If
    End Function


    ''' <summary>
    ''' The length is cleared directly, and the caret then goes through the SelectionStart property
    ''' so OnSelectionChanged fires.
    ''' </summary>
    Public Sub MouseDown(ByVal v As GraphicsVector2)
        If (Editing) Then
            m_Drag.Begin(v, False)

            m_SelectionLength = 0
            SelectionStart = HitTestPosition(v)
            m_InitialPosition = SelectionStart
        End If
    End Sub

    Public Sub MouseMove(ByVal v As GraphicsVector2)
        If (m_Drag.Dragging) Then
            m_Drag.Move(v)

            Dim pos As Integer = HitTestPosition(v)

            ' Example: anchor 5 and pointer 2 give start 2 and length 3, while pointer 8 gives
            ' start 5 and length 3.
            If (pos < m_InitialPosition) Then
                m_SelectionStart = pos
                SelectionLength = m_InitialPosition - pos
            Else
                m_SelectionStart = m_InitialPosition
                SelectionLength = pos - m_SelectionStart
            End If
        End If
    End Sub

    Public Sub MouseUp()
        If (m_Drag.Dragging) Then
            m_Drag.End()
        End If
    End Sub

    Protected Overridable Function HitTestPosition(ByVal v As GraphicsVector2) As Integer
        Return 0
    End Function

    Public Overridable Sub MoveUpDown(ByVal up As Boolean)

    End Sub

    Public Property SelectionStart() As Integer
        Get
            Return m_SelectionStart
        End Get
        Set(ByVal value As Integer)
            If (Not m_SelectionStart = value) Then
                m_SelectionStart = value

                OnSelectionChanged()
            End If
        End Set
    End Property

    Public Property SelectionLength() As Integer
        Get
            Return m_SelectionLength
        End Get
        Set(ByVal value As Integer)
            If (Not m_SelectionLength = value) Then
                m_SelectionLength = value

                OnSelectionChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Notifies once for both values instead of once for each property.
    ''' </summary>
    Public Sub SetSelection(ByVal start As Integer, ByVal length As Integer)
        If (Not m_SelectionLength = length Or Not m_SelectionStart = start) Then
            m_SelectionStart = start
            m_SelectionLength = length

            OnSelectionChanged()
        End If
    End Sub

    Public ReadOnly Property SelectedText() As String
        Get
            ' Start must lie within the text, or Substring throws ArgumentOutOfRangeException. A
            ' length past the end, left by a shorter Text, stops at the end.
            Return m_Text.Substring(m_SelectionStart, Math.Min(m_SelectionLength, m_Text.Length - m_SelectionStart))
        End Get
    End Property

    Public Property Text() As String
        Get
            Return m_Text
        End Get

        Set(ByVal value As String)
            Dim curText As String = m_Text

            If Not (curText = value) Then
                m_Text = value

                ' Only a caret at 0 with no selection, while not editing, is moved to the end of
                ' the new text. Any other selection is not clamped to the new length.
                If (m_SelectionStart = 0 And m_SelectionLength = 0 And Not m_Editing) Then
                    m_SelectionStart = m_Text.Length

                    OnSelectionChanged()
                End If

                ' The setter calls only the OnTextChanged hook. The TextChanged event comes from
                ' the editing methods through OnTextChangedEvent, so setting Text from code does
                ' not raise it.
                OnTextChanged()
            End If
        End Set
    End Property

    Public ReadOnly Property Properties() As GraphicsTextProperties
        Get
            Return m_Properties
        End Get
    End Property

    Protected Overridable Sub OnTextChanged()
    End Sub

    Protected Overridable Sub OnTextChangedEvent()
        RaiseEvent TextChanged(Me, EventArgs.Empty)
    End Sub

    Protected Overridable Sub OnSelectionChanged()
    End Sub
End Class
