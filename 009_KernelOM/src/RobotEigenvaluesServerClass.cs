/*
 * Wraps a COM server of eigenvalue results. Value and CombValue both return a RobotEigenvalues
 * interface for a case.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("B3DCA3D4-DBD7-11D4-B89F-0050DA76755E")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public class RobotEigenvaluesServerClass : IRobotEigenvaluesServer, RobotEigenvaluesServer 
	{

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743808)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern  RobotEigenvalues Value ( [In, MarshalAs(UnmanagedType.I4)]int case_num , [In, MarshalAs(UnmanagedType.I4)]int mode_num );

		/// <summary>
		/// Replaces the single mode number used by Value with a mode combination type interface.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743809)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern  RobotEigenvalues CombValue ( [In, MarshalAs(UnmanagedType.I4)]int case_num , [In, MarshalAs(UnmanagedType.Interface)]IRobotModeCombinationType mode_cmb );

	}
}
