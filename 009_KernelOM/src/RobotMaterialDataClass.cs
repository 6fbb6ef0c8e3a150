/*
 * Imports a COM class that exposes two calls, LoadFromDBase and SaveToDBase, and the interop layer
 * forwards each one to the COM object with this GUID.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


namespace KernelOM
{

	// Wrapper class for COM class RobotMaterialDataClass
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("B3DCA3B7-DBD7-11D4-B89F-0050DA76755E")]
	[ComImport()]
	public class RobotMaterialDataClass : IRobotMaterialData, RobotMaterialData
	{
		/// <summary>
		/// The material name is marshalled as a BSTR, and the int result comes back as the COM
		/// method returns it.
		/// </summary>
		[DispId(0x60020042)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual int LoadFromDBase([In, MarshalAs(UnmanagedType.BStr)] string mater_name);

		[DispId(0x60020043)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		extern public virtual void SaveToDBase();
	}
}
