using System;
using System.Runtime.InteropServices;

namespace TitleEditor
{
    /// <summary>
    /// The Win32 COPYDATASTRUCT that WM_COPYDATA carries in its lParam.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct COPYDATASTRUCT
    {
        public IntPtr dwData;
        public int cbData;
        public IntPtr lpData;
    }
}
