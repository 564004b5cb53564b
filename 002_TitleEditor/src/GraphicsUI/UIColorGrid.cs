/*
 * Lays out a colour array as a grid of clickable swatches, twelve to a row in 18-pixel cells, and
 * sizes its own height to the rows needed. A click is mapped back to a cell and reported through
 * ColorClicked.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace GraphicsUI
{
    /// <summary>
    /// Rows of colour swatches to click, used by UIColorPicker and frmColorDialog.
    /// </summary>
    internal class UIColorGrid : Control
    {
        private const int CELL = 18;
        private const int COLUMNS = 12;
        private Color[] m_Colors = new Color[0];

        public delegate void ColorClickedEventHandler(object sender, Color c);
        public event ColorClickedEventHandler ColorClicked;

        public UIColorGrid()
        {
            DoubleBuffered = true;
            // The width is fixed at 12 cells (216 pixels); the height starts at 0 until Colors is
            // set.
            Size = new Size(COLUMNS * CELL, 0);
        }

        /// <summary>
        /// The swatches, COLUMNS to a row; the height follows the number of rows.
        /// </summary>
        public Color[] Colors
        {
            get
            {
                return m_Colors;
            }

            set
            {
                m_Colors = value ?? new Color[0];
                // Rounds up to whole rows: 13 colours give (13 + 11) / 12 = 2 rows, 36 pixels; an
                // empty array gives height 0.
                Height = (m_Colors.Length + COLUMNS - 1) / COLUMNS * CELL;
                Invalidate();
            }
        }

        /// <summary>
        /// Fills a swatch over a checkerboard, so transparency shows.
        /// </summary>
        internal static void PaintSwatch(Graphics g, Rectangle r, Color c)
        {
            using (HatchBrush hb = new HatchBrush(HatchStyle.SmallCheckerBoard, Color.White, Color.LightGray))
            using (SolidBrush sb = new SolidBrush(c))
            {
                g.FillRectangle(hb, r);
                g.FillRectangle(sb, r);
                g.DrawRectangle(Pens.Gray, r);
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            // Each swatch is inset by 1 pixel and 15 pixels square, which leaves a gap between
            // neighbouring cells.
            for (int i = 0; i < m_Colors.Length; i++)
                PaintSwatch(e.Graphics, new Rectangle(i % COLUMNS * CELL + 1, i / COLUMNS * CELL + 1, CELL - 3, CELL - 3), m_Colors[i]);
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            // Example: a click at (40, 20) gives column 2 and row 1, so index 14. The column check
            // ignores clicks right of the twelfth column; the length check ignores the empty cells
            // of a short last row.
            int col = e.X / CELL;
            int i = e.Y / CELL * COLUMNS + col;
            if (col < COLUMNS && i < m_Colors.Length)
                ColorClicked?.Invoke(this, m_Colors[i]);
        }
    }
}
