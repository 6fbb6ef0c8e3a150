/*
 * Wraps a COM server of extreme results. MinValue and MaxValue each take the same
 * RobotExtremeParams object and return a RobotExtremeValue.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("EEDD7A80-3D63-4DFF-8570-722A6C94DED3")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public class RobotExtremeResultServerClass : IRobotExtremeResultServer, RobotExtremeResultServer 
	{

		/// <summary>
		/// The params object is passed as an interface pointer, so a caller can build one set of
		/// parameters and reuse it for both MinValue and MaxValue.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743808)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern  RobotExtremeValue MinValue ( [In, MarshalAs(UnmanagedType.Interface)]RobotExtremeParams _params );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743809)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern  RobotExtremeValue MaxValue ( [In, MarshalAs(UnmanagedType.Interface)]RobotExtremeParams _params );

	}
}
