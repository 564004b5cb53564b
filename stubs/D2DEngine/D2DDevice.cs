// Stand-in for the Direct2D renderer: the device. It builds on the engine's own no-op DummyDevice
// and replaces what the instance, the destinations, text objects and the editor's UI need to run.
using System.Drawing;
using System.IO;
using GraphicsEngine;

namespace D2DEngine
{
    /// <summary>
    /// Surfaces hold real memory and render targets and swap chains are real objects, but nothing is
    /// drawn into them. Brushes, effects, stroke styles and the other resources stay as DummyDevice
    /// gives them (Nothing).
    /// </summary>
    public class D2DDevice : DummyDevice
    {
        private readonly D2DContext m_Context;
        private readonly D2DUserInterface m_UI = new D2DUserInterface();

        public D2DDevice(GraphicsRational fps) : base(fps)
        {
            m_Context = new D2DContext(this);
        }

        public override GraphicsContext GetContext()
        {
            return m_Context;
        }

        public override GraphicsUserInterface GetUserInterface()
        {
            return m_UI;
        }

        public override GraphicsSurface CreateSurface(GraphicsSurfaceProperties props)
        {
            return new D2DSurface(props);
        }

        public override GraphicsSwapChain CreateSwapChain(GraphicsWindow w)
        {
            return new D2DSwapChain(this, w);
        }

        /// <summary>
        /// Read through a FileStream, so that Mono's path mapping applies. A file that cannot be
        /// read throws, and the bitmap cache logs it.
        /// </summary>
        public override GraphicsBitmapResource CreateBitmap(string filename)
        {
            using (var s = File.OpenRead(filename))
            {
                return CreateBitmap(filename, s);
            }
        }

        /// <summary>
        /// Only the image's size is read; the pixels are not kept, since nothing is drawn.
        /// </summary>
        public override GraphicsBitmapResource CreateBitmap(string filename, Stream s)
        {
            using (var img = Image.FromStream(s))
            {
                return new GraphicsBitmapResource(new GraphicsSize(img.Width, img.Height), filename);
            }
        }

        /// <summary>
        /// A bitmap over a surface keeps the surface's size.
        /// </summary>
        public override GraphicsBitmapResource CreateBitmap(GraphicsSurface s)
        {
            return new GraphicsBitmapResource(s.Size, null);
        }

        public override GraphicsText CreateText(GraphicsTextProperties props)
        {
            return new D2DText(props);
        }

        public override GraphicsEffectSurface CreateEffectsSurface(GraphicsSurface s)
        {
            return new D2DEffectSurface(s);
        }
    }
}
