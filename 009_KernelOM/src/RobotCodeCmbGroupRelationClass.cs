/*
 * Wraps a COM table of rows. Each row holds an operator interface and a list of integer group
 * numbers. NewRow creates a row from an operator and returns a 32-bit integer. The other row
 * members take a row_idx, and the group members add a grp_idx to select a position within the row.
 * Clear and RemoveRow act on rows; the group members act on entries inside a row.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace KernelOM
{
	[ComImport()]
	[GuidAttribute("B3DCA3E4-DBD7-11D4-B89F-0050DA76755E")]
	[ClassInterfaceAttribute(ClassInterfaceType.None)]
	public class RobotCodeCmbGroupRelationClass : IRobotCodeCmbGroupRelation, RobotCodeCmbGroupRelation 
	{

		/// <summary>
		/// Gives the number of group entries in one row, which bounds the grp_idx values a caller
		/// iterates over for that row.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743810)]
		[return: MarshalAs(UnmanagedType.I4)]
		public virtual extern  int GetGroupCount ( [In, MarshalAs(UnmanagedType.I4)]int row_idx );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743811)]
		[return: MarshalAs(UnmanagedType.I4)]
		public virtual extern  int GetGroup ( [In, MarshalAs(UnmanagedType.I4)]int row_idx , [In, MarshalAs(UnmanagedType.I4)]int grp_idx );

		/// <summary>
		/// Takes the same row_idx and grp_idx coordinates as GetGroup, plus the group number to
		/// write at that position. AddGroup, unlike SetGroup, takes no grp_idx.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743812)]
		public virtual extern  void SetGroup ( [In, MarshalAs(UnmanagedType.I4)]int row_idx , [In, MarshalAs(UnmanagedType.I4)]int grp_idx , [In, MarshalAs(UnmanagedType.I4)]int grp_number );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743813)]
		public virtual extern  void AddGroup ( [In, MarshalAs(UnmanagedType.I4)]int row_idx , [In, MarshalAs(UnmanagedType.I4)]int grp_number );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743814)]
		public virtual extern  void SetOperator ( [In, MarshalAs(UnmanagedType.I4)]int row_idx , [In, MarshalAs(UnmanagedType.Interface)]IRobotCodeCmbOperator oper_id );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743815)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern  IRobotCodeCmbOperator GetOperator ( [In, MarshalAs(UnmanagedType.I4)]int row_idx );

		/// <summary>
		/// The operator is set when the row is created. SetOperator and GetOperator can later write
		/// and read it through row_idx.
		/// </summary>
		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743816)]
		[return: MarshalAs(UnmanagedType.I4)]
		public virtual extern  int NewRow ( [In, MarshalAs(UnmanagedType.Interface)]IRobotCodeCmbOperator oper_id );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743817)]
		public virtual extern  void RemoveRow ( [In, MarshalAs(UnmanagedType.I4)]int row_idx );

		[MethodImplAttribute(MethodImplOptions.InternalCall), DispId(1610743818)]
		public virtual extern  void Clear();

	}
}
