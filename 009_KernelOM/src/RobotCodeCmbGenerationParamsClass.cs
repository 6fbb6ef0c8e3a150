/*
 * Wraps COM generation parameters as three select-and-query pairs. The pairs cover deciding value
 * types, combinations by 32-bit index and combination types. In each pair, Select passes a bool
 * that sets or clears the choice, and the matching Is method returns the current state for the
 * same key.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("B3DCA3E1-DBD7-11D4-B89F-0050DA76755E")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public class RobotCodeCmbGenerationParamsClass : IRobotCodeCmbGenerationParams, RobotCodeCmbGenerationParams 
	{

		/// <summary>
		/// The deciding value type is passed as a COM interface pointer. The plain bool carries no
		/// MarshalAs attribute, so it uses the runtime's default marshaling for COM calls.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743826)]
		public virtual extern  void SelectDecidingValue ( [In, MarshalAs(UnmanagedType.Interface)]IRobotCodeCmbDecidingValueType dvalue , [In]bool _select );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743827)]
		public virtual extern  bool IsDecidingValueSelected ( [In, MarshalAs(UnmanagedType.Interface)]IRobotCodeCmbDecidingValueType dvalue );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743828)]
		public virtual extern  void SelectCombination ( [In, MarshalAs(UnmanagedType.I4)]int cmb_idx , [In]bool _select );

		/// <summary>
		/// The parameter named cmd_idx is a 32-bit integer, the same type as cmb_idx in
		/// SelectCombination.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743829)]
		public virtual extern  bool IsCombinationSelected ( [In, MarshalAs(UnmanagedType.I4)]int cmd_idx );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743832)]
		public virtual extern  void SelectCombinationType ( [In, MarshalAs(UnmanagedType.Interface)]IRobotCombinationType _cmb_type , [In]bool _select );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743833)]
		public virtual extern  bool IsCombinationTypeSelected ( [In, MarshalAs(UnmanagedType.Interface)]IRobotCombinationType _cmb_type );

	}
}
