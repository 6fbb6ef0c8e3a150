/*
 * Exposes Initialize, Clear and Add on a native contour object through COM. Add passes one
 * RobotGeoSegment as an interface pointer.
 */
using System;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("B3DCA418-DBD7-11D4-B89F-0050DA76755E")]
	[ComImport]
	public class RobotGeoContourClass : IRobotGeoContour, RobotGeoContour
	{
		[DispId(1610743809)]
		public virtual extern void Initialize();

		[DispId(1610809345)]
		public virtual extern void Clear();

		[DispId(1610809346)]
		public virtual extern void Add([In][MarshalAs(UnmanagedType.Interface)] RobotGeoSegment segment);
	}
}
