/*
 * Wraps COM extreme-search parameters that hold a local X direction. SetDirX stores a definition
 * type with three coordinates, GetDirX reads them back, and Reset takes no arguments.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("4CBDB26A-CE36-4F98-8F83-DF3BB86D57A9")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public class RobotFeExtremeParamsClass : IRobotFeExtremeParams, RobotFeExtremeParams 
	{

		/// <summary>
		/// The three coordinates cross as 64-bit R8 doubles next to the definition type interface.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743826)]
		public virtual extern  void SetDirX ( [In, MarshalAs(UnmanagedType.Interface)]IRobotObjLocalXDirDefinitionType _def_type , [In, MarshalAs(UnmanagedType.R8)]double _x , [In, MarshalAs(UnmanagedType.R8)]double _y , [In, MarshalAs(UnmanagedType.R8)]double _z );

		/// <summary>
		/// Returns the definition type directly and fills the three coordinates through out
		/// parameters. A caller must therefore supply all three variables.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743827)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern  IRobotObjLocalXDirDefinitionType GetDirX ( [Out, MarshalAs(UnmanagedType.R8)]out  double _x, [Out, MarshalAs(UnmanagedType.R8)]out  double _y, [Out, MarshalAs(UnmanagedType.R8)]out  double _z );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743828)]
		public virtual extern  void Reset();

	}
}
