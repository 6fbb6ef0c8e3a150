/*
 * Builds a straight-line element from an existing generic element by copying its geometry,
 * section, type and family data into the base fields.
 */
using Autodesk.Revit.DB;

namespace REX.Common.Revit.Geometry
{
	public class REXElementLine : REXElement
	{
		public REXElementLine(REXElement element)
			: base(element.familyInst, null)
		{
			SetObject(element);
		}

		private void SetObject(REXElement element)
		{
			m_Box = element.rvtBox;
			m_EndPoint = element.rvtEndPoint;
			m_StartPoint = element.rvtStartPoint;
			m_transform = element.rvtTransform;

			m_sectionBase = element.sectionBase;
			m_sectionLong = element.sectionLong;
			m_sectionTop = element.sectionTop;
			m_sectionWidth = element.sectionWidth;

			m_typeElement = element.typeElement;
			m_typeCurveObj = element.typeCurveObj;

			m_familyInst = element.familyInst;
			// Faces are carried over here, which the arc wrapper does not do.
			m_faces = element.faces;
		}
	}
}
