/*
 * Declares a COM-imported class for a native arc object that exposes only Initialize.
 */
using System;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("B3DCA419-DBD7-11D4-B89F-0050DA76755E")]
	[ComImport]
	public class RobotGeoArcClass : IRobotGeoArc, RobotGeoArc
	{
		[DispId(1610743809)]
		public virtual extern void Initialize();
	}
}
