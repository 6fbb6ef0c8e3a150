/*
 * Holds insertion placement for a native file-insert parameter object through COM. The point is
 * set and read as x, y and z, and the rotation as alpha, beta and gamma. Each getter returns its
 * three values through out parameters rather than a return value.
 */
using System;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("B3DCA390-DBD7-11D4-B89F-0050DA76755E")]
	[ComImport]
	public class RobotFileInsertParamsClass : IRobotFileInsertParams, RobotFileInsertParams
	{
		[DispId(1610743814)]
		public virtual extern void SetInsertionPoint([In] double _x, [In] double _y, [In] double _z);

		[DispId(1610743815)]
		public virtual extern void GetInsertionPoint(out double _x, out double _y, out double _z);

		[DispId(1610743816)]
		public virtual extern void SetRotation([In] double _alpha, [In] double _beta, [In] double _gamma);

		[DispId(1610743817)]
		public virtual extern void GetRotation(out double _alpha, out double _beta, out double _gamma);
	}
}
