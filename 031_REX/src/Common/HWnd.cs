/*
 * Wraps a raw window handle so WinForms calls that take an IWin32Window (a dialog owner, for
 * example) can use it, converts back to IntPtr implicitly, and reads the window's class name
 * through user32.
 */
using System;

using System.Text;
using System.Windows.Forms;

using System.Runtime.InteropServices;

namespace REX.Common
{
	struct HWnd : IWin32Window
	{
		private IntPtr m_Handle;

		[DllImport("user32.dll")]
		static extern int GetClassName(IntPtr hWnd, [Out] StringBuilder lpClassName, int nMaxCount);

		public HWnd(IntPtr handle) { m_Handle = handle; }

		public string GetClassName()
		{
			StringBuilder sb = new StringBuilder(256);
			int ret = GetClassName(m_Handle, sb, 256);
			// GetClassName returns the number of characters copied, or 0 on failure, so the text
			// is cut to that count; longer names are truncated to 255 characters.
			return sb.ToString(0, ret);
		}

		#region IWin32Window Members

		public IntPtr Handle { get { return m_Handle; } }

		#endregion

		public static implicit operator IntPtr(HWnd hwnd) { return hwnd.Handle; }
	}
}
