/*
 * Forwards finite-element management calls to a native COM server. Elements are addressed one at a
 * time by number or in bulk through a RobotSelection, covering lookup, deletion and labeling.
 * Other calls refine the mesh, create an element from a node-number array and compute areas.
 */
using System;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("B3DCA436-DBD7-11D4-B89F-0050DA76755E")]
	[ComImport]
	public class RobotFiniteElementServerClass : IRobotFiniteElementServer, RobotFiniteElementServer
	{
		[DispId(1610743808)]
		public virtual extern int Exist([In] int obj_num);

		/// <summary>
		/// Returns the element as the general IRobotDataObject interface rather than as a
		/// finite-element type.
		/// </summary>
		[DispId(1610743809)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern IRobotDataObject Get([In] int obj_num);

		[DispId(1610743810)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern IRobotCollection GetMany([In][MarshalAs(UnmanagedType.Interface)] RobotSelection obj_sel);

		[DispId(1610743811)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern IRobotCollection GetAll();

		[DispId(1610743812)]
		public virtual extern void Delete([In] int obj_num);

		[DispId(1610743813)]
		public virtual extern void DeleteMany([In][MarshalAs(UnmanagedType.Interface)] RobotSelection obj_sel);

		[DispId(1610743814)]
		public virtual extern void SetLabel([In][MarshalAs(UnmanagedType.Interface)] RobotSelection obj_sel, [In] IRobotLabelType lab_type, [In][MarshalAs(UnmanagedType.BStr)] string lab_name);

		[DispId(1610743815)]
		public virtual extern void RemoveLabel([In][MarshalAs(UnmanagedType.Interface)] RobotSelection obj_sel, [In] IRobotLabelType lab_type);

		/// <summary>
		/// When _auto_freeze is omitted, C# passes true at the call site, and the same holds for
		/// MeshConcentrate.
		/// </summary>
		[DispId(1610809345)]
		public virtual extern void MeshConsolidate([In] double _coeff, [In][MarshalAs(UnmanagedType.Interface)] RobotSelection _sel, [In] bool _auto_freeze = true);

		[DispId(1610809346)]
		public virtual extern void MeshConcentrate([In] IRobotMeshRefinementType _type, [In][MarshalAs(UnmanagedType.Interface)] RobotSelection _sel, [In] bool _auto_freeze = true);

		/// <summary>
		/// Callers that omit _update_model pass true, and Update is a separate call that takes no
		/// parameters.
		/// </summary>
		[DispId(1610809347)]
		public virtual extern void Create([In] int _number, [In][MarshalAs(UnmanagedType.Interface)] IRobotNumbersArray _nodes, [In] bool _update_model = true);

		[DispId(1610809348)]
		public virtual extern void Update();

		[DispId(1610809349)]
		public virtual extern double CalcArea([In] int _ele_num);
	}
}
