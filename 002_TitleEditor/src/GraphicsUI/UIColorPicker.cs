/*
 * Shows the current colour as a swatch and, on click, builds a drop-down holding a grid of
 * standard colours, a grid of recent colours and a button that opens frmColorDialog. A swatch
 * click or a dialog apply both go through Pick, which stores the colour, repaints and raises
 * ColorChanged. Setting RecentColors only changes what the next drop-down shows.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using TitleEditor;

namespace GraphicsUI
{
    /// <summary>
    /// Shows a colour; a click drops down the standard and recent colours to pick from and a
    /// button for frmColorDialog. Only a pick raises ColorChanged, setting Color does not.
    /// </summary>
    public class UIColorPicker : Control
    {
        private Color m_Color = Color.White;
        private Color[] m_RecentColors;
        private bool m_ApplyVisible = true;

        public delegate void ColorChangedEventHandler(object sender, EventArgs e);
        public event ColorChangedEventHandler ColorChanged;

        public UIColorPicker()
        {
            DoubleBuffered = true;
            Cursor = Cursors.Hand;
        }

        public Color Color
        {
            get
            {
                return m_Color;
            }

            set
            {
                m_Color = value;
                Invalidate();
            }
        }

        public Color[] RecentColors
        {
            get
            {
                return m_RecentColors;
            }

            set
            {
                m_RecentColors = value;
            }
        }

        /// <summary>
        /// Whether frmColorDialog, opened from the drop-down, offers its Apply button; each apply
        /// there picks the colour here.
        /// </summary>
        public bool ApplyVisible
        {
            get
            {
                return m_ApplyVisible;
            }

            set
            {
                m_ApplyVisible = value;
            }
        }

        /// <summary>
        /// Every user choice ends here, so ColorChanged fires once for each pick.
        /// </summary>
        private void Pick(Color c)
        {
            m_Color = c;
            Invalidate();
            ColorChanged?.Invoke(this, EventArgs.Empty);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            UIColorGrid.PaintSwatch(e.Graphics, new Rectangle(0, 0, Width - 1, Height - 1), m_Color);
        }

        protected override void OnClick(EventArgs e)
        {
            base.OnClick(e);
            // The drop-down is rebuilt on each click, so it shows the RecentColors of that moment.
            var dd = new ToolStripDropDown();
            var p = new Panel { BackColor = ThemeManager.Theme.Back };
            int y = 4;
            // A null m_RecentColors becomes an empty grid of height 0, so only the 4-pixel gap is
            // added for it.
            foreach (Color[] colors in new[] { GraphicsUI.Paint.UIColorTable.StandardColors, m_RecentColors })
            {
                var g = new UIColorGrid { Colors = colors, Location = new Point(4, y) };
                g.ColorClicked += (s, c) =>
                {
                    // Closes the drop-down first, so a ColorChanged handler does not run while it
                    // is still open.
                    dd.Close();
                    Pick(c);
                };
                p.Controls.Add(g);
                y += g.Height + 4;
            }

            var cmdMore = new UIButton { Text = Lang.GetText("MoreColors", ""), Bounds = new Rectangle(4, y, 216, 23), BackColor = ThemeManager.Theme.Menu, ForeColor = Color.White };
            cmdMore.Click += (s, ev) =>
            {
                dd.Close();
                ShowColorDialog();
            };
            p.Controls.Add(cmdMore);
            // The width is 4 + 216 (grid or button) + 4. The height is the button's 23 pixels plus
            // a 4-pixel margin below it.
            p.Size = new Size(224, y + 27);
            // Runs after cmdMore is added, so the button gets its flat hover colours.
            ThemeManager.SetupControls(p.Controls);
            dd.Items.Add(new ToolStripControlHost(p));
            // Disposed with the picker: the modal loop of the dialog it sits on still holds it once closed.
            Disposed += (s, ev) => dd.Dispose();
            dd.Show(this, new Point(0, Height));
        }

        private void ShowColorDialog()
        {
            using (var f = new frmColorDialog())
            {
                f.SelectedColor = m_Color;
                f.RecentColors = m_RecentColors;
                f.ApplyVisible = m_ApplyVisible;
                // Apply and OK can each pick a colour, so one dialog may raise ColorChanged
                // several times. Cancel picks nothing.
                f.ColorApplied += (s, e) => Pick(f.SelectedColor);
                f.ShowDialog(FindForm());
            }
        }
    }
}
