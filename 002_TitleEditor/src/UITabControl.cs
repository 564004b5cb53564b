/*
 * Draws a tab strip across the top m_TabHeight pixels, with a File button at the left and one tab
 * per child control to its right, and shows the selected child below the strip while hiding the
 * rest. Tab rectangles are not stored: OnPaint and GetTab both walk Controls in order from
 * FILE_OFFSET, each tab as wide as its text plus 24 and the next starting TAB_SPACING pixels
 * later. Hit testing therefore matches drawing only while both walks stay alike. A click on a tab
 * sets Selected; a click on the File button opens FileMenu beneath it.
 */
using System;
using System.Linq;
using System.Drawing;
using System.Windows.Forms;
using GraphicsUI;

namespace TitleEditor
{
    public class UITabControl : Control
    {
        const int TEXT_PADDING = 12;
        const int TAB_OFFSET = 4;
        const int TAB_SPACING = 2;

        /// <summary>
        /// The tab strip starts FILE_OFFSET pixels in, leaving room for the File button placed by
        /// GetFileRectangle.
        /// </summary>
        const int FILE_OFFSET = 60;
        const int FILE_PADDING_X = 10;
        const int FILE_PADDING_Y = 5;

        Control m_Selected;
        ContextMenuStrip m_FileMenu;
        /// <summary>
        /// Height of the strip in pixels; the selected child is placed below it.
        /// </summary>
        int m_TabHeight = 30;

        public UITabControl():
            base()
        {
            
        }

        public ContextMenuStrip FileMenu
        {
            get { return m_FileMenu; }
            set { m_FileMenu = value; }
        }

        public Control Selected
        {
            get { return m_Selected; }
            set
            {
                // Assigning the current value does nothing; a new value, null included, lays out
                // the children again and repaints the strip.
                if (value != m_Selected)
                {
                    m_Selected = value;
                    UpdateSelected();
                    Invalidate();
                }
            }
        }

        private void UpdateSelected()
        {
            // Only the selected child stays visible; with no selection every child is hidden.
            foreach (Control c in this.Controls)
            {
                if (c == m_Selected)
                {
                    if (c.Visible == false)
                        c.Visible = true;
                   
                    //The selected window should be placed under the tabs.
                    Rectangle r = this.ClientRectangle;
                    // With the default tab height, a 400×300 client area gives the selected child
                    // bounds (0, 30, 400, 270).
                    r.Y += m_TabHeight;
                    r.Height -= m_TabHeight;

                    if(c.ClientRectangle != r)
                        c.SetBounds(r.X, r.Y, r.Width, r.Height);

                   
                }
                else
                {
                    if(c.Visible == true)
                        c.Visible = false;
                }

            }
        }

        private Rectangle GetFileRectangle()
        {
            Rectangle r = this.ClientRectangle;
            // With the client origin at 0,0 this yields (10, 5, 40, 20); the height is m_TabHeight
            // minus FILE_PADDING_X.
            return new Rectangle(r.X + FILE_PADDING_X, r.Y + FILE_PADDING_Y, FILE_OFFSET - FILE_PADDING_X * 2, m_TabHeight - FILE_PADDING_X);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);

            int x = FILE_OFFSET;

            //Draw the menu background
            Rectangle r = ClientRectangle;
            r.Height = m_TabHeight;

            using (SolidBrush b = new SolidBrush(UITheme.BackColor))
            {
                e.Graphics.FillRectangle(b, r);

                Rectangle rFile = GetFileRectangle();
                using (SolidBrush bMenu = new SolidBrush(UITheme.MenuColor))
                {
                    e.Graphics.FillRectangle(bMenu, rFile);

                    using (Font f = new Font(this.Font, FontStyle.Bold))
                    {
                        TextRenderer.DrawText(e.Graphics, "File", f, rFile, Color.White);
                    }
                }

                //draw each of our controls
                for (int i = 0; i < this.Controls.Count; i++)
                {
                    Control c = this.Controls[i];
                    Rectangle ct = this.GetTabRectangle(c, x);

                    //Draw selected and non selected
                    TextFormatFlags F = TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter;
                    // The selected tab is filled white with black text; the others draw white text
                    // straight on the theme background.
                    if (c == m_Selected)
                    {
                        e.Graphics.FillRectangle(Brushes.White, ct);
                        TextRenderer.DrawText(e.Graphics, c.Text, this.Font, ct, Color.Black, F);
                    }
                    else
                    {
                        TextRenderer.DrawText(e.Graphics, c.Text, this.Font, ct, Color.White, F);
                    }


                    // The next tab begins TAB_SPACING pixels after this one, the same step GetTab
                    // uses.
                    x = ct.Right + TAB_SPACING;

                }
            }
        }

        /// <summary>
        /// Walks Controls in the same order and from the same start as OnPaint, so the hit test
        /// matches what was drawn; returns null when the point is on no tab.
        /// </summary>
        private Control GetTab(Point p)
        {
            //Get the control at point
            int x = FILE_OFFSET;

            for (int i = 0; i < Controls.Count; i++)
            {
                Control c = Controls[i];
                Rectangle ct = GetTabRectangle(c, x);
                if (ct.Contains(p))
                {
                    return c;
                }
                x = ct.Right + TAB_SPACING;
            }
            return null;
        }

        private Rectangle GetTabRectangle(Control c, int x)
        {
            Rectangle r = this.ClientRectangle;
            Size sz = TextRenderer.MeasureText(c.Text, this.Font);
            // A caption measuring 50 pixels at x 60 gives a tab from 60 to 134, so the next tab
            // starts at 136.
            Rectangle ct = new Rectangle(r.X + x, r.Y, sz.Width + 24, m_TabHeight);

            return ct;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            // Tabs are tested before the File button; a click on neither does nothing.
            Control c = GetTab(e.Location);
            if (c != null)
            {
                this.Selected = c;
            }
            else
            {
                Rectangle rFile = GetFileRectangle();
                if (rFile.Contains(e.Location))
                {
                    if (m_FileMenu != null)
                    {
                        Point p;
                        // The menu opens at the button's lower-left corner, converted to screen
                        // coordinates.
                        p = PointToScreen(rFile.Location);
                        p.Y += rFile.Height;
                        m_FileMenu.Show(p);
                    }
                }
            }
        }
    }
}
