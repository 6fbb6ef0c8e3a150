/*
 * Wraps a native set of finite-element data that can be read either by element index or grouped by
 * object number. GetElem and GetElemForObject do not return the data; they fill a
 * RobotFiniteElementData supplied by the caller and return an int. Write and Read serialize the
 * set through a stream passed as IUnknown.
 */
using System;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[TypeLibType((short)2)]
	[Guid("721EFBFF-0EE6-4D27-8D70-2BE9F771E51D")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	public class RobotFiniteElementDataSetClass : IRobotFiniteElementDataSet, RobotFiniteElementDataSet, IRobotSerializable
	{
		[DispId(1610743809)]
		public virtual extern int GetElem([In] int _elem_idx, [In][MarshalAs(UnmanagedType.Interface)] RobotFiniteElementData _elem_data);

		[DispId(1610743811)]
		public virtual extern int GetObjectNumber([In] int _obj_idx);

		[DispId(1610743812)]
		public virtual extern int GetElemCountForObject([In] int _obj_idx);

		[DispId(1610743813)]
		public virtual extern int GetElemForObject([In] int _obj_idx, [In] int _elem_idx, [In][MarshalAs(UnmanagedType.Interface)] RobotFiniteElementData _ret_data);

		public virtual extern bool Write([In][MarshalAs(UnmanagedType.IUnknown)] object _dest_stream);

		public virtual extern bool Read([In][MarshalAs(UnmanagedType.IUnknown)] object _source_stream);
	}
}
