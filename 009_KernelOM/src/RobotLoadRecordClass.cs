/*
 * Imports a COM class limited to short-keyed value access and geometry limits passed as a
 * RobotGeoLayer. The interop layer forwards each extern call to the COM object with this GUID. It
 * implements IRobotLoadRecord2, and its GetValue and SetValue DispIds are the same as those in the
 * sibling record classes here.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


namespace KernelOM
{

	// Wrapper class for COM class RobotLoadRecordClass
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("B3DCA399-DBD7-11D4-B89F-0050DA76755E")]
	[ComImport()]
	public class RobotLoadRecordClass : IRobotLoadRecord2, RobotLoadRecord
	{
		/// <summary>
		/// val_id is a short, so any identifier must fit between -32768 and 32767.
		/// </summary>
		[DispId(0x60020006)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual double GetValue([In] short val_id);

		[DispId(0x60020007)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void SetValue([In] short val_id, [In] double val);

		/// <summary>
		/// SetGeoLimits returns the bool reported by the COM side, and GetGeoLimits returns the
		/// layer as an interface pointer.
		/// </summary>
		[DispId(0x60030001)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual bool SetGeoLimits([In, MarshalAs(UnmanagedType.Interface)] RobotGeoLayer layer_def);

		[DispId(0x60030002)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.Interface)]
		extern public virtual RobotGeoLayer GetGeoLimits();
	}
}
