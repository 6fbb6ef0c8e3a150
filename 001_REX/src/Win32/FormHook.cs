/*
 * Lets a modeless Windows Forms form handle Tab and other dialog keys the way a dialog box does.
 * When the form is shown, a WH_GETMESSAGE hook is installed through LocalWindowsHook. For each
 * keyboard message removed from the queue, most keys are passed to IsDialogMessage for the form,
 * while Escape and Enter click the form's cancel and accept buttons. Child windows are reordered
 * in z-order to match TabIndex, so dialog navigation follows tab order. The hook is removed when
 * the form closes, and modal forms are left alone throughout.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Collections.Generic;

namespace Win32
{
    public class FormHook
    {
        #region Instance Members

        Form mainForm;
        /// <summary>
        /// Stays null for modal forms, because it is only created in Form_Shown for a modeless
        /// form.
        /// </summary>
        LocalWindowsHook hook;

        List<int> combinedKeys;
        #endregion

        public FormHook(Form form)
        {
            mainForm = form;
            mainForm.Shown += new EventHandler(Form_Shown);
            mainForm.FormClosed += new FormClosedEventHandler(Form_Closed);


            // Keys kept away from IsDialogMessage: the four arrows, Enter and Escape; Enter and
            // Escape are instead mapped to the form's buttons in hook_HookInvoked.
            combinedKeys = new List<int>();
            combinedKeys.Add((int)System.Windows.Forms.Keys.Down);
            combinedKeys.Add((int)System.Windows.Forms.Keys.Up);
            combinedKeys.Add((int)System.Windows.Forms.Keys.Enter);
            combinedKeys.Add((int)System.Windows.Forms.Keys.Escape);
            combinedKeys.Add((int)System.Windows.Forms.Keys.Left);
            combinedKeys.Add((int)System.Windows.Forms.Keys.Right);
        }

        #region Public Methods

        /// <summary>
        /// Call after adding or reordering controls so that z-order again matches tab order; does
        /// nothing for a modal form.
        /// </summary>
        public void Update()
        {
            if (mainForm.Modal == false)
                UpdateControlTabStops(mainForm.Controls); 
        }

        public void Update(Control.ControlCollection containerControls)
        {
            if (mainForm.Modal == false)
                UpdateControlTabStops(containerControls);
        }
        #endregion

        #region Event Handling

        private void Form_Closed(object sender, FormClosedEventArgs e)
        {
            // No hook exists if the form was shown modally.
            if (hook == null)
                return;
            hook.Uninstall();
            // A new delegate to the same method and target compares equal, so this removes the
            // handler added in Form_Shown.
            hook.HookInvoked -= new LocalWindowsHook.HookEventHandler(hook_HookInvoked);
        }

        private void Form_Shown(object sender, EventArgs e)
        {
            if(mainForm.Modal == false)
            {
                // Must install hook here because modality is really not set until the form is shown

                // Intercept keyboard messages
                hook = new LocalWindowsHook(User32.HookType.WH_GETMESSAGE);
                hook.Install();
                hook.HookInvoked += new LocalWindowsHook.HookEventHandler(hook_HookInvoked);

                // Do an initial update
                UpdateControlTabStops(mainForm.Controls); 
            }
        }
        #endregion

        public void WndProc(ref Message m)
        {
        }

        private void hook_HookInvoked(Object sender, LocalWindowsHook.HookEventArgs e)
        {
            const int WM_KEYDOWN = 256;
            const int HC_ACTION = 0;
            const int PM_REMOVE = 1;

            // A negative hook code must be passed on unprocessed; a wParam equal to PM_REMOVE
            // means the message is being taken off the queue, so each message is handled once
            // rather than on every peek.
            if ((e.HookCode >= HC_ACTION) && (new IntPtr(PM_REMOVE) == e.wParam))
            {
                // Get message from pointer
                uint message = (uint)Marshal.ReadInt32(e.lParam, (int)Marshal.OffsetOf(typeof(User32.MSG), "Msg"));
                // lParam points to a MSG structure; its Msg and wParam fields give the message id
                // and the virtual-key code.
                uint virtualKeys = (uint)Marshal.ReadInt32(e.lParam, (int)Marshal.OffsetOf(typeof(User32.MSG), "wParam"));

                // Accepts messages 256 through 265, the keyboard message block beginning at
                // WM_KEYDOWN.
                if ((message >= WM_KEYDOWN) && ((message <= WM_KEYDOWN + 9)))
                {
                    if (!combinedKeys.Contains((int)virtualKeys))
                    { 
                         // Send message to main window to see if its a "dialog message"
                        if (User32.IsDialogMessage(mainForm.Handle, (IntPtr)e.lParam) != 0)
                        {
                            // if true remove the messages so no-one else gets to process them
                            Marshal.WriteInt32(e.lParam, (int)Marshal.OffsetOf(typeof(User32.MSG), "Msg"), 0);
                            // Setting Msg to 0 turns the message into WM_NULL, so the target
                            // window ignores a key that IsDialogMessage has already acted on.
                            Marshal.WriteInt32(e.lParam, (int)Marshal.OffsetOf(typeof(User32.MSG), "wParam"), 0);
                            Marshal.WriteInt32(e.lParam, (int)Marshal.OffsetOf(typeof(User32.MSG), "lParam"), 0);
                        }
                    }
                    else if (message == WM_KEYDOWN && mainForm.ContainsFocus)
                    {
                        // Only the key-down is used, and only while focus is inside the form;
                        // arrow keys reach this branch but match neither case, so they pass
                        // through to normal processing.
                        if (virtualKeys == (int) Keys.Escape)
                        {
                            if(mainForm != null && mainForm.CancelButton != null)
                               mainForm.CancelButton.PerformClick();
                        }
                        else if (virtualKeys == (int)Keys.Enter)
                        {
                            if (mainForm != null && mainForm.AcceptButton != null)
                                mainForm.AcceptButton.PerformClick();
                        }
                    }
                }
            }
        }

        #region Private Methods
        /// <summary>
        /// Container types that are never repositioned themselves, though their children still are;
        /// subclasses of these types count too.
        /// </summary>
        static Type[] containerControlTypes = new Type[] { typeof(SplitterPanel) , typeof(ToolStripContainer), typeof(ToolStripContentPanel) };
        private static bool IsContainerType(Control ctrl)
        {
            foreach (Type type in containerControlTypes )
            {
                if (ctrl.GetType().IsSubclassOf(type) || ctrl.GetType().Equals(type))
                    return true;
            }
                
            return false;
        }
        private static void UpdateControlTabStops(Control.ControlCollection controls)
        {
            const int SWP_NOSIZE = 0x0001;
            const int SWP_NOMOVE = 0x0002;
            const int SWP_NOREDRAW = 0x0008;
            const int SWP_NOACTIVATE = 0x0010;
            const int SWP_NOSENDCHANGING = 0x0400;

            // Sort the controls by their tab index order
            SortedDictionary<int, Control> sortedControls = new SortedDictionary<int, Control>();
            Control ctrl;
            foreach (Object obj in controls)
            {
                ctrl = (Control)obj;
                // Controls sharing a TabIndex keep only the first one met; later ones are skipped
                // entirely, including their children.
                if (!sortedControls.ContainsKey(ctrl.TabIndex))
                    sortedControls.Add(ctrl.TabIndex, ctrl);
            }

            foreach (KeyValuePair<int, Control> kvp in sortedControls)
            {
                ctrl = (Control)kvp.Value;
                try
                {
                    // Only tab stops, group boxes and panels are moved; other controls keep their
                    // z-order place.
                    if ((ctrl.TabStop || ctrl is GroupBox || ctrl is Panel) && !IsContainerType(ctrl))
                    {
                        // Each control, in ascending TabIndex, is sent to the bottom without
                        // moving, sizing or activating it, so the last one ends lowest; for
                        // TabIndex 0, 1, 2 the z-order from the top becomes 0, 1, 2, the order
                        // dialog navigation walks.
                        User32.SetWindowPos(ctrl.Handle, (IntPtr)User32.HWND_BOTTOM, 0, 0, 0, 0, SWP_NOSIZE | SWP_NOMOVE | SWP_NOREDRAW | SWP_NOACTIVATE | SWP_NOSENDCHANGING);
                    }
                }
                catch (NotSupportedException)
                {
                }

                // Recursion runs for every kept control whether or not it was moved, so controls
                // nested in containers are ordered too.
                if (ctrl.Controls != null && ctrl.Controls.Count > 0)
                    UpdateControlTabStops(ctrl.Controls); // recursion
            }
        }
        #endregion
    }
}
