/*
 * Wraps a COM server of FRF results. Value returns a RobotFRFResults interface for a node, a case
 * and a step, each given as a 32-bit integer.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("7A194088-E594-4B4B-9649-442A6371018D")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public class RobotFRFResultServerClass : IRobotFRFResultServer, RobotFRFResultServer 
	{

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743808)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern  RobotFRFResults Value ( [In, MarshalAs(UnmanagedType.I4)]int _node , [In, MarshalAs(UnmanagedType.I4)]int _case , [In, MarshalAs(UnmanagedType.I4)]int _step );
	}
}
