/*
 * Derives from ComboBox without changing any behaviour; UICustomComboBox builds on it.
 */
using System.Windows.Forms;

namespace TitleEditor
{
    public class UIComboBox : ComboBox
    {
        public UIComboBox()
        {
        }
    }
}
