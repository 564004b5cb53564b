/*
 * Shows a borderless popup list of pre-rendered font samples, one 30-pixel row each, and reports
 * the clicked row's index through a callback before closing. The caller must set m_FontRenderer
 * and m_Callback before the form loads. Load renders the list and sizes the page and scroll range.
 * UpdateScroll then copies each visible row's surface into one off-screen bitmap, which Paint
 * draws. Hovering inverts the row under the pointer, the scroll bar and mouse wheel change the
 * first visible row, and losing focus closes the form without calling back.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using D2DEngine;
using GraphicsEngine;

namespace TitleEditor
{
    public class frmFontSelector: Form
    {

        internal GraphicsFontDisplayList m_FontRenderer;
        internal int m_SelectedIndex;
        /// <summary>
        /// Invoked directly on the UI thread with the chosen index boxed as an object; no thread is
        /// started.
        /// </summary>
        internal ParameterizedThreadStart m_Callback;
        private System.Drawing.Bitmap m_Bitmap;
        private int m_FontsPerPage;
        private System.ComponentModel.IContainer components;

		public frmFontSelector()
		{
			this.MouseClick += new System.Windows.Forms.MouseEventHandler(this.frmFontSelector_MouseClick);
			this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.frmFontSelector_MouseMove);
			this.Deactivate += new System.EventHandler(this.frmFontSelector_Deactivate);
			this.Load += new System.EventHandler(this.frmFontSelector_Load);
			this.Paint += new System.Windows.Forms.PaintEventHandler(this.frmFontSelector_Paint);
			this.MouseWheel += new System.Windows.Forms.MouseEventHandler(this.frmFontSelector_MouseWheel);
			// A caller may set -1 here instead; Load turns that into 0.
			this.m_SelectedIndex = 0;

			this.DoubleBuffered = true;
			InitializeComponent();
		}

        private void frmFontSelector_MouseClick(object sender, MouseEventArgs e)
        {
            int i;
            i = this.GetIndex(e);
			if (i >= 0)
			{
				this.m_SelectedIndex = i;
				// The callback runs before Close, so the caller sees the choice while this form
				// still exists.
				this.m_Callback(this.m_SelectedIndex);
				this.Close();
			}
        }

        private void frmFontSelector_MouseMove(object sender, MouseEventArgs e)
        {
            int i;
            i = this.GetIndex(e);
			if (i >= 0)
			{
				this.UpdateScroll(i);
			}
        }

        /// <summary>
        /// Returns the scroll value plus the first row whose bottom edge lies below the pointer.
        /// Example: scroll value 10, Y = 75 gives row 2 (bottom 90), so index 12. A pointer below
        /// the last full row gives -1.
        /// </summary>
        private int GetIndex(MouseEventArgs e)
        {
            int i;
            int j;
            i = this._vertScroll.Value;
            for (j = 0; j < this.m_FontsPerPage; ++j)
            {
                if (j * 30 + 30 > e.Y)
                {
                    return i + j;
                }
            }
            return -1;
        }

        private void frmFontSelector_Deactivate(object sender, EventArgs e)
        {
            this.Close();
        }

        private void frmFontSelector_Load(object sender, EventArgs e)
        {
            System.Drawing.Size bitmapSize;

            this.m_FontRenderer.EnsureRender();

            if (this.m_SelectedIndex == -1)
            {
                this.m_SelectedIndex = 0;
            }

            bitmapSize = new System.Drawing.Size(this.Width, this.Height);
			// Rows are a fixed 30 pixels tall, and a partial row at the bottom is dropped.
			// Example: a 600-pixel form holds 20 rows. With fewer fonts than rows, a page holds just those.
			this.m_FontsPerPage = Math.Min(bitmapSize.Height / 30, this.m_FontRenderer.Count);

            this.m_Bitmap = new System.Drawing.Bitmap(bitmapSize.Width, bitmapSize.Height);
			// Stops scrolling once the last font fills the bottom row. Example: 50 fonts at 20 per
			// page gives a maximum of 30.
			this._vertScroll.Maximum = this.m_FontRenderer.Count - this.m_FontsPerPage;

			// A selection on the final page scrolls to that page instead of putting the selection
			// at the top.
			if (m_SelectedIndex > this._vertScroll.Maximum)
			{
				this._vertScroll.Value = this._vertScroll.Maximum;
			}
			else
			{
				this._vertScroll.Value = m_SelectedIndex;
			}

			// -1 matches no row, so only the selected row is drawn inverted.
			UpdateScroll(-1);

		}

        private void vScroll_Scroll(object sender, ScrollEventArgs e)
        {
            this.UpdateScroll(-1);
        }

        /// <summary>
        /// Redraws every visible row each call, so a row that was highlighted on the last call is
        /// repainted normally. Row i lands at y = (i - first) * 30. An error drawing one row is
        /// logged and the remaining rows are still copied.
        /// </summary>
        private void UpdateScroll(int highlight)
        {
            int first;
            int last;
            int i;
            GraphicsSurface surface;
            Point location;

            if (m_FontRenderer != null)
            {
                //update the image
                first = this._vertScroll.Value;
                last = first + this.m_FontsPerPage - 1;

                for (i = first; i <= last; i++)
                {
					if (i == highlight || i == this.m_SelectedIndex)
					{
						surface = this.m_FontRenderer.GetSurfaceInverted(i);
					}
					else
					{
						surface = this.m_FontRenderer.GetSurface(i);
					}
					location = new Point(0, (i - first) * 30);
					try
					{
						GDIHelper.ToBitmap(surface, this.m_Bitmap, location);
					}
					catch (Exception ex)
					{
						GraphicsLogging.WriteError(ex, "FontScroll");
					}
                }

                //the bitmap changed, so invalidate us
                this.Invalidate();
            }
        }

        private void vScroll_ValueChanged(object sender, EventArgs e)
        {
            this.UpdateScroll(-1);
        }

        /// <summary>
        /// Draws only the cached bitmap; rows change only when UpdateScroll refills it.
        /// </summary>
        private void frmFontSelector_Paint(object sender, PaintEventArgs e)
        {
            e.Graphics.DrawImage(this.m_Bitmap, System.Drawing.Point.Empty);
        }

        /// <summary>
        /// Passes the form's wheel input to the scroll bar, so the wheel scrolls even when the
        /// pointer is over the list.
        /// </summary>
        private void frmFontSelector_MouseWheel(object sender, MouseEventArgs e)
        {
            this._vertScroll.SendMouseWheel(e);
        }

        [System.Diagnostics.DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && this.components != null)
                {
                    this.components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }


        private UIVScrollBar _vertScroll;

        /// <summary>
        /// Setting the bar moves the Scroll and ValueChanged handlers from the old bar to the new
        /// one.
        /// </summary>
        internal virtual UIVScrollBar vertScroll
        {
			get
			{
				return _vertScroll;
			}
			[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
			set
			{
				System.Windows.Forms.ScrollEventHandler scrollHandler = new System.Windows.Forms.ScrollEventHandler(vScroll_Scroll);
				System.EventHandler valueChangedHandler = new System.EventHandler(vScroll_ValueChanged);

				UIVScrollBar vScrollTemp = _vertScroll;

				if (vScrollTemp != null)
				{
					vScrollTemp.Scroll -= scrollHandler;
					vScrollTemp.ValueChanged -= valueChangedHandler;
				}

				_vertScroll = value;

				vScrollTemp = _vertScroll;

				if (vScrollTemp != null)
				{
					vScrollTemp.Scroll += scrollHandler;
					vScrollTemp.ValueChanged += valueChangedHandler;
				}
			}
        }

        /// <summary>
        /// The 600-pixel client height gives 20 rows when at least 20 fonts exist.
        /// </summary>
        private void InitializeComponent()
        {
            this.vertScroll = new TitleEditor.UIVScrollBar();
            this.SuspendLayout();
            // 
            // vertScroll
            // 
            this.vertScroll.Dock = System.Windows.Forms.DockStyle.Right;
            this.vertScroll.LargeChange = 1;
            this.vertScroll.Location = new System.Drawing.Point(233, 0);
            this.vertScroll.Name = "vertScroll";
            this.vertScroll.Size = new System.Drawing.Size(17, 600);
            this.vertScroll.TabIndex = 0;
            this.vertScroll.Scroll += new System.Windows.Forms.ScrollEventHandler(this.vScroll_Scroll);
            this.vertScroll.ValueChanged += new System.EventHandler(this.vScroll_ValueChanged);
            // 
            // frmFontSelector
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.BackColor = System.Drawing.Color.White;
            this.ClientSize = new System.Drawing.Size(250, 600);
            this.Controls.Add(this.vertScroll);
            this.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "frmFontSelector";
            this.ResumeLayout(false);
        }
    }
}
