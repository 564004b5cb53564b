Imports System.Threading
Imports D2DEngine
Imports Xunit

''' <summary>
''' The render pipeline (GraphicsInstance, renderer thread, destinations) run through the renderer
''' stand-in's factory, as the editor and the play-out plug-in use it.
''' </summary>
Public Class RendererStandInTests

    ''' <summary>
    ''' An instance on a new 320x180 document, with one rectangle named "Box" in its layer.
    ''' </summary>
    Private Shared Function CreateInstance(f As GraphicsFactory, ByRef box As RectangleObject) As GraphicsInstance
        Dim inst As GraphicsInstance = f.CreateInstance(New GraphicsDocument(320, 180))
        Dim layer As LayerObject = CType(inst.Composition.Objects(0), LayerObject)
        box = New RectangleObject(layer.Composition)
        box.Name = "Box"
        layer.Composition.Add(box, True)
        Return inst
    End Function

    <Fact>
    Public Sub InstanceRendersFramesIntoMemoryAtTheDeviceRate()
        Dim box As RectangleObject = Nothing
        Using f As New D2DFactory(20, 1), inst As GraphicsInstance = CreateInstance(f, box), d As New GraphicsMemoryDestination(f.Device)
            ' A continuous spin changes the box on every frame, so every frame is presented.
            Dim spin As New RotateContinuousTransition(inst.Composition)
            spin.Object = box.Name
            inst.Composition.GetStoryboard(GraphicsEventType.Continuous).Animations.Add(spin)
            inst.Composition.BeginStoryboard(GraphicsEventType.Continuous)

            Dim frames As Integer = 0
            Dim first As New ManualResetEventSlim(False)
            AddHandler d.FrameReady, Sub()
                                         Interlocked.Increment(frames)
                                         first.Set()
                                     End Sub
            inst.AddDestination(d)
            Assert.True(first.Wait(5000), "no frame reached the memory destination")

            Dim data As GraphicsData = d.Lock()
            Try
                Assert.NotEqual(IntPtr.Zero, data.Data)
                Assert.Equal(New GraphicsSize(320, 180), data.Size)
            Finally
                d.Unlock()
            End Try

            Interlocked.Exchange(frames, 0)
            Thread.Sleep(1000)
            inst.RemoveDestination(d)
            Assert.InRange(frames, 12, 28)
        End Using
    End Sub

    <Fact>
    Public Sub StoryboardRunsUntilTimelinesCompleted()
        Dim box As RectangleObject = Nothing
        Using f As New D2DFactory(50, 1), inst As GraphicsInstance = CreateInstance(f, box)
            Dim fade As New FadeTransition(inst.Composition)
            fade.Object = box.Name
            fade.Duration = 0.5F
            inst.Composition.GetStoryboard(GraphicsEventType.TransitionIn).Animations.Add(fade)

            Dim completed As New ManualResetEventSlim(False)
            AddHandler inst.Composition.TimelinesCompleted, Sub() completed.Set()
            Dim sw As Stopwatch = Stopwatch.StartNew()
            inst.Composition.BeginStoryboard(GraphicsEventType.TransitionIn)

            Assert.True(completed.Wait(5000), "TimelinesCompleted was not raised")
            ' 25 frames at 50 fps: the timeline runs on the renderer's clock, not at once.
            Assert.InRange(sw.ElapsedMilliseconds, 400L, 5000L)
            Assert.NotEqual(GraphicsTimelineState.Running, inst.Composition.TimelineState)
            Assert.Equal(1.0F, box.Opacity)
        End Using
    End Sub
End Class
