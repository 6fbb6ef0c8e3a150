/*
 * Wraps a COM object that holds combination entries. New, Get and Set share one parameter layout:
 * a limit state interface, a combination type interface, a BSTR name and four 16-bit coefficients.
 * Set and Get therefore mirror each other through an integer index, and Remove takes that same
 * index.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("B3DCA3E0-DBD7-11D4-B89F-0050DA76755E")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public class RobotCodeCmbCombsClass : IRobotCodeCmbCombs, RobotCodeCmbCombs 
	{

		/// <summary>
		/// Each coefficient is marshaled as I2, a 16-bit short. Only values from -32768 to 32767
		/// fit, so larger numbers cannot be passed. The method returns a 32-bit integer from the
		/// COM object.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743809)]
		public virtual extern  int New ( [In, MarshalAs(UnmanagedType.Interface)]IRobotLimitState lim_state , [In, MarshalAs(UnmanagedType.Interface)]IRobotCodeCmbCombType cmb_type , [In, MarshalAs(UnmanagedType.BStr)]string _name , [In, MarshalAs(UnmanagedType.I2)]short dead_coeff , [In, MarshalAs(UnmanagedType.I2)]short live_coeff , [In, MarshalAs(UnmanagedType.I2)]short acc_coeff , [In, MarshalAs(UnmanagedType.I2)]short seis_coeff );

		/// <summary>
		/// All seven trailing parameters are out parameters that the COM object fills in. A caller
		/// must therefore supply variables for every one of them, even for values it does not use.
		/// The BSTR name arrives as a managed string.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743810)]
		public virtual extern  void Get ( [In, MarshalAs(UnmanagedType.I4)]int idx , [Out, MarshalAs(UnmanagedType.Interface)]out IRobotLimitState limit_state , [Out, MarshalAs(UnmanagedType.Interface)]out IRobotCodeCmbCombType cmb_type , [Out, MarshalAs(UnmanagedType.BStr)]out  string _name, [Out, MarshalAs(UnmanagedType.I2)]out  short dead_coef, [Out, MarshalAs(UnmanagedType.I2)]out  short live_coef, [Out, MarshalAs(UnmanagedType.I2)]out  short acc_coef, [Out, MarshalAs(UnmanagedType.I2)]out  short seis_coef );

		/// <summary>
		/// Takes the same arguments as New, in the same order, with the index placed first.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743811)]
		public virtual extern  void Set ( [In, MarshalAs(UnmanagedType.I4)]int idx , [In, MarshalAs(UnmanagedType.Interface)]IRobotLimitState limit_state , [In, MarshalAs(UnmanagedType.Interface)]IRobotCodeCmbCombType cmb_type , [In, MarshalAs(UnmanagedType.BStr)]string _name , [In, MarshalAs(UnmanagedType.I2)]short dead_coef , [In, MarshalAs(UnmanagedType.I2)]short live_coef , [In, MarshalAs(UnmanagedType.I2)]short acc_coef , [In, MarshalAs(UnmanagedType.I2)]short seis_coef );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743812)]
		public virtual extern  void Remove ( [In, MarshalAs(UnmanagedType.I4)]int idx );

	}
}
