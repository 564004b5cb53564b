// Stand-in for the Direct2D renderer: a surface held in memory as 32-bit premultiplied BGRA.
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;
using GraphicsEngine;

namespace D2DEngine
{
    /// <summary>
    /// The pixel buffer is allocated at the asked size and zeroed (transparent); nothing draws into
    /// it. Lock returns the buffer, Stride is four bytes a pixel, ToStream writes a PNG.
    /// </summary>
    public class D2DSurface : DummySurface
    {
        private GCHandle m_Pixels;

        public D2DSurface(GraphicsSurfaceProperties props) : base(props)
        {
            var sz = props.Size;
            if (sz.Width > 0 && sz.Height > 0)
            {
                m_Stride = sz.Width * 4;
                m_Pixels = GCHandle.Alloc(new byte[m_Stride * sz.Height], GCHandleType.Pinned);
                m_Handle = m_Pixels.AddrOfPinnedObject();
            }
        }

        public override IntPtr Lock()
        {
            return m_Handle;
        }

        public override void ToStream(Stream s)
        {
            if (m_Handle == IntPtr.Zero)
                return;
            using (var bmp = new Bitmap(Size.Width, Size.Height, m_Stride, PixelFormat.Format32bppPArgb, m_Handle))
            {
                bmp.Save(s, ImageFormat.Png);
            }
        }

        protected override void DisposeInternal()
        {
            if (m_Pixels.IsAllocated)
            {
                m_Pixels.Free();
                m_Handle = IntPtr.Zero;
            }
            base.DisposeInternal();
        }
    }
}
