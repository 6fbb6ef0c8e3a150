/*
 * Wraps a raw Win32 window handle so it can be passed as a Windows Forms IWin32Window owner,
 * turned back into an IntPtr, or asked for its window class name, and declares a field-only
 * parameter record with bounds, precision and object-typed values.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using System;
using System.Xml.Serialization;

namespace WindowHandles
{
	internal struct WindowHandle : System.Windows.Forms.IWin32Window
	{
		private IntPtr windowHandle;

		public IntPtr Handle => windowHandle;

		public WindowHandle(IntPtr handle)
		{
			windowHandle = handle;
		}

		public string ReadClassName()
		{
			System.Text.StringBuilder className = new System.Text.StringBuilder(256);
			// GetClassName returns the number of characters it copied, or 0 on failure, so an
			// invalid handle yields an empty string.
			int length = GetClassName(windowHandle, className, 256);
			return className.ToString(0, length);
		}

		[System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint = "GetClassName")]
		private static extern int GetClassName(IntPtr hWnd, [System.Runtime.InteropServices.Out] System.Text.StringBuilder className, int maxCount);

		public static implicit operator IntPtr(WindowHandle window)
		{
			return window.Handle;
		}
	}
}
namespace ParameterValues
{
	internal struct ParameterRecord
	{
		public string Name;

		public double LowerBound;

		public double Tolerance;

		public double UpperBound;

		public int Precision;

		public int Order;

		public double Scale;

		public double Weight;

		public object DefaultValue;

		public object CurrentValue;

		public object LimitValue;
	}
}
