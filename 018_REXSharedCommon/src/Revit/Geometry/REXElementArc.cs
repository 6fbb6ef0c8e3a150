/*
 * Turns an existing REXElement into an arc element: the base constructor gets its family instance
 * with null command data, then CopyFrom copies box, endpoints, transform, section sizes and type
 * fields into the protected base fields. Arc data adds a radius, side flag, stored length and a
 * center point held as an XYZ.
 */
using System.Runtime.CompilerServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using REX.Shared.Common.Revit;

namespace REX.Shared.Common.Revit.Geometry
{
	public class REXElementArc : REXElement
	{
		public double radius;
		public bool sideOrient;
		private XYZ centerPoint;
		private double length;

		public override double Length
		{
			get
			{
				return length;
			}
			set
			{
				length = value;
			}
		}

		public XYZ rvtCenterPoint
		{
			get
			{
				return centerPoint;
			}
			set
			{
				centerPoint = value;
			}
		}

		/// <summary>
		/// Reads and writes the same centerPoint as rvtCenterPoint, converting through
		/// REXGeomUtility.XYZConvert in each direction.
		/// </summary>
		public double[] dblCenterPoint
		{
			get
			{
				return REXGeomUtility.XYZConvert(centerPoint);
			}
			set
			{
				centerPoint = REXGeomUtility.XYZConvert(value);
			}
		}

		public REXElementArc(REXElement element) : base(element.familyInst, (ExternalCommandData)null)
		{
			// Arc fields get defaults before the copy; nothing here derives radius, length or
			// center from the copied endpoints, so callers must set them.
			length = 0.0;
			centerPoint = new XYZ();
			radius = 0.0;
			sideOrient = false;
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
		}
	}
}
