''' <summary>
''' A collection of graphics properties for text and a graphics object for rendering.
''' </summary>
<GraphicsXMLAttribute("TextBlock", True)> _
Public Class TextObject
    Inherits TextObjectBase

    ''' <summary>
    ''' Layout that draws and edits the text. It stays Nothing until the first render, so SetText
    ''' and the input handlers do nothing before then.
    ''' </summary>
    Public WithEvents m_Text As GraphicsText

    ''' <summary>
    ''' Starts True so the first OnRender builds the layout. ResetText sets it again to force a
    ''' rebuild with the current properties.
    ''' </summary>
    Private m_TextChanged As Boolean = True

    Public Const AUTO_SIZE_PROPERTY As String = "AutoSize"

    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        'add properties
        Me.AddProperty( _
            TextObject.AUTO_SIZE_PROPERTY, GraphicsAutoSize.Fixed)
    End Sub

#Region "dispose"
    Protected Overrides Sub DisposeInternal()
        If Me.m_Text IsNot Nothing Then
            Me.m_Text.Dispose()
            Me.m_Text = Nothing
        End If
        MyBase.DisposeInternal()
    End Sub
#End Region

#Region "input"
    Public Overrides Function InputSupport() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Send MouseDown message to text for selection.
    ''' </summary>
    Public Overrides Sub MouseDown(ByVal p As GraphicsVector2)
        If Me.Editing Then
            If Me.m_Text IsNot Nothing Then
                ' Shifts the point so it is relative to this object's X and Y before the layout
                ' receives it.
                p.X -= Me.X
                p.Y -= Me.Y
                Me.m_Text.MouseDown(p)
                'invalidate
                Me.Invalidate(InvalidatedType.Render)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends mouse move message to text layout for text selection.
    ''' </summary>
    Public Overrides Sub MouseMove(ByVal p As GraphicsVector2)
        If Me.Editing Then
            If Me.m_Text IsNot Nothing Then
                p.X -= Me.X
                p.Y -= Me.Y
                Me.m_Text.MouseMove(p)
                'invalidate
                Me.Invalidate(InvalidatedType.Render)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Message to end selection.
    ''' </summary>
    Public Overrides Sub MouseUp()
        If Me.m_Text IsNot Nothing Then
            Me.m_Text.MouseUp()
        End If
    End Sub

    ''' <summary>
    ''' Start text editing.  Pass point to text layout.
    ''' </summary>
    Public Overrides Sub BeginEdit(ByVal v As GraphicsVector2)
        MyBase.BeginEdit(v)
        'start timer
        Me.ConfigureClock(False)
        'update text after timer has been configured
        Me.SetText(Me.Text)
        If Me.m_Text IsNot Nothing Then
            v.X -= Me.X
            v.Y -= Me.Y
            Me.m_Text.BeginEdit(v)
        End If
        'invalidate
        Me.Invalidate(InvalidatedType.Render)
    End Sub

    ''' <summary>
    ''' End text editing.  End text layout editing.
    ''' </summary>
    Public Overrides Sub EndEdit()
        If Me.m_Text IsNot Nothing Then
            Me.m_Text.EndEdit()
        End If
        'stop editing, reset
        'text object while editing.
        EndEditInternal()
    End Sub

    ''' <summary>
    ''' Shared by EndEdit and the layout's EditingChanged event. The clock is released here. The
    ''' rebuild on the next render calls FormatText, which takes the clock again when placeholders
    ''' or effects are present.
    ''' </summary>
    Private Sub EndEditInternal()
        MyBase.EndEdit()
        Me.ResetText()
        Me.Invalidate(InvalidatedType.Render)
        Me.ConfigureClock(False)
    End Sub

    ''' <summary>
    ''' When the text layout is clicked off of.
    ''' </summary>
    Private Sub m_Text_EditingChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Text.EditingChanged
        EndEditInternal()
    End Sub
#End Region

    ''' <summary>
    ''' Adds the key to the text item.
    ''' </summary>
    Public Overrides Sub KeyPress(ByVal key As Char)
        If Me.Editing Then
            If Me.m_Text IsNot Nothing Then
                Me.m_Text.KeyPress(Me.m_Composition.Device.GetUserInterface(), key)
                Me.Invalidate(InvalidatedType.Render)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Send key press to text layout and invalidate.
    ''' </summary>
    Public Overrides Sub CommandPress(ByVal a As GraphicsCommandKey)
        If Me.Editing Then
            If Me.m_Text IsNot Nothing Then
                Me.m_Text.CommandPress(Me.m_Composition.Device.GetUserInterface(), a)
                Me.Invalidate(InvalidatedType.Render)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gets or sets the auto size of the text object.
    ''' </summary>
    Public Property AutoSize() As GraphicsAutoSize
        Get
            Return Me.GetProperty(AUTO_SIZE_PROPERTY).Value
        End Get
        Set(ByVal value As GraphicsAutoSize)
            Me.GetProperty(AUTO_SIZE_PROPERTY).Value = value
        End Set
    End Property

    Protected Overrides Sub OnRender(ByVal ctx As GraphicsContext)
        If Me.m_TextChanged Then
            Me.m_TextChanged = False
            'update text
            Dim v As GraphicsVector = Me.Dimensions()
            ' The old layout is kept until the new one exists so CopyTo can carry its state over.
            ' It is disposed only after that.
            Dim t As GraphicsText = Me.m_Text
            'create text
            Me.m_Text = Me.CreateText(Me)
            Me.m_Text.Text = FormatText(Me.Text)
            If t IsNot Nothing Then
                t.CopyTo(Me.m_Text)
                t.Dispose()
            End If
            Me.UpdateTextDimensions()
        End If
        Me.m_Text.CursorBlink = Me.m_CursorBlink
        'clear surface
        ctx.Clear(Me.Surface, ColorF.Transparent)
        ctx.BeginRender(Me.Surface)
        ctx.DrawText(Me.m_Text, 0, 0)
        ctx.EndRender()
    End Sub

    ''' <summary>
    ''' Creates/Update the text layout from properties.
    ''' </summary>
    Protected Function CreateText(ByVal t As TextObjectBase) As GraphicsText
        'sets the device to update the size
        Dim p As GraphicsTextProperties = Me.ToProperties()
        ' ToProperties does not include AutoSize, so it is set on the properties here.
        p.AutoSize = Me.AutoSize
        Return Me.m_Composition.Device.CreateText(p)
    End Function

    Protected Overrides Sub SetText(ByVal value As String)
        'set text for display object
        If Me.m_Text IsNot Nothing Then
            value = FormatText(value)
            ' Comparing against the layout's text skips redundant updates. Echoing an edit back
            ' through the Text property therefore causes no second dimension update.
            If value <> Me.m_Text.Text Then
                Me.m_Text.Text = value
                Me.UpdateTextDimensions()
                'invalidate
                Invalidate(InvalidatedType.Render)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Set text dimensions if auto sizing.
    ''' </summary>
    Public Overrides Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs)
        ' The base handler runs first. AutoSize is only known at this level and forces a rebuild.
        MyBase.OnPropertyChanged(e)
        Dim p As GraphicsProperty = e.Property
        If p.Name = TextObject.AUTO_SIZE_PROPERTY Then
            Me.ResetText()
        End If
    End Sub

    Protected Overrides Sub ResetText()
        'invalidate
        Me.m_TextChanged = True
        Me.Invalidate(InvalidatedType.Render)
    End Sub

    ''' <summary>
    ''' Text changed.  Set text property for data binding and serialization.
    ''' </summary>
    Private Sub m_Text_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Text.TextChanged
        ' Copies layout edits back into the Text property so data binding and serialization see
        ' them.
        Me.GetProperty(TextObjectBase.TEXT_PROPERTY).SetValue(Me.m_Text.Text, Nothing, False)
        Me.UpdateTextDimensions()
    End Sub

    ''' <summary>
    ''' If auto sizing, update text dimensions.
    ''' </summary>
    Private Sub UpdateTextDimensions()
        ' Only the axes named by the mode follow the layout, and Z is always kept. Example: in
        ' Width mode, a layout of 120 by 40 on an object of 100 by 50 by 5 gives 120 by 50 by 5.
        If Me.m_Text.Properties.AutoSize = GraphicsAutoSize.Width Or _
            Me.m_Text.Properties.AutoSize = GraphicsAutoSize.Height Or _
                Me.m_Text.Properties.AutoSize = GraphicsAutoSize.WidthAndHeight Then
            'get dimensions of the text layout.
            Dim v As GraphicsVector = Me.Dimensions()
            Dim d As GraphicsVector2 = Me.m_Text.GetDimensions()
            If Me.m_Text.Properties.AutoSize = GraphicsAutoSize.Width Then
                'width
                If d.X <> v.X Then
                    Me.Dimensions = New GraphicsVector(d.X, v.Y, v.Z)
                End If
            ElseIf Me.m_Text.Properties.AutoSize = GraphicsAutoSize.Height Then
                'height
                If d.Y <> v.Y Then
                    Me.Dimensions = New GraphicsVector(v.X, d.Y, v.Z)
                End If
            ElseIf Me.m_Text.Properties.AutoSize = GraphicsAutoSize.WidthAndHeight Then
                'width and height
                If d.X <> v.X Or d.Y <> v.Y Then
                    Me.Dimensions = New GraphicsVector(d.X, d.Y, v.Z)
                End If
            End If
        End If
    End Sub

End Class
