/*
 * Builds the upper or lower tension plate as one rectangle plate, using the side's plate
 * dimensions and flange builder chosen in the constructor. GetSolid orients the plate either along
 * the bracket's anchor line or by the beam angle, then reverses its normal for the lower side.
 * When the plate does not exist or the bracket type is vstiff, an empty compound solid is returned
 * instead.
 */
using System;
using REX.Common.Geometry;
using REX.Common.Revit.Steel.Connections;
using static REX.DSteelConnB2CEP.Data;
using ComponentModels;
using ConnectionContracts;
using BracketGeometry;

namespace TensionPlates
{
    class TensionPlateComponent : RevitSteelConnectionElement
    {
        bool isUp;
        public TensionPlateComponent(StiffenedConnection conn, bool isUp)
            : base(conn)
        {
            this.isUp = isUp;
        }
        PlateDimens getPlate()
        {
            if ( isUp)
                return Connection.Data.TensionPlateUpper;
            return Connection.Data.TensionPlateLower;
        }
        BracketSide getBracket()
        {
            if ( isUp)
                return Connection.UpperFlangeBuilder;
            return Connection.LowerFlangeBuilder;
        }
        public override string GetMaterial(bool isRaw)
        {
            if (isRaw)
            {
                return isUp
                    ? Connection.UpperStiffenerMaterial
                    : Connection.LowerStiffenerMaterial;
            }
            return getPlate().materialName;
        }
        public override REXSolid GetSolid()
        {
            if (getPlate().exist && getBracket().SelectBracket().type != BracketParams.Type.vstiff)
            {
                REXxyz plateX, plateY, plateZ, plateOrigin;
                if (getBracket().SelectBracket().type == BracketParams.Type.bracket)
                {
                    // For a bracket the plate's length axis follows the line between the two
                    // anchor points in x-z; e.g. anchors (0,0) and (300,-100) give a direction of
                    // about (0.949, 0, -0.316).
                    var xStart = getBracket().GetAnchorX(true);
                    var xEnd = getBracket().GetAnchorX(false);
                    var zStart = getBracket().GetAnchorZ(true);
                    var zEnd = getBracket().GetAnchorZ(false);
                    var dir = REXGeomUtilityBase.UnitVector(new double[] { xEnd - xStart, 0, zEnd - zStart });
                    plateX = new REXxyz(dir[0], dir[1], dir[2]);
                    plateY = new REXxyz(0, 1, 0);
                    var norm = REXGeomUtilityBase.MultiplyVector(dir, plateY.getDblArray());
                    plateZ = new REXxyz(norm[0], norm[1], norm[2]);
                    plateOrigin = new REXxyz(xStart, -getPlate().dimX / 2, zStart);
                }
                else
                {
                    // Otherwise the direction is (1,0,0) transformed with the beam angle and the
                    // normal is that result transformed with a further π/2; dir[0] is written to z
                    // and dir[1] to x.
                    var dir = REXGeomUtilityBase.TransofrmSinglePtFlat2Local(new double[] { 1, 0, 0 }, Connection.StiffenerBuilder.GetBeamAngle());
                    var norm = REXGeomUtilityBase.TransofrmSinglePtFlat2Local(dir, Math.PI / 2);
                    plateX = new REXxyz(dir[1], 0, dir[0]);
                    plateY = new REXxyz(0, 1, 0);
                    plateZ = new REXxyz(norm[1], 0, norm[0]);
                    // The origin sits at the flange face plus the connector's thickness offset
                    // along x and at the bolted thickness along z.
                    plateOrigin = new REXxyz(
                        Connection.StiffenerBuilder.GetFlangeFace(isUp) + Connection.ConnectorBuilder.CalcThicknessOffset(),
                        -getPlate().dimX / 2,
                        Connection.ConnectorBuilder.GetBoltedThickness());
                }
                // Negating plateZ in place gives the lower plate the opposite normal to the upper
                // one.
                if (!isUp)
                {
                    plateZ.x *= -1;
                    plateZ.y *= -1;
                    plateZ.z *= -1;
                }
                // dimY is passed before dimX; with the origin at -dimX/2 in y, the dimX extent is
                // centred on y = 0.
                var repl = new RectanglePlate(plateX, plateY, plateZ,
                    plateOrigin, getPlate().dimY, getPlate().dimX, getPlate().thick);
                repl.Material = GetMaterial(true);
                return repl.GetSolid();
            }
            else
                return new REXCompoundSolid();
        }
    }
}
