using System.Drawing;
using System.Windows.Forms;
using GraphicsUI;

namespace TitleEditor
{
    /// <summary>
    /// UI helper class for header controls.
    /// </summary>
    public class UIHeader : Label
    {

        /// <summary>
        /// A header constructor.
        /// </summary>
        public UIHeader()
        {
            // Uses the shared theme menu colour so headers match the menus; with AutoSize off the
            // label keeps the size set in the designer.
            BackColor = UITheme.MenuColor;
            ForeColor = Color.White;
            Font = new Font(Font, FontStyle.Bold);
            AutoSize = false;
            TextAlign = ContentAlignment.MiddleCenter;
        }

    }
}
