/*
 * Declares a COM-imported class with no managed method bodies: the runtime's interop layer
 * forwards each extern call to the COM object registered under this GUID. The type library
 * metadata marks the class as creatable. Strings cross the boundary as BSTRs, and the COM side
 * fills Get's out parameters. Write and Read have no DispId and receive their streams as raw
 * IUnknown pointers.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


namespace KernelOM
{

	// Wrapper class for COM class RobotLinearReleaseDefListClass
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("D9AA5F20-D6A1-4D36-A06B-C2978378F596")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport()]
	public class RobotLinearReleaseDefListClass : IRobotLinearReleaseDefList, RobotLinearReleaseDefList, IRobotSerializable
	{
		/// <summary>
		/// Add takes five values whose types and order match the five out parameters of Get. The
		/// int it returns comes straight from the COM method.
		/// </summary>
		[DispId(0x60020001)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual int Add([In] int _edge_obj_num, [In] int _edge_idx, [In] int _obj_num, [In] int _part_idx, [In, MarshalAs(UnmanagedType.BStr)] string _label_name);

		[DispId(0x60020002)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void Clear();

		/// <summary>
		/// Get returns a bool in addition to filling its out parameters, so a caller should check
		/// it before using the values.
		/// </summary>
		[DispId(0x60020003)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual bool Get([In] int _idx, out int _edge_obj_num, out int _edge_idx, out int _obj_num, out int _part_idx, [MarshalAs(UnmanagedType.BStr)] out string _label_name);

		[DispId(0x60020004)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void Remove([In] int _idx);

		/// <summary>
		/// Write and Read both take the stream as an untyped object marshalled as IUnknown, so any
		/// COM stream object can be passed without a typed interface.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual bool Write([In, MarshalAs(UnmanagedType.IUnknown)] object _dest_stream);

		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual bool Read([In, MarshalAs(UnmanagedType.IUnknown)] object _source_stream);
	}
}
