/*
 * Wraps a COM server that hands out group relation objects by case nature and accepts them back. A
 * caller can Get a relation, edit it through RobotCodeCmbGroupRelationClass, and then pass it to
 * Set.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("B3DCA3E5-DBD7-11D4-B89F-0050DA76755E")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public class RobotCodeCmbGroupRelationServerClass : IRobotCodeCmbGroupRelationServer, RobotCodeCmbGroupRelationServer 
	{

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743808)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern  RobotCodeCmbGroupRelation Get ( [In, MarshalAs(UnmanagedType.Interface)]IRobotCaseNature rel_nature );

		/// <summary>
		/// Takes a whole relation object as a COM interface pointer. Unlike Get, it takes no
		/// separate nature argument.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743809)]
		public virtual extern  void Set ( [In, MarshalAs(UnmanagedType.Interface)]RobotCodeCmbGroupRelation rel_def );

	}
}
