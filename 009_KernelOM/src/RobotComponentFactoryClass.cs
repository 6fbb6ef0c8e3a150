/*
 * Wraps a COM factory that returns new components as IDispatch objects, so callers cast each
 * result to the interface they need. It offers two creation paths.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("B3DCA439-DBD7-11D4-B89F-0050DA76755E")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public class RobotComponentFactoryClass : IRobotComponentFactory, RobotComponentFactory 
	{

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743808)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern  object Create ( [In, MarshalAs(UnmanagedType.Interface)]IRobotComponentType _cmpnt_type );

		/// <summary>
		/// Unlike Create, this takes the component type as a plain 32-bit integer rather than an
		/// interface, along with a BSTR name for the external model.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743809)]
		[return: MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern  object CreateExt ( [In, MarshalAs(UnmanagedType.BStr)]string _extmdl_name , [In, MarshalAs(UnmanagedType.I4)]int _cmpnt_type );

	}
}
