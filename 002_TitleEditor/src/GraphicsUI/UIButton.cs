using System;
using System.Drawing;
using System.Windows.Forms;

namespace GraphicsUI
{
    /// <summary>
    /// How a UIButton takes its colours. ThemeManager.PaletteModes and
    /// GraphicsUI.Paint.UIColorTable.DefaultPaletteMode name values of this same type.
    /// </summary>
    public enum UIButtonPaletteMode
    {
        // Keeps the FlatAppearance colours set on the button.
        InheritFlatStyle,
        // Derives the hover and pressed colours from the button's BackColor (see ThemeManager).
        Global
    }

    /// <summary>
    /// Button with a palette mode and an optional second, smaller text.
    /// </summary>
    public class UIButton : Button
    {
        private string m_ExtraText;

        public UIButton()
        {
            PaletteMode = GraphicsUI.Paint.UIColorTable.DefaultPaletteMode;
        }

        public UIButtonPaletteMode PaletteMode { get; set; }

        /// <summary>
        /// Drawn small in the lower right corner; null or empty draws nothing.
        /// </summary>
        public string ExtraText
        {
            get
            {
                return m_ExtraText;
            }

            set
            {
                m_ExtraText = value;
                Invalidate();
            }
        }

        protected override void OnPaint(PaintEventArgs pevent)
        {
            base.OnPaint(pevent);
            if (!string.IsNullOrEmpty(m_ExtraText))
            {
                using (Font f = new Font(Font.FontFamily, Font.Size * 0.8f))
                {
                    TextRenderer.DrawText(pevent.Graphics, m_ExtraText, f, ClientRectangle, ForeColor, TextFormatFlags.Right | TextFormatFlags.Bottom);
                }
            }
        }
    }
}
