/*
 * Declares a COM-imported class whose single extern method is forwarded by the runtime to the
 * native object whose class ID is given in the Guid attribute.
 */
using System;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("54A9A40D-06EF-448D-9E1E-9AF69C9DBBA9")]
	[ComImport]
	public class RobotFeExtremeValueClass : IRobotFeExtremeValue, RobotFeExtremeValue
	{
		[DispId(1610743821)]
		public virtual extern IRobotObjLocalXDirDefinitionType GetDirX(out double _x, out double _y, out double _z);
	}
}
