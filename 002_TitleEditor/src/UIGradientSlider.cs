/*
 * Shows gradient stops as small colored boxes on a horizontal track and lets the user select stops
 * and drag them with the mouse. The stops live in one list whose first and last entries act as
 * fixed end stops: they can be selected but are never dragged or removed. Mouse down picks the
 * stop under the cursor, mouse move shifts the dragged stop by the pixel change scaled to a 0..1
 * position, and mouse up ends the drag. Selection changes raise SelectedItemChanged, and drag
 * moves raise ItemChanged.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace TitleEditor
{
    public class UIGradientEventArgs : EventArgs
    {
        public readonly UIGradientItem Item;
        public UIGradientEventArgs(UIGradientItem itm)
        {
            Item = itm;
        }
    }

    public class UIGradientItem
    {
        public float Position;
        public Color Color;

        public UIGradientItem(float p, Color c)
        {
            // The constructor clamps the position to the 0..1 range, so 1.5 becomes 1.0 and -0.2
            // becomes 0.0.
            if (p < 0) p = 0.0f;
            if (p > 1) p = 1.0f;

            Position = p;
            Color = c;
        }
    }

    public class UIGradientSlider : Control
    {
        /// <summary>
        /// List order is the drawing order, not sorted by position; index 0 and the last index hold
        /// the end stops.
        /// </summary>
        private List<UIGradientItem> m_Ranges;

        public delegate void ItemChangedEventHandler(object sender, UIGradientEventArgs e);
        public event ItemChangedEventHandler ItemChanged;
        public delegate void SelectedItemChangedEventHandler(object sender, EventArgs e);
        public event SelectedItemChangedEventHandler SelectedItemChanged;

        private const int RANGE_WIDTH = 8;
        /// <summary>
        /// m_Drag is null when no drag is active, and m_DragLast holds the previous mouse location
        /// so each move applies only the change since the last event.
        /// </summary>
        private UIGradientItem m_Drag = null;
        private Point m_DragLast = Point.Empty;
        private UIGradientItem m_Selected = null;

        protected void OnSelectedItemChanged()
        {
            if (SelectedItemChanged != null) SelectedItemChanged(this, EventArgs.Empty);
        }

        protected void OnItemChanged(UIGradientItem i)
        {
            if (ItemChanged != null) ItemChanged(this, new UIGradientEventArgs(i));
        }

        public UIGradientSlider()
        {
            m_Ranges = new List<UIGradientItem>();
            m_Ranges.Add(new UIGradientItem(0.0f, Color.White));
            m_Ranges.Add(new UIGradientItem(1.0f, Color.Black));

            // Selecting the first stop here means SelectedItem is set before any mouse input.
            m_Selected = m_Ranges[0];
        }

        public void Add(UIGradientItem i)
        {
            // Inserting at index 1 leaves the first and last entries in place, so IsFirstOrLast
            // still finds the end stops.
            m_Ranges.Insert(1, i);

            m_Selected = i;
            OnSelectedItemChanged();
            Invalidate();
        }

        public UIGradientItem SelectedItem
        {
            get
            {
                return m_Selected;
            }
        }

        public bool IsFirstOrLast(UIGradientItem i)
        {
            return i == m_Ranges[0] || i == m_Ranges[m_Ranges.Count - 1];
        }

        public void Remove(UIGradientItem i)
        {
            if (IsFirstOrLast(i) == false)
            {
                m_Ranges.Remove(i);
                if (m_Selected == i)
                {
                    // When the removed stop was selected, the selection falls back to the first
                    // stop.
                    m_Selected = m_Ranges[0];
                    OnSelectedItemChanged();
                }
                Invalidate();
            }
        }

        public UIGradientItem[] Items
        {
            get
            {
                return m_Ranges.ToArray();
            }
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (m_Drag == null)
            {
                // The loop does not stop at the first hit, so when boxes overlap, the last
                // matching stop in the list ends up selected.
                for (int l = 0; l <= m_Ranges.Count - 1; l++)
                {
                    UIGradientItem i = m_Ranges[l];

                    if (GetItemRectangle(i).Contains(e.Location))
                    {
                        if (IsFirstOrLast(i) == false)
                        {
                            m_Drag = i;
                            m_DragLast = e.Location;
                        }

                        m_Selected = i;
                        OnSelectedItemChanged();
                        Invalidate();
                    }
                }
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            if (m_Drag != null)
            {
                int delta = e.X - m_DragLast.X;
                m_DragLast = e.Location;

                if (delta != 0)
                {
                    Rectangle r = GetDragRectangle();
                    // The pixel change becomes a fraction of the track width: with a 188 px track,
                    // a 47 px move adds 0.25, and the sum is then clamped to 0..1.
                    float point = (float)(delta * (1.0 / (double)r.Width));

                    point = m_Drag.Position + point;
                    if (point > 1.0f) point = 1.0f;
                    if (point < 0.0f) point = 0.0f;
                    m_Drag.Position = point;

                    Invalidate();
                    OnItemChanged(m_Drag);
                }
            }
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            m_Drag = null;
        }

        private Rectangle GetDragRectangle()
        {
            Rectangle r = ClientRectangle;

            // The track starts 2 px in and is 12 px narrower than the client area, so a stop at
            // position 1 still fits its 8 px box. With a 200 px client, a stop at position 1 is
            // drawn at x 190 to 198.
            r.X += RANGE_WIDTH / 4;
            r.Width -= (RANGE_WIDTH + (RANGE_WIDTH / 2));

            return r;
        }

        private Rectangle GetItemRectangle(UIGradientItem i)
        {
            Rectangle r = GetDragRectangle();

            float point = i.Position * r.Width;
            // The box's left edge is the rounded track x plus position times track width, with a
            // fixed top of 2 and a height 5 px less than the track.
            return new Rectangle((int)Math.Round(r.X + point), 2, RANGE_WIDTH, r.Height - 5);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Rectangle r = GetDragRectangle();
            // The track is drawn as a 2 px line near the vertical middle.
            r.Y = (int)Math.Round(r.Bottom - ((double)r.Height / 2.0) - 1.0);
            r.Height = 2;
            e.Graphics.FillRectangle(Brushes.DarkGray, r);

            // End stops are drawn first so inner stops paint over them where they overlap.
            DrawItem(e, m_Ranges[0]);
            DrawItem(e, m_Ranges[m_Ranges.Count - 1]);

            for (int l = 1; l <= m_Ranges.Count - 2; l++)
                DrawItem(e, m_Ranges[l]);
        }

        private void DrawItem(PaintEventArgs e, UIGradientItem i)
        {
            Rectangle r = GetItemRectangle(i);

            using (SolidBrush b = new SolidBrush(i.Color))
            {
                e.Graphics.FillRectangle(b, r);
            }

            e.Graphics.DrawRectangle(Pens.White, r);

            if (m_Selected == i)
            {
                // The selection outline is enlarged so the 2 px orange pen frames the box outside
                // its white border.
                r.X -= 1; r.Y -= 1; r.Width += 3; r.Height += 3;
                using (Pen p = new Pen(Brushes.Orange, 2.0f))
                {
                    e.Graphics.DrawRectangle(p, r);
                }

            }
        }
    }
}
