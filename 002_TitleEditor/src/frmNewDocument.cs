/*
 * Builds a fixed-size dialog whose OK and Cancel buttons set the dialog result. A caller that
 * shows it modally learns which button was pressed, then reads the chosen format from the combo.
 */
using System.Drawing;
using System.Windows.Forms;
using GraphicsEngine;

namespace TitleEditor
{
    /// <summary>
    /// Asks for a document format (new document, resize). The combo shows the translated format
    /// names; callers read it back with UIHelper.GetEnumFromCombo2.
    /// </summary>
    public class frmNewDocument : Form
    {
        /// <summary>
        /// Internal so that callers can read the chosen format back from it.
        /// </summary>
        internal ComboBox cboFormat;
        private Label lblFormat;
        private Button cmdOK;
        private Button cmdCancel;

        public frmNewDocument()
        {
            InitializeComponent();
            UIHelper.FillComboFromEnum2(cboFormat, GraphicsFormat.LANDSCAPE_HD1080, (int)GraphicsFormat.LANDSCAPE_HD1080);
        }

        private void InitializeComponent()
        {
            lblFormat = new Label();
            cboFormat = new ComboBox();
            cmdOK = new Button();
            cmdCancel = new Button();
            SuspendLayout();
            lblFormat.AutoSize = true;
            lblFormat.Location = new Point(12, 15);
            lblFormat.Text = Lang.GetText("Format", "");
            cboFormat.DropDownStyle = ComboBoxStyle.DropDownList;
            cboFormat.Location = new Point(100, 12);
            cboFormat.Size = new Size(220, 21);
            cmdOK.DialogResult = DialogResult.OK;
            cmdOK.Location = new Point(164, 50);
            cmdOK.Size = new Size(75, 23);
            cmdOK.Text = Lang.GetText("OK");
            cmdCancel.DialogResult = DialogResult.Cancel;
            cmdCancel.Location = new Point(245, 50);
            cmdCancel.Size = new Size(75, 23);
            cmdCancel.Text = Lang.GetText("Cancel");
            AcceptButton = cmdOK;
            CancelButton = cmdCancel;
            ClientSize = new Size(332, 85);
            Controls.Add(lblFormat);
            Controls.Add(cboFormat);
            Controls.Add(cmdOK);
            Controls.Add(cmdCancel);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            Text = Lang.GetText("New", "");
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
