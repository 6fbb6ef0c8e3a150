/*
 * Builds the solid for simple column-base stiffeners, starting at the top of the lower plate.
 * Subtype `Variant0` places two ribs along x, one from each side of the column section. `Variant1`
 * places four ribs along the diagonals through the column corners. Each rib comes from
 * `connection.Ribs.BuildStiffenerSolid`; null results are skipped and the rest are collected into
 * a compound solid. Any other subtype yields null.
 */
using System;
using ConnectionBase;
using FoundationPlateConnections;
using SteelConnections;
using REX.Common.Geometry;
using REX.Common.Revit.Steel.Connections;


namespace SimpleStiffenerConnections
{
    internal sealed class SimpleStiffenerConnection : ConnectElementBase, IConnectElement
    {
       
        public SimpleStiffenerConnection(SteelColumnConnection conn)
            : base(conn)
        {
            materialName = "Material - stiff simple";
        }
        public REX.DSteelConnColumnB.Data.StiffParams SimpleStiff
        {
            get
            {
                return connection.ColumnData.Stiffeners.simpleStiff;
            }
        }
        /// <summary>
        /// The level is the anchor elevation plus the lower plate thickness. For example, an
        /// elevation of 0 and a thickness of 30 give 30.
        /// </summary>
        public double GetLevel()
        {
            return connection.Anchors.GetElevation() + connection.Anchors.DownPlate().thick;
        }
        internal REXSolid CreateSimpleStiffSolid()
        {
            // Example: column h 300, stiffener length 500 and thickness 20 give `ly` 150, `thic`
            // 10 and `lz` 100. The first rib starts at (150, -10) and runs 100 along +x, and the
            // mirrored rib runs from -150 along -x, so the outer ends span 500.
            double ly = 0.5 *  connection.ColumnData.Column.Dimens.h;
            double thic = 0.5 * SimpleStiff.thick;
            double lz = 0.5 * (SimpleStiff.length- connection.ColumnData.Column.Dimens.h);
            REXCompoundSolid solidCompound = new REXCompoundSolid();
            REXxyz ptLeft = new REXxyz(ly, -thic, GetLevel());
            REXxyz dirl = new REXxyz(1.0, 0.0);
            REXxyz dirh = new REXxyz(0.0, 0.0, 1.0);
            REXxyz dirlsec = new REXxyz(0.0, 1.0, 0.0);
            REXSolid giveRectCombinSolid = connection.Ribs.BuildStiffenerSolid(ptLeft, dirl, dirh, dirlsec, lz, SimpleStiff.height);
            if (giveRectCombinSolid != null)
            {
                solidCompound.AddSolid(giveRectCombinSolid);
            }
            // `ptLeft` and `dirl` are changed in place for the mirrored rib; only x flips, and y
            // is reassigned to the same value.
            ptLeft.x = -ly;
            ptLeft.y = -thic;
            dirl.x = -dirl.x;
            giveRectCombinSolid = connection.Ribs.BuildStiffenerSolid(ptLeft, dirl, dirh, dirlsec, lz, SimpleStiff.height);
            if (giveRectCombinSolid != null)
            {
                solidCompound.AddSolid(giveRectCombinSolid);
            }
            return solidCompound;
        }
        internal REXSolid CreateCornerStiffSolid()
        {
            REXCompoundSolid solidCompound = new REXCompoundSolid();

            double ly = 0.5 * connection.ColumnData.Column.Dimens.h;
            double lz = 0.5 * connection.ColumnData.Column.Dimens.b;
            // `lround` is half the diagonal of the h × b section, and `hor_len` is the overhang on
            // each side beyond that diagonal. For example, h 300 and b 400 give a diagonal of 500
            // and `lround` 250, so a length of 700 gives `hor_len` 100.
            double lround = 0.5 * Math.Sqrt(Math.Pow(connection.ColumnData.Column.Dimens.h,2) + Math.Pow(connection.ColumnData.Column.Dimens.b,2));
            double hor_len = 0.5 * (SimpleStiff.length - lround * 2);
            double thic = SimpleStiff.thick * 0.5;

            // Here `ptLeft` is the unit diagonal direction, passed as the rib's length direction.
            // `dirl` is perpendicular to it in the plan; for the corner (`ly`, `lz`), the vector
            // (-`lz`, `ly`) has zero dot product with it. The origin is shifted back by `thic`
            // along `dirl` so that the rib is centred on the diagonal.
            REXxyz ptLeft = new REXxyz(ly, lz,0).GetUnitVector();
            REXxyz dirl = new REXxyz(-lz, ly, 0).GetUnitVector();
            REXxyz dirh = new REXxyz(0.0, 0.0, 1.0);
            REXSolid giveRectCombinSolid = connection.Ribs.BuildStiffenerSolid(new REXxyz(ly - dirl.x * thic, lz - dirl.y * thic, GetLevel()), ptLeft, dirh, dirl, hor_len, SimpleStiff.height);
         
            if (giveRectCombinSolid != null)
            {
                solidCompound.AddSolid(giveRectCombinSolid);
            }
            // The same construction is repeated for the corners (-`ly`, `lz`), (-`ly`, -`lz`) and
            // (`ly`, -`lz`), each with its own perpendicular `dirl`.
            ptLeft = new REXxyz(-ly, lz).GetUnitVector();
            dirl = new REXxyz(lz, ly, 0.0).GetUnitVector();
            giveRectCombinSolid = connection.Ribs.BuildStiffenerSolid(new REXxyz(-ly - dirl.x * thic, lz - dirl.y * thic, GetLevel()), ptLeft, dirh, dirl, hor_len, SimpleStiff.height);
            if (giveRectCombinSolid != null)
            {
                solidCompound.AddSolid(giveRectCombinSolid);
            }
            ptLeft = new REXxyz(-ly, -lz, 0).GetUnitVector();
            dirl = new REXxyz(-lz, ly, 0.0).GetUnitVector();
            giveRectCombinSolid = connection.Ribs.BuildStiffenerSolid(new REXxyz(-ly - dirl.x * thic, -lz - dirl.y * thic, GetLevel()), ptLeft, dirh, dirl, hor_len, SimpleStiff.height);
            if (giveRectCombinSolid != null)
            {
                solidCompound.AddSolid(giveRectCombinSolid);
            }
            ptLeft = new REXxyz(ly, -lz, 0).GetUnitVector();
            dirl = new REXxyz(lz, ly, 0.0).GetUnitVector();
            giveRectCombinSolid = connection.Ribs.BuildStiffenerSolid(new REXxyz(ly - dirl.x * thic, -lz - dirl.y * thic, GetLevel()), ptLeft, dirh, dirl, hor_len, SimpleStiff.height);
            if (giveRectCombinSolid != null)
            {
                solidCompound.AddSolid(giveRectCombinSolid);
            }
            return solidCompound;
        }

        public REXSolid GetSolid()
        {
            REXCompoundSolid one = new REXCompoundSolid();
            switch (SimpleStiff.subType)
            {
                case REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant0://条形加劲肋
                    one.AddSolid(CreateSimpleStiffSolid());
                    break;
                case REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant1://角钢加焊接钢板加劲肋
                    one.AddSolid(CreateCornerStiffSolid());
                    break;
                // Any subtype other than the two handled above returns null instead of an empty
                // compound solid.
                default:
                    return null;
            }

            return one;
        }

        public override string GetMaterial(bool bShort)
        {
            // The short form is the label set in the constructor; the long form comes from
            // `connection.Labels`.
            if (bShort)
            {
                return materialName;
            }
            else
            {
                return connection.Labels.GetMaterial(bShort);
            }
        }
    }
}
