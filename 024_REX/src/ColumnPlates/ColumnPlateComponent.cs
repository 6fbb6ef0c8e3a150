/*
 * Builds the solid for one column plate, upper or lower as fixed in the constructor, and answers
 * whether a height falls within that plate. Every query reads the side's parameters through
 * CurrentPlate and the bolt builder's total height, so the range test, the available height and
 * the geometry share one reference level. GetSolid places two mirrored plates, one per call of
 * subMakeColumnContour, and returns an empty compound solid when the plate does not exist.
 */
using REX.Common.Geometry;
using REX.Common.Revit.Steel.Connections;
using static REX.DSteelConnB2CEP.Data;
using ComponentModels;
using ConnectionContracts;

namespace ColumnPlates
{
    class ColumnPlateComponent : RevitSteelConnectionElement
    {
        public bool isUpper;
        public ColumnPlateComponent(StiffenedConnection conn, bool up)
            : base(conn)
        {
            isUpper = up;
        }
        public PlatesParams.ColumnPlate CurrentPlate
        {
            get
            {
                if (isUpper)
                    return Connection.Data.Plates.ColumnUp;
                return Connection.Data.Plates.ColumnDown;
            }
        }
        public bool IsPointInPlateRange(double zPos)
        {
            if (!CurrentPlate.exist)
                return false;
            var refZ = Connection.BoltBuilder.GetTotalHeight(true, isUpper);
            var sign = isUpper ? 1 : -1;
            // The range runs from refZ over dimY - pos, upward for the upper plate and downward
            // for the lower; e.g. refZ 300, dimY 200, pos 20 gives 300 to 480 upper and 120 to 300
            // lower. If pos exceeds dimY neither test can pass and the method returns false.
            var maxZPos = refZ + sign * (CurrentPlate.Params.Dimens.dimY - CurrentPlate.pos);
            if (isUpper)
            {
                if (zPos >= refZ && zPos <= maxZPos) return true;
            }
            else
            {
                if (zPos >= maxZPos && zPos <= refZ) return true;
            }
            return false;
        }
        public double GetAvailableHeight()
        {
            // Same length as the range tested in IsPointInPlateRange; GetSolid passes it to the
            // bolt builder even for a missing plate, when it is 0.
            if (CurrentPlate.exist)
                return CurrentPlate.Params.Dimens.dimY - CurrentPlate.pos;
            else
                return 0;
        }
        private void subMakeColumnContour(bool isWeb, double y, double x, REXCompoundSolid solid)
        {
            // isWeb only picks the sign of the Y offset, so the two calls in GetSolid place one
            // plate at -y and one at +y.
            var isNearBF = isWeb ? -1 : 1;
            var sign = isUpper ? 1 : -1;
            var ver = new REXxyz(0, isNearBF, 0);
            var vel = new REXxyz(0, 0, 1);
            var vex = new REXxyz(sign, 0, 0);
            // The origin is moved back by pos along the side's X direction and sits at z = -(tf +
            // thick), the column flange thickness plus the plate thickness from z = 0.
            var vec = new REXxyz(
                x - (sign * CurrentPlate.pos),
                isNearBF * y,
                -Connection.FrontPlateBuilder.ColumnSection.Dimens.tf - CurrentPlate.Params.Dimens.thick);
            var repl = new RectanglePlate(ver, vex, vel, vec, CurrentPlate.Params.Dimens.dimX, CurrentPlate.Params.Dimens.dimY, CurrentPlate.Params.Dimens.thick);
            repl.Material = GetMaterial(true);
            solid.AddSolid(repl.GetSolid());
        }
        public override string GetMaterial(bool isRaw)
        {
            if (isRaw)
                return isUpper ? Connection.ColumnBracketUpperMaterial : Connection.ColumnBracketLowerMaterial;
            else
                return CurrentPlate.Params.Dimens.materialName;
        }
        public override REXSolid GetSolid()
        {
            // y is the bolt builder's edge distance for the available height, less half of dimX.
            var y = Connection.BoltBuilder.GetEdgeDistance(GetAvailableHeight(), isUpper) - CurrentPlate.Params.Dimens.dimX / 2;

            var x = Connection.BoltBuilder.GetTotalHeight(true, isUpper);

            var solid = new REXCompoundSolid();
            if (CurrentPlate.exist)
            {
                subMakeColumnContour(true, y, x, solid);
                subMakeColumnContour(false, y, x, solid);
            }
            return solid;
        }
    }
}
