/*
 * Lets other controls forward mouse-wheel events into the scroll bar's protected wheel handling.
 */
using System.Windows.Forms;

namespace TitleEditor
{
    public class UIVScrollBar : VScrollBar
    {
        public UIVScrollBar() : base()
        {
        }

        public void SendMouseWheel(MouseEventArgs e)
        {
            base.OnMouseWheel(e);
        }
    }
}
