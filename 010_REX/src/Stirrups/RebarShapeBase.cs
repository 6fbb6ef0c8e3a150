using REX.Common.Geometry;
using GeometryModel;

namespace Stirrups
{
    /// <summary>
    /// A bar shape described by its geometry (curves, hook angles and lengths, diameters; see
    /// <see cref="GeometryState"/>). The geometry is a value, so a copy made with the copy
    /// constructor does not change with the source.
    /// </summary>
    internal class RebarShapeBase
    {
        private GeometryState geometry;

        public RebarShapeBase()
        {
        }

        public RebarShapeBase(GeometryState geometry)
        {
            this.geometry = geometry;
        }

        public RebarShapeBase(RebarShapeBase source)
        {
            if ((object)source != null) geometry = source.geometry;
        }

        public GeometryState GetGeometryState()
        {
            return geometry;
        }

        public void SetGeometryState(GeometryState value)
        {
            geometry = value;
        }

        /// <summary>Moves the geometry into the local system of the transform; null does nothing.</summary>
        public virtual void Transform(TransformDbl T)
        {
            geometry.ApplyTransform(T);
        }
    }
}
