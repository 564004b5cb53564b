/*
 * Exercises the SelviRo player through its ISelviRo interface against a title file built once on
 * disk with the graphics engine. That file holds a 640x360 composition whose text object has a
 * fade as its intro, saved zipped to a temp path. xUnit makes a new instance per test, so each
 * test gets a player that is initialised in the constructor and released in Dispose. Each test
 * calls Load first and then queries or drives the player.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using D2DEngine;
using GraphicsEngine;
using Newtonsoft.Json.Linq;
using SelviRo;
using Xunit;

namespace SelviRo.Tests
{
    public class SelviRoTests : IDisposable
    {
        // A 640x360 title saved as the editor saves it: one layer holding the text object "Title"
        // (data item "Title.Text") with a short fade as its intro.
        static readonly string Title = MakeTitle();

        /// <summary>
        /// Builds the composition and adds a 0.4 s fade aimed at the object named Title to the
        /// TransitionIn storyboard. It saves the result zipped, and all tests share the returned
        /// path because the static field is built once.
        /// </summary>
        static string MakeTitle()
        {
            string path = Path.Combine(Path.GetTempPath(), "SelviRo.Tests.gtzip");
            using (var factory = new D2DFactory(25, 1))
            using (var comp = new GraphicsComposition(factory.Device, new GraphicsSize(640, 360)))
            {
                LayerObject layer = comp.AddLayer();
                var text = new TextObject(layer.Composition) { Name = "Title", Text = "Hello" };
                layer.Composition.Add(text, false);
                GraphicsStoryboard sb = comp.GetStoryboard(GraphicsEventType.TransitionIn);
                GraphicsAnimationBuilder fade = sb.Create("Fade");
                fade.Object = "Title";
                fade.Duration = 0.4F;
                sb.Animations.Add(fade);
                comp.ToZip(true).Save(path);
            }
            return path;
        }

        readonly ISelviRo m_Title = new SelviRoClass();

        public SelviRoTests()
        {
            // The constructor fails the test when Init returns false, so no test body runs on a
            // player that did not start.
            Assert.True(m_Title.Init("test", IntPtr.Zero, 25, 1));
        }

        public void Dispose()
        {
            m_Title.DeInit();
        }

        [Fact]
        public void Load_GivesSizeAndStoryboards()
        {
            Assert.True(m_Title.Load(Title));
            int w = 0, h = 0;
            Assert.True(m_Title.GetSize(ref w, ref h));
            Assert.Equal(new[] { 640, 360 }, new[] { w, h });
            // GetStoryboard answers with a JSON array of event names, and the built file has
            // animations only for TransitionIn.
            Assert.Equal("[\"TransitionIn\"]", m_Title.GetStoryboard());
        }

        [Fact]
        public void TransitionIn_ReachesStopped()
        {
            Assert.True(m_Title.Load(Title));
            Assert.True(m_Title.TransitionIn());
            // Right after TransitionIn the 0.4 s fade is still running, so the stopped flag must
            // read false. The loop then polls every 20 ms for at most five seconds.
            Assert.False(m_Title.IsTransitionStoped());
            var sw = Stopwatch.StartNew();
            while (!m_Title.IsTransitionStoped() && sw.ElapsedMilliseconds < 5000)
                Thread.Sleep(20);
            Assert.True(m_Title.IsTransitionStoped());
        }

        [Fact]
        public void SetProps_ChangesGetProps()
        {
            Assert.True(m_Title.Load(Title));
            Assert.Equal("Hello", Text(m_Title.GetProps()));
            // SetProps takes a JSON array whose entries address a data item by Name, here the text
            // object's Title.Text item.
            Assert.True(m_Title.SetProps("[{\"Name\":\"Title.Text\",\"Text\":\"World\"}]"));
            Assert.Equal("World", Text(m_Title.GetProps()));
        }

        static string Text(string props)
        {
            // Single throws unless exactly one entry is named Title.Text, so a missing or
            // duplicated item also fails the test.
            return (string)JArray.Parse(props).Single(p => (string)p["Name"] == "Title.Text")["Text"];
        }

        [Fact]
        public void Load_MissingFile_False()
        {
            // Load reports a file that does not exist by returning false, and the assertion is
            // reached without an exception.
            Assert.False(m_Title.Load(Path.Combine(Path.GetTempPath(), "no_such_title.gtzip")));
        }
    }
}
