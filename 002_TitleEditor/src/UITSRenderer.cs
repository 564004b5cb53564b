/*
 * Draws tool strips with no border, and fills each button's background with the theme's light
 * color while it is checked or under the mouse, and with black otherwise.
 */
using System.Drawing;
using System.Windows.Forms;
using GraphicsUI;

namespace TitleEditor
{
    public class UITSRenderer : ToolStripProfessionalRenderer
    {
        public UITSRenderer() : base()
        {
        }

        /// <summary>
        /// Left empty so that no border is drawn.
        /// </summary>
        protected override void OnRenderToolStripBorder(ToolStripRenderEventArgs e)
        {
        }

        protected override void OnRenderButtonBackground(ToolStripItemRenderEventArgs e)
        {
            if (e.Item is not null)
            {
                // Every item drawn through here must be a ToolStripButton, or the cast throws.
                ToolStripButton tsb = (ToolStripButton)e.Item;
                Rectangle rect = new Rectangle(Point.Empty, tsb.Size);

                if (tsb.Checked | tsb.Selected)
                {
                    // A new brush is made and disposed on each paint.
                    using (SolidBrush sb = new SolidBrush(ThemeManager.Theme.Light))
                    {
                        e.Graphics.FillRectangle(sb, rect);
                    }
                }
                else
                {
                    e.Graphics.FillRectangle(Brushes.Black, rect);
                }
            }
        }
    }

}
