/*
 * Native window calls that take ffplay's own window into the audio clip window: show it, strip its
 * border, make it a child of a host window, place it, focus it, and give it back to the desktop.
 */
using System;
using System.Runtime.InteropServices;

namespace VideoConverter
{
    public class WindowStyleSetter
    {
        private const int GWL_STYLE = -16;
        private const int WS_CAPTION = 0x00C00000;
        private const int WS_THICKFRAME = 0x00040000;
        private const int WS_CHILD = 0x40000000;

        [DllImport("user32.dll")]
        public static extern bool ShowWindow(IntPtr hWnd, int nCmdShow);

        [DllImport("user32.dll")]
        public static extern IntPtr SetParent(IntPtr hWndChild, IntPtr hWndNewParent);

        [DllImport("user32.dll")]
        public static extern bool MoveWindow(IntPtr hWnd, int x, int y, int width, int height, bool repaint);

        [DllImport("user32.dll")]
        public static extern IntPtr SetFocus(IntPtr hWnd);

        [DllImport("user32.dll")]
        private static extern int GetWindowLong(IntPtr hWnd, int nIndex);

        [DllImport("user32.dll")]
        private static extern int SetWindowLong(IntPtr hWnd, int nIndex, int dwNewLong);

        public static void SetWindowNoBorder(IntPtr hWnd)
        {
            int style = GetWindowLong(hWnd, GWL_STYLE);
            SetWindowLong(hWnd, GWL_STYLE, (style & ~(WS_CAPTION | WS_THICKFRAME)) | WS_CHILD);
        }

        /// <summary>Gives a window taken in with SetParent back to the desktop.</summary>
        public static void ReleaseHandle(IntPtr hWnd)
        {
            if (hWnd != IntPtr.Zero)
                SetParent(hWnd, IntPtr.Zero);
        }
    }
}
