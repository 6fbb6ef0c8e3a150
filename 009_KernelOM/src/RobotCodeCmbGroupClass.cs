/*
 * Wraps a COM group object. Cases can be added one at a time by number or all together, and IsFull
 * returns a bool from the COM object.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("B3DCA3E2-DBD7-11D4-B89F-0050DA76755E")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public class RobotCodeCmbGroupClass : IRobotCodeCmbGroup, RobotCodeCmbGroup 
	{

		/// <summary>
		/// Returns a bool from the COM object for the given case number. AddAll, by contrast,
		/// returns nothing.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743812)]
		public virtual extern  bool Add ( [In, MarshalAs(UnmanagedType.I4)]int case_num );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743813)]
		public virtual extern  void AddAll();

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743814)]
		public virtual extern  bool IsFull();

	}
}
