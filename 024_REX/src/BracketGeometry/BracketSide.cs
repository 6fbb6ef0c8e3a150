/*
 * Builds the solid of one bracket or vertical stiffener on the upper or lower side of a stiffened
 * beam connection. The side flag picks which bracket parameters and material apply, and it flips
 * the x direction of the height. Edge offsets and levels start from the stiffener builder's flange
 * face, the connector's thickness offset and the bolted thickness, then add the bracket length
 * projected by the beam angle. GetAnchorPoint combines these values into the corners that GetSolid
 * and Triangle extrude. Type none yields an empty compound solid.
 */
using System;
using REX.Common.Geometry;
using REX.Common;

namespace BracketGeometry
{
    class BracketSide : ComponentModels.RevitSteelConnectionElement
    {
        /// <summary>
        /// True for the upper bracket; fixed at construction.
        /// </summary>
        bool Upper;

        public BracketSide(ConnectionContracts.StiffenedConnection conn, bool up)
            : base(conn)
        {
            Upper = up;
        }

        public REX.DSteelConnB2CEP.Data.BracketParams SelectBracket()
        {
            return Upper ? Connection.Data.BracketUpper : Connection.Data.BracketLower;
        }

        double BracketDir()
        {
            // Upper brackets grow toward negative x and lower brackets toward positive x.
            return Upper ? -1 : 1;
        }

        public double GetHorizontalOffset()
        {
            // radAngle is the complement of the beam angle, so the offset equals -length·sin(beam
            // angle); a beam angle of 0 gives 0, and π/2 gives -length.
            double radAngle = Math.PI / 2 - Connection.StiffenerBuilder.GetBeamAngle();
            double XDispl = -Math.Cos(radAngle) * SelectBracket().length;
            return XDispl;
        }

        public double GetVerticalOffset()
        {
            double XDispl = GetHorizontalOffset();
            // The other leg of a right triangle whose hypotenuse is the bracket length: length 100
            // with horizontal offset -60 gives sqrt(10000 - 3600) = 80.
            double zDispl = Math.Sqrt((SelectBracket().length) * (SelectBracket().length) - XDispl * XDispl);
            return zDispl;
        }

        /// <summary>
        /// vs_ adds the bracket height along BracketDir, and max leaves out the horizontal offset;
        /// for a vertical stiffener the height is added only when max is true.
        /// </summary>
        public double GetEdgeOffset(bool vs_, bool max)
        {
            double result = Connection.StiffenerBuilder.GetFlangeFace(Upper) + Connection.ConnectorBuilder.CalcThicknessOffset();

            // With no bracket, both flags are ignored and only the flange face plus the thickness
            // offset is returned.
            if (SelectBracket().type == REX.DSteelConnB2CEP.Data.BracketParams.Type.none)
                return result;

            if (!max)
                result += GetHorizontalOffset();

            if (vs_ && SelectBracket().type != REX.DSteelConnB2CEP.Data.BracketParams.Type.none)
            {
                if (max || (SelectBracket().type != REX.DSteelConnB2CEP.Data.BracketParams.Type.vstiff))
                    result += BracketDir() * SelectBracket().height;
            }

            return result;
        }

        public double GetEdgeLevel(bool max)
        {
            double z = Connection.ConnectorBuilder.GetBoltedThickness();
            // The max level is the bolted thickness alone; only the min level adds the vertical
            // offset.
            if ((SelectBracket().type == REX.DSteelConnB2CEP.Data.BracketParams.Type.none) || max) return z;

            z += GetVerticalOffset();
            return z;
        }

        public REXxyz GetAnchorPoint(bool VSOrEndPlate)
        {
            GetEdgeOffset(false, true);
            double XFMax = GetEdgeOffset(true, true);
            double XFMin = GetEdgeOffset(false, false);
            double XMax = GetEdgeOffset(true, false);
            double ZMax = GetEdgeLevel(true);
            double ZMin = GetEdgeLevel(false);

            if (SelectBracket().type == REX.DSteelConnB2CEP.Data.BracketParams.Type.bracket)
            {
                double h = SelectBracket().height;
                double l = SelectBracket().length;
                double radAngle = Math.PI / 2 - Connection.StiffenerBuilder.GetBeamAngle();
                // Law of cosines with radAngle between height and length: for h 3, l 4 and beam
                // angle 0 the third side is 5, alpha (between h and that side) is about 53.13° and
                // beta is about 36.87°.
                double length = Math.Sqrt(h * h + l * l - (Math.Cos(radAngle)) * (2 * l) * h);
                double CosAlpha = ((h * h + length * length - l * l) / (2 * h * length));
                double alpha = Math.Acos(CosAlpha);
                double CosBeta = (length * length + l * l - h * h) / (2 * length * l);
                double beta = Math.Acos(CosBeta);
                double betaConv = (Math.PI / 2) - alpha;
                // x and z are how far the flange width reaches along the two free edges; in the
                // 3-4-5 case betaConv is 36.87°, so flange 10 gives x = 10/0.8 = 12.5 and z =
                // 10/0.6 ≈ 16.7.
                double x = SelectBracket().flange / Math.Cos(betaConv);
                double z = SelectBracket().flange / Math.Sin(beta);
                double x1 = BracketDir() * x;
                // z is rotated by the negative beam angle into the x/z plane; with a beam angle of
                // 0, x2 is 0 and z2 equals z.
                double x2 = z * Math.Sin(-Connection.StiffenerBuilder.GetBeamAngle());
                double z2 = z * Math.Cos(-Connection.StiffenerBuilder.GetBeamAngle());


                // True gives the corner at the stiffener or end-plate level ZMax; false gives the
                // corner on the sloped side at ZMin.
                if (VSOrEndPlate)
                    return new REXxyz(XFMax + x1, 0, ZMax);
                else
                    return new REXxyz(XFMin + x2, 0, ZMin + z2);
            }
            else
            {
                if (VSOrEndPlate)
                    return new REXxyz(XFMax, 0, ZMax);
                else
                    return new REXxyz(XMax, 0, ZMin);
            }
        }

        public double GetAnchorX(bool VSOrEndPlate)
        {
            REXxyz pos = GetAnchorPoint(VSOrEndPlate);
            return pos.x;
        }

        public double GetAnchorZ(bool VSOrEndPlate)
        {
            REXxyz pos = GetAnchorPoint(VSOrEndPlate);
            return pos.z;
        }

        /// <summary>
        /// APlate picks the connection's material for this side; otherwise the material named in
        /// the bracket parameters is used.
        /// </summary>
        public override string GetMaterial(bool APlate)
        {
            if (APlate)
                return Upper ? Connection.BracketUpperMaterial : Connection.BracketLowerMaterial;
            else
                return SelectBracket().materialName;
        }

        /// <summary>
        /// Adds a plate whose outline runs through XFMax/ZMax, anchor A, anchor B and XFMin/ZMin;
        /// it is added only for the bracket type.
        /// </summary>
        void Triangle(REXCompoundSolid cs)
        {
            if (SelectBracket().type != REX.DSteelConnB2CEP.Data.BracketParams.Type.bracket)
                return;

            GetEdgeOffset(false, true);
            double XFMax = GetEdgeOffset(true, true);
            double XFMin = GetEdgeOffset(false, false);
            double ZMax = GetEdgeLevel(true);
            double ZMin = GetEdgeLevel(false);

            REXxyz normalPlate = new REXxyz(0, 1, 0);
            REXxyz A = GetAnchorPoint(true);
            REXxyz B = GetAnchorPoint(false);
            // Starting the contour at -width/2 and extruding by width along (0,1,0) centres the
            // plate on y = 0.
            double y = -((SelectBracket().width) / 2);
            REXExtrusion extrA = new REXExtrusion(SelectBracket().width, false);
            extrA.StartContour(new REXxyz(XFMax, y, ZMax), normalPlate);
            extrA.LineTo(new REXxyz(A.x, y, ZMax));
            extrA.LineTo(new REXxyz(B.x, y, B.z));
            extrA.LineTo(new REXxyz(XFMin, y, ZMin));
            extrA.LineTo(new REXxyz(XFMax, y, ZMax));
            extrA.Material = GetMaterial(true);
            cs.AddSolid(extrA);
        }

        public override REX.Common.Geometry.REXSolid GetSolid()
        {
            double xWeb = GetEdgeOffset(false, true);
            double xVS = GetEdgeOffset(true, true);
            double xFMin = GetEdgeOffset(false, false);
            double xMax = GetEdgeOffset(true, false);
            double zVS = GetEdgeLevel(true);
            double zWeb = GetEdgeLevel(false);

            REXCompoundSolid CompSolid = new REXCompoundSolid();
            if (SelectBracket().type == REX.DSteelConnB2CEP.Data.BracketParams.Type.none)
                return CompSolid;

            REXxyz A = new REXxyz(xWeb, SelectBracket().web / 2, zVS);
            REXxyz C1 = new REXxyz(BracketDir(), 0, 0);
            REXxyz C2 = new REXxyz(0, 0, 1);
            REXxyz C3 = new REXxyz(0, -1, 0);
            REXExtrusion extr = new REXExtrusion(SelectBracket().web, false);
            extr.StartContour(A, new REXxyz(0, 0, 0), C1, C2, C3);
            extr.LineTo(new REXxyz(SelectBracket().height, 0, 0));

            double XDispl = GetHorizontalOffset();
            double ZDispl = GetVerticalOffset();
            // A vertical stiffener gets this extra corner, so its web has four sides, while other
            // types give a triangle.
            if (SelectBracket().type == REX.DSteelConnB2CEP.Data.BracketParams.Type.vstiff)
                extr.LineTo(new REXxyz(SelectBracket().height + BracketDir() * XDispl, ZDispl, 0));

            extr.LineTo(new REXxyz(BracketDir() * XDispl, ZDispl, 0));
            extr.LineTo(new REXxyz(0, 0, 0));
            extr.Material = GetMaterial(true);
            CompSolid.AddSolid(extr);
            // Triangle adds the extra plate only for the bracket type.
            Triangle(CompSolid);
            return CompSolid;
        }
    }
}
