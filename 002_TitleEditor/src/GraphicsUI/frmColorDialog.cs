/*
 * Lets the user set one colour from standard or recent swatches, four 0–255 ARGB fields or the
 * system colour dialog. Each route writes to m_Color, and the preview panel repaints from it.
 * SelectedColor writes back into the fields, and the fields write into m_Color when the user edits
 * them. Apply and OK only raise ColorApplied, and OK then closes the form. Reading SelectedColor
 * is left to the caller.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using TitleEditor;

namespace GraphicsUI
{
    /// <summary>
    /// The "more colours" dialog: standard and recent swatches, ARGB fields and the system colour
    /// dialog. Apply and OK raise ColorApplied with SelectedColor; OK then closes.
    /// </summary>
    public class frmColorDialog : Form
    {
        private UIColorGrid gStandard;
        private UIColorGrid gRecent;
        private Panel pPreview;
        private NumericUpDown[] txtARGB;
        private UIButton cmdApply;
        private Color m_Color = Color.White;
        private bool m_HasApplied;
        /// <summary>
        /// Set while SelectedColor fills the four fields, so their ValueChanged events do not
        /// rebuild m_Color.
        /// </summary>
        private bool m_Updating;

        public delegate void ColorAppliedEventHandler(object sender, EventArgs e);
        public event ColorAppliedEventHandler ColorApplied;

        public frmColorDialog()
        {
            Text = Lang.GetText("MoreColors", "");
            Font = new Font("Segoe UI", 8.25F);
            BackColor = ThemeManager.Theme.Back;
            ForeColor = Color.White;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(240, 290);

            // 48 standard colours take 4 rows (72 pixels), ending at y 84. The recent grid at y 96
            // ends before the preview at y 124 when it holds one row of up to 12.
            gStandard = new UIColorGrid { Location = new Point(12, 12), Colors = GraphicsUI.Paint.UIColorTable.StandardColors };
            // A standard colour keeps the current alpha; a recent one brings its own.
            gStandard.ColorClicked += (s, c) => SelectedColor = Color.FromArgb(m_Color.A, c);
            gRecent = new UIColorGrid { Location = new Point(12, 96) };
            gRecent.ColorClicked += (s, c) => SelectedColor = c;
            pPreview = new Panel { Location = new Point(12, 124), Size = new Size(60, 96) };
            pPreview.Paint += (s, e) => UIColorGrid.PaintSwatch(e.Graphics, new Rectangle(0, 0, pPreview.Width - 1, pPreview.Height - 1), m_Color);
            Controls.AddRange(new Control[] { gStandard, gRecent, pPreview });

            string[] labels = { Lang.GetText("Alpha", ""), "R", "G", "B" };
            txtARGB = new NumericUpDown[4];
            for (int i = 0; i < 4; i++)
            {
                Controls.Add(new Label { Text = labels[i], Location = new Point(84, 128 + i * 24), AutoSize = true });
                // Minimum stays at its default of 0, so each field covers one byte channel.
                txtARGB[i] = new NumericUpDown { Maximum = 255, Location = new Point(150, 124 + i * 24), Size = new Size(78, 20) };
                txtARGB[i].ValueChanged += txtARGB_ValueChanged;
                Controls.Add(txtARGB[i]);
            }

            var cmdSystem = new UIButton { Text = "...", Location = new Point(150, 222), Size = new Size(78, 23), BackColor = Color.DodgerBlue };
            cmdSystem.Click += cmdSystem_Click;
            Controls.Add(cmdSystem);

            var pBottom = new Panel { Dock = DockStyle.Bottom, Height = 40, BackColor = ThemeManager.Theme.Menu };
            var cmdOK = new UIButton { Text = Lang.GetText("OK", ""), Location = new Point(4, 6) };
            // Apply runs before DialogResult is set, so ColorApplied fires while the form is still
            // shown.
            cmdOK.Click += (s, e) => { Apply(); DialogResult = DialogResult.OK; };
            // Cancel closes through its DialogResult alone and never calls Apply.
            var cmdCancel = new UIButton { Text = Lang.GetText("Cancel", ""), Location = new Point(82, 6), DialogResult = DialogResult.Cancel };
            cmdApply = new UIButton { Text = Lang.GetText("Apply", ""), Location = new Point(160, 6) };
            cmdApply.Click += (s, e) => Apply();
            foreach (UIButton b in new[] { cmdOK, cmdCancel, cmdApply })
            {
                b.Size = new Size(75, 28);
                b.BackColor = pBottom.BackColor;
                pBottom.Controls.Add(b);
            }
            Controls.Add(pBottom);
            AcceptButton = cmdOK;
            CancelButton = cmdCancel;
            // Called after every button is added, because SetupForm only walks controls already on
            // the form. The button bar's (26,60,117) gives a hover colour of (39,90,176).
            ThemeManager.SetupForm(this);
            // Fills the fields from the starting white and paints the first preview.
            SelectedColor = m_Color;
        }

        public Color SelectedColor
        {
            get
            {
                return m_Color;
            }

            set
            {
                m_Color = value;
                // Each Value assignment can raise ValueChanged. Without the flag, the handler
                // would rebuild m_Color from fields that are only partly updated, such as a new
                // alpha with the old RGB.
                m_Updating = true;
                txtARGB[0].Value = value.A;
                txtARGB[1].Value = value.R;
                txtARGB[2].Value = value.G;
                txtARGB[3].Value = value.B;
                m_Updating = false;
                pPreview.Invalidate();
            }
        }

        public Color[] RecentColors
        {
            get
            {
                return gRecent.Colors;
            }

            set
            {
                gRecent.Colors = value;
            }
        }

        /// <summary>
        /// True once a colour was applied (Apply or OK), false after Cancel alone.
        /// </summary>
        public bool HasApplied
        {
            get
            {
                return m_HasApplied;
            }
        }

        /// <summary>
        /// Hides the Apply button when the caller applies colours itself.
        /// </summary>
        public bool ApplyVisible
        {
            // Only a setter. The button's visibility is not read back here.
            set
            {
                cmdApply.Visible = value;
            }
        }

        private void Apply()
        {
            // Set before the event, so a handler that reads HasApplied already sees true.
            m_HasApplied = true;
            ColorApplied?.Invoke(this, EventArgs.Empty);
        }

        private void txtARGB_ValueChanged(object sender, EventArgs e)
        {
            if (!m_Updating)
            {
                // The fields are the only input here. Any change to one of them rebuilds the whole
                // colour from all four.
                m_Color = Color.FromArgb((int)txtARGB[0].Value, (int)txtARGB[1].Value, (int)txtARGB[2].Value, (int)txtARGB[3].Value);
                pPreview.Invalidate();
            }
        }

        private void cmdSystem_Click(object sender, EventArgs e)
        {
            using (var d = new ColorDialog { Color = m_Color, FullOpen = true })
            {
                if (d.ShowDialog(this) == DialogResult.OK)
                    SelectedColor = Color.FromArgb(m_Color.A, d.Color);
            }
        }
    }
}
