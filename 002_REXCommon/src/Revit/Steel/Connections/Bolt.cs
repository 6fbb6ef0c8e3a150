/*
 * Builds the solid of a bolt as a compound of a round shank and two hexagonal prisms for head and
 * nut. GetSolid first finds where the shank starts along the bolt axis from Align and Offset. It
 * then builds a local plane frame from Location and Normal and places all three pieces along that
 * axis relative to that start. All sizes are public fields read when GetSolid runs, so edits after
 * construction change the next solid, and each piece gets the Material value current at that
 * moment.
 */
using System;
using Geom = REX.Common.Geometry;

namespace REX.Common.Revit.Steel.Connections
{
    public class Bolt : IConnectElement
    {
        public double HeadDiameter;
        public double HeadLength;

        public double Diameter;
        public double Length;

        public double NutDiameter;
        public double NutLength;

        public Geom.REXxyz Location;

        public Geom.REXxyz Normal;

        public EBoltAlign Align;

        /// <summary>
        /// Axial shift added to the shank start for every alignment, on top of the alignment term.
        /// </summary>
        public double Offset;

        /// <summary>
        /// Places the nut below the head: the nut contour sits NutHeadDist + NutLength below the
        /// top of the shank.
        /// </summary>
        public double NutHeadDist;

        public string Material;

        public Bolt(
            double headDiameter,
            double headLenght,
            double diameter,
            double length,
            double nutDiameter,
            double nutLength,
            double nutHeadDist,
            Geom.REXxyz location,
            Geom.REXxyz normal,
            EBoltAlign align,
            double offset)
        {
            HeadDiameter = headDiameter;
            HeadLength = headLenght;

            Diameter = diameter;
            Length = length;

            NutDiameter = nutDiameter;
            NutLength = nutLength;


            Location = location;

            Normal = normal;

            Align = align;

            // Starts empty; GetSolid copies whatever is here into every extrusion it builds.
            Material = "";

            Offset = offset;

            NutHeadDist = nutHeadDist;
        }

        /// <summary>
        /// Same as the full constructor with Offset 0.
        /// </summary>
        public Bolt(
            double headDiameter,
            double headLenght,
            double diameter,
            double length,
            double nutDiameter,
            double nutLength,
            double nutHeadDist,
            Geom.REXxyz location,
            Geom.REXxyz normal,
            EBoltAlign align) : this(
            headDiameter, headLenght,
            diameter, length,
            nutDiameter, nutLength,
            nutHeadDist,
            location, normal,
            align,
            0)
        { }

        /// <summary>
        /// Returns six hexagon corners as flat x, y, z triples with z always 0, corner k at angle
        /// k·60° on a circle of radius diameter/2, so diameter is measured across corners; diameter
        /// 20 gives (10, 0, 0) then (5, 8.66, 0).
        /// </summary>
        private double[] GetHexShape(double diameter)
        {
            double[] benchmark = new double[18]{
System.Math.Cos(0)*diameter/2,System.Math.Sin(0)*diameter/2,0,
System.Math.Cos(System.Math.PI/3)*diameter/2,System.Math.Sin(System.Math.PI/3)*diameter/2,0,
System.Math.Cos(2*System.Math.PI/3)*diameter/2,System.Math.Sin(2*System.Math.PI/3)*diameter/2,0,
System.Math.Cos(3*System.Math.PI/3)*diameter/2, System.Math.Sin(3*System.Math.PI/3)*diameter/2, 0,
System.Math.Cos(4*System.Math.PI/3)*diameter/2,System.Math.Sin(4*System.Math.PI/3)*diameter/2,0,
System.Math.Cos(5*System.Math.PI/3)*diameter/2, System.Math.Sin(5*System.Math.PI/3)*diameter/2, 0};

            return benchmark;
        }

        /// <summary>
        /// Returns the axial position where the shank starts: Offset for any alignment other than
        /// Middle and Top, Offset − Length for Middle, Offset − Length − HeadLength for Top; Length
        /// 40, HeadLength 8, Offset 2 with Top gives −46.
        /// </summary>
        private double GetDNDue2Bottom()
        {
            double dndue2bottom = 0;
            switch (Align)
            {
                case EBoltAlign.Middle:
                    dndue2bottom -= Length;
                    break;
                case EBoltAlign.Top:
                    dndue2bottom -= Length + HeadLength;
                    break;
                default:
                    break;
            }
            return Offset + dndue2bottom;
        }

        private Geom.REXExtrusion GetHexHead(
            double diameter,
            double dn,
            double t,
            Geom.TransformDbl trans)
        {
            double[] hexBench = GetHexShape(diameter);
            Geom.REXExtrusion ret = new Geom.REXExtrusion(t);
            // Seven passes over six corners: the last pass reuses corner 0 so the contour closes
            // on its start.
            for (int i = 0; i <= 6; i++)
            {
                int ii = 0;
                if (i == 6)
                {
                    ii = 0;
                }
                else { ii = i; };
                var x = hexBench[ii * 3];
                var y = hexBench[ii * 3 + 1];
                // Every corner sits at the same axial height dn, so the hexagon is a flat section
                // that is then extruded by t.
                var z = dn;
                var cord = new double[3] { x, y, z };
                if (i == 0)
                {
                    // The first corner opens the contour at Location in the frame's X and Y axes
                    // with Normal as the third axis; later corners are joined with LineTo.
                    ret.StartContour(Location, new Geom.REXxyz(cord[0], cord[1], cord[2]), new Geom.REXxyz(trans.BasisX[0], trans.BasisX[1], trans.BasisX[2]), new Geom.REXxyz(trans.BasisY[0], trans.BasisY[1], trans.BasisY[2]), Normal);
                    ret.Material = Material;
                }
                else
                {
                    ret.LineTo(new Geom.REXxyz(cord[0], cord[1], cord[2]));
                }
            }
            return ret;
        }

        /// <summary>
        /// Get Solid
        /// </summary>
        /// <value>
        /// Value of the Solid
        /// </value>
        /// <returns>
        /// Return Solid
        /// </returns>
        public Geom.REXSolid GetSolid()
        {

            Geom.REXCompoundSolid ret = new Geom.REXCompoundSolid();


            double dndue2bottom = GetDNDue2Bottom();

            Geom.TransformDbl trans = Geom.REXGeomUtilityBase.GetAnyTransformOfPlane(Location.getDblArray(), Normal.getDblArray());
            Geom.REXxyz transX = new Geom.REXxyz(trans.BasisX[0], trans.BasisX[1], trans.BasisX[2]);
            Geom.REXxyz transY = new Geom.REXxyz(trans.BasisY[0], trans.BasisY[1], trans.BasisY[2]);
            Geom.REXxyz transZ = new Geom.REXxyz(trans.BasisZ[0], trans.BasisZ[1], trans.BasisZ[2]);

            // Maps the local point (0, 0, start) into global coordinates, giving the shank's start
            // point on the axis through Location.
            double[] origPt = Geom.REXGeomUtilityBase.TransformSinglePt2Global(Geom.REXGeomUtilityBase.NewPoint(0, 0, dndue2bottom), trans);

            //Bolt
            Geom.REXExtrusion box = new Geom.REXExtrusion(Length);
            // The shank is a circle of radius Diameter/2 at that point, extruded by Length along
            // Normal.
            box.StartContour(new Geom.REXxyz(origPt[0], origPt[1], origPt[2]), Normal);
            box.Circle(Diameter / 2);
            box.Material = Material;
            ret.AddSolid(box);

            //Head and nut
            ret.AddSolid(GetHexHead(HeadDiameter, dndue2bottom + Length, HeadLength, trans));
            // The head contour sits at the top of the shank (start + Length) and the nut contour
            // at start + Length − NutHeadDist − NutLength; start 0, Length 40, NutHeadDist 30,
            // NutLength 6 puts the nut at 4 and the head at 40.
            ret.AddSolid(GetHexHead(NutDiameter, Length - NutHeadDist - NutLength + dndue2bottom, NutLength, trans));

            return ret;
        }
    }
}
