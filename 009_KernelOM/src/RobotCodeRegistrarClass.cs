/*
 * Wraps a COM registrar whose Register and Unregister calls take no arguments and return nothing.
 * The TypeLibType attribute sets only the FCanCreate flag.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("B3DCA379-DBD7-11D4-B89F-0050DA76755E")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	[TypeLibType((Int16)(TypeLibTypeFlags.FCanCreate))]
	public class RobotCodeRegistrarClass : IRobotCodeRegistrar, RobotCodeRegistrar 
	{

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743818)]
		public virtual extern  void Register();

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743819)]
		public virtual extern  void Unregister();
	}
}
