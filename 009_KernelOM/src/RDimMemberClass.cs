/*
 * Wraps a COM member coclass whose two methods each take an RDimStream passed inward as an
 * interface pointer. The complex list data moves through that stream, and the C# class itself
 * holds no state.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[Guid("5335066B-036F-11D6-88CD-0050DA7675E2")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	public class RDimMemberClass : IRDimMember, RDimMember
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743814)]
		public virtual extern void GetComplexList([In][MarshalAs(UnmanagedType.Interface)] RDimStream @in);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743815)]
		public virtual extern void SetComplexList([In][MarshalAs(UnmanagedType.Interface)] RDimStream @in);
	}
}
