/*
 * Attaches keyboard and tab-order handling to a modeless WinForms form. When the form is shown, a
 * thread-local WH_GETMESSAGE hook is installed, and each message removed from the queue is
 * inspected. Most key messages go through IsDialogMessage for dialog-style navigation. Arrow keys,
 * Enter and Escape pass through, with Enter and Escape clicking the form's accept or cancel
 * button. The Win32 child window order is rearranged recursively to follow TabIndex. Closing the
 * form removes the hook. Modal forms are left untouched because they already get dialog key
 * handling.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace Win32
{
    public class FormHook
    {
        /// <summary>
        /// Controls of these types, or subclasses of them, still have their children reordered but
        /// are not repositioned themselves.
        /// </summary>
        private static Type[] ContainerControls = new Type[]
        {
            typeof(SplitterPanel),
            typeof(ToolStripContainer),
            typeof(ToolStripContentPanel)
        };
        /// <summary>
        /// Virtual-key codes kept out of IsDialogMessage so the focused control receives them
        /// directly.
        /// </summary>
        private List<int> NeedKeys = null;

        private Form RootForm = null;
        LocalWindowsHook dotNetMsgHook;
        public FormHook(Form form)
        {
            RootForm = form;
            RootForm.Shown += new EventHandler(RootForm_Shown);
            RootForm.FormClosed += new FormClosedEventHandler(RootForm_FormClosed);
            this.NeedKeys = new List<int>();
            this.NeedKeys.Add((int)System.Windows.Forms.Keys.Down);
            this.NeedKeys.Add((int)System.Windows.Forms.Keys.Up);
            this.NeedKeys.Add((int)System.Windows.Forms.Keys.Enter);
            this.NeedKeys.Add((int)System.Windows.Forms.Keys.Escape);
            this.NeedKeys.Add((int)System.Windows.Forms.Keys.Left);
            this.NeedKeys.Add((int)System.Windows.Forms.Keys.Right);
        }
        public void Update()
        {
            // Call after adding or replacing controls so the new controls join the Win32 tab
            // order.
            if (RootForm.Modal == false)
                setTabIndex(RootForm.Controls);
        }
        public void Update(Control.ControlCollection containerControls)
        {
            if (RootForm.Modal == false)
                setTabIndex(containerControls);
        }
        void RootForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Null when the form was modal, because no hook was installed in that case.
            if (this.dotNetMsgHook == null)
                return;
            this.dotNetMsgHook.Uninstall();
            this.dotNetMsgHook.HookInvoked -= new LocalWindowsHook.HookEventHandler(KeyBoardHook_HookInvoked); 
        }
        void RootForm_Shown(object sender, EventArgs e)
        {
            // The hook is installed before the tab order is applied, and it stays active until
            // FormClosed uninstalls it.
            if (RootForm.Modal == false)
            {
                this.dotNetMsgHook = new LocalWindowsHook(User32.HookType.WH_GETMESSAGE);

                this.dotNetMsgHook.Install();
                this.dotNetMsgHook.HookInvoked += new LocalWindowsHook.HookEventHandler(KeyBoardHook_HookInvoked);
                setTabIndex(RootForm.Controls);
            }
        }

        public void WndProc(ref System.Windows.Forms.Message m)
        {
            switch (m.Msg)
            {
                case User32.WM_KEYDOWN:
                    break;
                case User32.WM_KEYUP:
                    break;
            }
        }
        

        void KeyBoardHook_HookInvoked(object sender, LocalWindowsHook.HookEventArgs e)
        {
            if (e.HookCode >= 0)
            {
                IntPtr isRemove = new IntPtr(1);      //0x00 or 0x01  1:peekMessage中にのみ1と判定される処理継続
                // For a WH_GETMESSAGE hook, wParam is PM_REMOVE (1) when the message is being
                // taken off the queue, so each key message is handled once and peeks are ignored.
                // lParam points to the MSG, whose fields are read and written by offset.
                if (isRemove == e.wParam)
                {
                    int msg = Marshal.ReadInt32(e.lParam, Marshal.OffsetOf(typeof(User32.MSG), "Msg").ToInt32());
                    int wParam = Marshal.ReadInt32(e.lParam, Marshal.OffsetOf(typeof(User32.MSG), "wParam").ToInt32());
                    // Range of keyboard messages starting at WM_KEYDOWN (0x0100 = 256).
                    if (msg >= 0x0100 && msg <= 0x0109)
                    {
                        if (NeedKeys.Contains(wParam) == false)
                        {
                            // When IsDialogMessage has already processed the message for the form,
                            // the MSG is overwritten with WM_NULL and zero parameters. The
                            // ordinary dispatch that follows then does nothing, and the key is not
                            // handled twice.
                            if (User32.IsDialogMessage(RootForm.Handle, e.lParam) != 0)
                            {
                                //IsDialogMessageはform表示中のすべてのキーメッセージ(keydown,keyup,keyinput)でtrueを返す
                                //trueならば該当コントロールで以下のメッセージを受け取る
                                //WM_KEYDOWN = 256
                                //WM_KEYUP = 257
                                //WM_CHAR(キー特定の入力メッセージ)= 258
                                Marshal.WriteInt32(e.lParam, Marshal.OffsetOf(typeof(User32.MSG), "Msg").ToInt32(), (int)User32.WMConstants.WM_NULL);
                                Marshal.WriteInt32(e.lParam, Marshal.OffsetOf(typeof(User32.MSG), "wParam").ToInt32(), 0);
                                Marshal.WriteInt32(e.lParam, Marshal.OffsetOf(typeof(User32.MSG), "lParam").ToInt32(), 0);
                            }
                        }
                        else if (msg == User32.WM_KEYDOWN && RootForm.ContainsFocus)
                        {
                            switch ((Keys)wParam)
                            {
                                case Keys.Escape:
                                    if (RootForm != null && RootForm.CancelButton != null)
                                    {
                                        RootForm.CancelButton.PerformClick();
                                    }
                                    break;
                                case System.Windows.Forms.Keys.Enter:
                                    if (RootForm != null && RootForm.AcceptButton != null)
                                    {
                                        RootForm.AcceptButton.PerformClick();
                                    }
                                    break;
                                default:
                                    break;
                            }
                        }
                    }
                }
            }
        }

        static private bool IsContainerControl(Control control)
        {
            foreach (Type ct in ContainerControls)
            {
                // Matches the exact type or any type derived from it.
                if (control.GetType().IsSubclassOf(ct) || control.GetType().Equals(ct))
                    return true;
            }
            return false;
        }
        static private void setTabIndex(Control.ControlCollection containerControls)
        {
            // Orders this level by TabIndex. A duplicate TabIndex keeps only the first control
            // found, and later ones are skipped along with their children. For example, TabIndex
            // values 2, 0, 2 are visited as 0 and then the first 2.
            SortedDictionary<int,Control> tabDic = new SortedDictionary<int,Control>();
            foreach (Control ctl in containerControls)
            {
                if(tabDic.ContainsKey(ctl.TabIndex) == false)
                    tabDic.Add(ctl.TabIndex, ctl);
            }
            
            
            foreach (KeyValuePair<int, Control> pair in tabDic)
            {
                Control ctl = pair.Value;
                try
                {
                    // Each control moved to HWND_BOTTOM goes after the ones already moved, so
                    // after the loop the sibling window order, which IsDialogMessage follows for
                    // Tab, matches ascending TabIndex.
                    if (ctl.TabStop || ctl is GroupBox || ctl is Panel)
                    {
                        if (IsContainerControl(ctl) == false)
                        {
                            //再選択しないようにWin32APIを使用
                            //WmSetFocusDefWndProcで再選択した場合、入力担当から外れスクロールが効かなくなる
                            //入力担当の特定ウィンドウはKeyDown,KeyUpのみ行うので、他の処理(タブを動かす操作など)はコントロール任せとする
                            User32.SetWindowPos(ctl.Handle,
                                                User32.HWND_BOTTOM,
                                                0,
                                                0,
                                                0,
                                                0,
                                                0x041B
                                                );
                        }
                    }
                }
                catch (NotSupportedException)
                {
                    //multigridexをfalseで作成されるとflexgridがこのエラーを出す
                }

                // Recursion runs for every kept control, including ones that were not
                // repositioned, so nested containers get the same ordering.
                setTabIndex(ctl.Controls);
            }
        }
    }
}
