using Autodesk.Revit.DB;

namespace REX.Common.Revit.Geometry
{
    /// <summary>
    /// Transformation object
    /// </summary>
    public class TransformRvt
    {
        /// <summary>
        /// Transformation BasisX
        /// </summary>
        public XYZ BasisX;
        /// <summary>
        /// Transformation BasisY
        /// </summary>
        public XYZ BasisY;
        /// <summary>
        /// Transformation BasisZ
        /// </summary>
        public XYZ BasisZ;
        /// <summary>
        /// Transformation Origin
        /// </summary>
        public XYZ Origin;

        /// <summary>
        /// Empty transformation constructor
        /// </summary>
        public TransformRvt()
        {
            // Defaults to the identity transform: unit axes at the origin.
            BasisX = new XYZ(1,0,0);
            BasisY = new XYZ(0,1,0);
            BasisZ = new XYZ(0,0,1); ;
            Origin = new XYZ(0,0,0); ;
        }

        /// <summary>
        /// Copy transformation constructor
        /// </summary>
        public TransformRvt(REX.Common.Geometry.TransformDbl transform)
        {
            // Converts each double-array vector to an XYZ; the source arrays are expected to hold
            // three values.
            BasisX = transform.BasisX.getXYZ();
            BasisY = transform.BasisY.getXYZ();
            BasisZ = transform.BasisZ.getXYZ();
            Origin = transform.Origin.getXYZ();
        }

        /// <summary>
        /// Copy transformation constructor
        /// </summary>
        public TransformRvt(TransformRvt transform)
        {
            // Clones every vector so the copy does not share XYZ instances with the source.
            BasisX = transform.BasisX.Clone();
            BasisY = transform.BasisY.Clone();
            BasisZ = transform.BasisZ.Clone();
            Origin = transform.Origin.Clone();
        }

        /// <summary>
        /// Takes over the frame of another transform (its vectors are copied).
        /// </summary>
        public void CreateTransform(TransformRvt transform)
        {
            if (transform == null)
                return;
            BasisX = transform.BasisX.Clone();
            BasisY = transform.BasisY.Clone();
            BasisZ = transform.BasisZ.Clone();
            Origin = transform.Origin.Clone();
        }

        /// <summary>
        /// get DbleTransformation
        /// </summary>
        public REX.Common.Geometry.TransformDbl GetTransformDbl()
        {
            // Each field gets a fresh double array from its XYZ, so the result is independent of
            // this object.
            REX.Common.Geometry.TransformDbl transform = new REX.Common.Geometry.TransformDbl();
            transform.BasisX = BasisX.getDblArray();
            transform.BasisY = BasisY.getDblArray();
            transform.BasisZ = BasisZ.getDblArray();
            transform.Origin = Origin.getDblArray();

            return transform;
        }
    }
}
