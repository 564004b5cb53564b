''' <summary>
''' Holds the font, layout and decoration settings of text as public fields, with two helpers.
''' ImportDecorations turns a property list of decorations into an array, and GetActualTextAlign
''' resolves alignment against the reading direction.
''' </summary>
Public Class GraphicsTextPropertiesBase
    Public FontFamily As String
    Public FontSize As Single
    Public FontWeight As GraphicsFontWeight
    Public FontStyle As GraphicsFontStyle
    Public FontStretch As GraphicsFontStretch = GraphicsFontStretch.Normal
    Public TextAlign As GraphicsTextAlign = GraphicsTextAlign.Left
    Public VerticalAlign As GraphicsVerticalAlign = GraphicsVerticalAlign.Top
    Public Width As Single
    Public Height As Single
    Public Depth As Single
    Public WordWrapping As GraphicsWordWrapping
    Public ReadingDirection As GraphicsReadingDirection
    Public AutoSize As GraphicsAutoSize
    Public Effect As GraphicsTextEffect
    Public Decorations() As GraphicsTextDecorationProperties
    Public LineSpacing As Single


    ''' <summary>
    ''' A null list yields an empty array rather than Nothing. Every item must be a
    ''' GraphicsTextDecoration or DirectCast throws, and the location, stroke brush, stroke style
    ''' and thickness are copied from each.
    ''' </summary>
    Public Sub ImportDecorations(ByVal p As GraphicsPropertiesList)
        Dim list As New List(Of GraphicsTextDecorationProperties)

        If (Not p Is Nothing) Then
            For i As Integer = 0 To p.Count - 1
                Dim c As GraphicsTextDecoration = DirectCast(p(i), GraphicsTextDecoration)

                list.Add(New GraphicsTextDecorationProperties() With {.Location = c.Location, .StrokeBrush = c.StrokeBrush, .StrokeStyle = c.StrokeStyle, .StrokeThickness = c.StrokeThickness})
            Next
        End If

        Decorations = list.ToArray()
    End Sub

    ''' <summary>
    ''' Left and Right swap for right-to-left reading, and other alignments pass through. Example:
    ''' Left with RightToLeft returns Right.
    ''' </summary>
    Public Function GetActualTextAlign() As GraphicsTextAlign
        Dim align As GraphicsTextAlign = TextAlign

        If (ReadingDirection = GraphicsReadingDirection.RightToLeft) Then
            Select Case align
                Case GraphicsTextAlign.Left
                    align = GraphicsTextAlign.Right
                Case GraphicsTextAlign.Right
                    align = GraphicsTextAlign.Left
            End Select
        End If

        Return align
    End Function
End Class
