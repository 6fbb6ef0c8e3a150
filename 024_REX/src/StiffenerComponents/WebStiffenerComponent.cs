/*
 * Builds the extra stiffening on the column web between the two plate levels, as diagonal strips
 * or as a flat plate, according to the AdditionalOnColumn settings. GetSolid derives depth limits
 * from the column section and a mid level from the column builder's plate levels. It then calls
 * subMakeDiagonalStiffener once per strip and web face, or adds one or two rectangle plates. All
 * pieces go into one compound solid, which stays empty for type none.
 */
using System;
using REX.Common.Geometry;
using REX.Common.Revit.Steel.Connections;
using static REX.DSteelConnB2CEP.Data;
using ComponentModels;
using ConnectionContracts;

namespace StiffenerComponents
{
    class WebStiffenerComponent : RevitSteelConnectionElement
    {
        public WebStiffenerComponent(StiffenedConnection conn)
            : base(conn)
        {
        }
        public StiffenersParams.AdditionalOnColumn WebStiffener
        {
            get { return Connection.Data.Stiffeners.AddClmnWeb; }
        }
        public override string GetMaterial(bool isRaw)
        {
            if (isRaw)
                return Connection.AdditionalStiffenerMaterial;
            // Outside raw mode the diagonal's material is used only for the diagonal type; plate
            // and none both take the plate's material.
            if (WebStiffener.type == StiffenersParams.AdditionalOnColumn.Type.diagonal)
                return WebStiffener.Diagonal.materialName;
            return WebStiffener.Plate.Dimens.materialName;
        }
        private void subMakeDiagonalStiffener(bool isNearBF, REXxyz o1, REXxyz o2, double tt, REXCompoundSolid cs)
        {
            // isNearBF true puts the strip on the -Y side of the web, false on the +Y side.
            var isNear = isNearBF ? -1 : 1;
            
            // Only x and z of o1 and o2 are read, so the 0 passed as o2's y has no effect and the
            // strip's run lies in the x-z plane.
            var lenByX = o2.x-o1.x;
            var lenByY = o2.z-o1.z;

            var len = REXGeomUtilityBase.GetLength(new double[]{lenByX,lenByY,0});
            var angleTrajectory = Math.Atan2(lenByY,lenByX);

            // Both ends are trimmed by the larger of these offsets, which depend on half the
            // thickness and the slope; at 45 degrees with thick 10 each is 5, while at a tangent
            // of 3 they are 15 and about 1.7, so 15 is used.
            var offsetFromCornerFlange = Math.Abs((WebStiffener.Diagonal.thick/2) * Math.Tan(angleTrajectory));
            var offsetFromCornerWeb = Math.Abs(WebStiffener.Diagonal.thick / (2 * Math.Tan(angleTrajectory)));

            var offset = Math.Max(offsetFromCornerFlange, offsetFromCornerWeb);

            var plateX = REXGeomUtilityBase.UnitVector(new double[] { lenByX, 0, lenByY });
            var pX = new REXxyz(plateX[0], 0, plateX[2]);
            var plateY = new REXxyz(0,isNear,0);

            var plateNorm = REXGeomUtilityBase.MultiplyVector(pX.getDblArray(),plateY.getDblArray());
            var pNorm = new REXxyz(plateNorm[0],plateNorm[1],plateNorm[2]);

            // The strip spans the flange outstand from the web face, e.g. bf 200 and tw 10 give
            // 95.
            var recLength = (Connection.FrontPlateBuilder.ColumnSection.Dimens.bf - Connection.FrontPlateBuilder.ColumnSection.Dimens.tw) / 2;

            // Strip length left after trimming the offset from both ends.
            var recHeight = len - 2 * offset;
                    
            var diagonal = new REXExtrusion(WebStiffener.Diagonal.thick, false);
            // The contour starts at o1 shifted by offset along the strip and by half the thickness
            // across it, then traces a closed recHeight by recLength rectangle that is extruded by
            // the diagonal thickness.
            diagonal.StartContour(o1, new REXxyz(offset,0,-WebStiffener.Diagonal.thick/2), pX, plateY, pNorm);
            diagonal.LineToY(recLength);
            diagonal.LineToX(recHeight);
            diagonal.LineToY(-recLength);
            diagonal.LineToX(-recHeight);
            diagonal.Material = GetMaterial(true);
            cs.AddSolid(diagonal);
        }
        public override REXSolid GetSolid()
        {
            var cs = new REXCompoundSolid();
            // For type none nothing is added and the caller receives an empty compound solid.
            if (WebStiffener.type == StiffenersParams.AdditionalOnColumn.Type.none) return cs;

            var dimens = Connection.FrontPlateBuilder.ColumnSection.Dimens;
            var tw = dimens.tw;
            var halfWidth = (dimens.bf - dimens.tw) / 2;
            // Here thick is not the stiffener thickness but an inset from each flange's inner
            // face, a quarter of the outstand.
            var thick = halfWidth / 4;
            // Xmin and Xmax are z values just inside the two flanges; with h 300, tf 15, bf 200
            // and tw 10 the inset is 23.75, giving -38.75 and -261.25.
            var Xmin = (-Connection.FrontPlateBuilder.ColumnSection.Dimens.tf - thick);
            var Xmax = (-Connection.FrontPlateBuilder.ColumnSection.Dimens.h + Connection.FrontPlateBuilder.ColumnSection.Dimens.tf + thick);
            var lX1 = Connection.ColumnBuilder.GetPlateLevel(true);
            var lX2 = Connection.ColumnBuilder.GetPlateLevel(false);
            // lZ, midway between the two plate levels along x, is where the dbl strips meet and
            // where the plate is centred.
            var lZ = (lX2 + lX1) / 2;

            if (WebStiffener.type == StiffenersParams.AdditionalOnColumn.Type.diagonal)
            {
                // Each case builds every strip twice, once per web face at -tw/2 and +tw/2; a
                // Diagonal.type matching no case adds nothing.
                switch (WebStiffener.Diagonal.type)
                {
                    // dbl forms a V: from Xmin at lX1 to Xmax at lZ, then back to Xmin at lX2.
                    case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.dbl:
                        subMakeDiagonalStiffener(true, new REXxyz(lX1, -tw/2, Xmin),
                            new REXxyz(lZ, 0, Xmax), WebStiffener.Diagonal.thick, cs);
                        subMakeDiagonalStiffener(false, new REXxyz(lX1, tw/2, Xmin),
                            new REXxyz(lZ, 0, Xmax), WebStiffener.Diagonal.thick, cs);
                        subMakeDiagonalStiffener(true, new REXxyz(lZ, -tw/2, Xmax),
                            new REXxyz(lX2, 0, Xmin), WebStiffener.Diagonal.thick, cs);
                        subMakeDiagonalStiffener(false, new REXxyz(lZ, tw/2, Xmax),
                            new REXxyz(lX2, 0, Xmin), WebStiffener.Diagonal.thick, cs);
                        break;
                    // left and right each run one strip the full distance from lX1 to lX2 and
                    // differ only in which end lies at Xmin.
                    case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.left:
                        subMakeDiagonalStiffener(true, new REXxyz(lX1, -tw/2, Xmax),
                            new REXxyz(lX2, 0, Xmin), WebStiffener.Diagonal.thick, cs);
                        subMakeDiagonalStiffener(false, new REXxyz(lX1, tw/2, Xmax),
                            new REXxyz(lX2, 0, Xmin), WebStiffener.Diagonal.thick, cs);
                        break;
                    case StiffenersParams.AdditionalOnColumn.DiagonalOnWeb.Type.right:
                        subMakeDiagonalStiffener(true, new REXxyz(lX1, -tw/2, Xmin),
                            new REXxyz(lX2, 0, Xmax), WebStiffener.Diagonal.thick, cs);
                        subMakeDiagonalStiffener(false, new REXxyz(lX1, tw/2, Xmin),
                            new REXxyz(lX2, 0, Xmax), WebStiffener.Diagonal.thick, cs);
                        break;
                }
            }
            if (WebStiffener.type == StiffenersParams.AdditionalOnColumn.Type.plate)
            {
                var plateX = new REXxyz(0, 0, 1);
                var plateY = new REXxyz(0, -1, 0);
                var plateZ = new REXxyz(1, 0, 0);
                // mZ is mid-depth between the inset limits; the origin is pulled back by half of
                // dimY along x and half of dimX along z, so e.g. lZ 500 and dimY 200 start the
                // plate at x 400.
                var mZ = (Xmax + Xmin) / 2;
                // The plate is centred at lZ and at mid-depth between the flanges, and starts at
                // the web face -tw/2, its thickness away from the web.
                var orP = new REXxyz(lZ - WebStiffener.Plate.Dimens.dimY / 2, -tw/2, mZ - WebStiffener.Plate.Dimens.dimX / 2);
                // The axes are passed in the order plateX, plateZ, plateY, so the web-normal
                // vector goes in third.
                var repl = new RectanglePlate(plateX, plateZ, plateY, orP, WebStiffener.Plate.Dimens.dimX, WebStiffener.Plate.Dimens.dimY, WebStiffener.Plate.Dimens.thick);
                repl.Material = GetMaterial(true);
                cs.AddSolid(repl.GetSolid());
                // The bilateral copy is mirrored to the far web face +tw/2 and flips the Y axis,
                // so it extends to the other side.
                if (WebStiffener.Plate.bilateral)
                {
                    plateY = new REXxyz(0, 1, 0);
                    var orP2 = new REXxyz(orP.x, tw/2, orP.z);
                    // This second plate gets the same material as the first.
                    repl = new RectanglePlate(plateX, plateZ, plateY, orP2, WebStiffener.Plate.Dimens.dimX, WebStiffener.Plate.Dimens.dimY, WebStiffener.Plate.Dimens.thick);
                    repl.Material = GetMaterial(true);
                    cs.AddSolid(repl.GetSolid());
                }
            }
            return cs;
        }
    }
}
