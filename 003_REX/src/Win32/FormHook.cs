using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Collections.Generic;


namespace Win32
{
	/// <summary>
	/// Gives a non-modal form dialog-style keyboard handling through a thread message hook, and
	/// keeps window z-order in step with TabIndex. Modal forms get neither.
	/// </summary>
	public  class FormHook
	{
		static Type[] cantSetTabTypes1 = new Type[] {
			typeof(SplitterPanel),
			typeof(ToolStripContainer),
			typeof(ToolStripContentPanel)
		};

		Form mForm;
		LocalWindowsHook mKeyboardHook;
		List<int> dialogKeys;

		public FormHook(Form form)
		{
			this.mForm =  form;

			//Hook calls might not find controls with Modal Forms or those not shown as a dialog
			form.Shown						+= new EventHandler(Form_Shown);
			form.FormClosed					+= new FormClosedEventHandler(Form_Closed);

			dialogKeys = new List<int>();
			dialogKeys.Add((int)VirtualKeys.VK_DOWN);
			dialogKeys.Add((int)VirtualKeys.VK_UP);
			dialogKeys.Add((int)VirtualKeys.VK_RETURN);
			dialogKeys.Add((int)VirtualKeys.VK_ESCAPE);
			dialogKeys.Add((int)VirtualKeys.VK_LEFT);
			dialogKeys.Add((int)VirtualKeys.VK_RIGHT);
		}

		/// <summary>
		/// Refreshes the Tab order.  Useful if web controls are not in the correct order
		/// </summary>
		public void Update()
		{
			if (!mForm.Modal)
			{
				CalculateTabOrder(this.mForm.Controls);
			}
		}

        public void Update(Control.ControlCollection containerControls)
        {
            if (!mForm.Modal)
            {
                CalculateTabOrder(containerControls);
            }
        }

		void Form_Closed(object sender, FormClosedEventArgs e)
		{
			// The hook exists only if the form was shown non-modal, so otherwise there is nothing
			// to remove.
			if (this.mKeyboardHook == null)
			{
				return;
			}
			this.mKeyboardHook.Uninstall();//this might happen twice with already closed dialogs
			this.mKeyboardHook.HookInvoked -= new LocalWindowsHook.HookEventHandler(this.HookEventHandler1);
		}

		void Form_Shown(object sender, EventArgs e)
		{
			//Needs to be in the Shown event handler, otherwise a lot of the tab order is not set correctly.
			if (!mForm.Modal)
			{
				this.mKeyboardHook = new LocalWindowsHook(User32.HookType.WH_GETMESSAGE);
				this.mKeyboardHook.Install();

				this.mKeyboardHook.HookInvoked += new LocalWindowsHook.HookEventHandler(this.HookEventHandler1);

				CalculateTabOrder(this.mForm.Controls);
			}
		}

		public void WndProc(ref Message m)
		{
			const int WM_CLOSE 						= 0x0010;
			int nnMsg								= m.Msg;
			switch (nnMsg)
			{
				case WM_CLOSE:
				break;
				default: break;
			}
		}
	
		/// <summary>
		/// capture any events 
		/// </summary>
		/// <param name="sender">Sender</param>
		/// <param name="e">Hook arguments</param>
		void HookEventHandler1(Object sender, LocalWindowsHook.HookEventArgs e)
		{
			const int HC_ACTION 					= 0;

			if(e.HookCode >= HC_ACTION)
			{
				// With WH_GETMESSAGE, wParam 1 (PM_REMOVE) means the message is being taken off
				// the queue. Each message is handled once, not again on every peek.
				if (new IntPtr(1) == e.wParam)
				{
					uint Msg 						= (uint)Marshal.ReadInt32(e.lParam,(int)Marshal.OffsetOf( typeof(User32.MSG), "Msg"));
					uint wParam 					= (uint)Marshal.ReadInt32(e.lParam,(int)Marshal.OffsetOf( typeof(User32.MSG), "wParam"));

					if (Msg >= 0x0100 && Msg <= 0x0109)//keyboard messages
					{
                        // Arrows, Enter and Escape bypass IsDialogMessage. Arrows reach the
                        // focused control as usual, and Enter and Escape click the Accept and
                        // Cancel buttons.
                        if(!dialogKeys.Contains((int)wParam))
						{
							//  key up = 0x0101;
							//  key down = 0x0100;
							if (User32.IsDialogMessage(this.mForm.Handle, e.lParam) != 0)
							{
								// IsDialogMessage has already processed the message. Zeroing it
								// turns it into WM_NULL, so the normal loop does not deliver the
								// key a second time.
								Marshal.WriteInt32(e.lParam, (int)Marshal.OffsetOf(typeof(User32.MSG), "Msg"), 0);
								Marshal.WriteInt32(e.lParam, (int)Marshal.OffsetOf(typeof(User32.MSG), "wParam"), 0);
								Marshal.WriteInt32(e.lParam, (int)Marshal.OffsetOf(typeof(User32.MSG), "lParam"), 0);
								return;
							}
						}else if (Msg == 0x0100 && mForm.ContainsFocus)//key down, in this form only
						{
							if (wParam == (uint)VirtualKeys.VK_ESCAPE)
							{
								if (mForm != null && mForm.CancelButton != null)
								{
									mForm.CancelButton.PerformClick();
								}
							}else if (wParam == (uint)VirtualKeys.VK_RETURN && mForm != null && mForm.AcceptButton != null)
							{
								mForm.AcceptButton.PerformClick();
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Panels of split and tool strip containers, and their subclasses, are not repositioned.
		/// Their children still are.
		/// </summary>
		static bool cantSetTab(Control c)
		{
			for(int i = 0; i < cantSetTabTypes1.Length; ++i)
			{
				if (c.GetType().IsSubclassOf(cantSetTabTypes1[i]) || c.GetType().Equals(cantSetTabTypes1[i]))
				{
					return true;
				}
			}

			return false;
		}

        static void CalculateTabOrder(Control.ControlCollection controls)
        {
                const int SWP_FLAGS = 0x041B; // NOSIZE | NOMOVE | NOREDRAW | NOACTIVATE | NOSENDCHANGING

                // Only the first control met for each TabIndex is kept. Others with the same index
                // are neither reordered nor searched for children.
                SortedDictionary<int, Control> tabOrder = new SortedDictionary<int, Control>();
                foreach (Control c in controls)
                {
                    if (tabOrder.ContainsKey(c.TabIndex) == false)
                    {
                        tabOrder.Add(c.TabIndex, c);
                    }
                }
                foreach (KeyValuePair<int, Control> kvp in tabOrder)
                {
                    Control c = kvp.Value;
                      try
                    {
                        if (c.TabStop == true || c is GroupBox || c is Panel)
                        {
                            if (cantSetTab(c) == false)
                            {

                                // Each control is sent to the bottom in ascending TabIndex order,
                                // which leaves z-order equal to tab order, the order
                                // IsDialogMessage tabs through. Indices 0, 1, 2 end up top to
                                // bottom as 0, 1, 2.
                                User32.SetWindowPos(c.Handle, User32.HWND_BOTTOM, 0, 0, 0, 0,
                                                    SWP_FLAGS);

                            }
                        }
                    }
                    catch (NotSupportedException)
                    {//MSDN says we should catch this exception http://msdn.microsoft.com/en-us/library/0d7ay2hw.aspx
                    }
                    CalculateTabOrder(c.Controls);
                }
        }
	}//end class FormHook
}//end namespace Win32
