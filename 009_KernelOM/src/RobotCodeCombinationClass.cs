/*
 * Wraps a COM combination object. Its declared member, FindByFlag, takes a flag interface and
 * returns a 32-bit integer from the COM object.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("B3DCA3A7-DBD7-11D4-B89F-0050DA76755E")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public class RobotCodeCombinationClass : IRobotCodeCombination, RobotCodeCombination 
	{

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610809349)]
		[return: MarshalAs(UnmanagedType.I4)]
		public virtual extern  int FindByFlag ( [In, MarshalAs(UnmanagedType.Interface)]IRobotCodeCmbFlag cmb_flag );

	}
}
