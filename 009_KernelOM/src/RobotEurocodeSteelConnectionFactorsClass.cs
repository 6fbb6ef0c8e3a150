/*
 * Wraps COM Eurocode steel connection factors. The factors can be loaded by a numeric code or by a
 * code name, and each load method reports its result as a bool.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("C401A62F-6F46-45A9-83C1-4F383E6BF62C")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public class RobotEurocodeSteelConnectionFactorsClass : IRobotEurocodeSteelConnectionFactors, RobotEurocodeSteelConnectionFactors 
	{

		/// <summary>
		/// The return is marshaled as VariantBool, so the COM VARIANT_BOOL result reaches managed
		/// code as an ordinary bool.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743828)]
		[return: MarshalAs(UnmanagedType.VariantBool)]
		public virtual extern  bool LoadFromCodeNumber ( [In, MarshalAs(UnmanagedType.I4)]int _code_number );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743829)]
		[return: MarshalAs(UnmanagedType.VariantBool)]
		public virtual extern  bool LoadFromCode ( [In, MarshalAs(UnmanagedType.BStr)]string _code_name );
	}
}
