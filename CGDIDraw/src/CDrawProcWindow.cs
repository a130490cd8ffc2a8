using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace CGDIDraw
{
    public partial class CDrawProc
    {
        [StructLayout(LayoutKind.Sequential)]
        private struct RECT
        {
            public int Left;
            public int Top;
            public int Right;
            public int Bottom;
        }

        [StructLayout(LayoutKind.Sequential)]
        private struct POINT
        {
            public int X;
            public int Y;
        }

        // GetAncestor: the top-level window that holds the given one.
        private const uint GA_ROOT = 2;

        [DllImport("user32.dll")]
        private static extern IntPtr WindowFromPoint(POINT pt);

        [DllImport("user32.dll")]
        private static extern IntPtr GetAncestor(IntPtr hWnd, uint flags);

        [DllImport("user32.dll")]
        [return: MarshalAs(UnmanagedType.Bool)]
        private static extern bool GetWindowRect(IntPtr hWnd, out RECT rect);

        /// <summary>
        /// The whole desktop, every monitor included. Pixel (0,0) is the virtual screen's top-left,
        /// which lies at negative coordinates when a monitor is left of or above the primary one.
        /// Null when the screen cannot be read.
        /// </summary>
        public Bitmap CaptureAll()
        {
            return CaptureScreenRectangle(SystemInformation.VirtualScreen);
        }

        /// <summary>
        /// The window's area of the screen. A zero handle stands for the desktop.
        /// </summary>
        private Bitmap CaptureWindow(IntPtr hWnd)
        {
            if (hWnd == IntPtr.Zero || hWnd == _hDeskTop)
            {
                return CaptureAll();
            }
            RECT objRect;
            if (!GetWindowRect(hWnd, out objRect))
            {
                return null;
            }
            return CaptureScreenRectangle(Rectangle.FromLTRB(objRect.Left, objRect.Top, objRect.Right, objRect.Bottom));
        }

        private static Bitmap CaptureScreenRectangle(Rectangle objScreenRect)
        {
            if (objScreenRect.Width <= 0 || objScreenRect.Height <= 0)
            {
                return null;
            }
            Bitmap objBitmap = new Bitmap(objScreenRect.Width, objScreenRect.Height);
            try
            {
                using (Graphics objGrp = Graphics.FromImage(objBitmap))
                {
                    objGrp.CopyFromScreen(objScreenRect.Location, Point.Empty, objScreenRect.Size);
                }
            }
            catch (Exception)
            {
                objBitmap.Dispose();
                return null;
            }
            return objBitmap;
        }

        /// <summary>
        /// The top-level window under the screen point becomes the selected window.
        /// </summary>
        public void SelectWindows(int x, int y)
        {
            POINT objPoint;
            objPoint.X = x;
            objPoint.Y = y;
            _intSelectedX = x;
            _intSelectedY = y;

            IntPtr hWnd = WindowFromPoint(objPoint);
            _hSelectWindow = (hWnd == IntPtr.Zero) ? hWnd : GetAncestor(hWnd, GA_ROOT);
        }

        /// <summary>
        /// True outlines the selected window on the desktop; the outline moves when the selection
        /// changes. False erases it.
        /// </summary>
        public void DrawWindowsSelectingRect(bool blnDraw)
        {
            if (!blnDraw)
            {
                if (_hSelectedWindowOld != IntPtr.Zero)
                {
                    RefreshDesktop();
                }
                _hSelectedWindowOld = IntPtr.Zero;
                return;
            }

            if (_hSelectWindow == _hSelectedWindowOld)
            {
                return;
            }
            if (_hSelectedWindowOld != IntPtr.Zero)
            {
                RefreshDesktop();
            }
            _hSelectedWindowOld = _hSelectWindow;

            RECT objRect;
            if (_hSelectWindow != IntPtr.Zero && _hSelectWindow != _hDeskTop && GetWindowRect(_hSelectWindow, out objRect))
            {
                ControlPaint.DrawReversibleFrame(Rectangle.FromLTRB(objRect.Left, objRect.Top, objRect.Right, objRect.Bottom),
                                                 Color.Black, FrameStyle.Thick);
            }
        }
    }
}
