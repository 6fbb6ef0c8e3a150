/*
 * Process-level helpers: they report bitness from pointer size, bring the current process's main
 * window forward and redraw it, and pump Windows Forms messages until a flag is set or a time
 * limit passes. They also choose a parent window for dialogs from context references. That choice
 * tries "REX_ParentCurrent", then "REX_Parent", then Control.Parent. A stored IWin32Window is
 * returned at once, while raw handles are checked with IsWindow.
 */
using System;
using System.Windows.Forms;
using System.Diagnostics;
using System.Threading;
using Autodesk.REX.Common;
using Win32;

namespace REX.Shared.Common
{
    public static class REXLibrary
    {
        /// <summary>
        /// Получить тип разрядности среды из перечислителя.
        /// </summary>
        /// <returns>Вычисленный флаг разрядности среды.</returns>
        public static REXEnums.ProcessArchitecture GetProcessArchitectureByEnum()
        {
            // A pointer size of 4 bytes means x86 and 8 bytes means x64. Any other size gives
            // Other.
            if (IntPtr.Size == 4)
                return REXEnums.ProcessArchitecture.x86;
            else
            {
                if (IntPtr.Size == 8)
                    return REXEnums.ProcessArchitecture.x64;
            }
            return REXEnums.ProcessArchitecture.Other;
        }

        /// <summary>
        /// Получить разрядность среды.
        /// </summary>
        /// <returns>Разрядность среды в текстовом варианте.</returns>
        public static string GetProcessArchitecture()
        {
            // Other becomes "", the same text as an absent architecture attribute in settings.
            REXEnums.ProcessArchitecture arch = REXLibrary.GetProcessArchitectureByEnum();
            if (arch == REXEnums.ProcessArchitecture.Other)
                return "";
            if (arch == REXEnums.ProcessArchitecture.x64)
                return "x64";
            if (arch == REXEnums.ProcessArchitecture.x86)
                return "x86";
            return "";
        }
        
        
        public static void ActivateMainWindow(bool Redraw)
        {
            IntPtr hWnd = Process.GetCurrentProcess().MainWindowHandle;
            User32.SetForegroundWindow(hWnd);
            if (Redraw)
                RedrawMainWindow();
        }

        public static void RedrawMainWindow()
        {
            IntPtr hWnd = Process.GetCurrentProcess().MainWindowHandle;
            User32.RECT Rect = new User32.RECT();
            User32.RedrawWindow(hWnd, ref Rect, (IntPtr)0, 0x181u);
        }

        /// <summary>
        /// Semaphore is passed by ref, so handlers run inside DoEvents can set it and end the wait.
        /// It returns false once CriticalTime milliseconds pass. A CriticalTime of zero or less
        /// waits without limit, and a SleepTime of zero or less polls without sleeping. If
        /// Semaphore is already true, it returns true immediately.
        /// </summary>
        public static bool ModalLoop(ref bool Semaphore, int SleepTime, long CriticalTime)
        {
            bool Continue = true;
            Stopwatch t = null;
            if (CriticalTime > 0)
            { 
                t = new Stopwatch();
                t.Start();
            }
            while (!Semaphore)
            {
                Application.DoEvents();
                if (SleepTime > 0)
                    Thread.Sleep(SleepTime);
                if (CriticalTime > 0 && t.ElapsedMilliseconds > CriticalTime)
                {
                    Continue = false;
                    break;
                }
            }
            if (CriticalTime > 0 && t != null)
                t.Stop();
            return Continue;
        }
        
        public static void ModalLoop(ref bool Semaphore)
        {
            // Polls every 100 ms and gives up after 20000 ms. The timeout result is discarded.
            ModalLoop(ref Semaphore, 100, 20000);
        }
        
        /// <summary>
        /// Получить родительское окно для формы.
        /// </summary>
        /// <returns>Родительское окно.</returns>
        public static IWin32Window GetMainWindowForParent()
        {
            // A null context skips every lookup and yields a wrapper around a zero handle.
            return GetMainWindowForParent(null);
        }

        /// <summary>
        /// Получить родительское окно для формы.
        /// </summary>
        /// <returns>Родительское окно.</returns>
        public static IWin32Window GetMainWindowForParent(REXContext Context)
        {
            IntPtr hParentWnd = (IntPtr)0;
            if (Context != null)
            {
                object Obj = null;
                Context.Control.References.TryGetValue("REX_ParentCurrent", out Obj);
                if (Obj != null)
                {
                    // A stored window wrapper is returned without any IsWindow check.
                    if (Obj is IWin32Window)
                        return Obj as IWin32Window;
                    else if (Obj is IntPtr)
                        hParentWnd = (IntPtr)Obj;
                }

                // "REX_Parent" is consulted only when the current-parent entry gave no usable
                // handle.
                if (hParentWnd == (IntPtr)0 || !User32.IsWindow(hParentWnd))
                {
                    Context.Control.References.TryGetValue("REX_Parent", out Obj);
                    if (Obj != null)
                    {
                        if (Obj is IWin32Window)
                            return Obj as IWin32Window;
                        else if (Obj is IntPtr)
                            hParentWnd = (IntPtr)Obj;
                    }
                }

                // Приложение указано как родитель
                if (Context.Control.Parent != null)
                {
                    if (hParentWnd == (IntPtr)0 || !User32.IsWindow(hParentWnd))
                        hParentWnd = Context.Control.Parent.Handle; 
                }
            }

            // Нету валидного окна
            if (hParentWnd == (IntPtr)0 || !User32.IsWindow(hParentWnd))
                hParentWnd = (IntPtr)0;

            return new HWnd(hParentWnd);
        }
    }
}
