/*
 * Imports a COM class whose extern members forward through the interop layer to the COM object
 * with this GUID. Values are read and written by a short identifier, and geometry limits travel as
 * a RobotGeoLayer interface. Points are set and read by an int index with four doubles each.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


namespace KernelOM
{

	// Wrapper class for COM class RobotLoadRecordBarTrapezoidalClass
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("D093B20E-A77B-40AD-BE5B-F9CCFD95944C")]
	[ComImport()]
	public class RobotLoadRecordBarTrapezoidalClass : IRobotLoadRecordBarTrapezoidal, RobotLoadRecordBarTrapezoidal
	{
		/// <summary>
		/// GetValue and SetValue use the same short val_id key, so a value written with
		/// SetValue(id, v) is addressed by that same id in GetValue.
		/// </summary>
		[DispId(0x60020006)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual double GetValue([In] short val_id);

		[DispId(0x60020007)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void SetValue([In] short val_id, [In] double val);

		/// <summary>
		/// SetGeoLimits reports through its bool result; the layer crosses the boundary as a COM
		/// interface pointer.
		/// </summary>
		[DispId(0x60030001)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual bool SetGeoLimits([In, MarshalAs(UnmanagedType.Interface)] RobotGeoLayer layer_def);

		[DispId(0x60030002)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		extern public virtual RobotGeoLayer GetGeoLimits();

		/// <summary>
		/// SetPoint and GetPoint take the same four doubles in the same order, so code that changes
		/// one of them must keep the other in step.
		/// </summary>
		[DispId(0x60040002)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void SetPoint([In] int _pt_idx, [In] double _px, [In] double _py, [In] double _pz, [In] double _x);

		[DispId(0x60040003)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void GetPoint([In] int _pt_idx, out double _px, out double _py, out double _pz, out double _x);
	}
}
