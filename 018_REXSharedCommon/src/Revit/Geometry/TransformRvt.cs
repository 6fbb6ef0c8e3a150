/*
 * Holds a coordinate frame as four Revit XYZ values: three axes and an origin. It converts the
 * frame to and from TransformDbl one field at a time, using the XYZGet and XYZGetDbl extension
 * methods. A further constructor builds one from another TransformRvt by passing each field
 * through DeepCopy.
 */
using Autodesk.Revit.DB;
using REX.Shared.Common.Geometry;
using REX.Shared.Extensions;

namespace REX.Shared.Common.Revit.Geometry {
    public class TransformRvt {
        public XYZ BasisX;
        public XYZ BasisY;
        public XYZ BasisZ;
        public XYZ Origin;

        /// <summary>
        /// Starts as the identity frame, with unit X, Y and Z axes at the origin.
        /// </summary>
        public TransformRvt() {
            BasisX = new XYZ(1, 0, 0);
            BasisY = new XYZ(0, 1, 0);
            BasisZ = new XYZ(0, 0, 1);
            Origin = new XYZ(0, 0, 0);
        }

        public TransformRvt(TransformDbl transform) {
            BasisX = transform.BasisX.XYZGet();
            BasisY = transform.BasisY.XYZGet();
            BasisZ = transform.BasisZ.XYZGet();
            Origin = transform.Origin.XYZGet();
        }

        public TransformRvt(TransformRvt transform) {
            BasisX = transform.BasisX.DeepCopy();
            BasisY = transform.BasisY.DeepCopy();
            BasisZ = transform.BasisZ.DeepCopy();
            Origin = transform.Origin.DeepCopy();
        }

        /// <summary>
        /// Builds a new TransformDbl on each call, so assigning its fields afterwards leaves this
        /// object's fields unchanged.
        /// </summary>
        public TransformDbl GetTransformDbl() {
            TransformDbl transform = new TransformDbl();
            transform.BasisX = BasisX.XYZGetDbl();
            transform.BasisY = BasisY.XYZGetDbl();
            transform.BasisZ = BasisZ.XYZGetDbl();
            transform.Origin = Origin.XYZGetDbl();
            return transform;
        }
    }
}
