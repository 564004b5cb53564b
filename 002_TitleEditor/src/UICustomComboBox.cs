/*
 * Changes how a combo box handles a few window messages: one key message is swallowed and two
 * other messages become Click calls.
 */
namespace TitleEditor
{
    using System;
    using System.Windows.Forms;

    public class UICustomComboBox : UIComboBox
    {
        public UICustomComboBox()
        {
        }

        public override bool PreProcessMessage(ref Message msg)
        {
            // Returning true reports message 260 with Keys.Down in the low word of WParam as
            // already handled, so it is not processed further.
            if ((msg.Msg == 260) && (((int)msg.WParam & 0xFFFF) == (int)Keys.Down))
            {
                return true;
            }
            return base.PreProcessMessage(ref msg);
        }

        protected override void WndProc(ref Message m)
        {
            int msg = m.Msg;
            // Messages 0x201 and 0x203 call OnClick and return without reaching base.WndProc, so
            // the base ComboBox never sees them.
            if (msg == 0x201 || msg == 0x203)
            {
                this.OnClick(EventArgs.Empty);
                return;
            }
            base.WndProc(ref m);
        }
    }
}
