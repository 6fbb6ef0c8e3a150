/*
 * Imports a COM class whose extern calls pass through the interop layer to the COM object with
 * this GUID; none of its methods has a managed body. Remove, GetLabel and Get each take an int,
 * while Find, FindObject, FindEdge and FindLabel each return an int. SetMany accepts a whole
 * RobotLinearReleaseDefList in one call.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


namespace KernelOM
{

	// Wrapper class for COM class RobotLinearReleaseServerClass
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("B3DCA430-DBD7-11D4-B89F-0050DA76755E")]
	[ComImport()]
	public class RobotLinearReleaseServerClass : IRobotLinearReleaseServer, RobotLinearReleaseServer
	{
		/// <summary>
		/// Set takes the four integers that Find searches by, plus a label name. Its bool result is
		/// whatever the COM method reports.
		/// </summary>
		[DispId(0x60020001)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual bool Set([In] int _edge_obj_num, [In] int _edge_idx, [In] int _obj_num, [In] int _part_idx, [In, MarshalAs(UnmanagedType.BStr)] string _label_name);

		[DispId(0x60020002)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void Remove([In] int _def_idx);

		/// <summary>
		/// Find needs all four integers, whereas FindObject and FindEdge each search on a pair and
		/// also accept a start index.
		/// </summary>
		[DispId(0x60020003)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual int Find([In] int _edge_obj_num, [In] int _edge_idx, [In] int _obj_num, [In] int _part_idx);

		[DispId(0x60020004)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		extern public virtual IRobotLabel GetLabel([In] int _def_idx);

		[DispId(0x60020005)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		extern public virtual RobotLinearReleaseDef Get([In] int _def_idx);

		/// <summary>
		/// _start_def_idx is a C# optional parameter, so a call that omits it sends 1. For example,
		/// FindObject(5, 0) is sent as FindObject(5, 0, 1).
		/// </summary>
		[DispId(0x60020006)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual int FindObject([In] int _obj_num, [In] int _part_idx, [In] int _start_def_idx = 1);

		/// <summary>
		/// FindEdge takes its own start index, which also defaults to 1, so it does not share
		/// search state with FindObject.
		/// </summary>
		[DispId(0x60020007)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual int FindEdge([In] int _edge_obj, [In] int _edge_idx, [In] int _start_def_idx = 1);

		/// <summary>
		/// The label name is marshalled as a BSTR, and the start index defaults to 1, as it does in
		/// FindObject and FindEdge.
		/// </summary>
		[DispId(0x60020008)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual int FindLabel([In, MarshalAs(UnmanagedType.BStr)] string _label_name, [In] int _start_def_idx = 1);

		/// <summary>
		/// The list travels as a COM interface pointer, so a RobotLinearReleaseDefListClass
		/// instance filled through Add can be passed directly, because that class implements
		/// RobotLinearReleaseDefList.
		/// </summary>
		[DispId(0x60020009)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void SetMany([In, MarshalAs(UnmanagedType.Interface)] RobotLinearReleaseDefList _deflist);
	}
}
