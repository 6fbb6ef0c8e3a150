/*
 * Imports a COM class that offers only short-keyed value access and indexed three-coordinate
 * points, with no geometry-limit members. The interop layer forwards its calls to the COM object
 * with this GUID.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


namespace KernelOM
{

	// Wrapper class for COM class RobotLoadRecordLinear3DClass
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("B3DCA39C-DBD7-11D4-B89F-0050DA76755E")]
	[ComImport()]
	public class RobotLoadRecordLinear3DClass : IRobotLoadRecordLinear3D, RobotLoadRecordLinear3D
	{
		/// <summary>
		/// Value access uses the same short key and DispIds as the other record classes.
		/// </summary>
		[DispId(0x60020006)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual double GetValue([In] short val_id);

		[DispId(0x60020007)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void SetValue([In] short val_id, [In] double val);

		/// <summary>
		/// Both point members return void here, unlike the In3Points classes, whose GetPoint
		/// returns an int.
		/// </summary>
		[DispId(0x60030000)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void SetPoint([In] int which_point, [In] double _x, [In] double _y, [In] double _z);

		[DispId(0x60030001)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void GetPoint([In] int which_point, out double _x, out double _y, out double _z);
	}
}
