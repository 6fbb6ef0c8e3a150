/*
 * Builds the horizontal stiffener plates on a column as one compound solid for a stiffened
 * connection. When the stiffener data marks them as existing, GetSolid places four plates: one on
 * each side of the column web at the upper flange edge level, and two more at the lower edge level
 * shifted down by the lower thickness. AddStiffener sizes each plate from the column section
 * dimensions. GetPlateLevel reports the outer faces of the plates.
 */
using REX.Common;
using REX.Common.Geometry;
using ComponentModels;
using ConnectionContracts;

namespace StiffenerSolids
{
    class ColumnStiffenerSolid : RevitSteelConnectionElement
    {
        public ColumnStiffenerSolid(StiffenedConnection conn)
            : base(conn)
        {
        }

        public REX.DSteelConnB2CEP.Data.StiffenersParams.HorizontalOnColumn HorizontalStiffener
        {
            get
            {
                return Connection.Data.Stiffeners.HorClmn;
            }
        }

        /// <summary>
        /// Returns the outer face level: the upper edge raised by upThick, or the lower edge
        /// lowered by downThick. Without stiffeners, it returns the flange edge levels unchanged.
        /// </summary>
        public double GetPlateLevel(bool upper)
        {
            double upperLevel = Connection.UpperFlangeBuilder.GetEdgeLevel(true);
            double lowerLevel = Connection.LowerFlangeBuilder.GetEdgeLevel(true);

            if (HorizontalStiffener.exist)
            {
                upperLevel += HorizontalStiffener.upThick;
                lowerLevel -= HorizontalStiffener.downThick;
            }

            if (upper)
            {
                return upperLevel;
            }

            return lowerLevel;
        }

        private void AddStiffener(bool negativeSide, double level, double thickness, REXCompoundSolid compound)
        {
            REXSectionDimens m = Connection.FrontPlateBuilder.ColumnSection.Dimens;

            // r is the flange outstand on one side of the web. For example, bf 200 and tw 10 give
            // r 95, y 23.75 and s 71.25.
            double r = (m.bf - m.tw) / 2.0;

            double x = negativeSide ? -1 : 1;

            double y = r / 4.0;
            double s = r - y;
            // This bf is the clear web height between the flanges (h minus two tf) and is used as
            // the plate depth.
            double bf = m.h - m.tf * 2.0;

            REXxyz pt1 = new REXxyz(level, x * (y + m.tw / 2.0), -m.tf);

            REXExtrusion solid = new REXExtrusion(thickness, false);
            solid.StartContour(pt1, new REXxyz(1, 0, 0));
            solid.LineToY(x * s);
            solid.LineToZ(-bf);
            solid.LineToY(-x * s);
            solid.LineTo(new REXxyz(0, -x * y, y), true);
            solid.LineToZ(bf - 2 * y);
            solid.LineTo(pt1);

            // Passing true gives the connection's parameter name, not the data's material name.
            solid.Material = GetMaterial(true);

            compound.AddSolid(solid);
        }

        public override string GetMaterial(bool asParameterName)
        {
            if (asParameterName)
            {
                return Connection.HorizontalStiffenerMaterial;
            }

            return HorizontalStiffener.materialName;
        }

        public override REXSolid GetSolid()
        {
            REXCompoundSolid solid = new REXCompoundSolid();

            if (HorizontalStiffener.exist)
            {
                double upperLevel = Connection.UpperFlangeBuilder.GetEdgeLevel(true);
                // Lower plates are placed at their lower face, so an extrusion of downThick
                // reaches up to the flange edge.
                double lowerLevel = Connection.LowerFlangeBuilder.GetEdgeLevel(true) - HorizontalStiffener.downThick;

                AddStiffener(true, upperLevel, HorizontalStiffener.upThick, solid);
                AddStiffener(false, upperLevel, HorizontalStiffener.upThick, solid);

                AddStiffener(true, lowerLevel, HorizontalStiffener.downThick, solid);
                AddStiffener(false, lowerLevel, HorizontalStiffener.downThick, solid);
            }

            return solid;
        }
    }
}
