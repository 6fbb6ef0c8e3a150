/*
 * Wraps a COM coclass that holds force values: one fixed set of six doubles, plus value sets for
 * each IRDimEffDefDirType. Each Write method has a Read twin with the same parameters as out
 * parameters, and every value is a double passed unchanged. Clear takes no arguments and applies
 * to the whole object.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[Guid("53350645-036F-11D6-88CD-0050DA7675E2")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	public class RDimSimEffDefClass : IRDimSimEffDef, RDimSimEffDef
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743808)]
		public virtual extern void Clear();

		/// <summary>
		/// The six doubles go in a fixed order, N, QY, QZ, MX, MY, MZ, and ReadForces returns them
		/// in the same order. Because all six share one type, swapped arguments compile without
		/// error and silently swap components.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743809)]
		public virtual extern void WriteForces([In] double N, [In] double QY, [In] double QZ, [In] double MX, [In] double MY, [In] double MZ);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743810)]
		public virtual extern void ReadForces(out double N, out double QY, out double QZ, out double MX, out double MY, out double MZ);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743811)]
		public virtual extern void WriteValuesSet1([In] IRDimEffDefDirType _type, [In] double M1, [In] double M2, [In] double M12);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743812)]
		public virtual extern void ReadValuesSet1([In] IRDimEffDefDirType _type, out double M1, out double M2, out double M12);

		/// <summary>
		/// The five doubles per direction are positional, so write and read must use the same order
		/// from MP_MAX to M_3P4L. The compiler cannot catch a swap between values of the same type.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743813)]
		public virtual extern void WriteValuesSet2([In] IRDimEffDefDirType _type, [In] double MP_MAX, [In] double MN_MAX, [In] double M_MID, [In] double M_1P4L, [In] double M_3P4L);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743814)]
		public virtual extern void ReadValuesSet2([In] IRDimEffDefDirType _type, out double MP_MAX, out double MN_MAX, out double M_MID, out double M_1P4L, out double M_3P4L);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743815)]
		public virtual extern void WriteExtraValue([In] IRDimEffDefDirType _dirType, [In] IRDimEffDefExtValType _valType, [In] double val);

		/// <summary>
		/// The value comes back through out ret rather than a return value. A failed call throws,
		/// so ret may be read only after a normal return.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743816)]
		public virtual extern void ReadExtraValue([In] IRDimEffDefDirType _dirType, [In] IRDimEffDefExtValType _valType, out double ret);
	}
}
