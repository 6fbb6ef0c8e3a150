using Rcad.Common;

namespace RebarDrawing
{
    /// <summary>
    /// The placement of a bar or stirrup shape in the detailing host: the origin and the three
    /// axes of the shape's local system (its xEx8nlQ3u transform), as host points and vectors.
    /// </summary>
    internal static class ShapePlacement
    {
        public static RCADPoint GetOrigin(DetailModels.DetailInfo detail)
        {
            return new RCADPoint(detail.xEx8nlQ3u.Origin);
        }

        public static RCADVector[] GetAxes(DetailModels.DetailInfo detail)
        {
            return Axes(detail.xEx8nlQ3u);
        }

        public static RCADPoint GetOrigin(CurvedShapes.CurvedRebarShape shape)
        {
            return new RCADPoint(shape.xEx8nlQ3u.Origin);
        }

        public static RCADVector[] GetAxes(CurvedShapes.CurvedRebarShape shape)
        {
            return Axes(shape.xEx8nlQ3u);
        }

        private static RCADVector[] Axes(REX.Common.Geometry.TransformDbl frame)
        {
            return new RCADVector[] { new RCADVector(frame.BasisX), new RCADVector(frame.BasisY), new RCADVector(frame.BasisZ) };
        }
    }
}
