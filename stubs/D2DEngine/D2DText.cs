// Stand-in for the Direct2D renderer: a text layout that measures its text with GDI+ so that text
// objects can size themselves. It is never drawn.
using System.Drawing;
using GraphicsEngine;

namespace D2DEngine
{
    public class D2DText : GraphicsText
    {
        public D2DText(GraphicsTextProperties props) : base(props)
        {
        }

        /// <summary>
        /// Width and height of the text in pixels. It wraps at the box width unless wrapping is off
        /// or the width follows the text.
        /// </summary>
        public override GraphicsVector2 GetDimensions()
        {
            var p = m_Properties;
            bool wrap = p.WordWrapping == GraphicsWordWrapping.Wrap && p.Width > 0
                && p.AutoSize != GraphicsAutoSize.Width && p.AutoSize != GraphicsAutoSize.WidthAndHeight;
            var style = p.FontStyle == GraphicsFontStyle.Normal ? FontStyle.Regular : FontStyle.Italic;
            using (var bmp = new Bitmap(1, 1))
            using (var g = Graphics.FromImage(bmp))
            using (var f = new Font(string.IsNullOrEmpty(p.FontFamily) ? FontFamily.GenericSansSerif.Name : p.FontFamily, p.FontSize > 0 ? p.FontSize : 1, style, GraphicsUnit.Pixel))
            {
                SizeF sz = wrap ? g.MeasureString(Text, f, (int)p.Width, StringFormat.GenericTypographic)
                                : g.MeasureString(Text, f, PointF.Empty, StringFormat.GenericTypographic);
                return new GraphicsVector2(sz.Width, sz.Height);
            }
        }
    }
}
