/*
 * Turns an existing REXElement into a line element by passing its family instance, with null
 * command data, to the base constructor and then copying its stored state.
 */
using System.Runtime.CompilerServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using REX.Shared.Common.Revit;

namespace REX.Shared.Common.Revit.Geometry
{
	public class REXElementLine : REXElement
	{
		public REXElementLine(REXElement element) : base(element.familyInst, (ExternalCommandData)null)
		{
			CopyFrom(element);
		}

		private void CopyFrom(REXElement source)
		{
			m_Box = source.rvtBox;
			m_EndPoint = source.rvtEndPoint;
			m_StartPoint = source.rvtStartPoint;
			m_transform = source.rvtTransform;
			m_sectionBase = source.sectionBase;
			m_sectionLong = source.sectionLong;
			m_sectionTop = source.sectionTop;
			m_sectionWidth = source.sectionWidth;
			m_typeElement = source.typeElement;
			m_typeCurveObj = source.typeCurveObj;
			m_familyInst = source.familyInst;
			// Faces are copied here as well, which the arc variant's CopyFrom does not do.
			m_faces = source.faces;
		}
	}
}
