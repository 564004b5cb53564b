using System.Windows.Forms;

namespace TitleEditor
{
    /// <summary>
    /// Start-up form that My.MyForms lists; nothing in the program shows it.
    /// </summary>
    public class frmSplash : Form
    {
    }
}
