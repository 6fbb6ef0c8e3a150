using System;
using System.Reflection;

namespace SOLRADEX.RbcrCommon.Types
{
    /// <summary>
    /// Klasa wektora trójwymiarowego
    /// </summary>
    public class RbcrVector : Rbcr3DItem
    {
        #region Constructors and Destructor
        /// <summary>
        /// Konstruktor
        /// </summary>
        public RbcrVector()
        {
            if (!Initialize())
                throw new Main.RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), Main.RbcrError.Code);
        }

        /// <summary>
        /// Konstruktor
        /// </summary>
        public RbcrVector(double x, double y, double z)
            : base(x, y, z)
        {
            //inicjalizacja
            if (!Initialize())
                throw new Main.RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), Main.RbcrError.Code);
        }

        /// <summary>
        /// Konstruktor
        /// </summary>
        public RbcrVector(RbcrPoint startpoint, RbcrPoint endpoint)
        {
            //ustawienie wektora
            if (!this.Set(startpoint, endpoint))
                throw new Main.RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), Main.RbcrError.Code);
        }

        /// <summary>
        /// Konstruktor kopiujacy
        /// </summary>
        public RbcrVector(RbcrVector vector)
            : base(vector)
        {
            //inicjalizacja
            if (!Initialize())
                throw new Main.RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), Main.RbcrError.Code);
        }

        /// <summary>
        /// Tworzy obiekt na podstawie tablicy tripletów zmiennoprzecinkowych
        /// </summary>
        /// <param name="ptarr">Tablica współrzędnych (x,y,0) albo (x,y,z)</param>
        /// <exception cref="RbcrException">Kod błędu w klasie RbcrError</exception>
        public RbcrVector(double[] ptarr)
            : base(ptarr)
        {
            if (!this.Initialize())
                throw new Main.RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), Main.RbcrError.Code);
        }
        #endregion

        #region Static fields

        /// <summary>
        /// The four shared vectors are built once in the static constructor; the three versors are
        /// handed out as copies, so a caller that rotates one does not change it for other users.
        /// </summary>
        private static RbcrVector zero = null;
        private static RbcrVector versorX = null;
        private static RbcrVector versorY = null;
        private static RbcrVector versorZ = null;

        /// <summary>
        /// Tolerance copied from the geometry helper when the type is first used; it is not read
        /// elsewhere in this file.
        /// </summary>
        protected static double Epsylon;

        #endregion

        #region Instance fields

        /// <summary>
        /// Cached length, refreshed by Initialize whenever the coordinates are set through this
        /// class; Len only ever returns this cached value.
        /// </summary>
        protected double ObjLength;

        #endregion

        #region Static properties

        /// <summary>
        /// Zwraca [0,0,0]
        /// </summary>
        public static RbcrVector Zero
        {
            get
            {
                return zero;
            }
        }

        /// <summary>
        /// Zwraca [1,0,0]
        /// </summary>
        public static RbcrVector VersorX
        {
            get
            {
                return new RbcrVector(versorX);
            }
        }

        /// <summary>
        /// Zwraca [0,1,0]
        /// </summary>
        public static RbcrVector VersorY
        {
            get
            {
                return new RbcrVector(versorY);
            }
        }

        /// <summary>
        /// Zwraca [0,0,1]
        /// </summary>
        public static RbcrVector VersorZ
        {
            get
            {
                return new RbcrVector(versorZ);
            }
        }
        #endregion
        #region Instance properties

        /// <summary>
        /// Zwraca długość wektora
        /// </summary>
        public double Len
        {
            get
            {
                return ObjLength;
            }
        }

        #endregion

        /// <summary>
        /// Статический конструктор
        /// </summary>
        static RbcrVector()
        {
            // The zero vector uses the parameterless constructor, so its coordinates are whatever
            // the base default gives, and its length is computed from them.
            zero = new RbcrVector();
            versorX = new RbcrVector(1, 0, 0);
            versorY = new RbcrVector(0, 1, 0);
            versorZ = new RbcrVector(0, 0, 1);
            // Set after the versors are created, so Initialize cannot depend on Epsylon during
            // their construction.
            Epsylon = Main.RbcrGeom.EpsylonVector;
        }

        #region Instance methods & operators

        //operatory matematyczne

        #region Scalar operators

        /// <summary>
        /// Operator dodawania wektorów
        /// </summary>
        /// <exception cref="RbcrException">Błąd zapisany w kodzie</exception>
        public static RbcrVector operator +(RbcrVector vector1, RbcrVector vector2)
        {
            //wektory != null
            if (null == vector1 || null == vector2)
            {
                // Operators report failure by returning null and recording the reason in the
                // shared error code rather than throwing, so callers must check the result.
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return null;
            }

            //dodawanie
            return new RbcrVector(vector1.X + vector2.X, vector1.Y + vector2.Y, vector1.Z + vector2.Z);
        }

        /// <summary>
        /// Operator odejmowania wektorów
        /// </summary>
        /// <exception cref="RbcrException">Błąd zapisany w kodzie</exception>
        public static RbcrVector operator -(RbcrVector vector1, RbcrVector vector2)
        {
            //wektory != null
            if (null == vector1 || null == vector2)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return null;
            }

            //odejmowanie
            return new RbcrVector(vector1.X - vector2.X, vector1.Y - vector2.Y, vector1.Z - vector2.Z);
        }

        /// <summary>
        /// Operator mnożenia wektora przez skalar
        /// </summary>
        /// <exception cref="RbcrException">Błąd zapisany w kodzie</exception>
        public static RbcrVector operator *(double d, RbcrVector vector)
        {
            //wektory != null
            if (null == vector)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return null;
            }
            // Every scalar operator funnels into this one, so a new vector is always produced and
            // the operands are never modified.
            return new RbcrVector(d * vector.X, d * vector.Y, d * vector.Z);
        }

        /// <summary>
        /// Operator mnożenia wektora przez skalar
        /// </summary>
        /// <exception cref="RbcrException">Błąd zapisany w kodzie</exception>
        public static RbcrVector operator *(RbcrVector vector, double d)
        {
            return d * vector;
        }

        /// <summary>
        /// Operator dzielenia wektora przez skalar
        /// </summary>
        /// <exception cref="RbcrException">Błąd zapisany w kodzie</exception>
        public static RbcrVector operator /(RbcrVector vector, double d)
        {
            //vector!=null
            if (null == vector)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return null;
            }
            //d != 0
            if (Math.Abs(d) < Main.RbcrGeom.EpsylonPoint)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.DivisionByZero;
                return null;
            }
            //dzielenie
            return vector * (1 / d);
        }

        /// <summary>
        /// Operator negacji wektora
        /// </summary>
        /// <exception cref="RbcrException">Błąd zapisany w kodzie</exception>
        public static RbcrVector operator -(RbcrVector vector)
        {
            //wektor != null
            if (null == vector)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return null;
            }
            // Negation reuses scalar multiplication, so it also yields a fresh vector with its
            // length recomputed.
            return -1 * vector;
        }
        #endregion // Scalar operators

        #region Geometric methods        
        /// <summary>
        /// Zwraca iloczyn skalarny wektorów
        /// </summary>
        public static bool dotProduct(RbcrVector vector1, RbcrVector vector2, out double result)
        {
            // Negative infinity marks the result as unusable when the method returns false.
            result = double.NegativeInfinity;
            //wektory != null
            if (null == vector1 || null==vector2)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return false;
            }
            //obliczenie
            result = vector1.X * vector2.X + vector1.Y * vector2.Y + vector1.Z * vector2.Z;

            return true; 
        }

        /// <summary>
        /// Zwraca iloczyn skalarny wektorów
        /// </summary>
        /// <exception cref="RbcrException">Błąd zapisany w kodzie</exception>
        public static double dotProduct(RbcrVector vector1, RbcrVector vector2)
        {
            double result;

            if (!dotProduct(vector1, vector2, out result))
                throw new Main.RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.MethodFail(), Main.RbcrError.Code);

            return result;
        }

        /// <summary>
        /// Zwraca iloczyn skalarny wektorów
        /// </summary>
        /// <exception cref="RbcrException">Błąd zapisany w kodzie</exception>
        public double dotProduct(RbcrVector vector)
        {
            double result;
            if (!dotProduct(this, vector, out result))
                throw new Main.RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.MethodFail(), Main.RbcrError.Code);

            return result;
        }

        /// <summary>
        /// Zwraca iloczyn wektorowy wektorów
        /// </summary>
        public static bool crossProduct(RbcrVector vector1, RbcrVector vector2, out RbcrVector product)
        {
            product = null;
            //wektory != null
            if (null == vector1 || null == vector2)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return false;
            }
            //obliczenia
            product = new RbcrVector( vector1.Y * vector2.Z - vector1.Z * vector2.Y, -(vector1.X * vector2.Z - vector1.Z * vector2.X), vector1.X * vector2.Y - vector1.Y * vector2.X );

            return true;
        }

        /// <summary>
        /// Zwraca iloczyn wektorowy wektorów
        /// </summary>
        /// <exception cref="RbcrException">Błąd zapisany w kodzie</exception>
        public static RbcrVector crossProduct(RbcrVector vector1, RbcrVector vector2)
        {
            RbcrVector result;
            if (!crossProduct(vector1, vector2, out result))
                throw new Main.RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.MethodFail(), Main.RbcrError.Code);

            return result;
        }

        /// <summary>
        /// Zwraca iloczyn wektorowy wektorów
        /// </summary>
        /// <exception cref="RbcrException">Błąd zapisany w kodzie</exception>
        public RbcrVector crossProduct(RbcrVector vector)
        {
            RbcrVector result;
            if (!crossProduct(this, vector, out result))
                throw new Main.RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.MethodFail(), Main.RbcrError.Code);

            return result;
        }

        /// <summary>
        /// Zwraca iloczyn mieszany wektorów
        /// </summary>
        public static bool mixedProduct(RbcrVector vector1, RbcrVector vector2, RbcrVector vector3, out double product)
        {
            // The mixed product is (v1 x v2) dot v3, the signed volume of the parallelepiped; for
            // the three versors in order it is 1.
            product = double.NegativeInfinity;
            //obliczenia
            RbcrVector first;
            //... iloczyn wektorowy 1 x 2
            if (!crossProduct(vector1, vector2, out first))
                return false;

            //wynik
            return dotProduct(first, vector3, out product);
        }

        /// <summary>
        /// Zwraca iloczyn mieszany wektorów
        /// </summary>
        /// <exception cref="RbcrException">Błąd zapisany w kodzie</exception>
        public static double mixedProduct(RbcrVector vector1, RbcrVector vector2, RbcrVector vector3)
        {
            double result;
            if (!mixedProduct(vector1, vector2, vector3, out result))
                throw new Main.RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.MethodFail(), Main.RbcrError.Code);

            return result;
        }
       #endregion // Geometric methods

        /// <summary>
        /// Wyznacza współrzędne wektora
        /// </summary>
        /// <returns>Zwraca true jeśli wektor został wyznaczony</returns>
        protected bool Set(RbcrPoint startpoint, RbcrPoint endpoint)
        {
            //parametry != null
            if (null == startpoint || null == endpoint)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return false;
            }

            //wyznaczenie wektora jako różnicy końca i początku
            bool result = Set(endpoint.X - startpoint.X, endpoint.Y - startpoint.Y, endpoint.Z - startpoint.Z);
            // Length must be recalculated after the coordinates change, otherwise Len would keep
            // the previous value.
            result &= Initialize();

            return result;
        }

        /// <summary>
        /// Inicjalizuje wektor
        /// </summary>
        /// <returns>Zwraca false jeżeli coś poszło nie tak</returns>
        private bool Initialize()
        {
            try
            {
                // Length is the distance from the origin to the vector's tip, for example [3,4,0]
                // gives 5.
                ObjLength = this.asPoint().DistTo(RbcrPoint.Zero);
                return true;
            }
            catch { return false; }
        }

        /// <summary>
        /// Zwraca wektor jednostkowy
        /// </summary>
        /// <exception cref="RbcrException">Błąd zapisany w kodzie</exception>
        public RbcrVector Unit()
        {
            double d = this.Len;
            // Only a strictly positive length is normalised; a zero vector returns null with
            // DivisionByZero, and no tolerance is applied here.
            if (d > 0)
                return new RbcrVector(RbcrPoint.Zero, this.asPoint() / d);

            //błąd dzielenia przez zero
            Main.RbcrError.Code = Main.ERbcrErrorCode.DivisionByZero;
            return null;
        }
        /// <summary>
        /// Wyznacza rzut wektora na płaszczyznę
        /// </summary>
        /// <returns>Zwraca false jeśli coś poszło nie tak</returns>
        /// <exception cref="RbcrException">Błąd zapisany w kodzie</exception>
        public bool ProjectToPlane(RbcrPlane plane, out RbcrVector result)
        {
            result = null;

            //nie możemy rzutować na null-płaszczyznę
            if (null == plane)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return false;
            }

            //obliczenia
            return Main.RbcrGeom.ProjectVectorToPlane(this, plane, out result);
        }

        /// <summary>
        /// Wyznacza rzut wektora na płaszczyznę
        /// </summary>
        /// <exception cref="RbcrException">Błąd zapisany w kodzie</exception>
        public RbcrVector ProjectToPlane(RbcrPlane plane)
        {
            //nie możemy rzutować na null-płaszczyznę
            if (null == plane)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return null;
            }

            RbcrVector result;
            if (!ProjectToPlane(plane, out result))
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ProjectionNull;
                return null;
            }

            return result;
        }

        /// <summary>
        /// Wyznacza wektor normalny do wektora w rzucie na płaszczyznę
        /// </summary>
        /// <returns>Zwraca false jeśli coś poszło nie tak</returns>
        /// <exception cref="RbcrException">Błąd zapisany w kodzie</exception>
        public bool NormalOnPlane(RbcrPlane plane, out RbcrVector result)
        {
            result = null;

            //nie możemy rzutować na null-płaszczyznę
            if (null == plane)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return false;
            }

            //... projekcja bieżącego wektora na płaszczyznę
            RbcrVector projection;
            if (!ProjectToPlane(plane, out projection))
                return false;
            if (null == (Rbcr3DItem)projection)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ProjectionNull;
                return false;
            }
            // A vector perpendicular to the plane projects to (nearly) a point, so any in-plane
            // direction would be a normal and no single answer exists.
            if (projection.Len < Main.RbcrGeom.EpsylonVector)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.InfiniteSolutions;
                return false;
            }

            //... wynikiem jest wektor normalny do płaszczyzny...
            //... a zarazem rzutu bieżącego wektora na płaszczyznę...
            if (!crossProduct(plane.Normal, projection, out result))
                return false;

            //... musi to jeszcze być odpowiednio skierowany wektor
            //... okazuje się, że po prostu zawsze będzie przeciwnie skierowany
            result = -result.Unit();

            return true;
        }

        /// <summary>
        /// Wyznacza wektor normalny do wektora w rzucie na płaszczyznę
        /// </summary>
        /// <exception cref="RbcrException">Błąd zapisany w kodzie</exception>
        public RbcrVector NormalOnPlane(RbcrPlane plane)
        {
            //nie możemy rzutować na null-płaszczyznę
            if (null == plane)
            {
                Main.RbcrError.Code = Main.ERbcrErrorCode.ParameterNull;
                return null;
            }

            RbcrVector result;
            if (!NormalOnPlane(plane, out result))
                return null;

            return result;
        }

        /// <summary>
        /// Wyznacza kąt zwrócony [rad]
        /// </summary>
        /// <param name="vector">Przyłożony wektor</param>
        /// <param name="plane">Płaszczyzna w której jest zdefiniowany kąt</param>
        /// <returns>Zwraca false jeżeli coś poszło nie tak</returns>
		public bool AngleFrom(RbcrVector vector, RbcrPlane plane, out double result)
		{
			// The argument order makes the angle run from the given vector to this one, measured
			// in the plane.
			return Main.RbcrGeom.AngleDirectional(vector, this, plane, out result);
		}

        /// <summary>
        /// Wyznacza kąt zwrócony [rad]
        /// </summary>
        /// <param name="vector">Przyłożony wektor</param>
        /// <param name="plane">Płaszczyzna w której jest zdefiniowany kąt</param>
        /// <exception cref="RbcrException">Błąd zapisany w kodzie</exception>
		public double AngleFrom(RbcrVector vector, RbcrPlane plane)
		{
			double result;
			if (!AngleFrom(vector, plane, out result))
				throw new Main.RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.MethodFail(), Main.RbcrError.Code);

			return result;
		}

        /// <summary>
        /// Wyznacza kąt o wierzchołku na końcu obiektu wywyłującego zwrócony [rad]
        /// </summary>
        /// <param name="vector">Przyłożony wektor</param>
        /// <param name="plane">Płaszczyzna w której jest zdefiniowany kąt</param>
        /// <returns>Zwraca false jeżeli coś poszło nie tak</returns>
        public bool AngleTo(RbcrVector vector, RbcrPlane plane, out double result)
        {
            // Reversed order compared with AngleFrom, so the angle runs from this vector to the
            // given one.
            return Main.RbcrGeom.AngleDirectional(this, vector, plane, out result);
        }

        /// <summary>
        /// Wyznacza kąt o wierzchołku na końcu obiektu wywyłującego zwrócony [rad]
        /// </summary>
        /// <param name="vector">Przyłożony wektor</param>
        /// <param name="plane">Płaszczyzna w której jest zdefiniowany kąt</param>
        /// <exception cref="RbcrException">Błąd zapisany w kodzie</exception>
        public double AngleTo(RbcrVector vector, RbcrPlane plane)
        {
            double result;
            if (!AngleTo(vector, plane, out result))
                throw new Main.RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.MethodFail(), Main.RbcrError.Code);

            return result;
        }

        /// <summary>
        /// Zwraca kąt biegunowy na plaszczyznie XY [rad]
        /// </summary>
        public double AngleXY()
        {
            // Polar angle measured from the X axis in the XY plane; the plane fixes the sense of
            // rotation.
            return this.AngleFrom(VersorX, RbcrPlane.XY);
        }

        /// <summary>
        /// Zwraca kąt biegunowy na plaszczyznie YZ [rad]
        /// </summary>
        public double AngleYZ()
        {
            return this.AngleFrom(VersorY, RbcrPlane.YZ);
        }

        /// <summary>
        /// Zwraca kąt biegunowy na plaszczyznie ZX [rad]
        /// </summary>
        public double AngleZX()
        {
            return this.AngleFrom(VersorZ, RbcrPlane.ZX);
        }
        #region Geometric functions
        /// <summary>
        /// Wyznacza kąt między wektorami w przestrzeni [rad] (nieskierowany)
        /// </summary>
        /// <returns>Zwraca false jeśli coś poszło nie tak</returns>
        public bool Angle(RbcrVector vector, out double result)
        {
            return Main.RbcrGeom.Angle(this, vector, out result);
        }

        /// <summary>
        /// Wyznacza kąt między wektorami w przestrzeni [rad] (nieskierowany)
        /// </summary>
        /// <exception cref="RbcrException">Błąd zapisany w kodzie</exception>
        public double Angle(RbcrVector vector)
        {
            double result;
            if (!Angle(vector, out result))
                throw new Main.RbcrException(MethodBase.GetCurrentMethod(), RbcrTxt.MethodFail(), Main.RbcrError.Code);

            return result;
        }
        #endregion

        /// <summary>
        /// Zwraca ten wektor jako prostą
        /// </summary>
        public RbcrLine asLine()
        {
            return new RbcrLine(RbcrPoint.Zero, this);
        }

        internal Autodesk.SOLRADEX.Common.RbctDotVector3d asRbctDotVector3d()
        {
            return new Autodesk.SOLRADEX.Common.RbctDotVector3d(this.X, this.Y, this.Z);
        }

        /// <summary>
        /// Zamienia wektor na macierz
        /// </summary>
        public RbcrMatrix asMatrix3d()
        {
            // Homogeneous column with w = 0, so translations in a 4x4 transform do not move a
            // direction vector.
            RbcrMatrix result = new RbcrMatrix(4, 1);
            result[0, 0] = this.X;
            result[1, 0] = this.Y;
            result[2, 0] = this.Z;
            result[3, 0] = 0;
            return result;
        }

        /// <summary>
        /// Obraca bieżący obiekt wzdłuż zadanego kierunku o zadany kąt w lewoskrętnym układzie współrzędnych
        /// </summary>
        public bool Rotate(ERbcrAxis axis, double angle)
        {
            RbcrMatrixUcs M = new RbcrMatrixUcs();
            M.AddRotation(axis, angle);

            // Rotation is applied to the tip point and the vector is rebuilt from the origin,
            // which also refreshes the cached length.
            return this.Set(RbcrPoint.Zero, M.ToGlobal(this.asPoint()));
        }       

        /// <summary>
        /// Zwraca versor kierunku w układzie XY
        /// </summary>
        public static RbcrVector dirXY(ERbcrSide side)
        {
            switch (side)
            {

                case ERbcrSide.Top: //N = G³ówny kierunek zbrojenia górnego (np. 90°) 
                    // Each direction is normalised, so diagonals have length 1, for example NE
                    // becomes [0.707,0.707,0].
                    return new RbcrVector(0, 1, 0).Unit();
                case ERbcrSide.TopRight: //NE
                    return new RbcrVector(1, 1, 0).Unit();
                case ERbcrSide.Left: //W = Pomocniczy kierunek zbroj. górnego (np. 180°)
                    return new RbcrVector(-1, 0, 0).Unit();
                case ERbcrSide.BottomRight: //SE
                    return new RbcrVector(1, -1, 0).Unit();
                case ERbcrSide.Bottom: //S = G³ówny kierunek zbroj. dolnego (np. 270°)
                    return new RbcrVector(0, -1, 0).Unit();
                case ERbcrSide.BottomLeft: //SW
                    return new RbcrVector(-1, -1, 0).Unit();
                case ERbcrSide.TopLeft: //NW
                    return new RbcrVector(-1, 1, 0).Unit();
                case ERbcrSide.Right: //E = Pomocniczy kierunek zbroj. górnego (np. 0°)
                    return new RbcrVector(1, 0, 0).Unit();
                default:
                    // Null and any unlisted side give no direction, so callers receive null
                    // without an error code being set.
                    return null;
            }
        }
        #endregion
    }
}
