namespace REX.Bridges.Common.Native
{
    using System;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    /// <summary>
    /// Window calls of the controls: suspending and resuming the redrawing of a control during bulk changes
    /// (WM_SETREDRAW). Where the system has no user32 the control simply keeps drawing.
    /// </summary>
    public static class BUser32
    {
        private const int WM_SETREDRAW = 0x000B;

        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        private static extern IntPtr SendMessage(IntPtr handle, int message, IntPtr wParam, IntPtr lParam);

        public static void BeginUpdate(Control control)
        {
            SetRedraw(control, false);
        }

        public static void EndUpdate(Control control)
        {
            SetRedraw(control, true);
        }

        private static void SetRedraw(Control control, bool redraw)
        {
            if (control == null || !control.IsHandleCreated)
            {
                return;
            }
            try
            {
                SendMessage(control.Handle, WM_SETREDRAW, redraw ? (IntPtr)1 : IntPtr.Zero, IntPtr.Zero);
            }
            catch (DllNotFoundException)
            {
            }
            catch (EntryPointNotFoundException)
            {
            }
        }
    }
}
