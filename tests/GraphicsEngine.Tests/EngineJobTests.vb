Imports System.IO
Imports D2DEngine
Imports Xunit

''' <summary>
''' The jobs a caller does with the engine through its own DummyFactory: documents, editing with
''' undo, and live data.
''' </summary>
Public Class EngineJobTests
    Implements IDisposable

    Private ReadOnly m_Factory As New DummyFactory()
    Private ReadOnly m_Dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(m_Dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Factory.Dispose()
        Directory.Delete(m_Dir, True)
    End Sub

    ''' <summary>
    ''' A 1920x1080 composition with one layer holding a rectangle "Box" and a text "Title".
    ''' </summary>
    Private Function CreateComposition() As GraphicsComposition
        Dim c As New GraphicsComposition(m_Factory.Device, New GraphicsSize(1920, 1080))
        Dim layer As LayerObject = c.AddLayer()
        Dim box As New RectangleObject(layer.Composition)
        box.Name = "Box"
        box.Location = New GraphicsVector(10.5F, 20.25F, 0)
        box.Dimensions = New GraphicsVector(300, 200, 0)
        box.Radius = New GraphicsVector2(4, 6)
        box.Fill.Color = ColorF.Red
        layer.Composition.Add(box, False)
        Dim title As New TextObject(layer.Composition)
        title.Name = "Title"
        title.Text = "Hello"
        title.TextAlign = GraphicsTextAlign.Right
        layer.Composition.Add(title, False)
        Dim fade As New FadeTransition(c)
        fade.Object = "Box"
        c.GetStoryboard(GraphicsEventType.Page3).Animations.Add(fade)
        Return c
    End Function

    Private Shared Function Layer(c As GraphicsComposition) As LayerObject
        Return CType(c.Objects(0), LayerObject)
    End Function

    <Theory>
    <InlineData(".gtxml")>
    <InlineData(".gtzip")>
    Public Sub SavedDocumentOpensWithTheSameObjectsAndValues(ext As String)
        Dim file As String = Path.Combine(m_Dir, "title" & ext)
        Dim original As GraphicsComposition = CreateComposition()
        If ext = ".gtzip" Then
            original.ToZip(False).Save(file)
        Else
            original.ToDocument().Save(file)
        End If

        Dim doc As GraphicsDocument = m_Factory.OpenDocument(file)
        Assert.IsAssignableFrom(If(ext = ".gtzip", GetType(GraphicsDocumentZip), GetType(GraphicsDocumentXML)), doc)
        Dim c As New GraphicsComposition(m_Factory.Device, doc)

        Assert.Equal(New GraphicsSize(1920, 1080), c.Size)
        Dim names = Layer(c).Composition.Objects.Select(Function(o) o.Name).ToArray()
        Assert.Equal({"Box", "Title"}, names)
        Dim box = CType(c.FindObject("Box"), RectangleObject)
        Assert.Equal(New GraphicsVector(10.5F, 20.25F, 0), box.Location)
        Assert.Equal(New GraphicsVector(300, 200, 0), box.Dimensions)
        Assert.Equal(New GraphicsVector2(4, 6), box.Radius)
        Assert.Equal(ColorF.Red, box.Fill.Color)
        Dim title = CType(c.FindObject("Title"), TextObject)
        Assert.Equal("Hello", title.Text)
        Assert.Equal(GraphicsTextAlign.Right, title.TextAlign)
        Assert.True(c.HasAnimations(GraphicsEventType.Page3))
        Assert.False(c.HasAnimations(GraphicsEventType.Page2))

        ' Saving what was opened gives the same document again.
        Assert.Equal(original.ToDocument().ToXML(), c.ToDocument().ToXML())
    End Sub

    ''' <summary>
    ''' Loading brackets its adds with Begin/EndObjectsUpdating, so the user interface rebuilds
    ''' its object list once.
    ''' </summary>
    <Fact>
    Public Sub OpeningADocumentNotifiesTheUserInterfaceOnce()
        Dim doc As GraphicsDocumentXML = CreateComposition().ToDocument()
        Dim changes As Integer = 0
        Dim ui As GraphicsUserInterface = m_Factory.Device.GetUserInterface()
        AddHandler ui.ObjectsChanged, Sub() changes += 1
        Dim c As New GraphicsComposition(m_Factory.Device, doc)
        Assert.Equal(1, changes)
        Assert.Equal(2, Layer(c).Composition.Count)
    End Sub

    <Fact>
    Public Sub AddChangeAndRemoveUndoAndRedo()
        Dim c As GraphicsComposition = CreateComposition()
        Dim lc As GraphicsCompositionLayer = Layer(c).Composition
        Dim undo As GraphicsEditorUndo = c.Undo

        ' Add, as the editor records a created object.
        Dim ell As New EllipseObject(lc)
        ell.Name = "Dot"
        lc.Add(ell, False)
        undo.Begin("Create")
        undo.Add(ell, GraphicsEditorChangeType.AddObject)
        undo.Commit(False)
        undo.Undo()
        Assert.Null(c.FindObject("Dot"))
        undo.Redo()
        Assert.NotNull(c.FindObject("Dot"))

        ' Change a property, recorded before the change as the editor's nudge does.
        Dim box = c.FindObject("Box")
        undo.Begin("Move")
        undo.Add(box, "Location", box.Location)
        box.Location = New GraphicsVector(50, 60, 0)
        undo.Commit(False)
        undo.Undo()
        Assert.Equal(New GraphicsVector(10.5F, 20.25F, 0), c.FindObject("Box").Location)
        undo.Redo()
        Assert.Equal(New GraphicsVector(50, 60, 0), c.FindObject("Box").Location)

        ' Remove through the editor.
        lc.Editor.SelectObject(c.FindObject("Title"))
        lc.Editor.Delete()
        Assert.Null(c.FindObject("Title"))
        undo.Undo()
        Dim title = CType(c.FindObject("Title"), TextObject)
        Assert.Equal("Hello", title.Text)
        Assert.Equal(1, title.ZIndex)
        undo.Redo()
        Assert.Null(c.FindObject("Title"))
    End Sub

    <Fact>
    Public Sub DataWrittenThroughGetDataReachesTheText()
        Dim c As GraphicsComposition = CreateComposition()
        Dim data As IGraphicsData = c.GetData()
        Assert.Contains("Title.Text", data.GetNames())

        data.BeginUpdate()
        data.GetItem("Title.Text").Value = "Breaking news"
        data.EndUpdate()
        ' The update runs as tasks of the render passes, as the renderer calls them: the first
        ' pass completes the composition's update, the second hands the object its new item.
        c.RenderObjects()
        c.RenderObjects()

        Assert.Equal("Breaking news", CType(c.FindObject("Title"), TextObject).Text)
    End Sub

    ''' <summary>
    ''' Typing into a text, with keys handed on as the editor does. The arrows move the caret one
    ''' character, so it can stand between the CR and LF of a line break.
    ''' </summary>
    <Fact>
    Public Sub TypingEditsTheTextAtTheCaret()
        Using f As New D2DFactory(25, 1)
            Dim c As New GraphicsComposition(f.Device, New GraphicsSize(320, 180))
            Dim lc As GraphicsCompositionLayer = c.AddLayer().Composition
            Dim title As New TextObject(lc)
            title.Text = "ab" & vbCrLf & "cd"
            lc.Add(title, False)
            ' The first render builds the text layout that takes the keys.
            c.RenderObjects()
            title.BeginEdit(GraphicsVector2.Zero)

            ' Backspace between CR and LF removes the line break.
            For i = 1 To 3 : title.CommandPress(GraphicsCommandKey.Right) : Next
            title.KeyPress(ChrW(8))
            Assert.Equal("abcd", title.Text)

            ' A backspace that leaves the caret at 0 keeps it there.
            title.CommandPress(GraphicsCommandKey.Left)
            title.KeyPress(ChrW(8))
            title.KeyPress("X"c)
            Assert.Equal("Xbcd", title.Text)

            ' A selection longer than a text set meanwhile is replaced up to the text's end.
            title.KeyPress(ChrW(1))
            title.Text = "Hi"
            title.KeyPress("Z"c)
            Assert.Equal("Z", title.Text)
        End Using
    End Sub
End Class
