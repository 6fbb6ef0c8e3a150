/*
 * Wraps a COM manager object. Its Get method maps a combination index to the RobotCodeCmbComponent
 * for that index, which can then be read through RobotCodeCmbComponentClass.Get.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("B3DCA3A6-DBD7-11D4-B89F-0050DA76755E")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public class RobotCodeCmbComponentMngrClass : IRobotCodeCmbComponentMngr, RobotCodeCmbComponentMngr 
	{

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743809)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern  RobotCodeCmbComponent Get ( [In, MarshalAs(UnmanagedType.I4)]int cmb_idx );

	}
}
