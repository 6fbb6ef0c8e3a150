/*
 * Wraps a COM server for combination groups keyed by case nature. New builds a group from a
 * nature, an operator and a case list string, and returns a 32-bit integer. Get fetches a group by
 * nature and group number. GetCount reports how many groups a nature has, and FindByCase looks up
 * by a single case number.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("B3DCA3E3-DBD7-11D4-B89F-0050DA76755E")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public class RobotCodeCmbGroupServerClass : IRobotCodeCmbGroupServer, RobotCodeCmbGroupServer 
	{

		/// <summary>
		/// The case list crosses as a single BSTR string. How that text is read is decided by the
		/// COM object, not by this wrapper.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743808)]
		[return: MarshalAs(UnmanagedType.I4)]
		public virtual extern  int New ( [In, MarshalAs(UnmanagedType.Interface)]IRobotCaseNature grp_nature , [In, MarshalAs(UnmanagedType.Interface)]IRobotCodeCmbOperator oper , [In, MarshalAs(UnmanagedType.BStr)]string case_list );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743809)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern  RobotCodeCmbGroup Get ( [In, MarshalAs(UnmanagedType.Interface)]IRobotCaseNature grp_nature , [In, MarshalAs(UnmanagedType.I4)]int grp_number );

		/// <summary>
		/// Takes only a case number, with no nature argument, and returns a 32-bit integer from the
		/// COM object.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743810)]
		[return: MarshalAs(UnmanagedType.I4)]
		public virtual extern  int FindByCase ( [In, MarshalAs(UnmanagedType.I4)]int case_num );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743811)]
		[return: MarshalAs(UnmanagedType.I4)]
		public virtual extern  int GetCount ( [In, MarshalAs(UnmanagedType.Interface)]IRobotCaseNature grp_nature );

	}
}
