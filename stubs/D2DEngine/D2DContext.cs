// Stand-in for the Direct2D renderer: the drawing context. Every drawing call stays the no-op of
// the engine's DummyContext; only render targets are made for real.
using GraphicsEngine;

namespace D2DEngine
{
    public class D2DContext : DummyContext
    {
        public D2DContext(D2DDevice dev) : base(dev)
        {
        }

        /// <summary>
        /// A render target over a new surface of the asked size, quality, alpha type and format.
        /// </summary>
        public override GraphicsRenderTarget CreateRenderTarget(GraphicsRenderTargetProperties props)
        {
            var s = m_Device.CreateSurface(GraphicsSurfaceProperties.Create(props));
            return new GraphicsRenderTarget(s, props.Quality, props.AlphaType);
        }
    }
}
