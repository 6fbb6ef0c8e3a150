using System;
using System.Collections.Generic;
using Win32;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace Win32
{
    /// <summary>
    /// Routes keyboard messages of a modeless form through IsDialogMessage, which gives it Tab
    /// navigation. Enter and Esc are mapped to AcceptButton and CancelButton. Modal forms are never
    /// hooked and never reordered.
    /// </summary>
    public class FormHook
    {
        #region Private fields
        Form form;
        LocalWindowsHook hook;
        List<int> hotKeys;
        #endregion

        #region Construction
        /// <summary>
        /// Hook for forms. Must be initialized in the constructor and updated at on form 'Load' and 'Shown' events.
        /// Be careful using it in multi-threading environment.
        /// </summary>
        /// <param name="form">An instance of the form</param>
        public FormHook(Form form)
        {
            this.form = form;
            this.form.Shown += new EventHandler(form_Shown);
            this.form.FormClosed += new FormClosedEventHandler(form_FormClosed);

            hotKeys = new List<int>();
            // These keys bypass IsDialogMessage. Enter and Esc are handled in the hook, and the
            // arrows reach the focused control unchanged.
            hotKeys.Add(40); // Down
            hotKeys.Add(38); // Up
            hotKeys.Add(13); // Enter
            hotKeys.Add(27); // Esc
            hotKeys.Add(37); // Left
            hotKeys.Add(39); // Right
        }

        void form_FormClosed(object sender, FormClosedEventArgs e)
        {
            // The hook is null when the form was modal or closed before Shown.
            if (hook == null)
                return;

            hook.Uninstall();
            hook.HookInvoked -= new LocalWindowsHook.HookEventHandler(hook_HookInvoked);
        }

        void form_Shown(object sender, EventArgs e)
        {
            if (!form.Modal)
            {
                hook = new LocalWindowsHook(User32.HookType.WH_GETMESSAGE);
                hook.Install();
                hook.HookInvoked += new LocalWindowsHook.HookEventHandler(hook_HookInvoked);

                // Reordering runs after Shown, once the child windows exist.
                UpdateControls(form.Controls);
            }
        } 
        #endregion

        #region Public methods
        /// <summary>
        /// Call this method within the WndProc() method of the form
        /// </summary>
        /// <param name="m">Message to filter</param>
        public void WndProc(ref Message m)
        {
        }
                
        /// <summary>
        /// Updates all children TabStop styles from base form
        /// </summary>
        public void Update()
        {
            if (!form.Modal)
                UpdateControls(form.Controls);
        }

        /// <summary>
        /// Updates all children TabStop styles from specific control collection
        /// </summary>
        public void Update(Control.ControlCollection containerControls)
        {
            if (!form.Modal)
                UpdateControls(containerControls);
        }
        #endregion

        #region Private methods

        static void UpdateControls(Control.ControlCollection containerControls)
        {
            // We need to order the collection because controls have no ZOrder relation with TabIndex
            SortedDictionary<int, Control> controls = new SortedDictionary<int, Control>();
            foreach (Control ctrl in containerControls)
                if (!controls.ContainsKey(ctrl.TabIndex))
                    controls.Add(ctrl.TabIndex, ctrl);

            // now the ordered dictionary should match the visual tab ordering          

            foreach (KeyValuePair<int, Control> kvp in controls)
            {
                Control ctrl = kvp.Value;
                try
                {
                    // Each SetWindowPos to HWND_BOTTOM moves the window to the end of the z order.
                    // Visiting controls in ascending TabIndex therefore leaves the z order
                    // matching the tab order, which IsDialogMessage navigates by.
                    if (ctrl.TabStop || ctrl is GroupBox || ctrl is Panel)
                        if (!SpecialControl(ctrl))
                            User32.SetWindowPos(ctrl.Handle, User32.HWND_BOTTOM, 0, 0, 0, 0,
                                0x041B); // SWP_NOSIZE | SWP_NOMOVE | SWP_NOREDRAW | SWP_NOACTIVATE | SWP_NOSENDCHANGING
                }
                catch (NotSupportedException)
                {
                    // this happens for controls that don't have windows, yet
                }

                // Children are visited whether or not their parent was moved.
                UpdateControls(ctrl.Controls);
            }
        }

        static Type[] SPECIAL_CONTROLTYPES = new Type[] { typeof(SplitterPanel), typeof(ToolStripContainer), typeof(ToolStripContentPanel) };
        static bool SpecialControl(Control ctrl)
        {
            // Exact types and their subclasses are both left in place.
            foreach (Type t in SPECIAL_CONTROLTYPES)
                if (ctrl.GetType().IsSubclassOf(t) || ctrl.GetType().Equals(t))
                    return true;
            return false;
        }
        #endregion

        #region Win32 API Hook

        void hook_HookInvoked(object sender, LocalWindowsHook.HookEventArgs e)
        {
            if (e.HookCode >= 0)
            {
                // Handling only removed messages keeps a message that is merely peeked from being
                // processed twice.
                if (new IntPtr(1) == e.wParam)
                {
                    // 1 = PM_REMOVE (message will be removed from queue)
                    uint msg = (uint)Marshal.ReadInt32(e.lParam, (int)Marshal.OffsetOf(typeof(User32.MSG), "Msg"));
                    uint key = (uint)Marshal.ReadInt32(e.lParam, (int)Marshal.OffsetOf(typeof(User32.MSG), "wParam"));

                    // This is the Win32 keyboard message range.
                    if (msg >= 256 && msg <= 265)
                    {
                        if (!hotKeys.Contains((int)key))
                        {
                            if (User32.IsDialogMessage(form.Handle, e.lParam) != 0)
                            {
                                // The MSG is zeroed in place, so the application's loop dispatches
                                // an empty message instead of handling the key again.
                                Marshal.WriteInt32(e.lParam, (int)Marshal.OffsetOf(typeof(User32.MSG), "Msg"), 0);
                                Marshal.WriteInt32(e.lParam, (int)Marshal.OffsetOf(typeof(User32.MSG), "wParam"), 0);
                                Marshal.WriteInt32(e.lParam, (int)Marshal.OffsetOf(typeof(User32.MSG), "lParam"), 0);
                                return;
                            }
                        }
                        else if (msg == 256 && form.ContainsFocus)
                        { 
                            // Escape key
                            if (key == 27)
                            {
                                // Without a CancelButton, Esc falls through and is delivered
                                // normally.
                                if (form != null && form.CancelButton != null)
                                {
                                    form.CancelButton.PerformClick();
                                    Marshal.WriteInt32(e.lParam, (int)Marshal.OffsetOf(typeof(User32.MSG), "Msg"), 0);
                                    Marshal.WriteInt32(e.lParam, (int)Marshal.OffsetOf(typeof(User32.MSG), "wParam"), 0);
                                    Marshal.WriteInt32(e.lParam, (int)Marshal.OffsetOf(typeof(User32.MSG), "lParam"), 0);
                                    return;
                                }
                            }
                            // Enter key
                            else if (key == 13)
                            {
                                // The message is not cleared here, so Enter is still dispatched
                                // after the click.
                                if (form != null && form.AcceptButton != null)                                    
                                    form.AcceptButton.PerformClick();
                            }
                        }
                    }
                }
            }
        } 
        #endregion
    }
}
