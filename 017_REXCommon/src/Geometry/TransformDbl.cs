namespace REX.Common.Geometry
{
    /// <summary>
    /// A coordinate system as plain arrays: origin and the three basis vectors, each {x, y, z}.
    /// A new transform is the identity.
    /// </summary>
    public class TransformDbl
    {
        public double[] Origin = new double[] { 0, 0, 0 };
        public double[] BasisX = new double[] { 1, 0, 0 };
        public double[] BasisY = new double[] { 0, 1, 0 };
        public double[] BasisZ = new double[] { 0, 0, 1 };

        public TransformDbl()
        {
        }

        /// <summary>
        /// Copy constructor; the arrays are copied, not shared.
        /// </summary>
        public TransformDbl(TransformDbl Transform)
        {
            if (Transform == null)
                return;
            Origin = (double[])Transform.Origin.Clone();
            BasisX = (double[])Transform.BasisX.Clone();
            BasisY = (double[])Transform.BasisY.Clone();
            BasisZ = (double[])Transform.BasisZ.Clone();
        }
    }
}
