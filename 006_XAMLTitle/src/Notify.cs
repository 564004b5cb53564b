/*
 * Wraps User32 PostMessage so callers can queue a notification, carrying only an lParam value, to
 * one window chosen at run time.
 */
using System;
using System.Runtime.InteropServices;

namespace XAMLTitle
{
    class Notify
    {
        public IntPtr HWndNotify { get; set; } = IntPtr.Zero;
        public int NNotifyMessage { get; set; } = 0x0400;

        [DllImport("User32.dll")]
        public static extern int PostMessage(IntPtr hWnd, int Msg, int wParam, int lParam);

        public void PostMessage(int lParam)
        {
            // With no handle set, the call does nothing and reports nothing.
            if (HWndNotify != IntPtr.Zero)
            {
                PostMessage(HWndNotify, NNotifyMessage, 0, lParam);
            }
        }
    }
}
