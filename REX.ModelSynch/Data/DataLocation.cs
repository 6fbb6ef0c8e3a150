using System;
using REX.Common.Geometry;

namespace REX.ModelSynch.Data
{
    /// <summary>
    /// Where an element stands: at a point or along a curve.
    /// </summary>
    [Serializable]
    public abstract class DataLocation
    {
    }

    /// <summary>
    /// A point location with a rotation (radians) about the vertical axis, e.g. a vertical column.
    /// </summary>
    [Serializable]
    public class DataLocationPoint : DataLocation
    {
        private REXxyz m_point = new REXxyz();

        public REXxyz Point
        {
            get { return m_point; }
            set { m_point = value; }
        }

        public double Rotation { get; set; }
    }

    /// <summary>
    /// A location along a curve, e.g. a beam, a brace, a slanted column or a wall's axis.
    /// </summary>
    [Serializable]
    public class DataLocationCurve : DataLocation
    {
        public SynCurve curve;
    }
}
