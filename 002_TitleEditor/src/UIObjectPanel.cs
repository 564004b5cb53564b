/*
 * A panel that keeps its scroll position unchanged when a child control gets focus.
 */
using System.Windows.Forms;
using System.Drawing;

namespace TitleEditor
{
    public class UIObjectPanel : Panel
    {
        public UIObjectPanel()
        {

        }

        protected override Point ScrollToControl(Control activeControl)
        {
            return DisplayRectangle.Location;
        }
    }
}
