/*
 * Wraps a native COM collection of extreme values. Both extern calls return a RobotFeExtremeValue
 * marshaled as a COM interface pointer: GetByResType picks the entry by result type and Get picks
 * it by integer index.
 */
using System;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("630B1607-FB76-4979-A393-5421B29941B1")]
	[ComImport]
	public class RobotFeMultiExtremeValueClass : IRobotFeMultiExtremeValue, RobotFeMultiExtremeValue
	{
		[DispId(1610743809)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern RobotFeExtremeValue GetByResType([In] IRobotFeResultType _result_type);

		[DispId(1610743810)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern RobotFeExtremeValue Get([In] int _idx);
	}
}
