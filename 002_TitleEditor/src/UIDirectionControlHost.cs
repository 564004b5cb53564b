/*
 * Hosts a new UIDirection picker inside a C1 ribbon control host.
 */
using System.Windows.Forms;

namespace TitleEditor
{
    public class UIDirectionControlHost : C1.Win.C1Ribbon.RibbonControlHost
    {
        public UIDirectionControlHost() : base(new UIDirection())
        {
        }
    }
}
