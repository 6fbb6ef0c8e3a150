/*
 * Wraps a COM coclass through which named IRDimMembDefData objects are looked up, checked and
 * saved, with names crossing as BSTRs. An int index can also be turned into a name. The class has
 * no state of its own, and each call is forwarded to the COM object.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[Guid("53350668-036F-11D6-88CD-0050DA7675E2")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	public class RDimMembDefDataSrvClass : IRDimMembDefDataSrv, RDimMembDefDataSrv
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1610743809)]
		public virtual extern string Name([In] int index);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(1610743810)]
		public virtual extern IRDimMembDefData Get([In][MarshalAs(UnmanagedType.BStr)] string Name);

		/// <summary>
		/// is_defined and can_be_saved are both filled by the COM side. They hold usable values
		/// only after the call returns without an exception.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743811)]
		public virtual extern void Check([In][MarshalAs(UnmanagedType.BStr)] string Name, out int is_defined, out int can_be_saved);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		public virtual extern void Save([In][MarshalAs(UnmanagedType.Interface)] IRDimMembDefData val);
	}
}
