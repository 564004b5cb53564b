/*
 * Shows an object's Text property in a multiline box. On OK it writes the edited text back under
 * an undo monitor on the root composition, then closes; Cancel closes without writing anything.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using GraphicsEngine;

namespace TitleEditor
{
    /// <summary>
    /// Edits the text of a 3D text, ticker or QR code object (opened by a double click on it);
    /// OK writes the text back as one undo step.
    /// </summary>
    public class frmTextInput : Form
    {
        private GraphicsObject m_EditObject;
        private TextBox txtText;
        private Button cmdOK;
        private Button cmdCancel;

        public frmTextInput()
        {
            InitializeComponent();
        }

        public GraphicsObject EditObject
        {
            get
            {
                return m_EditObject;
            }
            // Must be set before the form is shown: this setter is what loads the box, and OK uses
            // the object it stores.
            set
            {
                m_EditObject = value;
                txtText.Text = Convert.ToString(value.GetProperty("Text").Value);
            }
        }

        private void cmdOK_Click(object sender, EventArgs e)
        {
            var root = (GraphicsComposition)m_EditObject.OwnerComposition.GetRootComposition();
            // The text is written inside the using block, so the monitor records the change as one
            // undo step named Text.
            using (new GraphicsEditorUndoMonitor(root.Undo, "Text", m_EditObject, false))
            {
                m_EditObject.GetProperty("Text").Value = txtText.Text;
            }
            Close();
        }

        private void InitializeComponent()
        {
            txtText = new TextBox();
            cmdOK = new Button();
            cmdCancel = new Button();
            SuspendLayout();
            txtText.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            txtText.Location = new Point(12, 12);
            txtText.Multiline = true;
            txtText.ScrollBars = ScrollBars.Vertical;
            txtText.Size = new Size(360, 110);
            cmdOK.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            cmdOK.Location = new Point(216, 130);
            cmdOK.Size = new Size(75, 23);
            cmdOK.Text = Lang.GetText("OK");
            cmdOK.Click += cmdOK_Click;
            cmdCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            cmdCancel.Location = new Point(297, 130);
            cmdCancel.Size = new Size(75, 23);
            cmdCancel.Text = Lang.GetText("Cancel");
            cmdCancel.Click += (s, e) => Close();
            CancelButton = cmdCancel;
            ClientSize = new Size(384, 165);
            Controls.Add(txtText);
            Controls.Add(cmdOK);
            Controls.Add(cmdCancel);
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            Text = Lang.GetText("Text", "");
            TopMost = true;
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
