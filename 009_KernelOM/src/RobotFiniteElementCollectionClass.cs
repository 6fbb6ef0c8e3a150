/*
 * Exposes indexed access to a native collection of finite elements. Get returns each item as an
 * IDispatch object typed as object, so callers must cast it to the interface they need.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("B3DCA437-DBD7-11D4-B89F-0050DA76755E")]
	[ComImport]
	public class RobotFiniteElementCollectionClass : IRobotCollection, RobotFiniteElementCollection
	{
		[DispId(2)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object Get([In] int idx);
	}
}
