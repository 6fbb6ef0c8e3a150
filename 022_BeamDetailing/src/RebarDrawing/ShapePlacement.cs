using Rcad.Common;

namespace RebarDrawing
{
    /// <summary>
    /// The placement of a bar or stirrup shape in the detailing host: the origin and the three
    /// axes of the shape's local system (its LocalSystem transform), as host points and vectors.
    /// </summary>
    internal static class ShapePlacement
    {
        public static RCADPoint GetOrigin(DetailModels.DetailInfo detail)
        {
            return new RCADPoint(detail.LocalSystem.Origin);
        }

        public static RCADVector[] GetAxes(DetailModels.DetailInfo detail)
        {
            return Axes(detail.LocalSystem);
        }

        public static RCADPoint GetOrigin(CurvedShapes.CurvedRebarShape shape)
        {
            return new RCADPoint(shape.LocalSystem.Origin);
        }

        public static RCADVector[] GetAxes(CurvedShapes.CurvedRebarShape shape)
        {
            return Axes(shape.LocalSystem);
        }

        private static RCADVector[] Axes(REX.Common.Geometry.TransformDbl frame)
        {
            return new RCADVector[] { new RCADVector(frame.BasisX), new RCADVector(frame.BasisY), new RCADVector(frame.BasisZ) };
        }
    }
}
