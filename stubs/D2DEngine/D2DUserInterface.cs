// Stand-in for the Direct2D renderer: the device's link to the Windows Forms user interface, with the
// system clipboard and the mouse cursor.
using System.Windows.Forms;
using GraphicsEngine;

namespace D2DEngine
{
    /// <summary>
    /// Called by the editor on the UI thread, which Windows Forms needs for the clipboard.
    /// </summary>
    public class D2DUserInterface : GraphicsUserInterface
    {
        /// <summary>
        /// Sets the cursor for the mouse event being handled.
        /// </summary>
        public override void SetCursor(GraphicsCursor c)
        {
            switch (c)
            {
                case GraphicsCursor.SizeNWSE: Cursor.Current = Cursors.SizeNWSE; break;
                case GraphicsCursor.SizeNS: Cursor.Current = Cursors.SizeNS; break;
                case GraphicsCursor.SizeNESW: Cursor.Current = Cursors.SizeNESW; break;
                case GraphicsCursor.SizeWE: Cursor.Current = Cursors.SizeWE; break;
            }
        }

        public override void SetClipboard(string value)
        {
            if (string.IsNullOrEmpty(value))
                Clipboard.Clear();
            else
                Clipboard.SetText(value);
        }

        /// <summary>
        /// The clipboard's text, or an empty string when it holds none.
        /// </summary>
        public override string GetClipboard()
        {
            return Clipboard.ContainsText() ? Clipboard.GetText() : "";
        }
    }
}
