/*
 * Wraps native data for one finite element. GetNode returns an int and writes the node's
 * coordinates to three out parameters. Write and Read serialize the object to and from a stream
 * passed as a raw IUnknown pointer.
 */
using System;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[TypeLibType((short)2)]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("973F88D0-0F2C-4182-B885-CD8AB640856C")]
	[ComImport]
	public class RobotFiniteElementDataClass : IRobotFiniteElementData, RobotFiniteElementData, IRobotSerializable
	{
		[DispId(1610743810)]
		public virtual extern int GetNode([In] int _node_idx, out double _ret_x, out double _ret_y, out double _ret_z);

		public virtual extern bool Write([In][MarshalAs(UnmanagedType.IUnknown)] object _dest_stream);

		public virtual extern bool Read([In][MarshalAs(UnmanagedType.IUnknown)] object _source_stream);
	}
}
