using System;
using System.Windows.Forms;
using System.Diagnostics;
using System.Threading;
using Autodesk.REX.Common;

namespace REX.Common
{
    internal static class REXLibrary
    {
        /// <summary>
        /// Returns current process architexture by enum 
        /// </summary>
        public static REXEnums.ProcessArchitecture GetProcessArchitectureByEnum()
        {
            // The pointer size tells the bitness of the process, not of the operating system; a
            // 32-bit process on 64-bit Windows reports x86.
            if (IntPtr.Size == 4) return REXEnums.ProcessArchitecture.x86;
            if (IntPtr.Size == 8) return REXEnums.ProcessArchitecture.x64;

            return REXEnums.ProcessArchitecture.Other;
        }

        /// <summary>
        /// Returns current process architexture by string 
        /// </summary>
        public static string GetProcessArchitecture()
        {
            REXEnums.ProcessArchitecture processarch = GetProcessArchitectureByEnum();

            switch (processarch)
            {
                case REXEnums.ProcessArchitecture.x86:
                    return "x86";
                case REXEnums.ProcessArchitecture.x64:
                    return "x64";

                default:
                    // An empty string is returned for any architecture other than x86 or x64.
                    return "";
            }
        }

        /// <summary>
        /// Brings the main window of the current process to the foreground.
        /// </summary>
        /// <param name="Redraw">Redraw the main window if true.</param>
        public static void ActivateMainWindow(bool Redraw)
        {
            // MainWindowHandle is zero when the process has no visible main window.
            IntPtr ParentP = Process.GetCurrentProcess().MainWindowHandle;

            Win32.User32.SetForegroundWindow(ParentP);
            if (Redraw) RedrawMainWindow();
        }

        /// <summary>
        /// Redraws the main window of the current process.
        /// </summary>
        public static void RedrawMainWindow()
        {
            IntPtr ParentP = Process.GetCurrentProcess().MainWindowHandle;
            // An empty rectangle is passed by reference because the signature needs one;
            // RDW_INVALIDATE with RDW_ALLCHILDREN repaints the window and all its children.
            Win32.User32.RECT EmptyRect = new Win32.User32.RECT();
            Win32.User32.RedrawWindow(ParentP, ref EmptyRect, IntPtr.Zero,
                                      Win32.User32.RDW_INVALIDATE | Win32.User32.RDW_UPDATENOW |
                                      Win32.User32.RDW_ALLCHILDREN);
        }

        /// <summary>
        /// Modal loop function - wait for full execution of appserver
        /// </summary>
        /// <param name="Semaphore">Flag watched by the loop</param>
        /// <param name="SleepTime">Sleep time between iterations in milliseconds</param>
        /// <param name="CriticalTime">Maximum waiting time in milliseconds</param>
        /// <returns>False if the critical time elapsed</returns>
        public static bool ModalLoop(ref bool Semaphore, int SleepTime, long CriticalTime)
        {
            // Semaphore is passed by ref, so another code path, often a message handler run by
            // DoEvents, sets it to true to end the wait.
            bool ResultOfModal = true;
            Stopwatch tm = null;
            // A CriticalTime of zero or less waits without limit.
            if (CriticalTime > 0) 
            {
                tm = new Stopwatch();
                tm.Start();
            }

            while (Semaphore == false)
            {
                // DoEvents keeps the message pump running so the UI responds, and so the handler
                // that sets Semaphore can run on this thread.
                System.Windows.Forms.Application.DoEvents();
                if (SleepTime > 0)
                    Thread.Sleep(SleepTime);

                if (CriticalTime > 0)
                {
                    // The timeout is only checked after each sleep, so the wait can run over
                    // CriticalTime by up to one SleepTime.
                    if (tm.ElapsedMilliseconds > CriticalTime)
                    {
                        ResultOfModal = false;
                        break;
                    }
                }
            }

            if (CriticalTime > 0 && tm != null) tm.Stop();

            return ResultOfModal;
        }

        /// <summary>
        /// Modal loop function - wait for full execution of appserver
        /// </summary>
        /// <param name="Semaphore">Flag watched by the loop</param>
        public static void ModalLoop(ref bool Semaphore)
        {
            // The defaults poll every 100 ms and give up after 20000 ms (20 s); the timeout result
            // is dropped.
            ModalLoop(ref Semaphore, 100, 20000);
        }

        /// <summary>
        /// Returns parent window
        /// </summary>
        public static IWin32Window GetMainWindowForParent()
        {
            return GetMainWindowForParent(null);
        }

        /// <summary>
        /// Returns parent window
        /// </summary>
        public static IWin32Window GetMainWindowForParent(REXContext Context)
        {
            // The candidates in order are REX_ParentCurrent, then REX_Parent, then
            // Context.Control.Parent; an IWin32Window reference is returned at once, without the
            // IsWindow check.
            IntPtr ParentP = IntPtr.Zero;

            #region Parent defined by REX Manager dll.

            if (Context != null)
            {
                object refParentCur = null;

                Context.Control.References.TryGetValue("REX_ParentCurrent", out refParentCur);
                if (refParentCur != null)
                {
                    if (refParentCur is IWin32Window) return (IWin32Window)refParentCur;
                    if (refParentCur is IntPtr) ParentP = (IntPtr)refParentCur;
                }
                // A stored handle that is no longer a live window is passed over to the next
                // candidate.
                if (ParentP == IntPtr.Zero || (!Win32.User32.IsWindow(ParentP)))
                {
                    object refParentRoot = null;
                    Context.Control.References.TryGetValue("REX_Parent", out refParentRoot);
                    if (refParentRoot != null)
                    {
                        if (refParentRoot is IWin32Window) return (IWin32Window)refParentRoot;
                        if (refParentRoot is IntPtr) ParentP = (IntPtr)refParentRoot;
                    }
                }

                if (Context.Control.Parent != null)
                {
                    if (ParentP == IntPtr.Zero || (!Win32.User32.IsWindow(ParentP)))
                    {
                        ParentP = Context.Control.Parent.Handle;
                    }
                }
            }

            // When every candidate fails, the result wraps a zero handle instead of null, so
            // callers always get an object.
            if (ParentP == IntPtr.Zero || (!Win32.User32.IsWindow(ParentP)))
                ParentP = IntPtr.Zero;
            #endregion

            return (IWin32Window)new HWnd(ParentP);
        }
    }
}
