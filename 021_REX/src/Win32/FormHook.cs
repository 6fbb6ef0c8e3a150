/*
 * Makes a non-modal WinForms form handle keyboard navigation like a dialog box. When the form is
 * shown, a WH_GETMESSAGE hook is installed through LocalWindowsHook and the controls are reordered
 * so that window Z-order follows TabIndex; the hook is removed when the form closes. Keyboard
 * messages taken from the queue go to IsDialogMessage unless they are hot keys, and Escape or
 * Enter key-downs click the form's cancel or accept button. Modal forms get neither the hook nor
 * the reordering.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace Win32
{
    public class FormHook
    {
        #region FormHook members

        /// <summary>
        /// Container types skipped when reordering, together with any subclass of them; their
        /// children are still processed.
        /// </summary>
        private static Type[] unselectable_runtime_controls = new Type[]
        {
            typeof(System.Windows.Forms.SplitterPanel),
            typeof(System.Windows.Forms.ToolStripContainer),
            typeof(System.Windows.Forms.ToolStripContentPanel)
        };

        private Form m_form = null;
        private LocalWindowsHook hook;
        /// <summary>
        /// Virtual-key codes kept away from IsDialogMessage, so arrows, Enter and Escape reach the
        /// focused control and the button handling in the hook.
        /// </summary>
        private List<int> m_hot_keys = null;
        #endregion

        #region FormHook interface

        public FormHook(Form form)
        {
            m_form = form;
            m_form.Shown += new EventHandler(form_Shown);
            m_form.FormClosed += new FormClosedEventHandler(form_Closed);

            m_hot_keys = new List<int>();
            m_hot_keys.Add((int)User32.VK_UP);      // arrow up
            m_hot_keys.Add((int)User32.VK_DOWN);    // arrow down
            m_hot_keys.Add((int)User32.VK_RETURN);  // enter
            m_hot_keys.Add((int)User32.VK_ESCAPE);  // escape
            m_hot_keys.Add((int)User32.VK_LEFT);    // arrow left
            m_hot_keys.Add((int)User32.VK_RIGHT);   // arrow right
        }

        /// <summary>
        /// Returns at once if no hook was installed, as for modal forms.
        /// </summary>
        private void form_Closed(object sender, FormClosedEventArgs e)
        {
            if (hook == null)
                return;

            hook.Uninstall();
            hook.HookInvoked -= new LocalWindowsHook.HookEventHandler(hook_HookInvoked);
        }

        private void form_Shown(object sender, EventArgs e)
        {
            if (m_form.Modal == false)
            {
                // install hook
                hook = new LocalWindowsHook(User32.HookType.WH_GETMESSAGE);
                hook.Install();
                hook.HookInvoked += new LocalWindowsHook.HookEventHandler(hook_HookInvoked);
                Update(m_form.Controls);
            }
        }

        /// <summary>
        /// Call after controls are added or their TabIndex changes so the Z-order matches again; it
        /// has no effect on modal forms.
        /// </summary>
        public void Update()
        {
            if (m_form.Modal == false)
            {
                Update(m_form.Controls);
            }
        }

        public void Update(Control.ControlCollection containerControls)
        {
            if (m_form.Modal == false)
            {
                Update_private(containerControls);
            }
        }

        public void WndProc(ref Message m)
        {
            if (m.Msg == (int)User32.WM.CREATE)
            {
            }

            if (m.Msg == (int)User32.WM.DESTROY)
            {
            }
        }

        /// <summary>
        /// Acts only on non-negative hook codes and on messages being removed from the queue, so a
        /// message that is only peeked is not handled twice. The MSG structure that lParam points
        /// to is read field by field using offsets from User32.MSG.
        /// </summary>
        private void hook_HookInvoked(object sender, LocalWindowsHook.HookEventArgs e)
        {
            // ProcessMessages
            if (e.HookCode >= 0 &&
                (IntPtr)(int)User32.PM.REMOVE == e.wParam)
            {
                // read the message from lParam
                uint msg = (uint)Marshal.ReadInt32(e.lParam,
                    Marshal.OffsetOf(typeof(User32.MSG), "Msg").ToInt32());
                // For keyboard messages wParam carries the virtual-key code that is compared with
                // the hot keys.
                uint vk  = (uint)Marshal.ReadInt32(e.lParam,
                    Marshal.OffsetOf(typeof(User32.MSG), "wParam").ToInt32());

                // is it a key?
                if (msg >= 0x0100u &&
                    msg <= 0x0109u)
                {
                    // is it an ordinary key?
                    if (!m_hot_keys.Contains((int)vk))
                    {
                        // Once IsDialogMessage has handled the message, its fields are zeroed in
                        // place, so the message loop receives an empty message and does not
                        // dispatch the key again.
                        if (User32.IsDialogMessage(m_form.Handle, e.lParam) != 0)
                        {
                            // stop message continuation
                            Marshal.WriteInt32(e.lParam,
                                Marshal.OffsetOf(typeof(User32.MSG), "Msg").ToInt32(),
                                0);
                            // stop message continuation
                            Marshal.WriteInt32(e.lParam,
                                Marshal.OffsetOf(typeof(User32.MSG), "wParam").ToInt32(),
                                0);
                            // just in case
                            Marshal.WriteInt32(e.lParam,
                                Marshal.OffsetOf(typeof(User32.MSG), "lParam").ToInt32(),
                                0);
                        }
                    }
                    else if (msg == 0x0100u && m_form.ContainsFocus)
                    {
                        // Only a key-down of Escape or Enter while focus is inside the form clicks
                        // the cancel or accept button; the arrow hot keys pass through untouched.
                        if (vk == (uint)User32.VK_ESCAPE)
                        {
                            if (m_form != null && m_form.CancelButton != null)
                                m_form.CancelButton.PerformClick();
                        }
                        else if (vk == (uint)User32.VK_RETURN)
                        {
                            if (m_form != null && m_form.AcceptButton != null)
                                m_form.AcceptButton.PerformClick();
                        }
                    }
                }
            }
        }
        #endregion

        #region Private functions

        /// <summary>
        /// True when the control's type is one of the listed container types or derives from one.
        /// </summary>
        private static bool ignore_tab_stop(Control control)
        {
            foreach (Type control_type in unselectable_runtime_controls)
            {
                if (control.GetType().IsSubclassOf(control_type) ||
                    control.GetType().Equals(control_type))
                    return true;
            }
            return false;
        }
        /// <summary>
        /// Each selected control is moved to the bottom of the Z-order in ascending TabIndex order,
        /// so the last one moved ends lowest. Controls with TabIndex 0, 1 and 2 end first, second
        /// and third from the top, the order IsDialogMessage tabs through.
        /// </summary>
        private static void Update_private(Control.ControlCollection containerControls)
        {
	        // we need to iterate via controls sorted by TabIndex
            SortedDictionary<int, Control> dic_sorted_by_tab_index = new SortedDictionary<int, Control>();

            foreach (Control control in containerControls)
            {
                // When controls share a TabIndex only the first one met is kept; the others are
                // neither reordered nor searched for children.
                if (!dic_sorted_by_tab_index.ContainsKey(control.TabIndex))
                    dic_sorted_by_tab_index.Add(control.TabIndex, control);
            }

            foreach (KeyValuePair<int,Control> pair in dic_sorted_by_tab_index)
            {
                Control control = pair.Value;

                try
                {
                    // Group boxes and panels are reordered even without TabStop, so tabbing enters
                    // each container at its TabIndex position.
                    if ((control.TabStop || control is System.Windows.Forms.GroupBox || control is System.Windows.Forms.Panel) &&
                        ignore_tab_stop(control) == false)
                    {
                        // SWP_NOSIZE | SWP_NOMOVE | SWP_NOREDRAW | SWP_NOACTIVATE | SWP_NOSENDCHANGING
                        Win32.User32.SetWindowPos(control.Handle, User32.HWND_BOTTOM, 0, 0, 0, 0, 
                                                    0x0001 | 0x0002 | 0x0008 | 0x0010 | 0x0400);
                    }
                }
                catch (NotSupportedException)
                {
                    // sometimes this exception is arisen
                    // the reason is unknown but we don't care
                }

                // Recursion runs for every kept control, including skipped container types and
                // controls whose reordering threw, so nested controls are ordered within their own
                // parent.
                Update_private(control.Controls);
            }
        }
        #endregion
    }
}
