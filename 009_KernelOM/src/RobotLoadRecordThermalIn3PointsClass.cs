/*
 * Imports a COM class with the same member set and DispIds as RobotLoadRecordIn3PointsClass:
 * short-keyed values, indexed points with an int-returning GetPoint, and geometry limits at
 * 0x60030003 and 0x60030004. The interop layer forwards each extern call to the COM object
 * registered under this GUID.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


namespace KernelOM
{

	// Wrapper class for COM class RobotLoadRecordThermalIn3PointsClass
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("B3DCA39E-DBD7-11D4-B89F-0050DA76755E")]
	[ComImport()]
	public class RobotLoadRecordThermalIn3PointsClass : IRobotLoadRecordThermalIn3Points, RobotLoadRecordThermalIn3Points
	{
		[DispId(0x60020006)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual double GetValue([In] short val_id);

		[DispId(0x60020007)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void SetValue([In] short val_id, [In] double val);

		/// <summary>
		/// A point is written as three doubles and read back through GetPoint's out parameters in
		/// the same x, y, z order.
		/// </summary>
		[DispId(0x60030000)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void SetPoint([In] int which_point, [In] double _x, [In] double _y, [In] double _z);

		[DispId(0x60030001)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual int GetPoint([In] int which_point, out double _x, out double _y, out double _z);

		/// <summary>
		/// The layer is marshalled as a COM interface pointer, and the bool result is whatever the
		/// COM method reports.
		/// </summary>
		[DispId(0x60030003)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual bool SetGeoLimits([In, MarshalAs(UnmanagedType.Interface)] RobotGeoLayer layer_def);

		[DispId(0x60030004)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		extern public virtual RobotGeoLayer GetGeoLimits();
	}
}
