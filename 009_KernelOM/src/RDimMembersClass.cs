/*
 * Wraps a COM collection of RDimMember objects addressed by int numbers. Members are fetched,
 * saved, created from another numbered member, deleted and generated, and UserNo maps an int index
 * to a number. Every call is forwarded to the COM object, which holds the collection.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[Guid("5335066D-036F-11D6-88CD-0050DA7675E2")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	public class RDimMembersClass : IRDimMembers, RDimMembers
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743809)]
		public virtual extern int UserNo([In] int index);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(1610743810)]
		public virtual extern RDimMember Get([In] int no);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743811)]
		public virtual extern void Save([In][MarshalAs(UnmanagedType.Interface)] RDimMember val);

		/// <summary>
		/// The returned RDimMember is marshalled back as a COM interface. A failed call throws
		/// instead of returning a member.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		[DispId(1610743812)]
		public virtual extern RDimMember New([In] int like_no, [In] int new_no);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743813)]
		public virtual extern int Delete([In] int no);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743814)]
		public virtual extern void Generate([In][MarshalAs(UnmanagedType.IDispatch)] object @in);
	}
}
