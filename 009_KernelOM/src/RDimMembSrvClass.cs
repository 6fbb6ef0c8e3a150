/*
 * Wraps a COM service coclass that checks a label name and returns two int results through out
 * parameters. It also saves an RDimMembDef and edits adjoin parameters through an IDispatch
 * object. All work happens in the COM object behind these extern members.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[Guid("53350650-036F-11D6-88CD-0050DA7675E2")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	public class RDimMembSrvClass : IRDimMembSrv, RDimMembSrv
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743808)]
		public virtual extern void CheckLabelName([In][MarshalAs(UnmanagedType.BStr)] string _name, out int is_defined, out int can_be_saved);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743809)]
		public virtual extern void Save([In][MarshalAs(UnmanagedType.Interface)] RDimMembDef val);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743810)]
		public virtual extern void EditAdjoinParams([In][MarshalAs(UnmanagedType.IDispatch)] object @in);
	}
}
