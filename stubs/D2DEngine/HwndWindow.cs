// Stand-in for the Direct2D renderer: a GraphicsWindow over a native window handle of this process.
using System;
using System.Windows.Forms;
using GraphicsEngine;

namespace D2DEngine
{
    /// <summary>
    /// ClientSize is the client area of the control behind the handle, read when created and on each
    /// UpdateClientSize, so the render thread never touches the control.
    /// </summary>
    public class HwndWindow : GraphicsWindow
    {
        private readonly IntPtr m_Handle;
        private GraphicsSize m_ClientSize;

        public HwndWindow(IntPtr hwnd)
        {
            m_Handle = hwnd;
            m_ClientSize = ReadClientSize();
        }

        public IntPtr Handle
        {
            get { return m_Handle; }
        }

        public override GraphicsSize ClientSize
        {
            get { return m_ClientSize; }
        }

        /// <summary>
        /// Reads the window's client size again and raises ClientSizeChanged when it differs.
        /// </summary>
        public void UpdateClientSize()
        {
            var sz = ReadClientSize();
            if (sz != m_ClientSize)
            {
                m_ClientSize = sz;
                OnClientSizeChanged();
            }
        }

        private GraphicsSize ReadClientSize()
        {
            var c = Control.FromHandle(m_Handle);
            return c == null ? GraphicsSize.Empty : new GraphicsSize(c.ClientSize.Width, c.ClientSize.Height);
        }
    }
}
