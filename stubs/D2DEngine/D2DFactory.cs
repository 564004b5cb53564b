// Stand-in for the Direct2D renderer: the factory that hosts the engine on the stand-in device.
using GraphicsEngine;

namespace D2DEngine
{
    /// <summary>
    /// A GraphicsFactory whose device gives real surfaces, render targets and swap chains but draws
    /// nothing. The frame rate comes from the caller, as numerator/denominator frames per second.
    /// </summary>
    public class D2DFactory : GraphicsFactory
    {
        public D2DFactory(GraphicsRational fps) : base(fps)
        {
        }

        public D2DFactory(int fpsNum, int fpsDen) : this(new GraphicsRational(fpsNum, fpsDen))
        {
        }

        /// <summary>
        /// Runs inside the base constructor, after m_FPS is set.
        /// </summary>
        public override GraphicsDevice CreateDevice()
        {
            return new D2DDevice(m_FPS);
        }
    }
}
