/*
 * Builds the 3D solid of a column-base angle connection: two angle-section extrusions set on
 * opposite sides of the column web, above the anchor plate level, plus a row of bolts through both
 * angles and the web. GetSolid computes every position from the column data, the angle parameters
 * and the anchors. It hands the angle profile to GetAnglePart and each bolt to GetBolt, which
 * reads bolt sizes through BoltPar. If either angle cannot be built the whole result is null,
 * while a missing bolt type only drops the bolts.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using REX.Common.Geometry;
using REX.ContentGenerator.Geometry;
using REX.ContentGenerator.Families;
using REX.Common.Revit.Steel.Connections;
using ConnectionBase;
using SteelConnections;

namespace SteelAngleConnections
{
    internal class AngleConnector : ConnectElementBase, IConnectElement
    {

        public bool IsMirrored;
        public AngleConnector(SteelColumnConnection conn):base(conn)
        {
            materialName = "Material - angle";
        }

        public REX.DSteelConnColumnB.Data.AnglesParams Angles
        {
            get
            {
                return connection.ColumnData.Angles;
            }
        }

        /// <summary>
        /// Returns false, with all three outputs left at zero, when the settings hold no bolt type
        /// for Angles.diam; otherwise copies diameter, head diagonal and head height from that
        /// type.
        /// </summary>
        public bool BoltPar(out double Diam, out double Diag, out double H)
        {
            REX.ContentGenerator.Families.REXFamilyType_Bolt bt = connection.Extension.RevitFactoryAccess.GetSettings().GetBolt(Angles.diam);

            Diam = 0;
            Diag = 0;
            H = 0;
            if (bt == null)
                return false;

            Diam = bt.Parameters.Diameter;
            
            Diag = bt.Parameters.HeadDiag;
            H = bt.Parameters.HeadHeight;
            return true;
        }

        public double HalfLength()
        {
            return 0.5 * Angles.l;
        }

        public double HalfWebThickness()
        {
            double rdim = 0.5 * connection.ColumnData.Column.Dimens.tw;            
            return rdim;
        }

        public double BaseHeight()
        {
            // Level the parts are placed from: the anchors' elevation plus the thickness of
            // DownPlate().
            double zdim = connection.Anchors.GetElevation() + connection.Anchors.DownPlate().thick;
            return zdim;
        }

        private REX.Common.Geometry.REXSolid GetBolt(REXxyz org)
        {
            REXxyz dirY = new REXxyz(0, -1, 0);            
            double diam, headDiag, headH;

            // A true result means a bolt type was found; without one no bolt solid is made.
            bool err = BoltPar(out diam, out headDiag, out  headH);

            if (!err)
                return null;

            // The grip spans both angle legs and the column web (2*tf + tw); headHY adds two head
            // heights to it.
            double headHY = (2 * Angles.section.Dimens.tf + connection.ColumnData.Column.Dimens.tw) + 2*headH;

            REX.Common.Revit.Steel.Connections.Bolt b = new REX.Common.Revit.Steel.Connections.Bolt(headDiag, headH, diam, headHY, diam, headH, 
                (2 * Angles.section.Dimens.tf + connection.ColumnData.Column.Dimens.tw), org, dirY, REX.Common.Revit.Steel.Connections.EBoltAlign.Bottom);


            return b.GetSolid();
        }


        private REX.Common.Geometry.REXSolid GetAnglePart(REXxyz dirX, REXxyz dirY, REXxyz dirZ, REXxyz org)
        {

            Contour_Section cShape = connection.Extension.RevitFactoryAccess.GetSectionContour(Angles.section.name);

            // Only the first contour of the section shape is extruded; a missing or empty shape
            // yields null, which in turn makes GetSolid return null.
            if (cShape == null || cShape.Shape == null || cShape.Shape.Count<1)
                return null;

            ContourCont cont = cShape.Shape[0];


            List<ContourElem> contElemList = cont.ElemList;

            if (contElemList == null || contElemList.Count == 0)
                return null;

            REXxyz p0 = new REXxyz(org);
            REXxyz columnDirX = new REXxyz(dirX);
            REXxyz columnDirY = new REXxyz(dirY);
            REXxyz columnDirZ = new REXxyz(dirZ);

            REXExtrusion RRavel = new REXExtrusion(Angles.l, false);


            // The contour is opened at the start point of the first arc or line, and each element
            // then appends its end point, so elements must be ordered and joined end to start;
            // other element types are skipped.
            bool bStart = false;
            foreach (ContourElem ce in contElemList)
            {
                switch (ce.ElemType)
                {
                    case EContElemType.ARC:

                        ContourArc arc = ce as ContourArc;
                        if (!bStart)
                        {
                            RRavel.StartContour(p0, arc.Start, columnDirX, columnDirY, columnDirZ);
                            bStart = true;
                        }

                        RRavel.ArcTo(arc.End, arc.GetMiddlePoint());
                        break;


                    case EContElemType.LINE:
                        ContourLine line = ce as ContourLine;

                        if (!bStart)
                        {
                            RRavel.StartContour(p0, line.Start, columnDirX, columnDirY, columnDirZ);
                            bStart = true;
                        }

                        RRavel.LineTo(line.End);
                        break;

                    default:
                        break;
                }


                
            }

            return RRavel;

        }


        public REXSolid GetSolid()
        {
            // First angle origin: half the angle length along x, the angle width bf outside the
            // web face, and hadd above the base level.
            REXxyz p0 = new REXxyz(HalfLength(), HalfWebThickness() + Angles.section.Dimens.bf, BaseHeight() + Angles.section.Dimens.hadd);

            REXxyz columnDirX = new REXxyz(0.0, 1.0, 0.0);
            REXxyz columnDirY = new REXxyz(0.0, 0.0, 1.0);
            REXxyz columnDirZ = new REXxyz(-1.0, 0.0, 0.0);

            REXCompoundSolid RComp = new REXCompoundSolid();


            REXSolid ArvedL = GetAnglePart(columnDirX, columnDirY, columnDirZ, p0);
            if (ArvedL == null)
                return null;

            ArvedL.SetMaterial(materialName);
            RComp.AddSolid(ArvedL);


            // The second angle is the first turned half a turn about the vertical axis: the origin
            // goes to (-x, -y) and the horizontal parts of the x and z directions flip, e.g. (l/2,
            // tw/2+bf) becomes (-l/2, -(tw/2+bf)).
            p0.x = -p0.x;
            p0.y = -p0.y;
            columnDirX.y = -columnDirX.y;



            columnDirZ.x = -columnDirZ.x;

            ArvedL = GetAnglePart(columnDirX, columnDirY, columnDirZ, p0);
            if (ArvedL == null)
                return null;

            ArvedL.SetMaterial(materialName);
            RComp.AddSolid(ArvedL);

            // The bolt row starts a in from the column edge at -h/2, on the outer face of one
            // angle leg, at mid-height of the angle section; e.g. h=300, a=40, e=60, n=3 gives x =
            // -110, -50, 10.
            p0.x = -0.5 * connection.ColumnData.Column.Dimens.h + Angles.a;
            p0.y = -(HalfWebThickness() + Angles.section.Dimens.tf);
            p0.z = BaseHeight() + 0.5 * Angles.section.Dimens.h;


            for (int i = 0; i < Angles.n; i++)
            {
                REXSolid bolt = GetBolt(p0);
                // A missing bolt type leaves this bolt out without failing the connection.
                if (bolt != null)
                    RComp.AddSolid(bolt);

                p0.x += Angles.e;
            }

            return RComp;
        }


        public override string  GetMaterial(bool retMat)
        {
            // false gives the angle section's own material name; true gives the fixed name set in
            // the constructor.
            if (!retMat)
                return Angles.section.materialName;

            return materialName;
        }
    }
       
}
