/*
 * Builds the 3D solid and picks the material name for one column-base anchor bolt, reading every
 * size from the connection's anchor data. GetSolid passes origin to BuildAnchorSolid, which stacks
 * hexagonal prisms made by CreateHexExtrusion. The first prism is a straight shaft hanging from
 * the level given by GetAnchorEndLevel. A plate-type lower piece or a rod-type bent hook with a
 * straight leg follows. The radius comes from the bolt family type found by diameter name.
 * AnchorData reads and writes connection.ColumnData.Anchors directly, so edits through it change
 * the connection's data.
 */
using REX.Common.Geometry;
using REX.ContentGenerator.Families;
using static REX.DSteelConnColumnB.Data;
using System;
using ConnectionBase;
using SteelConnections;

namespace AnchorBoltModels
{
    /// <summary>
    /// Anchor bolt connect element.
    /// </summary>
    internal sealed class AnchorBoltElement : ConnectElementBase, REX.Common.Revit.Steel.Connections.IConnectElement
    {
        /// <summary>
        /// Anchor position in plan; only its x and y are used, because BuildAnchorSolid replaces
        /// the height with GetAnchorEndLevel.
        /// </summary>
        public REXxyz origin = new REXxyz();

        public AnchorBoltElement(SteelColumnConnection conn) : base(conn)
        {
            // Fixed name returned by GetMaterial when a bolt material is requested.
            materialName = "Material - anchor";
        }

        public AnchorParams AnchorData
        {
            get
            {
                return connection.ColumnData.Anchors;
            }
            set
            {
                connection.ColumnData.Anchors = value;
            }
        }

        /// <summary>
        /// Get diameter according to class and name of anchor.
        /// </summary>
        public double GetBoltDiameter()
        {
            // Looks up the bolt family type by the anchor diameter name in the factory settings;
            // every prism's radius is half of this diameter.
            REXFamilyType_Bolt bolt = connection.Extension.RevitFactoryAccess.GetSettings().GetBolt(AnchorData.Bolts.diameterName);
            return bolt.Parameters.Diameter;
        }

        /// <summary>
        /// Get end coordinate for anchors.
        /// </summary>
        public double GetAnchorEndLevel()
        {
            // The anchor top is L1 above a reference level: the plate top when there is an upper
            // plate, otherwise the anchor elevation. For example, a plate top of 0.5 with L1 = 0.3
            // gives 0.8.
            if (connection.Checks.GetIsUpperPlate())
                return connection.Checks.GetPlateTopHeight() + AnchorData.Tigle.L1;

            return connection.Anchors.GetElevation() + AnchorData.Tigle.L1;
        }

        /// <summary>
        /// Makes a hexagonal prism that stands in for a round bar. The contour starts at (radius,
        /// 0) in the frame dir1, dir2in, dir3in at end, and six steps of pi/3 trace the vertices
        /// back round to the start before extruding by length.
        /// </summary>
        private REXExtrusion CreateHexExtrusion(REXxyz end, double radius, REXxyz dir1, REXxyz dir2in, REXxyz dir3in, double length)
        {
            double angle = 0.0;
            REXxyz vec = new REXxyz(radius, 0.0);
            REXExtrusion extrusion = new REXExtrusion(length, false);
            extrusion.StartContour(end, vec, dir1, dir2in, dir3in);
            for (int i = 0; i < 6; i++)
            {
                angle += 1.0471975511965976;
                vec.x = radius * Math.Cos(angle);
                vec.y = radius * Math.Sin(angle);
                extrusion.LineTo(vec);
            }
            return extrusion;
        }

        public REXSolid BuildAnchorSolid(
            REXxyz start,
            REXxyz directionWidth,
            REXxyz rDirForward,
            REXxyz rDirBackward)
        {
            REXCompoundSolid res = new REXCompoundSolid();

            double radius = 0.5 * GetBoltDiameter();

            // A new point, so origin is not moved by the changes to rStart below.
            REXxyz rStart = new REXxyz(start.x, start.y, GetAnchorEndLevel());
            REXxyz dir1 = new REXxyz(1.0, 0.0, 0.0);
            REXxyz dir2in = new REXxyz(0.0, 1.0, 0.0);
            REXxyz dir3in = new REXxyz(0.0, 0.0, -1.0);
            // The shaft runs down (dir3in is -z) for L1 + L2, so its lower end sits L2 below the
            // reference level.
            double shaftLength = AnchorData.Tigle.L1 + AnchorData.Tigle.L2;
            REXExtrusion extrusion = CreateHexExtrusion(rStart, radius, dir1, dir2in, dir3in, shaftLength);
            if ((extrusion != null))
                res.AddSolid(extrusion);

            // The default enum value is drawn as a plate; any type other than plate or rod gets
            // only the shaft.
            if (AnchorData.Type == default(AnchorParams.AnchorType) || AnchorParams.AnchorType.plate == AnchorData.Type)
            {
                if (connection.Checks.GetIsUpperPlate())
                {
                    rStart.z = connection.Checks.GetPlateTopHeight() - AnchorData.Tigle.L2;
                }
                else
                {
                    rStart.z = connection.Anchors.GetElevation() - AnchorData.Tigle.L2;
                }

                // This prism starts at the shaft's lower end and extends for the anchor plate
                // thickness plus L3.
                double thick = connection.Gussets.AnchorPlate.thick;
                extrusion = CreateHexExtrusion(rStart, radius, dir1, dir2in, dir3in, thick + AnchorData.Tigle.L3);
                if ((extrusion != null))
                {
                    res.AddSolid(extrusion);
                }
            }
            else if (AnchorParams.AnchorType.rod == AnchorData.Type)
            {
                if (connection.Checks.GetIsUpperPlate())
                {
                    rStart.z = connection.Checks.GetPlateTopHeight() - AnchorData.Tigle.L2;
                }
                else
                {
                    rStart.z = connection.Anchors.GetElevation() - AnchorData.Tigle.L2;
                }

                // The hook is a half-turn of straight pieces, each one bolt diameter long,
                // covering half the circumference of a circle of diameter L3. Example: radius 10
                // and L3 100 give segmentLength 20, ceil(157.08 / 20) = 8 pieces and a 22.5-degree
                // step.
                double segmentLength = 2.0 * radius;
                int segmentCount = (int)Math.Ceiling(0.5 * AnchorData.Tigle.L3 * Math.PI / segmentLength);
                double angleStep = Math.PI / segmentCount;
                double correction = radius * Math.Tan(angleStep); // correcting initial height
                double angle = 0.0;
                // Each advance below is shortened by this correction, so consecutive prisms
                // overlap. In the example above it is 10 * tan(22.5°) ≈ 4.14.
                rStart.z += correction;
                for (int i = 0; i < segmentCount; i++)
                {
                    // Only the sign of directionWidth.x sets the turn direction; with x = 0 the
                    // angle stays 0 and every piece points straight down.
                    angle += (double)Math.Sign(directionWidth.x) * angleStep;
                    // dir1 and dir3in rotate together in the x-z plane; after the last step the
                    // angle is ±pi, so dir3in points up (+z).
                    dir1 = new REXxyz(Math.Cos(angle), 0.0, Math.Sin(angle));
                    dir3in = new REXxyz(Math.Sin(angle), 0.0, -Math.Cos(angle));
                    extrusion = CreateHexExtrusion(rStart, radius, dir1, dir2in, dir3in, segmentLength);
                    if ((extrusion != null))
                    {
                        res.AddSolid(extrusion);
                    }
                    rStart.x += (segmentLength - correction) * Math.Sin(angle);
                    rStart.z += -(segmentLength - correction) * Math.Cos(angle);
                }
                // The final straight leg of length L4 follows the last piece's direction, which is
                // upward after the half-turn.
                extrusion = CreateHexExtrusion(rStart, radius, dir1, dir2in, dir3in, AnchorData.Tigle.L4);
                if ((extrusion != null))
                {
                    res.AddSolid(extrusion);
                }
            }
            return res;
        }

        public REXSolid GetSolid()
        {
            // Fixed frame with width along +x, so the rod hook turns toward positive angles here.
            REXSolid rSolid =
                BuildAnchorSolid(this.origin, new REXxyz(1, 0, 0),
                          new REXxyz(0, 1, 0), new REXxyz(0, 0, -1));

            return rSolid;
        }

        /// <summary>
        /// Get material name.
        /// </summary>
        /// <returns>Material name.</returns>
        public override string GetMaterial(bool bBoltMaterial)
        {
            // false returns the material stored with the anchor bolts data; true returns the fixed
            // name set in the constructor.
            if (false == bBoltMaterial)
                return AnchorData.Bolts.materialName;

            return materialName;
        }
    }
}
