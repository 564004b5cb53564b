// Stand-in for the Direct2D renderer: a swap chain over a GraphicsWindow. Its render target
// follows the window's client size; Present shows nothing.
using GraphicsEngine;

namespace D2DEngine
{
    public class D2DSwapChain : GraphicsSwapChain
    {
        private GraphicsRenderTarget m_Target;

        public D2DSwapChain(D2DDevice dev, GraphicsWindow w) : base(dev, w)
        {
            CreateTarget();
        }

        private void CreateTarget()
        {
            var old = m_Target;
            m_Target = new GraphicsRenderTarget(m_Device.CreateSurface(GraphicsSurfaceProperties.Create(m_Size, GraphicsSurfaceType.RenderTarget, GraphicsPixelFormat.BGRA)), m_Device.Quality, GraphicsAlphaType.Premultiplied);
            old?.Dispose();
        }

        protected override void OnSizeChanged()
        {
            CreateTarget();
            base.OnSizeChanged();
        }

        public override GraphicsRenderTarget GetRenderTarget()
        {
            return m_Target;
        }

        public override void Present()
        {
        }

        protected override void DisposeInternal()
        {
            m_Target?.Dispose();
            m_Target = null;
            base.DisposeInternal();
        }
    }
}
