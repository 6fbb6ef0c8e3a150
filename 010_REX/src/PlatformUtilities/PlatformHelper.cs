/*
 * Process helpers for a Windows Forms host. They report pointer size as a mode and as a name,
 * bring the main window forward and redraw it, run a wait on a flag that keeps pumping messages,
 * and resolve an owner window from a REX context. Because the wait keeps the UI thread processing
 * messages, handlers on that same thread can set the flag.
 */
using System.Diagnostics;
using System.Windows.Forms;
using Win32;

namespace PlatformUtilities
{
	internal static class PlatformHelper
	{
		public static ModeDefinitions.ModeHolder.ModeKind GetPlatformBitness()
		{
			// Pointer size is 4 bytes in a 32-bit process and 8 in a 64-bit one; any other size
			// maps to Automatic.
			if (System.IntPtr.Size == 4)
			{
				return ModeDefinitions.ModeHolder.ModeKind.X86;
			}
			if (System.IntPtr.Size == 8)
			{
				return ModeDefinitions.ModeHolder.ModeKind.X64;
			}
			return ModeDefinitions.ModeHolder.ModeKind.Automatic;
		}

		public static string GetPlatformName()
		{
			switch (GetPlatformBitness())
			{
			case ModeDefinitions.ModeHolder.ModeKind.X86:
				return "x86";
			case ModeDefinitions.ModeHolder.ModeKind.X64:
				return "x64";
			default:
				return "";
			}
		}

		public static void ActivateMainWindow(bool redraw)
		{
			nint mainWindowHandle = Process.GetCurrentProcess().MainWindowHandle;
			User32.SetForegroundWindow(mainWindowHandle);
			if (redraw)
			{
				User32.RECT rect = default(User32.RECT);
				// Uses the same redraw flag value as RedrawMainWindow.
				User32.RedrawWindow(mainWindowHandle, ref rect, System.IntPtr.Zero, 385u);
			}
		}

		public static void RedrawMainWindow()
		{
			nint mainWindowHandle = Process.GetCurrentProcess().MainWindowHandle;
			User32.RECT rect = default(User32.RECT);
			User32.RedrawWindow(mainWindowHandle, ref rect, System.IntPtr.Zero, 385u);
		}

		/// <summary>
		/// Returns true once the flag is seen set and false on timeout. A timeout of zero or less
		/// waits with no limit and never creates the stopwatch.
		/// </summary>
		public static bool WaitWhileFalse(ref bool flag, int sleepMilliseconds, long timeoutMilliseconds)
		{
			bool result = true;
			Stopwatch stopwatch = null;
			if (timeoutMilliseconds > 0)
			{
				stopwatch = new Stopwatch();
				stopwatch.Start();
			}
			while (!flag)
			{
				System.Windows.Forms.Application.DoEvents();
				if (sleepMilliseconds > 0)
				{
					System.Threading.Thread.Sleep(sleepMilliseconds);
				}
				// The timeout is tested after the sleep, so a wait can overrun by up to one sleep
				// interval. The short-circuit keeps a null stopwatch from being read.
				if (timeoutMilliseconds <= 0 || stopwatch.ElapsedMilliseconds <= timeoutMilliseconds)
				{
					continue;
				}
				result = false;
				break;
			}
			if (timeoutMilliseconds > 0 && stopwatch != null)
			{
				stopwatch.Stop();
			}
			return result;
		}

		public static void WaitForFlag(ref bool flag)
		{
			// Polls every 100 ms, gives up after 20 s and discards the result.
			WaitWhileFalse(ref flag, 100, 20000L);
		}

		public static IWin32Window GetParentWindow()
		{
			return GetWindowFromContext(null);
		}

		/// <summary>
		/// Looks up REX_ParentCurrent, then REX_Parent, then the control's parent handle. A stored
		/// IWin32Window is returned at once without an IsWindow check, while a raw handle is kept
		/// only if IsWindow accepts it.
		/// </summary>
		public static IWin32Window GetWindowFromContext(Autodesk.REX.Common.REXContext context)
		{
			nint num = System.IntPtr.Zero;
			if (context != null)
			{
				object value = null;
				context.Control.References.TryGetValue("REX_ParentCurrent", out value);
				if (value != null)
				{
					if (value is IWin32Window)
					{
						return (IWin32Window)value;
					}
					if (value is nint)
					{
						num = (nint)value;
					}
				}
				if (num == System.IntPtr.Zero || !User32.IsWindow(num))
				{
					context.Control.References.TryGetValue("REX_Parent", out value);
					if (value != null)
					{
						if (value is IWin32Window)
						{
							return (IWin32Window)value;
						}
						if (value is nint)
						{
							num = (nint)value;
						}
					}
				}
				if (context.Control.Parent != null && (num == System.IntPtr.Zero || !User32.IsWindow(num)))
				{
					num = context.Control.Parent.Handle;
				}
			}
			// A stale or unknown handle counts as none: no window gives no owner (null), as every
			// Show, ShowDialog and MessageBox takes it, so the wrapper never holds a handle that
			// IsWindow rejects.
			if (num == System.IntPtr.Zero || !User32.IsWindow(num))
			{
				return null;
			}
			return new WindowHandles.WindowHandle(num);
		}
	}
}
