/*
 * Wraps a freshly created plain ComboBox in a C1 ribbon control host.
 */
using System.Windows.Forms;

namespace TitleEditor
{
    public class UIComboControlHost : C1.Win.C1Ribbon.RibbonControlHost
    {
        public UIComboControlHost() : base(new ComboBox())
        {
        }
    }
}
