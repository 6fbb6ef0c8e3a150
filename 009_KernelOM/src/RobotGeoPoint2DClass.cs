/*
 * Reads and writes the two coordinates of a native 2D point through COM. Get returns them in out
 * parameters, and Set takes them by value.
 */
using System;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("B3DCA410-DBD7-11D4-B89F-0050DA76755E")]
	[ComImport]
	public class RobotGeoPoint2DClass : IRobotGeoPoint2D, RobotGeoPoint2D
	{
		[DispId(1610743812)]
		public virtual extern void Get(out double _x, out double _y);

		[DispId(1610743813)]
		public virtual extern void Set([In] double _x, [In] double _y);
	}
}
