/*
 * Builds an arc element from an existing generic element by copying its box, end points,
 * transform, section sizes, type data and family instance, then adds arc-only data: radius, side
 * flag, center point and its own length.
 */
using Autodesk.Revit.DB;

namespace REX.Common.Revit.Geometry
{
	public class REXElementArc : REXElement
	{
		public double radius;
		public bool sideOrient;
		private XYZ m_CenterPoint;
		private double m_Length;

		/// <summary>
		/// Arc data starts at zero, false and an empty point, so callers must set radius, center
		/// and length after construction.
		/// </summary>
		public REXElementArc(REXElement element) 
			:base(element.familyInst, null)
		{	
			m_Length = 0;
			m_CenterPoint = new XYZ();

			radius = 0;
			sideOrient = false;

			SetObject(element);
		}

		/// <summary>
		/// Returns the stored value instead of measuring between the end points, so it stays 0
		/// until set.
		/// </summary>
		public override double Length
		{
			get
			{
				return m_Length;
			}
			set
			{
				m_Length = value;
			}
		}
		public XYZ rvtCenterPoint 
		{
			get 
			{
				return m_CenterPoint;
			}
			set
			{
				m_CenterPoint = value;
			}
		}
		/// <summary>
		/// Reads and writes the same center point as rvtCenterPoint, converted through
		/// REXGeomUtility.
		/// </summary>
		public double[] dblCenterPoint
		{
			get 
			{
				return REXGeomUtility.XYZConvert(m_CenterPoint);
			}
			set
			{
				m_CenterPoint = REXGeomUtility.XYZConvert(value);
			}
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
		}
	}
}
