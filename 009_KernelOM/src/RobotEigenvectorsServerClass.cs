/*
 * Wraps a COM server of eigenvector results. Both methods return displacement data for a node and
 * a case. They differ only in how the mode is chosen: a single mode number or a mode combination
 * type.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("B3DCA3D8-DBD7-11D4-B89F-0050DA76755E")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public class RobotEigenvectorsServerClass : IRobotEigenvectorsServer, RobotEigenvectorsServer 
	{

		/// <summary>
		/// The three integers are passed in the order node, case, mode. Swapping them would still
		/// compile, because all three are 32-bit ints.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743808)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern  IRobotDisplacementData Value ( [In, MarshalAs(UnmanagedType.I4)]int node_num , [In, MarshalAs(UnmanagedType.I4)]int case_num , [In, MarshalAs(UnmanagedType.I4)]int mode_num );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743809)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern  IRobotDisplacementData CombValue ( [In, MarshalAs(UnmanagedType.I4)]int node_num , [In, MarshalAs(UnmanagedType.I4)]int case_num , [In, MarshalAs(UnmanagedType.Interface)]IRobotModeCombinationType mode_cmb );

	}
}
