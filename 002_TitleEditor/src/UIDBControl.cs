using System.Windows.Forms;

namespace TitleEditor
{
    /// <summary>
    /// Base for custom-drawn controls, which get double-buffered painting from construction.
    /// </summary>
    public class UIDBControl : Control
    {
        public UIDBControl()
        {
            // Enable a good optimization buffer
            this.DoubleBuffered = true;

            // Enable Paint event optimization
            this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
        }
    }
}
