/*
 * Imports a COM class with four queries; each takes a case number and a mode number and returns an
 * IRobotDisplacementData interface. The queries differ only in DispId, from 0x60020000 to
 * 0x60020003, and the interop layer forwards every call to the COM object with this GUID.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


namespace KernelOM
{

	// Wrapper class for COM class RobotMassSumServerClass
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("B3DCA3D6-DBD7-11D4-B89F-0050DA76755E")]
	[ComImport()]
	public class RobotMassSumServerClass : IRobotMassSumServer, RobotMassSumServer
	{
		/// <summary>
		/// Current, Relative and Total have identical signatures, so swapping one for another still
		/// compiles, and only the name and DispId show which query runs.
		/// </summary>
		[DispId(0x60020000)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		extern public virtual IRobotDisplacementData Current([In] int case_num, [In] int mode_num);

		[DispId(0x60020001)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		extern public virtual IRobotDisplacementData Relative([In] int case_num, [In] int mode_num);

		[DispId(0x60020002)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		extern public virtual IRobotDisplacementData Total([In] int case_num, [In] int mode_num);

		/// <summary>
		/// PartCoeff also returns IRobotDisplacementData, the same type as the three queries above
		/// it.
		/// </summary>
		[DispId(0x60020003)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		extern public virtual IRobotDisplacementData PartCoeff([In] int case_num, [In] int mode_num);
	}
}
