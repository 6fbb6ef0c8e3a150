/*
 * Wraps COM Eurocode steel design factors. They are loaded either by a 32-bit code number or by a
 * BSTR code name.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("F4503504-9263-4E37-8F7B-B666AF93D2CB")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public class RobotEurocodeSteelDesignFactorsClass : IRobotEurocodeSteelDesignFactors, RobotEurocodeSteelDesignFactors 
	{

		/// <summary>
		/// As in the connection factors class, the result crosses as a VARIANT_BOOL and is returned
		/// as a bool.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743816)]
		[return: MarshalAs(UnmanagedType.VariantBool)]
		public virtual extern  bool LoadFromCodeNumber ( [In, MarshalAs(UnmanagedType.I4)]int _code_number );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743817)]
		[return: MarshalAs(UnmanagedType.VariantBool)]
		public virtual extern  bool LoadFromCode ( [In, MarshalAs(UnmanagedType.BStr)]string _code_name );

	}
}
