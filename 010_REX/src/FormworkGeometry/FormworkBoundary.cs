/*
 * Derives axis-aligned boxes from the boundaries of the formwork's first two or three ID entries.
 * BuildTargetBoundary builds on BuildOuterBoundary, so both return null when ID is null.
 */
using RCC = Rcad.Common;

namespace FormworkGeometry
{
    class FormworkBoundary : Rcad.Common.Acad.RCADFormwork
    {
        internal FormworkBoundary(Rcad.Common.RCADSystem rcSys)
            : this(rcSys, rcSys.Trash.GetDefaultAreaName())
        {
        }

        internal FormworkBoundary(Rcad.Common.RCADSystem rcSys, string sArea)
            : base(rcSys, sArea)
        {
        }

        public RCC.RCADBoundary BuildOuterBoundary()
        {
            if (ID == null)
                return null;
            RCC.RCADBoundary bound1 = rcSys.Tool.Boundary(ID[1]);
            RCC.RCADBoundary bound0 = rcSys.Tool.Boundary(ID[0]);
            // Example: bound0 with Min (0,0,0) and Max (2,3,1), and bound1 with Max (5,6,4), give
            // Min (0,3,0) and Max (5,6,4).
            return new RCC.RCADBoundary(new RCC.RCADPoint(bound0.Min.X,
                bound0.Max.Y, bound0.Min.Z), bound1.Max);
        }

        public RCC.RCADBoundary BuildTargetBoundary()
        {
            if (ID == null)
            {
                return null;
            }

            RCC.RCADBoundary bound = BuildOuterBoundary();
            RCC.RCADBoundary rcbReal = new RCC.RCADBoundary(bound.Min, bound.Max);
            // A third entry replaces only the Min corner; Max always comes from the outer box.
            if (ID.Length > 2)
            {
                rcbReal = rcSys.Tool.Boundary(ID[2]);
            }
            return new RCC.RCADBoundary(rcbReal.Min, bound.Max);
        }
    }
}
