/*
 * Exposes the local X direction setting of a native result-parameter object through COM. SetDirX
 * stores a definition type and three components, and GetDirX returns the type and fills the
 * components as out parameters.
 */
using System;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("96D987A0-194C-11D5-B8DE-0050DA76755E")]
	[ComImport]
	public class RobotFeResultParamsClass : IRobotFeResultParams, RobotFeResultParams
	{
		[DispId(1610743826)]
		public virtual extern void SetDirX([In] IRobotObjLocalXDirDefinitionType _def_type, [In] double _x, [In] double _y, [In] double _z);

		[DispId(1610743827)]
		public virtual extern IRobotObjLocalXDirDefinitionType GetDirX(out double _x, out double _y, out double _z);
	}
}
