/*
 * Imports a COM class whose four members and DispIds are the same as those of
 * RobotLoadRecordClass: short-keyed value access plus geometry limits passed as a RobotGeoLayer.
 * The interop layer runs each extern call in the COM object with this GUID.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


namespace KernelOM
{

	// Wrapper class for COM class RobotLoadRecordDeadClass
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("6E488FED-9681-4364-AA90-FCEE0E433762")]
	[ComImport()]
	public class RobotLoadRecordDeadClass : IRobotLoadRecordDead, RobotLoadRecordDead
	{
		/// <summary>
		/// val_id is a short, so identifiers outside -32768 to 32767 cannot be passed.
		/// </summary>
		[DispId(0x60020006)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual double GetValue([In] short val_id);

		[DispId(0x60020007)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void SetValue([In] short val_id, [In] double val);

		/// <summary>
		/// The geometry-limit pair uses DispIds 0x60030001 and 0x60030002, as in
		/// RobotLoadRecordClass.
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
