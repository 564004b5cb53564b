// Stand-in for the Direct2D renderer: the GDI+ helpers the editor calls (colour conversion and
// copying a surface's pixels into a bitmap).
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
using GraphicsEngine;

namespace D2DEngine
{
    public static class GDIHelper
    {
        /// <summary>
        /// Each 0..1 channel becomes 0..255, rounded and clamped.
        /// </summary>
        public static Color ToColor(ColorF c)
        {
            return Color.FromArgb(ToByte(c.A), ToByte(c.R), ToByte(c.G), ToByte(c.B));
        }

        public static ColorF FromColor(Color c)
        {
            return new ColorF(c.R / 255f, c.G / 255f, c.B / 255f, c.A / 255f);
        }

        private static int ToByte(float v)
        {
            return Math.Max(0, Math.Min(255, (int)Math.Round(v * 255f)));
        }

        /// <summary>
        /// Copies the surface's premultiplied BGRA pixels into the bitmap with their top-left corner
        /// at location, clipped to the bitmap. A surface without memory copies nothing.
        /// </summary>
        public static void ToBitmap(GraphicsSurface surface, Bitmap bitmap, Point location)
        {
            var area = Rectangle.Intersect(new Rectangle(location.X, location.Y, surface.Size.Width, surface.Size.Height), new Rectangle(Point.Empty, bitmap.Size));
            IntPtr src = surface.Lock();
            try
            {
                if (src == IntPtr.Zero || area.Width <= 0 || area.Height <= 0)
                    return;
                var data = bitmap.LockBits(area, ImageLockMode.WriteOnly, PixelFormat.Format32bppPArgb);
                try
                {
                    var row = new byte[area.Width * 4];
                    for (int y = 0; y < area.Height; y++)
                    {
                        long offset = (long)(area.Y - location.Y + y) * surface.Stride + (area.X - location.X) * 4;
                        Marshal.Copy(new IntPtr(src.ToInt64() + offset), row, 0, row.Length);
                        Marshal.Copy(row, 0, new IntPtr(data.Scan0.ToInt64() + (long)y * data.Stride), row.Length);
                    }
                }
                finally
                {
                    bitmap.UnlockBits(data);
                }
            }
            finally
            {
                surface.Unlock();
            }
        }
    }
}
