/*
 * A control that hands its drawing to subscribers: each paint request raises Rendered instead of
 * default painting, and a mouse press takes keyboard focus.
 */
using System;
using System.Windows.Forms;

namespace TitleEditor
{
    public class UIRenderTarget : Control
    {
        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus(e);
        }

        protected override void OnLostFocus(EventArgs e)
        {
            base.OnLostFocus(e);
        }

        public UIRenderTarget():
            base()
        {
            // Background erasing is skipped, so all drawing happens in the paint pass.
            this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            this.SetStyle(ControlStyles.Selectable, true);
        }

        protected override void OnMouseDown(System.Windows.Forms.MouseEventArgs e)
        {
            if (this.CanFocus == true)
                this.Focus();

            base.OnMouseDown(e);
        }

        public delegate void RenderedEventHandler(object sender, EventArgs e);

        public event RenderedEventHandler Rendered;

        protected override void OnPaint(PaintEventArgs e)
        {
            // Handlers receive the PaintEventArgs typed as plain EventArgs, and base painting is
            // not run.
            if (Rendered != null)
                Rendered(this, e);
        }
    }
}
