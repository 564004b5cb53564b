Imports System.Globalization
Imports System.Threading
Imports Xunit

''' <summary>
''' The rules the document jobs rest on: how vectors and enums are written as text and read back,
''' and how formats map to sizes.
''' </summary>
Public Class EngineRuleTests

    ''' <summary>
    ''' Values are written as document text with the engine's writer and read back with its
    ''' reader for the declared type, under a culture whose decimal separator is a comma.
    ''' </summary>
    <Fact>
    Public Sub VectorTextIsInvariantAndReadsBack()
        Dim saved As CultureInfo = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            Dim v As New GraphicsVector(1.5F, -2.25F, 1000)
            Assert.Equal("1.5,-2.25,1000", GraphicsXML.ObjectToString(v))
            Assert.Equal(v, GraphicsXML.CreateFromString(GetType(GraphicsVector), "1.5,-2.25,1000"))
            Dim v2 As New GraphicsVector2(0.5F, 12)
            Assert.Equal("0.5,12", GraphicsXML.ObjectToString(v2))
            Assert.Equal(v2, GraphicsXML.CreateFromString(GetType(GraphicsVector2), "0.5,12"))

            ' Untyped values: three numbers are a vector, a single number stays a Single.
            Assert.Equal(v, GraphicsXML.CreateFromString(GetType(Object), "1.5,-2.25,1000"))
            Assert.Equal(1.5F, GraphicsXML.CreateFromString(GetType(Object), "1.5"))
            Assert.Equal("1,x,3", GraphicsXML.CreateFromString(GetType(Object), "1,x,3"))
        Finally
            Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub

    ''' <summary>
    ''' Animations of single components ("Location.X", "Location.Y") share one vector: each
    ''' changes only its own component, and one that ends leaves the saved value as it was.
    ''' </summary>
    <Fact>
    Public Sub VectorComponentAnimationsKeepEachOther()
        Using f As New DummyFactory()
            Dim c As New GraphicsComposition(f.Device, New GraphicsSize(1280, 720))
            Dim lc As GraphicsCompositionLayer = c.AddLayer().Composition
            Dim box As New RectangleObject(lc)
            box.Name = "Box"
            box.Location = New GraphicsVector(10, 20, 0)
            lc.Add(box, False)
            Dim ax As New GraphicsAnimation(c) With {.Object = "Box", .Property = "Location.X", .From = 0.0F, .To = 100.0F, .StopPosition = 1}
            Dim ay As New GraphicsAnimation(c) With {.Object = "Box", .Property = "Location.Y", .From = 0.0F, .To = 50.0F, .StopPosition = 2}

            ax.Render(Nothing, 0.5F)
            ay.Render(Nothing, 0.5F)
            Assert.Equal(New GraphicsVector(50, 12.5F, 0), box.Location)
            ax.Render(Nothing, 1.5F)
            ay.Render(Nothing, 1.5F)
            Assert.Equal(37.5F, box.Location.Y)
            Assert.Equal(New GraphicsVector(10, 20, 0), box.GetProperty("Location").StaticValue)
        End Using
    End Sub

    ''' <summary>
    ''' Enum values are saved by name and compared as text, so no two names may share a value.
    ''' </summary>
    <Fact>
    Public Sub EveryEngineEnumNameReadsBackAsItself()
        For Each t In GetType(GraphicsVector).Assembly.GetExportedTypes().Where(Function(x) x.IsEnum)
            For Each name In [Enum].GetNames(t)
                Assert.Equal(name, [Enum].Parse(t, name).ToString())
            Next
        Next
    End Sub

    <Fact>
    Public Sub EventItemsListPagesInOrder()
        Using f As New DummyFactory()
            Dim c As New GraphicsComposition(f.Device, New GraphicsSize(1280, 720))
            Dim names = c.GetEventItems().Select(Function(i) i.EventType.ToString()).ToArray()
            Assert.Equal({"None", "TransitionIn", "TransitionOut", "Page1", "Page2", "Page3", "Page4", "Page5",
                          "Page6", "Page7", "Page8", "Page9", "Page10", "Continuous", "DataChangeIn", "DataChangeOut"}, names)
        End Using
    End Sub

    <Theory>
    <InlineData(GraphicsFormat.LANDSCAPE_HD720, 1280, 720)>
    <InlineData(GraphicsFormat.LANDSCAPE_HD1080, 1920, 1080)>
    <InlineData(GraphicsFormat.LANDSCAPE_UHD2160, 3840, 2160)>
    <InlineData(GraphicsFormat.PORTRAIT_HD1280, 720, 1280)>
    <InlineData(GraphicsFormat.PORTRAIT_HD1920, 1080, 1920)>
    Public Sub FormatAndSizeMapBothWays(fmt As GraphicsFormat, w As Integer, h As Integer)
        Assert.Equal(New GraphicsSize(w, h), GraphicsHelper.GetSizeFromFormat(fmt))
        Assert.Equal(fmt, New GraphicsDocument(w, h).Format)
    End Sub

    <Fact>
    Public Sub ScreenFormatAndUnknownSizesFallBackTo720()
        Assert.Equal(New GraphicsSize(1280, 720), GraphicsHelper.GetSizeFromFormat(GraphicsFormat.Screen))
        Assert.Equal(GraphicsFormat.LANDSCAPE_HD720, New GraphicsDocument(800, 600).Format)
    End Sub
End Class
