/*
 * Reads and writes a native finite element's node numbers through COM. Get and Set work on one
 * slot at a time by index, and SetAll and GetAll work on all of them at once through an
 * IRobotNumbersArray. Set reports back with a bool from the native side.
 */
using System;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("B3DCA435-DBD7-11D4-B89F-0050DA76755E")]
	[ComImport]
	public class RobotFiniteElementNodesClass : IRobotFiniteElementNodes, RobotFiniteElementNodes
	{
		[DispId(1610743809)]
		public virtual extern int Get([In] int _node_idx);

		[DispId(1610743810)]
		public virtual extern bool Set([In] int _node_idx, [In] int _node_num);

		[DispId(1610743811)]
		public virtual extern void SetAll([In][MarshalAs(UnmanagedType.Interface)] IRobotNumbersArray _nodes_array);

		[DispId(1610743812)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern IRobotNumbersArray GetAll();
	}
}
