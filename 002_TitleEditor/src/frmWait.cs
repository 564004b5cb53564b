using System.Windows.Forms;

namespace TitleEditor
{
    /// <summary>
    /// Wait form that My.MyForms lists; nothing in the program shows it.
    /// </summary>
    public class frmWait : Form
    {
    }
}
