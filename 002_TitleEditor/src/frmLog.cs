using System.Windows.Forms;

namespace TitleEditor
{
    /// <summary>
    /// Log form that My.MyForms lists; nothing in the program shows it.
    /// </summary>
    public class frmLog : Form
    {
    }
}
