/*
 * Wraps COM damping settings keyed by a 32-bit mode number. SetModeDamping stores a 64-bit value
 * for a mode, GetModeDamping reads it, RemoveModeDamping drops it, and GetModes returns the mode
 * numbers as an int array.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("692A2C59-36B5-4DF4-8BA0-699269F6F269")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public class RobotDynamicAnalysisDampingClass : IRobotDynamicAnalysisDamping, RobotDynamicAnalysisDamping 
	{

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743812)]
		public virtual extern  void SetModeDamping ( [In, MarshalAs(UnmanagedType.I4)]int _mode , [In, MarshalAs(UnmanagedType.R8)]double _damp_value );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743813)]
		[return: MarshalAs(UnmanagedType.R8)]
		public virtual extern  double GetModeDamping ( [In, MarshalAs(UnmanagedType.I4)]int _mode );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743814)]
		public virtual extern  void RemoveModeDamping ( [In, MarshalAs(UnmanagedType.I4)]int _mode );

		/// <summary>
		/// No MarshalAs is given, so the array comes back through the runtime's default array
		/// marshaling for COM calls.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743815)]
		public virtual extern  int[] GetModes();

	}
}
