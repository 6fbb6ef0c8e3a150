using System;
using REX.Common.Geometry;

namespace REX.ModelSynch.Data
{
    /// <summary>
    /// A curve of the reference model, in model units (metres). A curve has a first and a last
    /// point; the kinds are straight lines and circular arcs.
    /// </summary>
    [Serializable]
    public abstract class SynCurve
    {
        private readonly REXxyz[] m_endPoints = new REXxyz[] { new REXxyz(), new REXxyz() };

        /// <summary>
        /// The two end points: 0 is the first, 1 the last.
        /// </summary>
        public REXxyz[] EndPoint
        {
            get { return m_endPoints; }
        }

        public void SetEndPoint(int index, REXxyz point)
        {
            m_endPoints[index] = point;
        }

        public REXxyz GetEndPoint(int index)
        {
            return m_endPoints[index];
        }

        public REXxyz FirstPoint
        {
            get { return m_endPoints[0]; }
            set { m_endPoints[0] = value; }
        }

        public REXxyz LastPoint
        {
            get { return m_endPoints[1]; }
            set { m_endPoints[1] = value; }
        }
    }

    /// <summary>
    /// A straight segment from FirstPoint to LastPoint.
    /// </summary>
    [Serializable]
    public class SynLine : SynCurve
    {
    }

    /// <summary>
    /// A circular arc from FirstPoint through MidPoint to LastPoint. Radius and Normal are set by
    /// hosts that know them; the three points alone define the arc.
    /// </summary>
    [Serializable]
    public class SynArc : SynCurve
    {
        private REXxyz m_midPoint = new REXxyz();
        private REXxyz m_normal = new REXxyz(0, 0, 1);

        /// <summary>
        /// A point of the arc halfway between its ends.
        /// </summary>
        public REXxyz MidPoint
        {
            get { return m_midPoint; }
            set { m_midPoint = value; }
        }

        public double Radius { get; set; }

        /// <summary>
        /// Unit normal of the arc's plane, as the host gave it.
        /// </summary>
        public REXxyz Normal
        {
            get { return m_normal; }
            set { m_normal = value; }
        }

        public REXxyz GetMidPoint()
        {
            return m_midPoint;
        }

        /// <summary>
        /// Unit normal about which the arc runs counterclockwise from its first point through its
        /// middle point to its last point; Normal when the three points do not span a plane.
        /// </summary>
        public REXxyz GetNormal()
        {
            REXxyz n = (m_midPoint - FirstPoint) * (LastPoint - m_midPoint);
            double length = n.GetLength();
            if (length < 1e-12)
                return m_normal;
            return new REXxyz(n.x / length, n.y / length, n.z / length);
        }

        /// <summary>
        /// Bulge of the arc, tan(included angle / 4), without sign: 0 for a flat arc, 1 for a half
        /// circle. By the inscribed angle at the middle point (alpha), the included angle is
        /// 2*pi - 2*alpha, so the bulge is cot(alpha / 2).
        /// </summary>
        public double unsignetBulge
        {
            get
            {
                REXxyz a = FirstPoint - m_midPoint;
                REXxyz b = LastPoint - m_midPoint;
                double la = a.GetLength();
                double lb = b.GetLength();
                if (la < 1e-12 || lb < 1e-12)
                    return 0.0;
                double cos = a.DotProduct(b) / (la * lb);
                if (cos > 1.0) cos = 1.0;
                if (cos < -1.0) cos = -1.0;
                double alpha = Math.Acos(cos);
                double t = Math.Tan(alpha / 2.0);
                if (t < 1e-12)
                    return 0.0;
                return Math.Abs(1.0 / t);
            }
        }
    }
}
