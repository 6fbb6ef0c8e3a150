/*
 * Static helpers for the current process's windows and for waiting. They map the pointer size to
 * an ItemKind and a platform name, bring the main window forward and redraw it, wait on a flag
 * while pumping Windows messages, and choose an owner window for dialogs from a REXContext. The
 * helpers share no state, and the main window is read from
 * Process.GetCurrentProcess().MainWindowHandle on each call.
 */
namespace ProcessWindowHelpers
{
    using Autodesk.REX.Common;
    using WindowHandles;
    using System;
    using System.Diagnostics;
    using System.Threading;
    using System.Windows.Forms;
    using Win32;

    internal static class ProcessHelper
    {
        public static ComponentOptions.Options.ItemKind GetBitness()
        {
            // A 4-byte IntPtr means a 32-bit process and an 8-byte one a 64-bit process; any other
            // size yields Tertiary.
            if (IntPtr.Size == 4)
            {
                return ComponentOptions.Options.ItemKind.Primary;
            }
            if (IntPtr.Size == 8)
            {
                return ComponentOptions.Options.ItemKind.Secondary;
            }
            return ComponentOptions.Options.ItemKind.Tertiary;
        }

        public static string GetPlatformName()
        {
            // Primary gives "x86", Secondary gives "x64", and Tertiary or any other value gives an
            // empty string.
            switch (GetBitness())
            {
                case ComponentOptions.Options.ItemKind.Tertiary:
                    return "";

                case ComponentOptions.Options.ItemKind.Secondary:
                    return "x64";

                case ComponentOptions.Options.ItemKind.Primary:
                    return "x86";
            }
            return "";
        }

        public static void ActivateMainWindow(bool redraw)
        {
            // MainWindowHandle is IntPtr.Zero when the process has no main window.
            IntPtr mainWindowHandle = Process.GetCurrentProcess().MainWindowHandle;
            User32.SetForegroundWindow(mainWindowHandle);
            if (redraw)
            {
                RedrawMainWindow();
            }
        }

        public static void RedrawMainWindow()
        {
            IntPtr hWnd = Process.GetCurrentProcess().MainWindowHandle;
            User32.RECT rect = new User32.RECT();
            User32.RedrawWindow(hWnd, ref rect, IntPtr.Zero, 0x181);
        }

        public static bool WaitUntil(ref bool done, int sleepInterval, long timeout)
        {
            bool flag = true;
            Stopwatch stopwatch = null;
            if (timeout > 0L)
            {
                stopwatch = new Stopwatch();
                stopwatch.Start();
            }
            while (!done)
            {
                // Pumps pending Windows messages so that handlers running on this thread can set
                // done. Without it, a flag set by a UI callback would never change and the loop
                // would spin until the timeout.
                Application.DoEvents();
                if (sleepInterval > 0)
                {
                    Thread.Sleep(sleepInterval);
                }
                // The timeout is checked only after the sleep, so the wait can overrun by up to
                // one sleepInterval plus message handling. A timeout of zero or less waits for
                // done with no limit.
                if ((timeout > 0L) && (stopwatch.ElapsedMilliseconds > timeout))
                {
                    flag = false;
                    break;
                }
            }
            if ((timeout > 0L) && (stopwatch != null))
            {
                stopwatch.Stop();
            }
            return flag;
        }

        public static void WaitUntilDone(ref bool done)
        {
            // Polls every 100 ms and gives up after 0x4e20 = 20000 ms; the false result of a
            // timeout is dropped.
            WaitUntil(ref done, 100, 0x4e20L);
        }

        public static IWin32Window GetDefaultOwner()
        {
            return GetOwnerWindow(null);
        }

        public static IWin32Window GetOwnerWindow(REXContext context)
        {
            IntPtr ownerHandle = IntPtr.Zero;
            if (context != null)
            {
                object reference;
                // Owner lookup order is REX_ParentCurrent, then REX_Parent, then the control's
                // Parent. An IWin32Window entry is returned at once without checking its handle,
                // while an IntPtr entry is kept only if User32.IsWindow accepts it.
                if (context.Control.References.TryGetValue("REX_ParentCurrent", out reference) && (reference != null))
                {
                    if (reference is IWin32Window)
                    {
                        return (IWin32Window) reference;
                    }
                    if (reference is IntPtr)
                    {
                        ownerHandle = (IntPtr) reference;
                    }
                }
                if ((ownerHandle == IntPtr.Zero) || !User32.IsWindow(ownerHandle))
                {
                    if (context.Control.References.TryGetValue("REX_Parent", out reference) && (reference != null))
                    {
                        if (reference is IWin32Window)
                        {
                            return (IWin32Window) reference;
                        }
                        if (reference is IntPtr)
                        {
                            ownerHandle = (IntPtr) reference;
                        }
                    }
                    if ((context.Control.Parent != null) && ((ownerHandle == IntPtr.Zero) || !User32.IsWindow(ownerHandle)))
                    {
                        // Reading Handle on a WinForms control creates its window handle if it
                        // does not exist yet.
                        ownerHandle = context.Control.Parent.Handle;
                    }
                }
            }
            // A zero or dead handle ends as IntPtr.Zero, so a null context yields a WindowHandle
            // over IntPtr.Zero rather than null.
            if ((ownerHandle == IntPtr.Zero) || !User32.IsWindow(ownerHandle))
            {
                ownerHandle = IntPtr.Zero;
            }
            return new WindowHandle(ownerHandle);
        }
    }
}
