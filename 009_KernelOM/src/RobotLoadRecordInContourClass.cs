/*
 * Imports a COM class that combines short-keyed values, a three-component vector, indexed points,
 * indexed contour points and geometry limits. Each member is an extern call that the interop layer
 * forwards to the COM object with this GUID. Points and contour points have separate accessor
 * pairs with different DispIds, so each pair reaches its own dispatch entry.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


namespace KernelOM
{

	// Wrapper class for COM class RobotLoadRecordInContourClass
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("B3DCA39F-DBD7-11D4-B89F-0050DA76755E")]
	[ComImport()]
	public class RobotLoadRecordInContourClass : IRobotLoadRecordInContour, RobotLoadRecordInContour
	{
		/// <summary>
		/// GetValue and SetValue keep the DispIds 0x60020006 and 0x60020007 shared across the
		/// record classes.
		/// </summary>
		[DispId(0x60020006)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual double GetValue([In] short val_id);

		[DispId(0x60020007)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void SetValue([In] short val_id, [In] double val);

		/// <summary>
		/// SetVector and GetVector pass the three components in x, y, z order in both directions,
		/// and GetVector fills all three out parameters.
		/// </summary>
		[DispId(0x60030000)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void SetVector([In] double vx, [In] double vy, [In] double vz);

		[DispId(0x60030001)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void GetVector(out double vx, out double vy, out double vz);

		/// <summary>
		/// SetPoint and GetPoint use DispIds 0x60030002 and 0x60030003 here, not the 0x60030000
		/// pair found in the In3Points classes.
		/// </summary>
		[DispId(0x60030002)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void SetPoint([In] int which_point, [In] double _x, [In] double _y, [In] double _z);

		/// <summary>
		/// GetPoint returns an int in addition to its out coordinates, while GetContourPoint
		/// returns nothing.
		/// </summary>
		[DispId(0x60030003)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual int GetPoint([In] int which_point, out double _x, out double _y, out double _z);

		/// <summary>
		/// Contour points take their own which_point index through DispIds 0x60030004 and
		/// 0x60030005, apart from the point pair above.
		/// </summary>
		[DispId(0x60030004)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void SetContourPoint([In] int which_point, [In] double _x, [In] double _y, [In] double _z);

		[DispId(0x60030005)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void GetContourPoint([In] int which_point, out double _x, out double _y, out double _z);

		/// <summary>
		/// The geo-limit pair sits at 0x60030007 and 0x60030008 in this class, and no member here
		/// uses DispId 0x60030006.
		/// </summary>
		[DispId(0x60030007)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual bool SetGeoLimits([In, MarshalAs(UnmanagedType.Interface)] RobotGeoLayer layer_def);

		[DispId(0x60030008)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		extern public virtual RobotGeoLayer GetGeoLimits();
	}
}
