/*
 * Blends a start rectangle into an end rectangle to form one solid, each rectangle having its own
 * frame, origin and edge lengths. Every array holds two slots, 0 for the start and 1 for the end,
 * and the Start and End properties read and write those slots directly. The parameterless
 * constructor allocates the arrays, so a plate can be filled property by property before GetSolid
 * draws both rectangles into one blend.
 */
using Geom = REX.Common.Geometry;


namespace REX.Common.Revit.Steel.Connections
{
    public class TrapezoidPlate : IConnectElement
    {
        /// <summary>
        /// Two-slot arrays: index 0 is the start rectangle, index 1 the end.
        /// </summary>
        Geom.REXxyz[] X;
        Geom.REXxyz[] Y;
        Geom.REXxyz[] Z;

        Geom.REXxyz[] O;

        double[] XDim;
        double[] YDim;

        #region StartPlateProperties

        public Geom.REXxyz StartPlateX
        {
            get { return X[0]; }
            set { this.X[0] = value; }
        }

        public Geom.REXxyz StartPlateY
        {
            get { return Y[0]; }
            set { this.Y[0] = value; }
        }

        public Geom.REXxyz StartPlateZ
        {
            get { return Z[0]; }
            set { this.Z[0] = value; }
        }

        public Geom.REXxyz StartPlateOrigin
        {
            get { return O[0]; }
            set { this.O[0] = value; }
        }

        public double StartPlateXDim
        {
            get { return XDim[0]; }
            set { this.XDim[0] = value; }
        }

        public double StartPlateYDim
        {
            get { return YDim[0]; }
            set { this.YDim[0] = value; }
        }

        #endregion

        #region EndPlateProperties

        public Geom.REXxyz EndPlateX
        {
            get { return X[1]; }
            set { this.X[1] = value; }
        }

        public Geom.REXxyz EndPlateY
        {
            get { return Y[1]; }
            set { this.Y[1] = value; }
        }

        public Geom.REXxyz EndPlateZ
        {
            get { return Z[1]; }
            set { this.Z[1] = value; }
        }

        public Geom.REXxyz EndPlateOrigin
        {
            get { return O[1]; }
            set { this.O[1] = value; }
        }

        public double EndPlateXDim
        {
            get { return XDim[1]; }
            set { this.XDim[1] = value; }
        }

        public double EndPlateYDim
        {
            get { return YDim[1]; }
            set { this.YDim[1] = value; }
        }

        #endregion

        /// <summary>
        /// Vectors stay null and sizes stay 0 until set.
        /// </summary>
        public TrapezoidPlate()
        {
            O = new Geom.REXxyz[2];
            X = new Geom.REXxyz[2];
            Y = new Geom.REXxyz[2];
            Z = new Geom.REXxyz[2];
            XDim = new double[2];
            YDim = new double[2];
        }

        /// <summary>
        /// Copies frames, origins and sizes only; the thickness and Material of both plates are not
        /// used.
        /// </summary>
        public TrapezoidPlate(RectanglePlate startPlate, RectanglePlate endPlate) : this(
            startPlate.X, startPlate.Y, startPlate.Z, startPlate.Origin, startPlate.XDim, startPlate.YDim,
            endPlate.X, endPlate.Y, endPlate.Z, endPlate.Origin, endPlate.XDim, endPlate.YDim
        ) { }

        /// <summary>
        /// Chains to the parameterless constructor so the arrays exist before the slots are filled.
        /// </summary>
        public TrapezoidPlate(
            Geom.REXxyz startPlateX, Geom.REXxyz startPlateY, Geom.REXxyz startPlateZ, Geom.REXxyz startPlateOrigin, double startPlateXDim, double startPlateYDim,
            Geom.REXxyz endPlateX, Geom.REXxyz endPlateY, Geom.REXxyz endPlateZ, Geom.REXxyz endPlateOrigin, double endPlateXDim, double endPlateYDim) : this()
        {
            O[0] = startPlateOrigin;
            X[0] = startPlateX;
            Y[0] = startPlateY;
            Z[0] = startPlateZ;

            XDim[0] = startPlateXDim;
            YDim[0] = startPlateYDim;

            O[1] = endPlateOrigin;
            X[1] = endPlateX;
            Y[1] = endPlateY;
            Z[1] = endPlateZ;

            XDim[1] = endPlateXDim;
            YDim[1] = endPlateYDim;
        }

        public Geom.REXSolid GetSolid()
        {
            Geom.REXBlend ret = new Geom.REXBlend(false);
            Geom.REXxyz origin = new Geom.REXxyz(0, 0, 0);
            Geom.ESectionPosition[] positions = new Geom.ESectionPosition[2] { Geom.ESectionPosition.Start, Geom.ESectionPosition.End };

            for (int i = 0; i < 2; i++)
            {
                // Each pass sets the section position before drawing, pairing slot 0 with Start
                // and slot 1 with End.
                ret.CurrentSection = positions[i];

                ret.StartContour(O[i], origin, X[i], Y[i], Z[i]);

                // Same rectangle walk as RectanglePlate: corners at (0,0), (XDim,0), (XDim,YDim),
                // (0,YDim) in that slot's frame.
                ret.LineToX(XDim[i]);
                ret.LineToY(YDim[i]);
                ret.LineToX(-XDim[i]);
                ret.LineToY(-YDim[i]);
            }

            return ret;
        }
    }
}
