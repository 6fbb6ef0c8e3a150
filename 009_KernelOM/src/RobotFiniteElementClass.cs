/*
 * Wraps one native finite element over COM, offering label management keyed by IRobotLabelType and
 * an area calculation. Label names cross the boundary as BSTR strings, which the marshaler
 * converts to and from .NET strings.
 */
using System;
using System.Runtime.InteropServices;

namespace KernelOM
{
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("B3DCA434-DBD7-11D4-B89F-0050DA76755E")]
	[ComImport]
	public class RobotFiniteElementClass : IRobotFiniteElement, RobotFiniteElement
	{
		[DispId(1610743809)]
		public virtual extern void SetLabel([In] IRobotLabelType lab_type, [In][MarshalAs(UnmanagedType.BStr)] string lab_name);

		[DispId(1610743810)]
		public virtual extern int HasLabel([In] IRobotLabelType lab_type);

		[DispId(1610743811)]
		public virtual extern void RemoveLabel([In] IRobotLabelType lab_type);

		[DispId(1610743812)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GetLabelName([In] IRobotLabelType lab_type);

		/// <summary>
		/// Unlike GetLabelName, which returns only the name as a BSTR, this call returns the label
		/// object itself as a COM interface.
		/// </summary>
		[DispId(1610743813)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern IRobotLabel GetLabel([In] IRobotLabelType lab_type);

		[DispId(1610743814)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern IRobotCollection GetLabels();

		[DispId(1610809352)]
		public virtual extern double CalcArea();
	}
}
