/*
 * Forwards finite-element result queries to a native COM server. Detailed, Principal and Complex
 * each take a result-parameter object and return a differently typed result view. MinValue and
 * MaxValue reduce over extreme parameters to one RobotFeExtremeValue, while the Multi variants
 * also take a RobotFeMultiResultType list and return a RobotFeMultiExtremeValue collection.
 * Reinforcement, Reduced and ReducedEx are addressed by integer numbers instead of a parameter
 * object.
 */
using System;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("96D987A2-194C-11D5-B8DE-0050DA76755E")]
	[ComImport]
	public class RobotFeResultServerClass : IRobotFeResultServer, RobotFeResultServer
	{
		[DispId(1610743808)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern RobotFeResultDetailed Detailed([In][MarshalAs(UnmanagedType.Interface)] RobotFeResultParams _param);

		[DispId(1610743809)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern RobotFeResultPrincipal Principal([In][MarshalAs(UnmanagedType.Interface)] RobotFeResultParams _param);

		[DispId(1610743810)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern RobotFeResultComplex Complex([In][MarshalAs(UnmanagedType.Interface)] RobotFeResultParams _param);

		/// <summary>
		/// C# inserts 0 at every call site that omits _node, so the native side always receives a
		/// node value.
		/// </summary>
		[DispId(1610743811)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern RobotFeResultReinforcement Reinforcement([In] int _elem_or_panel, [In] int _node = 0);

		[DispId(1610743812)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern RobotFeResultReduced Reduced([In] int _panel, [In] IRobotFeResultReducedCutPosition _cut, [In] int _case);

		[DispId(1610743814)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern RobotFeExtremeValue MinValue([In][MarshalAs(UnmanagedType.Interface)] RobotFeExtremeParams _params);

		[DispId(1610743815)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern RobotFeExtremeValue MaxValue([In][MarshalAs(UnmanagedType.Interface)] RobotFeExtremeParams _params);

		/// <summary>
		/// The result types in _result_ids are filled with that object's Add method, and the
		/// returned collection is read back with GetByResType or Get.
		/// </summary>
		[DispId(1610743816)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern RobotFeMultiExtremeValue MultiMinValue([In][MarshalAs(UnmanagedType.Interface)] RobotFeExtremeParams _params, [In][MarshalAs(UnmanagedType.Interface)] RobotFeMultiResultType _result_ids);

		[DispId(1610743817)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern RobotFeMultiExtremeValue MultiMaxValue([In][MarshalAs(UnmanagedType.Interface)] RobotFeExtremeParams _params, [In][MarshalAs(UnmanagedType.Interface)] RobotFeMultiResultType _result_ids);

		/// <summary>
		/// Compared with Reduced, this call adds _part_idx and _case_cmpnt, and callers that omit
		/// _case_cmpnt send 1.
		/// </summary>
		[DispId(1610743818)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern RobotFeResultReduced ReducedEx([In] int _panel, [In] int _part_idx, [In] IRobotFeResultReducedCutPosition _cut_pos, [In] int _case, [In] int _case_cmpnt = 1);
	}
}
