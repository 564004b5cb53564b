// Stand-in for the Direct2D renderer: the effect-graph input over an object's surface. No effect is
// applied, so its rectangle is the surface's own.
using GraphicsEngine;

namespace D2DEngine
{
    public class D2DEffectSurface : GraphicsEffectSurface
    {
        private readonly GraphicsSurface m_Surface;

        public D2DEffectSurface(GraphicsSurface s)
        {
            m_Surface = s;
        }

        public override GraphicsRectangleF GetRectangle()
        {
            return new GraphicsRectangleF(0, 0, m_Surface.Size.Width, m_Surface.Size.Height);
        }
    }
}
