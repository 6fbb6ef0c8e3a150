/*
 * Wraps a small set of user32 and kernel32 calls so that each one either reaches the native
 * function or, when the library or entry point cannot be found, returns a neutral value or falls
 * back to Windows Forms. LocalWindowsHook builds on these wrappers to install a hook for the
 * calling thread, turn each hook call into a HookInvoked event, and then hand the call to the next
 * hook in the chain. The hook handle is the only state that Install, Uninstall and the callback
 * share, and Install must run before any event can be raised.
 */
using System;
using System.Runtime.InteropServices;

namespace Win32
{
    /// <summary>
    /// The user32 calls, constants and structures that FormHook uses.
    /// </summary>
    public static class User32
    {
        public enum HookType
        {
            WH_GETMESSAGE = 3,
        }

        public enum WMConstants
        {
            WM_NULL = 0x0000,
        }

        public const int WM_KEYDOWN = 0x0100;
        public const int WM_KEYUP = 0x0101;

        public static readonly IntPtr HWND_BOTTOM = new IntPtr(1);

        public const uint RDW_INVALIDATE = 0x0001;
        public const uint RDW_UPDATENOW = 0x0100;
        public const uint RDW_ALLCHILDREN = 0x0080;

        /// <summary>
        /// Sequential layout keeps the fields in the order of the native MSG structure, with its
        /// point split into ptX and ptY.
        /// </summary>
        [StructLayout(LayoutKind.Sequential)]
        public struct MSG
        {
            public IntPtr hwnd;
            public int Msg;
            public IntPtr wParam;
            public IntPtr lParam;
            public int time;
            public int ptX;
            public int ptY;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct RECT
        {
            public int Left;
            public int Top;
            public int Right;
            public int Bottom;
        }

        /// <summary>
        /// Matches the native hook callback, which takes a code, two message parameters and returns
        /// the chain result.
        /// </summary>
        public delegate IntPtr HookProc(int code, IntPtr wParam, IntPtr lParam);

        // The calls below go to user32 where it exists; where it does not (other platforms), each
        // falls back to what the window toolkit itself knows.

        [DllImport("user32.dll", EntryPoint = "IsDialogMessage")]
        private static extern int NativeIsDialogMessage(IntPtr hDlg, IntPtr lpMsg);

        [DllImport("user32.dll", EntryPoint = "SetWindowPos")]
        private static extern bool NativeSetWindowPos(IntPtr hWnd, IntPtr hWndInsertAfter, int X, int Y, int cx, int cy, uint uFlags);

        [DllImport("user32.dll", EntryPoint = "IsWindow")]
        private static extern bool NativeIsWindow(IntPtr hWnd);

        [DllImport("user32.dll", EntryPoint = "SetForegroundWindow")]
        private static extern bool NativeSetForegroundWindow(IntPtr hWnd);

        [DllImport("user32.dll", EntryPoint = "RedrawWindow")]
        private static extern bool NativeRedrawWindow(IntPtr hWnd, ref RECT lprcUpdate, IntPtr hrgnUpdate, uint flags);

        [DllImport("user32.dll", EntryPoint = "SetWindowsHookEx")]
        private static extern IntPtr NativeSetWindowsHookEx(HookType hookType, HookProc lpfn, IntPtr hMod, int dwThreadId);

        [DllImport("user32.dll", EntryPoint = "UnhookWindowsHookEx")]
        private static extern bool NativeUnhookWindowsHookEx(IntPtr hhk);

        [DllImport("user32.dll", EntryPoint = "CallNextHookEx")]
        private static extern IntPtr NativeCallNextHookEx(IntPtr hhk, int nCode, IntPtr wParam, IntPtr lParam);

        [DllImport("kernel32.dll", EntryPoint = "GetCurrentThreadId")]
        private static extern int NativeGetCurrentThreadId();

        public static int IsDialogMessage(IntPtr hDlg, IntPtr lpMsg)
        {
            // A result of 0 means the message was not a dialog message, so a caller goes on to
            // handle it the normal way.
            try { return NativeIsDialogMessage(hDlg, lpMsg); }
            catch (Exception e) when (e is DllNotFoundException || e is EntryPointNotFoundException) { return 0; }
        }

        public static bool SetWindowPos(IntPtr hWnd, IntPtr hWndInsertAfter, int X, int Y, int cx, int cy, uint uFlags)
        {
            try { return NativeSetWindowPos(hWnd, hWndInsertAfter, X, Y, cx, cy, uFlags); }
            catch (Exception e) when (e is DllNotFoundException || e is EntryPointNotFoundException) { return false; }
        }

        public static bool IsWindow(IntPtr hWnd)
        {
            // A zero handle returns false at once, without making the native call.
            if (hWnd == IntPtr.Zero)
                return false;
            try { return NativeIsWindow(hWnd); }
            catch (Exception e) when (e is DllNotFoundException || e is EntryPointNotFoundException)
            {
                // Without user32, only handles that belong to a control created by this process
                // count as windows.
                return System.Windows.Forms.Control.FromHandle(hWnd) != null;
            }
        }

        public static bool SetForegroundWindow(IntPtr hWnd)
        {
            try { return NativeSetForegroundWindow(hWnd); }
            catch (Exception e) when (e is DllNotFoundException || e is EntryPointNotFoundException)
            {
                System.Windows.Forms.Control control = System.Windows.Forms.Control.FromHandle(hWnd);
                if (control == null)
                    return false;
                // The fallback only gives the control focus and reports true, whether or not the
                // focus change succeeds.
                control.Focus();
                return true;
            }
        }

        public static bool RedrawWindow(IntPtr hWnd, ref RECT lprcUpdate, IntPtr hrgnUpdate, uint flags)
        {
            try { return NativeRedrawWindow(hWnd, ref lprcUpdate, hrgnUpdate, flags); }
            catch (Exception e) when (e is DllNotFoundException || e is EntryPointNotFoundException)
            {
                System.Windows.Forms.Control control = System.Windows.Forms.Control.FromHandle(hWnd);
                if (control == null)
                    return false;
                // The fallback repaints the whole control and ignores the rectangle, the region
                // and the flags.
                control.Refresh();
                return true;
            }
        }

        public static IntPtr SetWindowsHookEx(HookType hookType, HookProc lpfn, IntPtr hMod, int dwThreadId)
        {
            try { return NativeSetWindowsHookEx(hookType, lpfn, hMod, dwThreadId); }
            catch (Exception e) when (e is DllNotFoundException || e is EntryPointNotFoundException) { return IntPtr.Zero; }
        }

        public static bool UnhookWindowsHookEx(IntPtr hhk)
        {
            try { return NativeUnhookWindowsHookEx(hhk); }
            catch (Exception e) when (e is DllNotFoundException || e is EntryPointNotFoundException) { return false; }
        }

        public static IntPtr CallNextHookEx(IntPtr hhk, int nCode, IntPtr wParam, IntPtr lParam)
        {
            try { return NativeCallNextHookEx(hhk, nCode, wParam, lParam); }
            catch (Exception e) when (e is DllNotFoundException || e is EntryPointNotFoundException) { return IntPtr.Zero; }
        }

        public static int GetCurrentThreadId()
        {
            try { return NativeGetCurrentThreadId(); }
            catch (Exception e) when (e is DllNotFoundException || e is EntryPointNotFoundException) { return System.Threading.Thread.CurrentThread.ManagedThreadId; }
        }
    }

    /// <summary>
    /// A Windows hook on the current thread that raises HookInvoked for every call, then passes the
    /// call on. Where user32 is absent the hook does not install and raises nothing.
    /// </summary>
    public class LocalWindowsHook
    {
        public class HookEventArgs : EventArgs
        {
            public int HookCode;
            public IntPtr wParam;
            public IntPtr lParam;
        }

        public delegate void HookEventHandler(object sender, HookEventArgs e);

        public event HookEventHandler HookInvoked;

        private readonly User32.HookType hookType;
        /// <summary>
        /// Holding the delegate in a field keeps it reachable for as long as this object is, so
        /// native code still has a live callback when it calls back.
        /// </summary>
        private readonly User32.HookProc hookProc;
        /// <summary>
        /// IntPtr.Zero means no hook is installed; every other value is the handle returned by
        /// SetWindowsHookEx.
        /// </summary>
        private IntPtr hook = IntPtr.Zero;

        public LocalWindowsHook(User32.HookType HookType)
        {
            hookType = HookType;
            hookProc = CoreHookProc;
        }

        public void Install()
        {
            // A second Install while a hook is present does nothing, so one object never holds two
            // hooks.
            if (hook != IntPtr.Zero)
                return;
            try
            {
                // A null module handle together with the current thread id installs a hook that
                // sees only this thread's messages.
                hook = User32.SetWindowsHookEx(hookType, hookProc, IntPtr.Zero, User32.GetCurrentThreadId());
            }
            catch (Exception)
            {
                // Any failure leaves the handle at zero, so Install can be called again later.
                hook = IntPtr.Zero;
            }
        }

        public void Uninstall()
        {
            // Uninstall with no hook installed does nothing.
            if (hook == IntPtr.Zero)
                return;
            try
            {
                User32.UnhookWindowsHookEx(hook);
            }
            catch (Exception)
            {
            }
            // The handle is cleared even when unhooking fails or throws, so the next Install
            // starts fresh.
            hook = IntPtr.Zero;
        }

        private IntPtr CoreHookProc(int code, IntPtr wParam, IntPtr lParam)
        {
            // Negative codes are passed on without raising the event, and the event is raised only
            // when at least one handler is attached.
            if (code >= 0 && HookInvoked != null)
                HookInvoked(this, new HookEventArgs { HookCode = code, wParam = wParam, lParam = lParam });
            // The result of the next hook is returned unchanged, so handlers cannot block or
            // change the message.
            return User32.CallNextHookEx(hook, code, wParam, lParam);
        }
    }
}
