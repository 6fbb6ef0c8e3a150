/*
 * Wraps a native list of result types. Add and Remove change what it holds, Get reads one entry
 * back by integer index, and every call is forwarded through COM to the object whose class ID is
 * given in the Guid attribute.
 */
using System;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("E9BFF64F-9292-4D64-8A7C-7E80FE8273FD")]
	[ComImport]
	public class RobotFeMultiResultTypeClass : IRobotFeMultiResultType, RobotFeMultiResultType
	{
		[DispId(1610743809)]
		public virtual extern void Add([In] IRobotFeResultType _result_type);

		[DispId(1610743810)]
		public virtual extern void Remove([In] IRobotFeResultType _result_type);

		[DispId(1610743811)]
		public virtual extern IRobotFeResultType Get([In] int _idx);
	}
}
