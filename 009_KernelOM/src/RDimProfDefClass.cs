/*
 * Wraps a COM coclass that holds profile definition values. Doubles are written and read under two
 * enums, the item and the value type, and each item also carries a compound name, base and type.
 * Clear takes no selector, while every other method names one IRDimProfDefItemType. Strings cross
 * as BSTRs, and the marshaller frees a returned BSTR after copying it into a managed string.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[Guid("5335064C-036F-11D6-88CD-0050DA7675E2")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	public class RDimProfDefClass : IRDimProfDef, RDimProfDef
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743813)]
		public virtual extern void Clear();

		/// <summary>
		/// WriteValue and ReadValue use the same two selectors, so a read must pass both item and
		/// _type to pick out one double.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743814)]
		public virtual extern void WriteValue([In] IRDimProfDefItemType item, [In] IRDimProfDefValType _type, [In] double val);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743815)]
		public virtual extern double ReadValue([In] IRDimProfDefItemType item, [In] IRDimProfDefValType _type);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743816)]
		public virtual extern void SetCmpndName([In] IRDimProfDefItemType item, [In][MarshalAs(UnmanagedType.BStr)] string Name);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1610743817)]
		public virtual extern string GetCmpndName([In] IRDimProfDefItemType item);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743818)]
		public virtual extern void SetCmpndBase([In] IRDimProfDefItemType item, [In][MarshalAs(UnmanagedType.BStr)] string Base);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[DispId(1610743819)]
		public virtual extern string GetCmpndBase([In] IRDimProfDefItemType item);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743820)]
		public virtual extern void SetCmpndType([In] IRDimProfDefItemType item, [In] IRDimProfDefType Type);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743821)]
		public virtual extern IRDimProfDefType GetCmpndType([In] IRDimProfDefItemType item);
	}
}
