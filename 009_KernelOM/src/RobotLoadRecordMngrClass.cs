/*
 * Imports a COM class that handles load records through four calls: New and Create take an
 * IRobotLoadRecordType, Get returns an IRobotLoadRecord interface for an int, and Delete takes an
 * int. The interop layer forwards all four calls to the COM object with this GUID.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


namespace KernelOM
{

	// Wrapper class for COM class RobotLoadRecordMngrClass
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("B3DCA39A-DBD7-11D4-B89F-0050DA76755E")]
	[ComImport()]
	public class RobotLoadRecordMngrClass : IRobotLoadRecordMngr, RobotLoadRecordMngr
	{
		/// <summary>
		/// New returns an int, while Create, which takes the same argument type, returns an
		/// IRobotLoadRecord interface.
		/// </summary>
		[DispId(0x60020001)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual int New([In] IRobotLoadRecordType record_type);

		[DispId(0x60020002)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		extern public virtual IRobotLoadRecord Get([In] int record_index);

		/// <summary>
		/// Delete returns nothing, so whether the deletion succeeded is not reported to the caller.
		/// </summary>
		[DispId(0x60020003)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void Delete([In] int record_index);

		[DispId(0x60020004)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		extern public virtual IRobotLoadRecord Create([In] IRobotLoadRecordType _load_type);
	}
}
