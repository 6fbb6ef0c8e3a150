/*
 * Imports a COM class whose members and DispIds are the same as those of
 * RobotLoadRecordLinear3DClass: short-keyed values and indexed points with three coordinates. The
 * interop layer runs each call in the COM object with this GUID.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


namespace KernelOM
{

	// Wrapper class for COM class RobotLoadRecordLinearClass
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("B3DCA39B-DBD7-11D4-B89F-0050DA76755E")]
	[ComImport()]
	public class RobotLoadRecordLinearClass : IRobotLoadRecordLinear, RobotLoadRecordLinear
	{
		/// <summary>
		/// val_id is a short, so any identifier must fit within -32768 to 32767.
		/// </summary>
		[DispId(0x60020006)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual double GetValue([In] short val_id);

		[DispId(0x60020007)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void SetValue([In] short val_id, [In] double val);

		/// <summary>
		/// which_point selects the point that is written, and the same index passed to GetPoint
		/// addresses it for reading through out parameters.
		/// </summary>
		[DispId(0x60030000)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void SetPoint([In] int which_point, [In] double _x, [In] double _y, [In] double _z);

		[DispId(0x60030001)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void GetPoint([In] int which_point, out double _x, out double _y, out double _z);
	}
}
