/*
 * Wraps a COM component object. Its one method, Get, returns the factor at a 32-bit index as a
 * RobotCodeCmbFactor interface.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("B3DCA3A9-DBD7-11D4-B89F-0050DA76755E")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public class RobotCodeCmbComponentClass : IRobotCodeCmbComponent, RobotCodeCmbComponent 
	{

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743809)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern  RobotCodeCmbFactor Get ( [In, MarshalAs(UnmanagedType.I4)]int idx );

	}
}
