using System.Drawing;

namespace GraphicsUI.Paint
{
    /// <summary>
    /// The colours the GraphicsUI controls offer and the palette mode buttons start with.
    /// </summary>
    public static class UIColorTable
    {
        public const UIButtonPaletteMode DefaultPaletteMode = UIButtonPaletteMode.Global;

        private static Color[] m_StandardColors;

        /// <summary>
        /// 48 colours in rows of 12: greys from white to black, then 12 hues light, full and dark.
        /// </summary>
        public static Color[] StandardColors
        {
            get
            {
                if (m_StandardColors is null)
                {
                    var l = new Color[48];
                    for (int i = 0; i < 12; i++)
                    {
                        int g = 255 - i * 255 / 11;
                        l[i] = Color.FromArgb(g, g, g);
                        l[12 + i] = FromHsv(i * 30, 0.4f, 1f);
                        l[24 + i] = FromHsv(i * 30, 1f, 1f);
                        l[36 + i] = FromHsv(i * 30, 1f, 0.6f);
                    }
                    m_StandardColors = l;
                }
                return m_StandardColors;
            }
        }

        /// <summary>
        /// A lighter shade of c (each channel times 1.5, at most 255), e.g. (26,60,117) gives
        /// (39,90,176); buttons in Global mode hover and press in it.
        /// </summary>
        public static Color Highlight(Color c)
        {
            return Color.FromArgb(c.A, System.Math.Min(255, (int)System.Math.Round(c.R * 1.5)), System.Math.Min(255, (int)System.Math.Round(c.G * 1.5)), System.Math.Min(255, (int)System.Math.Round(c.B * 1.5)));
        }

        private static Color FromHsv(float h, float s, float v)
        {
            int i = (int)(h / 60) % 6;
            float f = h / 60 - (int)(h / 60);
            int p = (int)(255 * v * (1 - s));
            int q = (int)(255 * v * (1 - f * s));
            int t = (int)(255 * v * (1 - (1 - f) * s));
            int w = (int)(255 * v);
            switch (i)
            {
                case 0: return Color.FromArgb(w, t, p);
                case 1: return Color.FromArgb(q, w, p);
                case 2: return Color.FromArgb(p, w, t);
                case 3: return Color.FromArgb(p, q, w);
                case 4: return Color.FromArgb(t, p, w);
                default: return Color.FromArgb(w, p, q);
            }
        }
    }
}
