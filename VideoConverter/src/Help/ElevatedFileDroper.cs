/*
 * Takes files dropped from Explorer onto the main window through the window's own WM_DROPFILES
 * message, which reaches an elevated program where WPF's drag and drop doesn't. AddHook lets the
 * window accept dropped files (and the message through the elevation filter) and listens to it;
 * each drop raises DragDrop with DropFilePaths and DropPoint (client pixels) set.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows;
using System.Windows.Interop;

namespace VideoConverter.Help
{
    public class ElevatedFileDroper
    {
        private const int WM_DROPFILES = 0x0233;
        private const int WM_COPYDATA = 0x004A;
        private const int WM_COPYGLOBALDATA = 0x0049;
        private const uint MSGFLT_ALLOW = 1;

        private bool hooked;

        public HwndSource HwndSource { get; set; }
        public string[] DropFilePaths { get; private set; } = new string[0];
        public Point DropPoint { get; private set; }

        public event EventHandler DragDrop;

        public void AddHook()
        {
            if (HwndSource == null || hooked)
                return;
            IntPtr hwnd = HwndSource.Handle;
            foreach (uint message in new uint[] { WM_DROPFILES, WM_COPYDATA, WM_COPYGLOBALDATA })
                ChangeWindowMessageFilterEx(hwnd, message, MSGFLT_ALLOW, IntPtr.Zero);
            DragAcceptFiles(hwnd, true);
            HwndSource.AddHook(WndProc);
            hooked = true;
        }

        public void RemoveHook()
        {
            if (HwndSource == null || !hooked)
                return;
            HwndSource.RemoveHook(WndProc);
            hooked = false;
        }

        private IntPtr WndProc(IntPtr hwnd, int msg, IntPtr wParam, IntPtr lParam, ref bool handled)
        {
            if (msg != WM_DROPFILES)
                return IntPtr.Zero;
            IntPtr drop = wParam;
            uint count = DragQueryFile(drop, 0xFFFFFFFF, null, 0);
            var paths = new string[count];
            for (uint i = 0; i < count; i++)
            {
                var path = new StringBuilder((int)DragQueryFile(drop, i, null, 0) + 1);
                DragQueryFile(drop, i, path, (uint)path.Capacity);
                paths[i] = path.ToString();
            }
            POINT point;
            DragQueryPoint(drop, out point);
            DragFinish(drop);
            DropFilePaths = paths;
            DropPoint = new Point(point.X, point.Y);
            handled = true;
            DragDrop?.Invoke(this, EventArgs.Empty);
            return IntPtr.Zero;
        }

        [StructLayout(LayoutKind.Sequential)]
        private struct POINT
        {
            public int X;
            public int Y;
        }

        [DllImport("shell32.dll")]
        private static extern void DragAcceptFiles(IntPtr hwnd, bool accept);

        [DllImport("shell32.dll", CharSet = CharSet.Unicode)]
        private static extern uint DragQueryFile(IntPtr hDrop, uint iFile, StringBuilder lpszFile, uint cch);

        [DllImport("shell32.dll")]
        private static extern bool DragQueryPoint(IntPtr hDrop, out POINT lppt);

        [DllImport("shell32.dll")]
        private static extern void DragFinish(IntPtr hDrop);

        [DllImport("user32.dll")]
        private static extern bool ChangeWindowMessageFilterEx(IntPtr hwnd, uint message, uint action, IntPtr changeInfo);
    }
}
