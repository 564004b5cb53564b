''' <summary>
''' A collection of graphics properties for text and a graphics object for rendering.
''' </summary>
Public Class TextObjectBase
    Inherits StrokeObjectBase
    Implements IGraphicsFont, IGraphicsInterface

    ''' <summary>
    ''' Each name is the key for one entry in the property store. OnPropertyChanged compares
    ''' incoming names against these keys, and TEXT_PROPERTY also keys the text data item.
    ''' TEXT_PROPERTY is passed as the initial value too, so a new object displays the word "Text".
    ''' </summary>
    Public Const TEXT_PROPERTY As String = "Text"
    Public Const FONT_FAMILY_PROPERTY As String = "FontFamily"
    Public Const FONT_SIZE_PROPERTY As String = "FontSize"
    Public Const FONT_WEIGHT_PROPERTY As String = "FontWeight"
    Public Const FONT_STYLE_PROPERTY As String = "FontStyle"
    Public Const FONT_STRETCH_PROPERTY As String = "FontStretch"
    Public Const TEXT_ALIGN_PROPERTY As String = "TextAlign"
    Public Const VERTICAL_ALIGN_PROPERTY As String = "VerticalAlign"
    Public Const TEXT_DECORATIONS_PROPERTY As String = "TextDecorations"
    Public Const TEXT_WORD_WRAPPING_PROPERTY As String = "TextWordWrapping"
    Public Const TEXT_EFFECT_PROPERTY As String = "TextEffect"
    Public Const TEXT_IGNORE_OVERHANG As String = "IgnoreOverhang"
    Public Const TEXT_LINE_SPACING As String = "LineSpacing"
    Public Const TEXT_READING_DIRECTION_PROPERTY As String = "ReadingDirection"

    'the clock can be set to null, if no formatting or selecting is being performed
    Public WithEvents m_Clock As GraphicsClock = Nothing
    ''' <summary>
    ''' FormatText uses this to expand "{0:...}" patterns in the text before the text is displayed.
    ''' </summary>
    Private m_Format As New TitleFormatter
    ''' <summary>
    ''' Counts clock ticks while editing and drives the cursor blink cycle. It resets to 0 after
    ''' twice SELECTION_DURATION ticks.
    ''' </summary>
    Private m_SelectionClock As Integer = 0
    ''' <summary>
    ''' The number of ticks per half of the blink cycle. The cursor blink state turns on at tick 15
    ''' and off again at tick 30, so one full cycle is 30 ticks.
    ''' </summary>
    Private Const SELECTION_DURATION As Integer = 15
    ''' <summary>
    ''' Toggled by the tick handler. TextObject copies it onto its text layout on every render.
    ''' </summary>
    Protected m_CursorBlink As Boolean = False
    ''' <summary>
    ''' Set only by ConfigureClock. When it is true, each tick re-runs SetText so that time-based
    ''' format strings stay current.
    ''' </summary>
    Private m_ClockFormattingText As Boolean = False

    ''' <summary>
    ''' Property registration must come before CreateData and SetText, because both read the Text
    ''' property. SetText is overridable and runs here, before any derived constructor body, so an
    ''' override must cope with its own fields not being set yet. TextObject's override does this by
    ''' checking for a missing layout.
    ''' </summary>
    Public Sub New(ByVal c As GraphicsCompositionBase)
        MyBase.New(c)
        'add properties
        'text
        Me.AddProperty(TEXT_PROPERTY, TEXT_PROPERTY)
        ' Defaults: Arial at 36, regular weight, left and top alignment, wrapping on, no effects,
        ' and zero line spacing.
        Me.AddProperty(FONT_FAMILY_PROPERTY, "Arial")
        Me.AddProperty(FONT_SIZE_PROPERTY, 36.0!)
        Me.AddProperty(FONT_WEIGHT_PROPERTY, GraphicsFontWeight.Regular)
        Me.AddProperty(FONT_STYLE_PROPERTY, GraphicsFontStyle.Normal)
        Me.AddProperty(FONT_STRETCH_PROPERTY, GraphicsFontStretch.Normal)
        Me.AddProperty(TEXT_ALIGN_PROPERTY, GraphicsTextAlign.Left)
        Me.AddProperty(VERTICAL_ALIGN_PROPERTY, GraphicsVerticalAlign.Top)
        ' Each object gets its own decoration list. FromProperties later clears and refills this
        ' same instance in place.
        Me.AddProperty(TEXT_DECORATIONS_PROPERTY, New GraphicsPropertiesList)
        Me.AddProperty(TEXT_WORD_WRAPPING_PROPERTY, GraphicsWordWrapping.Wrap)
        Me.AddProperty(TEXT_READING_DIRECTION_PROPERTY, GraphicsReadingDirection.LeftToRight)
        Me.AddProperty(TEXT_EFFECT_PROPERTY, GraphicsTextEffect.None)
        Me.AddProperty(TEXT_IGNORE_OVERHANG, False)
        Me.AddProperty(TEXT_LINE_SPACING, 0.0!)
        'set defaults
        Me.Fill.Color = ColorF.Black
        'create data
        Me.CreateData(GraphicsDataFlags.None)
        ' Registers the text as a data item under TEXT_PROPERTY, which is the key SetTextData
        ' later uses to push new values.
        Me.m_Data.Add( _
            TEXT_PROPERTY, _
                GraphicsDataType.Text, _
                    Me, _
                        Me, _
                            TEXT_PROPERTY)
        'set
        Me.SetText(Me.Text)
    End Sub

#Region "dispose"
    ''' <summary>
    ''' m_Clock is declared WithEvents, so assigning Nothing also detaches the ClockTick handler. A
    ''' disposed object then stops reacting to ticks.
    ''' </summary>
    Protected Overrides Sub DisposeInternal()
        Me.m_Clock = Nothing
        MyBase.DisposeInternal()
    End Sub
#End Region

    ''' <summary>
    ''' Format the text before adding it to the editor.
    ''' </summary>
    Private Sub m_Clock_FrameTick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Clock.ClockTick
        'update text for formatting and time
        If Me.m_ClockFormattingText Then
            ' Re-applies the current text so FormatText produces fresh output, for example an
            ' updated time. TextObject's override only touches the layout when the formatted
            ' string actually differs.
            Me.SetText(Me.Text)
        End If
        'check if editing
        If Me.Editing Then
            ' Example with SELECTION_DURATION 15: ticks 1 to 14 change nothing, tick 15 sets the
            ' blink flag, ticks 16 to 29 change nothing, and tick 30 resets the counter to 0 and
            ' clears the flag. Only the two transition ticks invalidate.
            Me.m_SelectionClock += 1
            'check the clock
            If Me.m_SelectionClock = TextObjectBase.SELECTION_DURATION Then
                ' Equality is checked here, not >=, so the blink flag is set and a redraw is
                ' requested once per cycle rather than on every tick.
                Me.m_CursorBlink = True
                'invalidate
                Me.Invalidate(InvalidatedType.Render)
            ElseIf Me.m_SelectionClock >= TextObjectBase.SELECTION_DURATION * 2 Then
                Me.m_SelectionClock = 0
                Me.m_CursorBlink = False
                'invalidate
                Me.Invalidate(InvalidatedType.Render)
            End If
        End If
    End Sub

    Public Property IgnoreOverhang() As Boolean
        Get
            Return Me.GetProperty(TEXT_IGNORE_OVERHANG).Value
        End Get
        Set(ByVal value As Boolean)
            Me.GetProperty(TEXT_IGNORE_OVERHANG).Value = value
        End Set
    End Property

    Public Property LineSpacing() As Single
        Get
            ' Uses the Single-specific accessors, unlike the other properties, which cast the
            ' stored Value directly.
            Return Me.GetPropertySingle(TEXT_LINE_SPACING)
        End Get
        Set(ByVal value As Single)
            Me.SetPropertySingle(TEXT_LINE_SPACING, value)
        End Set
    End Property

    Public Property TextEffect() As GraphicsTextEffect
        Get
            Return Me.GetProperty(TEXT_EFFECT_PROPERTY).Value
        End Get
        Set(ByVal value As GraphicsTextEffect)
            Me.GetProperty(TEXT_EFFECT_PROPERTY).Value = value
        End Set
    End Property

    ''' <summary>
    ''' Format text with time.
    ''' </summary>
    Protected Function FormatText(ByVal input As String) As String
        ' Formatting is skipped while editing, so the editor shows the raw pattern. VB's And binds
        ' tighter than Or, so the test reads: not editing, input present, and either (contains
        ' "{0:" and "}") or any effect flag set. For example, "Now {0:HH:mm}" with no effect is
        ' formatted, while plain "Hello" is returned as-is.
        Dim e As GraphicsTextEffect = Me.TextEffect()
        Dim txt As String
        If Not Me.Editing AndAlso _
            input IsNot Nothing AndAlso _
                (input.Contains("{0:") And input.Contains("}") Or _
                    e > GraphicsTextEffect.None) Then
            ' FormatText has a side effect: it keeps the clock alive whenever formatted output is
            ' produced, so the text keeps refreshing on ticks. The Else branch releases the clock
            ' again when formatting is not needed.
            Me.ConfigureClock(True)
            'if not editing and has formatting string or effects
            txt = Me.m_Format.GetFormattedText(input)
            ' A flag test. e Or Uppercase equals e only when the Uppercase bit is already set in
            ' e. For example, with e = Uppercase Or SingleLine, both this test and the next one
            ' pass.
            If e = (e Or GraphicsTextEffect.Uppercase) Then
                txt = txt.ToUpper
            End If
            If e = (e Or GraphicsTextEffect.SingleLine) Then
                ' CRLF pairs are replaced first so that each pair becomes a single space. Any
                ' remaining lone CR characters then become spaces as well.
                txt = txt.Replace(vbCrLf, " ")
                txt = txt.Replace(vbCr, " ")
            End If
            Return txt
        Else
            'configure clock
            Me.ConfigureClock(False)
            ' The input is returned unchanged, including Nothing.
            Return input
        End If
    End Function

    ''' <summary>
    ''' Configure clock based on editing state and if formatting text.
    ''' </summary>
    Protected Sub ConfigureClock(ByVal formattingText As Boolean)
        ' The clock is needed for cursor blinking while editing, or for refreshing formatted text.
        ' GetClock is only called when no clock is held, so repeated calls reuse the same clock.
        If Me.Editing Or formattingText Then
            If Me.m_Clock Is Nothing Then
                Me.m_Clock = Me.m_Composition.GetClock()
            End If
        Else
            ' Releasing the clock also unhooks the tick handler, through WithEvents, so idle
            ' objects receive no ticks.
            Me.m_Clock = Nothing
        End If
        ' Recorded in both branches, so the tick handler only reformats after the most recent call
        ' asked for formatting.
        Me.m_ClockFormattingText = formattingText
    End Sub

    ''' <summary>
    ''' Copies a property snapshot back onto this object. Brushes and the stroke style are cloned so
    ''' that this object and t do not share mutable instances. Each setter goes through the property
    ''' store, and layout-related names reach ResetText in OnPropertyChanged.
    ''' </summary>
    Public Overridable Sub FromProperties(ByVal t As GraphicsTextProperties)
        'properties
        Me.FontFamily = t.FontFamily
        Me.FontSize = t.FontSize
        Me.FontWeight = t.FontWeight
        Me.FontStyle = t.FontStyle
        Me.FontStretch = t.FontStretch
        'text properties
        Me.TextAlign = t.TextAlign
        Me.VerticalAlign = t.VerticalAlign
        Me.WordWrapping = t.WordWrapping
        Me.ReadingDirection = t.ReadingDirection
        Me.Fill = CType(t.FillBrush.Clone(), GraphicsBrush)
        Me.StrokeBrush = CType(t.StrokeBrush.Clone(), GraphicsBrush)
        Me.StrokeThickness = t.StrokeThickness
        Me.StrokeStyle = CType(t.StrokeStyle.Clone(), GraphicsStrokeStyle)
        Me.TextEffect = t.Effect
        Me.IgnoreOverhang = t.IgnoreOverhang
        Me.LineSpacing = t.LineSpacing
        'decorations
        Dim decorations As GraphicsPropertiesList = Me.TextDecorations()
        ' The existing decoration list is emptied in place and rebuilt from t. If t has no
        ' decorations, the object ends up with none.
        decorations.Clear()
        If t.Decorations IsNot Nothing Then
            For Each d As GraphicsTextDecorationProperties In t.Decorations
                Dim a As New GraphicsTextDecoration
                a.Location = d.Location
                ' A decoration brush or style that is absent in the source is left at the new
                ' decoration's own default instead of being cloned.
                If d.FillBrush <> Nothing Then
                    a.FillBrush = CType(d.FillBrush.Clone(), GraphicsBrush)
                End If
                If d.StrokeBrush <> Nothing Then
                    a.StrokeBrush = CType(d.StrokeBrush.Clone(), GraphicsBrush)
                End If
                If d.StrokeStyle <> Nothing Then
                    a.StrokeStyle = CType(d.StrokeStyle.Clone(), GraphicsStrokeStyle)
                End If
                a.StrokeThickness = d.StrokeThickness
                decorations.Add(a)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds a layout description from the current property values, including the current Width
    ''' and Height. TextObject.CreateText sets AutoSize on the result afterwards, and the
    ''' IGraphicsFont decoration members use it as a snapshot.
    ''' </summary>
    Public Overridable Function ToProperties() As GraphicsTextProperties
        Dim p As New GraphicsTextProperties(Me.FontFamily, _
            Me.FontSize, Me.FontWeight, _
                Me.FontStyle, Me.FontStretch, Me.StrokeBrush, Me.StrokeStyle, _
                    Me.StrokeThickness, Me.Fill, Me.Width, Me.Height) With _
                        {.TextAlign = Me.TextAlign, _
                            .VerticalAlign = Me.VerticalAlign, .WordWrapping = Me.WordWrapping, _
                                .Effect = Me.TextEffect, .IgnoreOverhang = Me.IgnoreOverhang, _
                                    .LineSpacing = Me.LineSpacing}
        'import decorations
        p.ImportDecorations(Me.TextDecorations)
        ' Reading direction is assigned after construction because it is not part of the
        ' constructor or the initializer list.
        p.ReadingDirection = Me.ReadingDirection
        Return p
    End Function

    ''' <summary>
    ''' OnPropertyChanged routes changes under this key to SetText and SetTextData rather than to a
    ''' full rebuild.
    ''' </summary>
    Public Property [Text]() As String
        Get
            Return Me.GetProperty(TEXT_PROPERTY).Value
        End Get
        Set(ByVal value As String)
            Me.GetProperty(TEXT_PROPERTY).Value = value
        End Set
    End Property

    Public Property [FontFamily]() As String
        Get
            Return Me.GetProperty(FONT_FAMILY_PROPERTY).Value
        End Get
        Set(ByVal value As String)
            Me.GetProperty(FONT_FAMILY_PROPERTY).Value = value
        End Set
    End Property

    Public Property [FontSize]() As Single
        Get
            Return Me.GetProperty(FONT_SIZE_PROPERTY).Value
        End Get
        Set(ByVal value As Single)
            Me.GetProperty(FONT_SIZE_PROPERTY).Value = value
        End Set
    End Property

    Public Property [FontWeight]() As GraphicsFontWeight
        Get
            Return Me.GetProperty(FONT_WEIGHT_PROPERTY).Value
        End Get
        Set(ByVal value As GraphicsFontWeight)
            Me.GetProperty(FONT_WEIGHT_PROPERTY).Value = value
        End Set
    End Property

    Public Property [FontStyle]() As GraphicsFontStyle
        Get
            Return Me.GetProperty(FONT_STYLE_PROPERTY).Value
        End Get
        Set(ByVal value As GraphicsFontStyle)
            Me.GetProperty(FONT_STYLE_PROPERTY).Value = value
        End Set
    End Property

    Public Property [FontStretch]() As GraphicsFontStretch
        Get
            Return Me.GetProperty(FONT_STRETCH_PROPERTY).Value
        End Get
        Set(ByVal value As GraphicsFontStretch)
            Me.GetProperty(FONT_STRETCH_PROPERTY).Value = value
        End Set
    End Property

    Public Property [TextAlign]() As GraphicsTextAlign
        Get
            Return Me.GetProperty(TEXT_ALIGN_PROPERTY).Value
        End Get
        Set(ByVal value As GraphicsTextAlign)
            Me.GetProperty(TEXT_ALIGN_PROPERTY).Value = value
        End Set
    End Property

    Public Property [VerticalAlign]() As GraphicsVerticalAlign
        Get
            Return Me.GetProperty(VERTICAL_ALIGN_PROPERTY).Value
        End Get
        Set(ByVal value As GraphicsVerticalAlign)
            Me.GetProperty(VERTICAL_ALIGN_PROPERTY).Value = value
        End Set
    End Property

    Public Property TextDecorations() As GraphicsPropertiesList
        Get
            Return Me.GetProperty(TEXT_DECORATIONS_PROPERTY).Value
        End Get
        Set(ByVal value As GraphicsPropertiesList)
            Me.GetProperty(TEXT_DECORATIONS_PROPERTY).Value = value
        End Set
    End Property

    Public Property [WordWrapping]() As GraphicsWordWrapping
        Get
            Return Me.GetProperty(TEXT_WORD_WRAPPING_PROPERTY).Value
        End Get
        Set(ByVal value As GraphicsWordWrapping)
            Me.GetProperty(TEXT_WORD_WRAPPING_PROPERTY).Value = value
        End Set
    End Property

    Public Property [ReadingDirection]() As GraphicsReadingDirection
        Get
            Return Me.GetProperty(TEXT_READING_DIRECTION_PROPERTY).Value
        End Get
        Set(ByVal value As GraphicsReadingDirection)
            Me.GetProperty(TEXT_READING_DIRECTION_PROPERTY).Value = value
        End Set
    End Property

    ''' <summary>
    ''' A hook that does nothing in this class. TextObject overrides it to push formatted text into
    ''' its existing layout.
    ''' </summary>
    Protected Overridable Sub SetText(ByVal value As String)
    End Sub

    ''' <summary>
    ''' A hook that does nothing in this class. TextObject overrides it to mark the layout for full
    ''' recreation on the next render.
    ''' </summary>
    Protected Overridable Sub ResetText()
    End Sub

    ''' <summary>
    ''' Keeps the registered data item in step with the Text property, so bound consumers see the
    ''' new value.
    ''' </summary>
    Protected Overridable Sub SetTextData(ByVal value As String)
        Me.m_Data.UpdateValue(TEXT_PROPERTY, value)
    End Sub

    ''' <summary>
    ''' Text changes take the cheaper path, which updates the existing layout and the data item.
    ''' Alignment, font, fill, stroke, dimension, decoration and effect changes rebuild the layout
    ''' through ResetText. The base handler runs last in every case.
    ''' </summary>
    Public Overrides Sub OnPropertyChanged(ByVal e As GraphicsPropertyEventArgs)
        Dim p As GraphicsProperty = e.Property
        If p.Name = TextObjectBase.TEXT_PROPERTY Then
            'update text
            Me.SetText(p.Value)
            'update text data
            Me.SetTextData(CStr(p.Value))
        ElseIf p.Name = TextObjectBase.TEXT_ALIGN_PROPERTY OrElse _
                p.Name = TextObjectBase.VERTICAL_ALIGN_PROPERTY OrElse _
                    p.Name = TextObjectBase.TEXT_EFFECT_PROPERTY OrElse _
                        p.Name = TextObjectBase.TEXT_READING_DIRECTION_PROPERTY OrElse _
                            p.Name = TextObjectBase.TEXT_WORD_WRAPPING_PROPERTY OrElse _
                                p.Name = TextObjectBase.TEXT_DECORATIONS_PROPERTY OrElse _
                                    p.Name = TextObjectBase.FILL_PROPERTY OrElse _
                                        p.Name = TextObjectBase.DIMENSIONS_PROPERTY OrElse _
                                            p.Name = TextObjectBase.FONT_FAMILY_PROPERTY OrElse _
                                                p.Name = TextObjectBase.FONT_SIZE_PROPERTY OrElse _
                                                    p.Name = TextObjectBase.FONT_STRETCH_PROPERTY OrElse _
                                                        p.Name = TextObjectBase.FONT_STYLE_PROPERTY OrElse _
                                                            p.Name = TextObjectBase.FONT_WEIGHT_PROPERTY OrElse _
                                                                p.Name = TextObjectBase.STROKE_BRUSH_PROPERTY OrElse _
                                                                    p.Name = TextObjectBase.STROKE_STYLE_PROPERTY OrElse _
                                                                        p.Name = TextObjectBase.STROKE_THICKNESS_PROPERTY Then
            'rebuild text
            Me.ResetText()
        End If
        'invalidate
        MyBase.OnPropertyChanged(e)
    End Sub

    ''' <summary>
    ''' Matches items named after this object plus ".Text". For an object named "Title", only the
    ''' item "Title.Text" is applied. Assigning Text then flows through OnPropertyChanged like any
    ''' other edit.
    ''' </summary>
    Protected Overridable Sub OnProcessTextData(ByVal i() As IGraphicsDataItem)
        'update properties for data binding
        For Each d As IGraphicsDataItem In i
            If d.Name = Me.Name & ".Text" Then
                Me.Text = CStr(d.Value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Text items are applied before the base class processes the same array.
    ''' </summary>
    Protected Overrides Sub OnProcessData(ByVal i() As IGraphicsDataItem)
        'update for text parameter changes
        Me.OnProcessTextData(i)
        MyBase.OnProcessData(i)
    End Sub

#Region " IGraphicsFont Members "
    ''' <summary>
    ''' The font list comes from the composition's device, not from this object.
    ''' </summary>
    Private Function GetDisplayFonts() As GraphicsFontBase() Implements IGraphicsFont.GetDisplayFonts
        Return Me.m_Composition.Device.GetDisplayFonts()
    End Function

    ''' <summary>
    ''' These private implementations map the IGraphicsFont members onto the existing font
    ''' properties, so interface callers read and write the same stored values.
    ''' </summary>
    Private Property m_Name As String Implements IGraphicsFont.Name
        Get
            Return Me.FontFamily()
        End Get
        Set(ByVal value As String)
            Me.FontFamily() = value
        End Set
    End Property

    Private Property m_Size As Single Implements IGraphicsFont.Size
        Get
            Return Me.FontSize()
        End Get
        Set(ByVal value As Single)
            Me.FontSize() = value
        End Set
    End Property

    Private Property m_Style As GraphicsFontStyle Implements IGraphicsFont.Style
        Get
            Return Me.FontStyle()
        End Get
        Set(ByVal value As GraphicsFontStyle)
            Me.FontStyle() = value
        End Set
    End Property

    Private Property m_Stretch As GraphicsFontStretch Implements IGraphicsFont.Stretch
        Get
            Return Me.FontStretch()
        End Get
        Set(ByVal value As GraphicsFontStretch)
            Me.FontStretch() = value
        End Set
    End Property

    ''' <summary>
    ''' Only the Underline location is checked. The getter builds a full property snapshot and
    ''' returns True as soon as any decoration sits at that location.
    ''' </summary>
    Private Property m_Decorations As Boolean Implements IGraphicsFont.Decorations
        Get
            Dim t As GraphicsTextDecorationLocation = _
                GraphicsTextDecorationLocation.Underline
            Dim p As GraphicsTextProperties = Me.ToProperties
            If p.Decorations IsNot Nothing Then
                For Each d As GraphicsTextDecorationProperties In p.Decorations
                    'underline only at this time
                    If d.Location = t Then
                        Return True
                    End If
                Next
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            Dim t As GraphicsTextDecorationLocation = _
                GraphicsTextDecorationLocation.Underline
            'update decorations (underline for now)
            Dim p As GraphicsTextProperties = Me.ToProperties
            ' Works on a copy of the snapshot's decorations, then writes the whole set back
            ' through FromProperties. That call re-applies every property and rebuilds the
            ' decoration list.
            Dim list As New List(Of GraphicsTextDecorationProperties)
            list.AddRange(p.Decorations)
            Dim found As Boolean = False
            For Each d As GraphicsTextDecorationProperties In list
                If d.Location = t Then
                    'if setting value to false, remove
                    If Not value Then
                        ' The loop exits right after Remove, so the enumerator never advances over
                        ' the modified list. Without that exit, List(Of T) enumeration would
                        ' throw.
                        list.Remove(d)
                    End If
                    found = True
                    Exit For
                End If
            Next
            'if value set to true and state not found
            If Not found And value Then
                ' A new underline takes only its Location. Its brushes and style stay at the
                ' decoration defaults, which FromProperties leaves unset.
                list.Add(New GraphicsTextDecorationProperties() With {.Location = t})
            End If
            'update
            p.Decorations = list.ToArray()
            Me.FromProperties(p)
        End Set
    End Property

    Private Property m_FillColor As ColorF Implements IGraphicsFont.FillColor
        Get
            ' The color is read from the current Fill brush, and the setter changes that brush's
            ' color in place.
            Return Me.Fill().Color
        End Get
        Set(ByVal v As ColorF)
            Me.Fill().Color = v
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other interface members, this one is public and can also be reached directly on
    ''' the object.
    ''' </summary>
    Public Property [Weight]() As GraphicsFontWeight Implements IGraphicsFont.Weight
        Get
            Return Me.FontWeight()
        End Get
        Set(ByVal v As GraphicsFontWeight)
            Me.FontWeight = v
        End Set
    End Property

#End Region

End Class
