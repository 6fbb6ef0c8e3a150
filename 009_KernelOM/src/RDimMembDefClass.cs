/*
 * Wraps a COM coclass that holds the settings of one member definition, identified by the Guid on
 * the class. Every method is an extern call that the runtime forwards to the COM object, so the C#
 * class has no fields and all state lives on the COM side. Most settings come in setter/getter
 * pairs that share an enum selector parameter, so the enum value picks which stored item a call
 * touches. The whole definition can be moved through a caller-supplied RDimStream. No method uses
 * PreserveSig, so a failing HRESULT from any call is raised as an exception instead of being
 * returned.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace KernelOM
{
	/// <summary>
	/// ComImport with this Guid makes `new RDimMembDefClass()` create the COM object from its class
	/// ID. ClassInterfaceType.None means no class interface is generated, so callers reach the
	/// members through IRDimMembDef or RDimMembDef.
	/// </summary>
	[Guid("53350666-036F-11D6-88CD-0050DA7675E2")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport]
	public class RDimMembDefClass : IRDimMembDef, RDimMembDef
	{
		/// <summary>
		/// The stream crosses as a COM interface pointer that the caller still holds. Retrieve,
		/// ConversionGlossary and ConversionValuesForKey take the same kind of stream.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743808)]
		public virtual extern void Store([In][MarshalAs(UnmanagedType.Interface)] RDimStream str);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743809)]
		public virtual extern void Retrieve([In][MarshalAs(UnmanagedType.Interface)] RDimStream str);

		/// <summary>
		/// The length pair uses one double per IRDimMembDefLengthDataType value. The displacement
		/// and deflection groups below instead pair an int setting with a separate double limit.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743814)]
		public virtual extern void SetLengthYZUV([In] IRDimMembDefLengthDataType Type, [In] double val);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743815)]
		public virtual extern double LengthYZUV([In] IRDimMembDefLengthDataType Type);

		/// <summary>
		/// The int is passed as-is in both directions, so the COM object receives exactly the
		/// integer the caller writes. The relative limit has its own pair, SetDisplXYRelLimit and
		/// DisplXYRelLimit, under the same IRDimMembDefDispDataType selector.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743816)]
		public virtual extern void SetDisplacementXY([In] IRDimMembDefDispDataType Type, [In] int val);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743817)]
		public virtual extern int IsDisplacementXY([In] IRDimMembDefDispDataType Type);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743818)]
		public virtual extern void SetDisplXYRelLimit([In] IRDimMembDefDispDataType Type, [In] double val);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743819)]
		public virtual extern double DisplXYRelLimit([In] IRDimMembDefDispDataType Type);

		/// <summary>
		/// Same shape as the displacement members, with IRDimMembDefDeflDataType as the selector.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743820)]
		public virtual extern void SetDeflectionYZ([In] IRDimMembDefDeflDataType Type, [In] int val);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743821)]
		public virtual extern int IsDeflectionYZ([In] IRDimMembDefDeflDataType Type);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743822)]
		public virtual extern void SetDeflYZRelLimit([In] IRDimMembDefDeflDataType Type, [In] double val);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743823)]
		public virtual extern double DeflYZRelLimit([In] IRDimMembDefDeflDataType Type);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743826)]
		public virtual extern void SetUserInitDefl([In] IRDimMembDefUserInitDeflType Type, [In] double val);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743827)]
		public virtual extern double GetUserInitDefl([In] IRDimMembDefUserInitDeflType Type);

		/// <summary>
		/// All integration point members take IRDimMembDefIntPsDataType as their first argument.
		/// IntPsCoordNum gives an int count for one type, and SetIntPtValues and IntPtValues pick a
		/// single point by the int no.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743828)]
		public virtual extern void IntPsClear([In] IRDimMembDefIntPsDataType Type);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743829)]
		public virtual extern int IntPsCoordNum([In] IRDimMembDefIntPsDataType Type);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743830)]
		public virtual extern void SetIntPsCoordValueType([In] IRDimMembDefIntPsDataType Type, [In] int IsRelValue);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743831)]
		public virtual extern int IntPsCoordValueType([In] IRDimMembDefIntPsDataType Type);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743832)]
		public virtual extern void SetIntPtValues([In] IRDimMembDefIntPsDataType Type, [In] int no, [In] double coord, [In] double Coeff);

		/// <summary>
		/// Both results arrive through out parameters. A failed call throws instead of returning,
		/// so coord and Coeff may be read only after a normal return.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743833)]
		public virtual extern void IntPtValues([In] IRDimMembDefIntPsDataType Type, [In] int no, out double coord, out double Coeff);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743834)]
		public virtual extern void SetIntPtAddOption([In] IRDimMembDefIntPsDataType Type, [In] IRDimMembDefIntPsOptionType option, [In] int IsSet);

		/// <summary>
		/// Unlike IntPsCoordValueType, this getter reports its int through an out parameter rather
		/// than a return value.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743835)]
		public virtual extern void IntPtAddOption([In] IRDimMembDefIntPsDataType Type, [In] IRDimMembDefIntPsOptionType option, out int IsSet);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743836)]
		public virtual extern void StoreExpIntPs([In][MarshalAs(UnmanagedType.IDispatch)] object @in);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743837)]
		public virtual extern void RetrieveExpIntPs([In][MarshalAs(UnmanagedType.IDispatch)] object @in);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743839)]
		public virtual extern void RangeCoords(out double beg, out double End);

		/// <summary>
		/// The buckling members share IRDimMembDefBucklingDataType as their selector. The adjoin
		/// parameter pair passes its data through an IDispatch object instead of a stream.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743844)]
		public virtual extern void SetStructureSwayYZ([In] IRDimMembDefBucklingDataType Type, [In] int is_sway);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743845)]
		public virtual extern int IsStructureSwayYZ([In] IRDimMembDefBucklingDataType Type);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743846)]
		public virtual extern void StoreAdjoinParamsYZ([In] IRDimMembDefBucklingDataType Type, [In][MarshalAs(UnmanagedType.IDispatch)] object @in);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610743847)]
		public virtual extern void RetrieveAdjoinParamsYZ([In] IRDimMembDefBucklingDataType Type, [In][MarshalAs(UnmanagedType.IDispatch)] object @in);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809349)]
		public virtual extern int IsBuckCoefConst([In] IRDimMembDefBucklingDataType Type);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809350)]
		public virtual extern int IsClientBuckCoefServiceYZ([In] IRDimMembDefBucklingDataType Type);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809351)]
		public virtual extern int AreAdjoinParamsYZ([In] IRDimMembDefBucklingDataType Type);

		/// <summary>
		/// Returns three enum values at once through out parameters: one
		/// IRDimMembDefAdjoinHowCalcul value, plus a separate IRDimMembDefAdjoinWayOfCalcul for Y
		/// and another for Z.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809352)]
		public virtual extern void HowCalcul(out IRDimMembDefAdjoinHowCalcul HowCalcul, out IRDimMembDefAdjoinWayOfCalcul WayOfCalculY, out IRDimMembDefAdjoinWayOfCalcul WayOfCalculZ);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809353)]
		public virtual extern void SetOption([In] IRDimMembDefOptionType Type, [In] int IsSet, [In][MarshalAs(UnmanagedType.IDispatch)] object @in);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809354)]
		public virtual extern void CheckOption([In] IRDimMembDefOptionType Type, out int IsSet, [In][MarshalAs(UnmanagedType.IDispatch)] object @in);

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809355)]
		public virtual extern void ConversionGlossary([In][MarshalAs(UnmanagedType.Interface)] RDimStream pVal);

		/// <summary>
		/// key is marshalled as a BSTR, so a null string reaches the COM side as a null BSTR. Set
		/// is an int passed through unchanged.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1610809356)]
		public virtual extern void ConversionValuesForKey([In][MarshalAs(UnmanagedType.BStr)] string key, [In] int Set, [In][MarshalAs(UnmanagedType.Interface)] RDimStream pVal);
	}
}
