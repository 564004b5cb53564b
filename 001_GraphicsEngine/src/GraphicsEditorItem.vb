' Draws and drives the on-canvas editing overlay for one selected GraphicsObject: a dashed
' outline, a name label, a rotate icon, eight resize handles and two snap-guide lines. Compose
' places these pieces from the object's edit bounds and Render sizes and draws them, so handle hit
' tests use the positions from the last Compose. MouseDown opens an undo change and starts a
' resize or rotate drag, MouseMove applies each mouse delta to the object, and MouseUp commits the
' change and hides the guides. While resizing with GraphicsEditor.AlignLock set, the editor is
' asked to configure alignment, and the public ConfigureAlignment here nudges the object by small
' snap offsets and shows matching guide lines.
Imports System.ComponentModel

Public Class GraphicsEditorItem
    Inherits GraphicsEditorBase
    ''' <summary>
    ''' Object currently being edited; when Nothing, Compose and Render draw nothing, but MouseDown,
    ''' MouseMove and MouseUp use it without a Nothing check, so they rely on an object being set.
    ''' </summary>
    Private m_Object As GraphicsObject
    ''' <summary>
    ''' Its stroke colour and thickness are switched by the EditingObject setter depending on
    ''' whether the object is a LayerObject.
    ''' </summary>
    Private m_Outline As RectangleObject
#Region "Notch"
    ''' <summary>
    ''' One resize handle: the square drawn on screen, the cursor shown while hovering or dragging
    ''' it, and an Index 0 to 7 that MouseMove's Select Case uses to decide which edges move (0
    ''' top-left, 1 top-centre, 2 top-right, 3 left-centre, 4 right-centre, 5 bottom-left, 6
    ''' bottom-centre, 7 bottom-right).
    ''' </summary>
    Private Class EditNotch
        Public Rectangle As GraphicsObject
        Public Cursor As GraphicsCursor
        Public Index As Integer
        Sub New(ByVal i As Integer)
            Index = i
        End Sub
    End Class
    ' we have eight notch points
    Private m_Notches(7) As EditNotch
    ''' <summary>
    ''' Side length of each square handle, and also the offset used to push handles just outside or
    ''' just inside the bounds in Compose.
    ''' </summary>
    Private Const NOTCH_WIDTH As Integer = 16
#End Region
#Region "Label"
    ''' <summary>
    ''' LABEL_HEIGHT doubles as the horizontal offset of the label from the left edge of the bounds;
    ''' names longer than 12 characters use the small font size.
    ''' </summary>
    Private Const LABEL_HEIGHT As Integer = 30
    Private Const LABEL_WIDTH As Integer = 200
    Private Const LABEL_FONT_SIZE As Integer = 28
    Private Const LABEL_FONT_SIZE_SMALL As Integer = 20
#End Region
#Region "Dragging"
    ''' <summary>
    ''' Resize drag state; the notch and the width/height ratio are captured in MouseDown and read
    ''' on every MouseMove, where the ratio keeps proportions while Shift is held.
    ''' </summary>
    Private m_Drag As New GraphicsDrag
    Private m_DragNotch As EditNotch
    Private m_DragAspectRatio As Single
    ''' <summary>
    ''' Shared undo stack; MouseDown opens a change with Begin and MouseUp closes it with Commit.
    ''' </summary>
    Private m_Undo As GraphicsEditorUndo
    Private m_UserInterface As GraphicsUserInterface
#End Region
#Region "Label"
    Private m_Label As RectangleObject
    Private m_LabelText As TextObject
#End Region
#Region "Alignment Snap"
    ''' <summary>
    ''' Index 0 is the vertical guide for an X match and index 1 the horizontal guide for a Y match;
    ''' the running total and enabled flag let ConfigureAlignment tell a first snap from repeated
    ''' snaps within one drag.
    ''' </summary>
    Private m_Alignment(1) As RectangleObject
    Private m_AlignmentTotalAdjustment As GraphicsVector2
    Private m_AlignmentEnabled As Boolean = False
    ''' <summary>
    ''' Snap target points computed once when a resize starts and passed to the editor on each
    ''' resize move.
    ''' </summary>
    Private m_AlignmentDst() As GraphicsVector2
#End Region
#Region "Rotate"
    ''' <summary>
    ''' Rotate icon, hidden for layers; it has its own drag tracker so a rotation and a resize are
    ''' tracked separately.
    ''' </summary>
    Private m_Rotate As ImageObject
    Private m_RotateDrag As New GraphicsDrag
#End Region
    Private m_Editor As GraphicsEditor

    ' constructor
    Sub New(ByVal c As GraphicsCompositionRenderBase, ByVal e As GraphicsEditor, ByVal u As GraphicsEditorUndo, ByVal ui As GraphicsUserInterface)
        ' Every overlay piece is created once here and reused on every frame; only positions,
        ' sizes, colours and visibility change afterwards.
        MyBase.New(c)
        m_Editor = e
        m_UserInterface = ui
        m_Undo = u
        ' outline rectangle
        m_Outline = New RectangleObject(c)
        ' Transparent fill so only the dashed stroke shows over the object.
        m_Outline.Fill.Color = ColorF.Transparent
        m_Outline.StrokeBrush.Color = ColorF.White
        m_Outline.StrokeStyle.DashStyle = GraphicsDashStyle.Dash
        m_Outline.StrokeThickness = 2
        AddDisp(m_Outline)
        ' snap alignment rectangels
        For i As Integer = 0 To 1
            m_Alignment(i) = New RectangleObject(c)
            m_Alignment(i).Fill.Color = ColorF.Green
            ' Guides start hidden and only become visible when SetAlignmentRectangle configures
            ' them.
            m_Alignment(i).Visible = False
            AddDisp(m_Alignment(i))
        Next
        ' notches
        For i As Integer = 0 To m_Notches.Length - 1
            m_Notches(i) = CreateNotch(i)
            AddDisp(m_Notches(i).Rectangle)
        Next
        ' name label background
        m_Label = New RectangleObject(c)
        m_Label.Fill.Color = ColorF.DarkGreen
        AddDisp(m_Label)
        ' name label
        m_LabelText = New TextObject(c)
        m_LabelText.Fill.Color = ColorF.White
        m_LabelText.VerticalAlign = GraphicsVerticalAlign.Center
        m_LabelText.TextAlign = GraphicsTextAlign.Center
        AddDisp(m_LabelText)
        ' rotate image
        m_Rotate = New ImageObject(c)
        m_Rotate.Dimensions = New GraphicsVector(32, 32, 0)
        DirectCast(m_Rotate.Bitmap, GraphicsBitmapSource).Source = "resource:rotate32"
        AddDisp(m_Rotate)
    End Sub


    ' create one of the notches
    ' returns the new item
    Private Function CreateNotch(ByVal i As Integer) As EditNotch
        Dim c As New EditNotch(i)
        Dim r As RectangleObject = New RectangleObject(m_Composition)
        r.Width = NOTCH_WIDTH
        r.Height = NOTCH_WIDTH
        r.Fill.Type = GraphicsBrushType.Color
        r.Fill.Color = ColorF.White
        r.StrokeBrush.Type = GraphicsBrushType.Color
        r.StrokeBrush.Color = ColorF.DarkGray
        r.StrokeThickness = 2
        c.Rectangle = r
        AddDisp(r)
        Return (c)
    End Function

    ' sets the item being edited
    Public Property EditingObject() As GraphicsObject
        Get
            Return (m_Object)
        End Get
        Set(ByVal value As GraphicsObject)
            ' EndEdit is called on the old object only when the selection is cleared; assigning a
            ' different object directly does not end the previous edit.
            If (value Is Nothing) Then
                If (Not m_Object Is Nothing) Then
                    m_Object.EndEdit()
                End If
            End If
            ' Styling is refreshed only when the object actually changes, so assigning the same
            ' object again has no effect.
            If (Not value Is m_Object) Then
                m_Object = value
                If (Not m_Object Is Nothing) Then
                    ' Layers get a thicker dark green outline and no rotate icon; any other object
                    ' gets a thin white outline, a dark blue label and the rotate icon.
                    If (TypeOf m_Object Is LayerObject) Then
                        m_Outline.StrokeBrush.Color = ColorF.DarkGreen
                        m_Outline.StrokeThickness = 3
                        m_Label.Fill.Color = ColorF.DarkGreen
                        m_Rotate.Visible = False
                    Else
                        m_Outline.StrokeBrush.Color = ColorF.White
                        m_Outline.StrokeThickness = 2
                        m_Label.Fill.Color = ColorF.DarkBlue
                        m_Rotate.Visible = True
                    End If

                End If
            End If
        End Set
    End Property

    ' does a hit test on the label
    Public Function LabelHitTest(ByVal v As GraphicsVector2) As Boolean
        Return (m_Label.HitTest(v))
    End Function

    ' does a hit test on the notches
    Public Function NotchHitTest(ByVal v As GraphicsVector2) As Boolean
        Return (Not HitNotch(v) Is Nothing)
    End Function

    ' composition
    Public Overrides Sub Compose(ByVal ctx As GraphicsContext)
        ' Reads m_Object once so the whole pass works on one object even if the selection changes
        ' meanwhile.
        Dim o As GraphicsObject = m_Object
        If (o Is Nothing = False) Then
            Dim b As GraphicsCubeF = o.GetEditBounds
            Dim l As GraphicsVector = b.Location
            ' Overlay pieces are drawn flat, so the depth of the bounds is dropped.
            l.Z = 0
            ' outline
            m_Outline.Location = l
            m_Outline.Compose(ctx)
            ' update label
            Dim s As GraphicsSize = m_Composition.Size
            ' Label sits just above the object unless the object's Y is within LABEL_HEIGHT of the
            ' top, in which case it overlaps the top edge; e.g. Y = 100 gives label Y 70, Y = 20
            ' gives label Y 20.
            If (o.Y <= LABEL_HEIGHT) Then
                m_Label.Location = New GraphicsVector(l.X + LABEL_HEIGHT, l.Y, 0)
            Else
                m_Label.Location = New GraphicsVector(l.X + LABEL_HEIGHT, l.Y - LABEL_HEIGHT, 0)
            End If
            m_LabelText.Location = m_Label.Location
            m_Label.Compose(ctx)
            m_LabelText.Compose(ctx)
            ' update rotate
            m_Rotate.Location = New GraphicsVector(l.X + LABEL_HEIGHT + LABEL_WIDTH + 8, l.Y - 50, 0)
            m_Rotate.Compose(ctx)
            ' update notches
            If (b.X <= 0 Or b.Y <= 0 Or b.Right >= s.Width Or b.Bottom >= s.Height) Then
                m_Notches(0).Rectangle.Location = New GraphicsVector(l.X, l.Y, 0)
                m_Notches(1).Rectangle.Location = New GraphicsVector(l.X + b.Width / 2 - NOTCH_WIDTH / 2, l.Y, 0)
                m_Notches(2).Rectangle.Location = New GraphicsVector(l.X + b.Width - NOTCH_WIDTH, l.Y, 0)
                m_Notches(3).Rectangle.Location = New GraphicsVector(l.X, b.Location.Y + (b.Height / 2) - (NOTCH_WIDTH / 2), 0)
                m_Notches(4).Rectangle.Location = New GraphicsVector(l.X + b.Width - NOTCH_WIDTH, b.Location.Y + (b.Height / 2) - (NOTCH_WIDTH / 2), 0)
                m_Notches(5).Rectangle.Location = New GraphicsVector(l.X, l.Y + b.Height - NOTCH_WIDTH, 0)
                m_Notches(6).Rectangle.Location = New GraphicsVector(l.X + b.Width / 2 - NOTCH_WIDTH / 2, l.Y + b.Height - NOTCH_WIDTH, 0)
                m_Notches(7).Rectangle.Location = New GraphicsVector(l.X + b.Width - NOTCH_WIDTH, l.Y + b.Height - NOTCH_WIDTH, 0)
            Else
                m_Notches(0).Rectangle.Location = New GraphicsVector(l.X - NOTCH_WIDTH, l.Y - NOTCH_WIDTH, 0)
                m_Notches(1).Rectangle.Location = New GraphicsVector(l.X + b.Width / 2 - NOTCH_WIDTH / 2, l.Y - NOTCH_WIDTH, 0)
                m_Notches(2).Rectangle.Location = New GraphicsVector(l.X + b.Width, l.Y - NOTCH_WIDTH, 0)
                m_Notches(3).Rectangle.Location = New GraphicsVector(l.X - NOTCH_WIDTH, b.Location.Y + (b.Height / 2) - (NOTCH_WIDTH / 2), 0)
                m_Notches(4).Rectangle.Location = New GraphicsVector(l.X + b.Width, b.Location.Y + (b.Height / 2) - (NOTCH_WIDTH / 2), 0)
                m_Notches(5).Rectangle.Location = New GraphicsVector(l.X - NOTCH_WIDTH, l.Y + b.Height, 0)
                m_Notches(6).Rectangle.Location = New GraphicsVector(l.X + b.Width / 2 - NOTCH_WIDTH / 2, l.Y + b.Height, 0)
                m_Notches(7).Rectangle.Location = New GraphicsVector(l.X + b.Width, l.Y + b.Height, 0)
            End If
            ' set notch cursors
            m_Notches(0).Cursor = GraphicsCursor.SizeNWSE
            m_Notches(1).Cursor = GraphicsCursor.SizeNS
            m_Notches(2).Cursor = GraphicsCursor.SizeNESW
            m_Notches(3).Cursor = GraphicsCursor.SizeWE
            m_Notches(4).Cursor = GraphicsCursor.SizeWE
            m_Notches(5).Cursor = GraphicsCursor.SizeNESW
            m_Notches(6).Cursor = GraphicsCursor.SizeNS
            m_Notches(7).Cursor = GraphicsCursor.SizeNWSE
            ' compose notches
            For Each n As EditNotch In m_Notches
                n.Rectangle.Compose(ctx)
            Next
            'compose alignment
            If (m_Alignment(0).Visible) Then
                m_Alignment(0).Compose(ctx)
            End If
            If (m_Alignment(1).Visible) Then
                m_Alignment(1).Compose(ctx)
            End If
        End If
    End Sub

    ' returns the item we hit
    ' returns Nothing for none
    Private Function HitNotch(ByVal p As GraphicsVector2) As EditNotch
        ' Returns the first handle in index order whose bounds contain the point, so on very small
        ' objects where handles overlap the lower index wins.
        For Each n As EditNotch In m_Notches
            Dim r As GraphicsRectangleF = n.Rectangle.Bounds
            If (r.Contains(p)) Then
                Return (n)
            End If
        Next
        Return (Nothing)
    End Function

    ' called to check for a hit on the rotate graphic
    Private Function HitRotate(ByVal p As GraphicsVector2) As Boolean
        Return (m_Rotate.Bounds.Contains(p))
    End Function

    ' called on mouse down
    Public Function MouseDown(ByVal p As GraphicsVector2) As Boolean
        ' Priority is resize handle, then rotate icon, then the object's own input; returns True
        ' when the press was consumed.
        Dim n As EditNotch = HitNotch(p)
        If (Not n Is Nothing) Then
            ' start a resize
            m_DragNotch = n
            ' Width/height ratio at the start of the drag, used later when Shift locks
            ' proportions.
            m_DragAspectRatio = m_Object.Width / m_Object.Height
            m_Drag.Begin(p, False)
            ' save undo information
            m_Undo.Begin("Resize")
            m_Undo.Add(m_Object, "Location")
            m_Undo.Add(m_Object, "Dimensions")
            ' Children of a layer are recorded too, so that undoing a layer resize restores their
            ' location and size as well.
            If (TypeOf m_Object Is LayerObject) Then
                ' also if this is a layer, add all sublayers
                For Each o As GraphicsObject In DirectCast(m_Object, LayerObject).Composition.Objects
                    m_Undo.Add(o, "Location")
                    m_Undo.Add(o, "Dimensions")
                Next
            End If
            m_AlignmentDst = m_Editor.CreateAlignmentDstPoints(New GraphicsObject() {m_Object})
            Return (True)
        ElseIf (m_Rotate.Visible AndAlso HitRotate(p)) Then
            ' rotating
            m_RotateDrag.Begin(p, False)
            m_Undo.Begin("Rotate")
            m_Undo.Add(m_Object, "Transform.Rotate")
            Return (True)
        ElseIf (m_Object.Editing) Then
            If (m_Object.InputSupport) Then
                If (m_Object.HitTest(p)) Then
                    m_Object.MouseDown(p)
                    Return (True)
                End If
            End If
        End If
        Return (False)
    End Function

    ' called on mouse move
    Public Function MouseMove(ByVal p As GraphicsVector2, ByVal shiftKey As Boolean) As Boolean
        ' A rotation is checked first; if its delta is zero, control falls through to the resize
        ' check.
        If (m_RotateDrag.Dragging) Then
            Dim d As GraphicsVector2 = m_RotateDrag.Move(p)
            If (d <> GraphicsVector2.Zero) Then
                ' use y value if mouse moved more in y than x
                Dim r As GraphicsVector = m_Object.Transform.Rotate
                Dim dDeg As Single = d.X
                ' The mouse delta along the axis that moved more is used directly as degrees and
                ' subtracted from the current angle; e.g. 30 degrees with delta (3,-10) becomes
                ' 40.
                If (Math.Abs(d.Y) > Math.Abs(d.X)) Then
                    dDeg = d.Y
                End If
                Dim deg As Single = GraphicsHelper.RadiansToDegrees(r.Z)
                deg -= dDeg
                If (shiftKey) Then
                    ' Shift snaps to multiples of 45; Math.Round rounds halves to even, so 22.5
                    ' snaps to 0 and 67.5 to 90.
                    deg = CSng(Math.Round(deg / 45, 0)) * 45
                End If
                ' The angle is rounded to a whole degree on every move.
                deg = CSng(Math.Round(deg, 0))
                r.Z = GraphicsHelper.DegreesToRadians(deg)
                m_Object.Transform.Rotate = r
                m_UserInterface.OnObjectsEdited()
                Return (True)
            End If
        End If
        If (m_Drag.Dragging) Then
            Dim d As GraphicsVector2 = m_Drag.Move(p)
            If (d <> GraphicsVector2.Zero) Then
                ' The drag delta is added to the object's current edit bounds; top and left
                ' handles move the location and shrink the size by the same amount so the opposite
                ' edge stays fixed.
                Dim b As GraphicsCubeF = m_Object.GetEditBounds()
                Dim wh As GraphicsVector = b.Dimensions
                Dim l As GraphicsVector = b.Location
                Dim mode As GraphicsAlignmentMode = GraphicsAlignmentMode.None
                Select Case (m_DragNotch.Index)
                    Case 0 ' left top
                        l.X += d.X
                        l.Y += d.Y
                        wh.X = wh.X - d.X
                        wh.Y = wh.Y - d.Y
                        If (shiftKey) Then
                            ' With Shift the width is set from the height and the ratio, and the
                            ' left edge moves by the same change so the right edge stays put; e.g.
                            ' ratio 2 with size (150,100): s = 50, width 200, left moves 50 to the
                            ' left.
                            Dim s As Single = wh.Y * m_DragAspectRatio - wh.X
                            wh.X += s
                            l.X -= s
                        End If
                        mode = GraphicsAlignmentMode.TopLeftSize
                    Case 1 ' center top
                        l.Y = l.Y + d.Y
                        wh.Y = wh.Y - d.Y
                        mode = GraphicsAlignmentMode.TopSize
                    Case 2 ' right top
                        l.Y = l.Y + d.Y
                        wh.Y = wh.Y - d.Y
                        wh.X += d.X
                        If (shiftKey) Then
                            ' Right-side handles keep the left edge, so Shift only recomputes the
                            ' width.
                            wh.X = wh.Y * m_DragAspectRatio
                        End If
                        mode = GraphicsAlignmentMode.TopRightSize
                    Case 3 ' left center
                        l.X += d.X
                        wh.X = wh.X - d.X
                        mode = GraphicsAlignmentMode.LeftSize
                    Case 4 ' right center
                        wh.X += d.X
                        mode = GraphicsAlignmentMode.RightSize
                    Case 5 ' left bottom
                        l.X += d.X
                        wh.X = wh.X - d.X
                        wh.Y += d.Y
                        If (shiftKey) Then
                            Dim s As Single = wh.Y * m_DragAspectRatio - wh.X
                            wh.X += s
                            l.X -= s
                        End If
                        mode = GraphicsAlignmentMode.BottomLeftSize
                    Case 6 ' center bottom
                        wh.Y += d.Y
                        mode = GraphicsAlignmentMode.BottomSize
                    Case 7 ' right bottom
                        wh.X += d.X
                        wh.Y += d.Y
                        If (shiftKey) Then
                            wh.X = wh.Y * m_DragAspectRatio
                        End If
                        mode = GraphicsAlignmentMode.BottomRightSize
                End Select
                wh.Min(GraphicsVector.One2D)
                ' The alignment mode chosen above names the edges that moved; it is passed on so
                ' any snap adjusts those same edges.
                m_Object.EditResize(New GraphicsCubeF(l, wh))
                ' align?
                If (GraphicsEditor.AlignLock = True) Then
                    m_Editor.ConfigureAlignment(New GraphicsObject() {m_Object}, m_AlignmentDst, mode)
                End If
                m_UserInterface.OnObjectsEdited()
            End If
            ' The drag handle's cursor is reapplied on every move, including moves with no delta.
            m_UserInterface.SetCursor(m_DragNotch.Cursor)
            Return (True)
        Else
            ' Not dragging: hovering a handle shows its resize cursor, otherwise the move goes to
            ' the object's own input handling.
            Dim n As EditNotch = HitNotch(p)
            If (Not n Is Nothing) Then
                m_UserInterface.SetCursor(n.Cursor)
                Return (True)
            Else
                If (m_Object.Editing) Then
                    If (m_Object.InputSupport) Then
                        If (m_Object.HitTest(p)) Then
                            m_Object.MouseMove(p)
                            Return (True)
                        End If
                    End If
                End If
            End If
        End If
        Return (False)
    End Function

    ' called on mouse up
    Public Function MouseUp() As Boolean
        If (m_Drag.Dragging) Then
            ' The change is committed only when End reports True; otherwise it stays pending until
            ' the next Begin on the undo stack replaces it.
            If (m_Drag.End) Then
                m_Undo.Commit()
            End If
            ' Guides are hidden when a resize ends.
            ConfigureAlignment(False, GraphicsAlignmentMode.None, Nothing, Nothing)
            Return (True)
        End If
        If (m_RotateDrag.Dragging) Then
            If (m_RotateDrag.End) Then
                m_Undo.Commit()
            End If
            Return (True)
        End If
        ' When no drag is active, the release goes to the editing object, but the method still
        ' returns False.
        If (m_Object.Editing) Then
            If (m_Object.InputSupport) Then
                m_Object.MouseUp()
            End If
        End If
        ConfigureAlignment(False, GraphicsAlignmentMode.None, Nothing, Nothing)
        Return (False)
    End Function

    ' renders the editor items
    Public Overrides Sub Render(ByVal ctx As GraphicsContext)
        Dim o As GraphicsObject = m_Object
        If (o Is Nothing = False) Then
            Dim b As GraphicsCubeF = o.GetEditBounds
            'render outline
            m_Outline.Dimensions = b.Dimensions
            m_Outline.Location = b.Location
            m_Outline.Render(ctx)
            'render label
            m_Label.Dimensions = New GraphicsVector(LABEL_WIDTH, LABEL_HEIGHT, 0)
            m_LabelText.Dimensions = m_Label.Dimensions
            m_LabelText.Text = o.Name
            m_LabelText.WordWrapping = GraphicsWordWrapping.NoWrap
            ' A Nothing name is allowed and keeps the normal font size.
            If (Not o.Name Is Nothing AndAlso o.Name.Length > 12) Then
                m_LabelText.FontSize = LABEL_FONT_SIZE_SMALL
            Else
                m_LabelText.FontSize = LABEL_FONT_SIZE
            End If
            m_Label.Render(ctx)
            m_LabelText.Render(ctx)
            ' render rotate
            m_Rotate.Render(ctx)
            ' render notches
            For Each n As EditNotch In m_Notches
                n.Rectangle.Render(ctx)
            Next
            'render alignment
            If (m_Alignment(0).Visible) Then
                ' Guides are invalidated before drawing so the location and size set by
                ' SetAlignmentRectangle show up on this frame.
                m_Alignment(0).Invalidate(InvalidatedType.Render)
                m_Alignment(0).Render(ctx)
            End If
            If (m_Alignment(1).Visible) Then
                m_Alignment(1).Invalidate(InvalidatedType.Render)
                m_Alignment(1).Render(ctx)
            End If
        End If
    End Sub

    ' disables alignment rendering
    Private Sub DisableAlignment()
        m_AlignmentEnabled = False
        m_Alignment(0).Visible = False
        m_Alignment(1).Visible = False
    End Sub

    ' configures an alignment rectangle with settings
    Private Sub SetAlignmentRectangle(ByVal r As RectangleObject, ByVal y As Boolean, ByVal pSrc As GraphicsVector2, ByVal pDst As GraphicsVector2)
        Dim l As GraphicsVector = GraphicsVector.Zero
        Dim d As GraphicsVector = GraphicsVector.Zero
        If (Not y) Then
            ' x no y
            l.X = pDst.X
            l.Y = 0
            d.Y = m_Composition.Height
            d.X = 2
        Else
            ' y no x
            l.Y = pDst.Y
            l.X = 0
            d.X = m_Composition.Width
            d.Y = 2
        End If
        r.Location = l
        r.Dimensions = d
        r.Visible = True
    End Sub

    ' configure alignment
    Public Sub ConfigureAlignment(ByVal enabled As Boolean, ByVal m As GraphicsAlignmentMode, ByVal matchX As GraphicsAlignSet, ByVal matchY As GraphicsAlignSet)
        ' matchX and matchY are read only when enabled is True; callers that disable alignment
        ' pass Nothing for both.
        If (enabled) Then
            Dim adj As GraphicsVector2 = New GraphicsVector2(matchX.Adjustment.X, matchY.Adjustment.Y)
            If (Not m_AlignmentEnabled) Then
                m_AlignmentTotalAdjustment = adj
            Else
                m_AlignmentTotalAdjustment += adj
                ' Repeated snaps add up; once the total passes 5 on either axis, guides are hidden
                ' and the whole total is reversed so the object returns to where the mouse put it
                ' and can be dragged past the target. E.g. X snaps of 3 then 3 give 6, so the
                ' object moves back by 6.
                If (Math.Abs(m_AlignmentTotalAdjustment.X) > 5 Or _
                    Math.Abs(m_AlignmentTotalAdjustment.Y) > 5) Then
                    ' its too much, kick it off so the mouse works
                    DisableAlignment()
                    AlignmentAdjust(New GraphicsVector2(-m_AlignmentTotalAdjustment.X, -m_AlignmentTotalAdjustment.Y), m)
                    Return
                End If
            End If
            ' Both guides are cleared first, then only the axes with a non-zero match are shown
            ' again.
            DisableAlignment()
            If (matchX <> GraphicsAlignSet.Zero) Then
                SetAlignmentRectangle(m_Alignment(0), False, matchX.Src, matchX.Dst)
            End If
            If (matchY <> GraphicsAlignSet.Zero) Then
                SetAlignmentRectangle(m_Alignment(1), True, matchY.Src, matchY.Dst)
            End If
            m_AlignmentEnabled = True
            ' now do the adjusting
            AlignmentAdjust(adj, m)
        Else
            DisableAlignment()
        End If
    End Sub
    ' moves the object by the adjustment
    Private Sub AlignmentAdjust(ByVal adjustment As GraphicsVector2, ByVal m As GraphicsAlignmentMode)
        ' Location mode moves the whole object; each size mode moves only the named edges, and top
        ' or left moves shrink the size by the same amount so the opposite edge stays fixed. Any
        ' other mode, such as None, changes nothing.
        Select Case (m)
            Case GraphicsAlignmentMode.Location
                Dim p As GraphicsVector = m_Object.Location
                p.X += adjustment.X
                p.Y += adjustment.Y
                m_Object.SetEditLocation(p)
            Case GraphicsAlignmentMode.TopSize
                Dim r As GraphicsCubeF = m_Object.GetEditBounds
                ' E.g. Y 100, height 50, adjustment 4 gives Y 104 and height 46, with the bottom
                ' still at 150.
                r.Y += adjustment.Y
                r.Height -= adjustment.Y
                m_Object.SetEditBounds(r)
            Case GraphicsAlignmentMode.BottomSize
                Dim r As GraphicsCubeF = m_Object.GetEditBounds
                r.Height += adjustment.Y
                m_Object.SetEditBounds(r)
            Case GraphicsAlignmentMode.LeftSize
                Dim r As GraphicsCubeF = m_Object.GetEditBounds
                r.X += adjustment.X
                r.Width -= adjustment.X
                m_Object.SetEditBounds(r)
            Case GraphicsAlignmentMode.RightSize
                Dim r As GraphicsCubeF = m_Object.GetEditBounds
                r.Width += adjustment.X
                m_Object.SetEditBounds(r)
            Case GraphicsAlignmentMode.TopLeftSize
                Dim r As GraphicsCubeF = m_Object.GetEditBounds
                r.Y += adjustment.Y
                r.Height -= adjustment.Y
                r.X += adjustment.X
                r.Width -= adjustment.X
                m_Object.SetEditBounds(r)
            Case GraphicsAlignmentMode.TopRightSize
                Dim r As GraphicsCubeF = m_Object.GetEditBounds
                r.Y += adjustment.Y
                r.Height -= adjustment.Y
                r.Width += adjustment.X
                m_Object.SetEditBounds(r)
            Case GraphicsAlignmentMode.BottomLeftSize
                Dim r As GraphicsCubeF = m_Object.GetEditBounds
                r.Height += adjustment.Y
                r.X += adjustment.X
                r.Width -= adjustment.X
                m_Object.SetEditBounds(r)
            Case GraphicsAlignmentMode.BottomRightSize
                Dim r As GraphicsCubeF = m_Object.GetEditBounds
                r.Height += adjustment.Y
                r.Width += adjustment.X
                m_Object.SetEditBounds(r)
        End Select
    End Sub
End Class
