/*
 * Declares a COM-imported class for a native circle object that exposes only Initialize.
 */
using System;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("B3DCA41A-DBD7-11D4-B89F-0050DA76755E")]
	[ComImport]
	public class RobotGeoCircleClass : IRobotGeoCircle, RobotGeoCircle
	{
		[DispId(1610743809)]
		public virtual extern void Initialize();
	}
}
