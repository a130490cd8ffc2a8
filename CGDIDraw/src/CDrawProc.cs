/*
 * Tracks a selected window handle and a selected point, and wraps user32 calls to repaint the
 * screen. The desktop handle is fetched once at construction. Callers set SelectedWindow, call
 * Capture to hand that handle to CaptureWindow, and call UnSelect to clear it while keeping the
 * previous handle in _hLastSelectWindow.
 */
using System;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Drawing.Imaging;

namespace CGDIDraw
{
    unsafe public partial class CDrawProc : IDisposable
    {
        IntPtr _hDeskTop;
        IntPtr _hSelectedWindowOld;
        IntPtr _hSelectWindow;
        IntPtr _hLastSelectWindow;
        int _intSelectedX;
        int _intSelectedY;

        [DllImport("user32.dll")]
        private static extern IntPtr GetDesktopWindow();

        [DllImport("user32.dll")]
        [return: MarshalAs(UnmanagedType.Bool)]
        private static extern bool RedrawWindow(IntPtr hWnd, IntPtr lprcUpdate, IntPtr hrgnUpdate, uint flags);

        [DllImport("user32.dll")]
        [return: MarshalAs(UnmanagedType.Bool)]
        private static extern bool UpdateWindow(IntPtr hWnd);

        public IntPtr SelectedWindow
        {
            get
            {
                return _hSelectWindow;
            }
            set
            {
                _hSelectWindow = value;
            }
        }
        public int SelectedX
        {
            get
            {
                return _intSelectedX;
            }
            set
            {
                _intSelectedX = value;
            }
        }
        public int SelectedY
        {
            get
            {
                return _intSelectedY;
            }
            set
            {
                _intSelectedY = value;
            }
        }
        public CDrawProc()
        {
            _hSelectedWindowOld = IntPtr.Zero;
            _hSelectWindow = IntPtr.Zero;
            _hLastSelectWindow = IntPtr.Zero;
            _intSelectedX = 0;
            _intSelectedY = 0;

            // The handle is fetched once and kept in _hDeskTop for the object's lifetime.
            _hDeskTop = GetDesktopWindow();
            
        }
        private void mh()
        {
        }
        public void UnSelect()
        {
            // The handle must be saved before it is cleared; with these lines swapped, the saved
            // value would always be IntPtr.Zero.
            _hLastSelectWindow = _hSelectWindow;
            _hSelectWindow = IntPtr.Zero;
        }
        public Bitmap Capture()
        {
            // Before any selection, or after UnSelect, this passes IntPtr.Zero.
            return CaptureWindow(_hSelectWindow);
        }
        public void RefreshDesktop()
        {
            // With a zero window handle, RedrawWindow acts on the desktop window, so the whole
            // screen is repainted rather than one window.
            RedrawWindow(IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, 0x187);
            UpdateWindow(IntPtr.Zero);
        }
        virtual protected void Dispose(bool disposing)
        {
        }
        #region IDisposable
        public void Dispose()
        {
            // Passing true marks this as an explicit call, and suppressing finalization means the
            // GC will not run a finalizer for this object.
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion
    }
}
