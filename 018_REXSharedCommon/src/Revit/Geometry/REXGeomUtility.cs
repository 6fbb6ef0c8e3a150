using System;
using System.Collections.Generic;
using System.Linq;

using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;

using REX.Shared.Common.Geometry;

namespace REX.Shared.Common.Revit.Geometry
{
    /// <summary>
    /// Operations on matrices and vectors of doubles
    /// </summary>
    public class REXGeomUtility : REXGeomUtilityBase
    {
        /// <summary>
        /// 
        /// </summary>
        public REXGeomUtility() { }

        #region Length

        /// <summary>
        /// 
        ///</summary>
        /// <param name="p1"></param>
        /// <param name="p2"></param>
		/// <returns></returns>
        public static double GetLength(XYZ p1, XYZ p2)
        {
            return GetLength(p1.ToArray(), p2.ToArray());
        }

        /// <param name="vector"></param>
        /// <returns></returns>
        public static double GetLength(XYZ vector)
        {
            return GetLength(vector.ToArray());
        }

        #endregion Length

        #region Angle

        /// <summary>
        /// Компьютация угла между векторами
        /// </summary>
        /// <param name="Vect1"></param>
        /// <param name="Vect2"></param>
        /// <returns></returns>
        public static double AngleBetweenVect(XYZ Vect1, XYZ Vect2)
        {
            return AngleBetweenVect(Vect1.ToArray(), Vect2.ToArray());
        }

        #endregion Angle

        #region Vectors

        /// <summary>
        /// 
        ///</summary>
        /// <param name="pEnd"></param>
        /// <param name="pStart"></param>
		/// <returns></returns>
        public static XYZ SubXYZ(XYZ pEnd, XYZ pStart)
        {
            return SubXYZ(pEnd.ToArray(), pStart.ToArray()).ConvertToXYZ();
        }

        /// <summary>
        /// 
        ///</summary>
        /// <param name="p1"></param>
        /// <param name="p2"></param>
		/// <returns></returns>
        public static XYZ AddXYZ(XYZ p1, XYZ p2)
        {
            return AddXYZ(p1.ToArray(), p2.ToArray()).ConvertToXYZ();
        }

        /// <summary>
        /// 
        ///</summary>
        /// <param name="vector"></param>
        /// <param name="ratio"></param>
		/// <returns></returns>
        public static XYZ MultiplyVector(XYZ vector, double ratio)
        {
            return MultiplyVector(vector.ToArray(), ratio).ConvertToXYZ();
        }

        /// <param name="vector1"></param>
        /// <param name="vector2"></param>
		/// <returns></returns>
        public static XYZ MultiplyVector(XYZ vector1, XYZ vector2)
        {
            return MultiplyVector(vector1.ToArray(), vector2.ToArray()).ConvertToXYZ();
        }

        /// <param name="vector1"></param>
        /// <param name="vector2"></param>
        /// <returns></returns>
        public static double MultiplyScalar(XYZ vector1, XYZ vector2)
        {
            return MultiplyScalar(vector1.ToArray(), vector2.ToArray());
        }

        /// <param name="vector"></param>
        /// <returns></returns>
        public static XYZ UnitVector(XYZ vector)
        {
            return UnitVector(vector.ToArray()).ConvertToXYZ();
        }

        #endregion

        #region FacesAngles

        /// <summary>
        /// 
        /// </summary>
        /// <param name="Origin"></param>
        /// <param name="Normal"></param>
        /// <returns></returns>
        public static TransformRvt
            GetAnyTransformOfPlane(XYZ Origin, XYZ Normal)
        {
            // The plane transform worked out on plain arrays is wrapped in the host transform
            // type; any choice of in-plane axes is left to the base method.
            return new TransformRvt(
                GetAnyTransformOfPlane(Origin.ToArray(), Normal.ToArray()));
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="fi"></param>
        /// <param name="BasisZ"></param>
        /// <returns></returns>
        public static PlanarFace
            GetAnyFaceWithNormalOrthogonalToZ(FamilyInstance fi,
            XYZ BasisZ)
        {
            // Geometry is read at medium detail with references computed, so a returned face can
            // be used where the host asks for a face reference.
            Options options = new Options();
            options.DetailLevel = DetailLevels.Medium;
            options.ComputeReferences = true;
            GeometryElement geoElem = fi.get_Geometry(options);
            // The direction is rebuilt from its coordinates so the caller's object is not handed
            // on into the transform calls below.
            XYZ zDir = BasisZ.ToArray().ConvertToXYZ();
            // Returns the first planar face whose normal is perpendicular to BasisZ, in the order
            // the host lists its geometry. Which face that is depends on that order, not on size
            // or position.
            foreach (GeometryObject geoObj in geoElem.Objects)
            {
                Solid solid = geoObj as Solid;
                if (null != solid)
                {
                    foreach (Face face in solid.Faces)
                    {
                        PlanarFace pf = face as PlanarFace;
                        if (null != pf)
                        {
                            // A zero dot product means the face normal is at right angles to the
                            // direction, so the face itself runs parallel to it; IsZero supplies
                            // the tolerance.
                            double dotNormalZ = DotProduct(zDir, pf.Normal);
                            if (IsZero(dotNormalZ))
                            {
                                return (pf);
                            }
                        }
                    }
                    // Once a solid has been searched, skip the instance check below, because one
                    // geometry object is either a solid or an instance.
                    continue;
                }
                // Family geometry often arrives wrapped in an instance, with its faces kept in the
                // symbol's own coordinates.
                GeometryInstance ginst = geoObj as GeometryInstance;
                if (null != ginst)
                {
                    // Only the three basis vectors are copied and the origin is set to zero. The
                    // direction being mapped is a vector, so any translation would shift it and
                    // spoil the perpendicularity test.
                    TransformRvt trans = new TransformRvt();
                    trans.BasisX = ginst.Transform.BasisX;
                    trans.BasisY = ginst.Transform.BasisY;
                    trans.BasisZ = ginst.Transform.BasisZ;
                    trans.Origin = new XYZ();
                    // The direction is brought into symbol coordinates so it can be compared with
                    // the untransformed symbol face normals. The face returned from this branch is
                    // therefore a symbol face, in symbol coordinates.
                    XYZ zDirLocal = TransformSinglePt2Local(zDir, trans);
                    foreach (GeometryObject geoObj_2 in
                      ginst.SymbolGeometry.Objects)
                    {
                        // Only solids directly inside the symbol geometry are searched; instances
                        // nested one level deeper are not opened.
                        solid = geoObj_2 as Solid;
                        if (null != solid)
                        {
                            foreach (Face face in solid.Faces)
                            {
                                PlanarFace pf = face as PlanarFace;
                                if (null != pf)
                                {
                                    double dotNormalZ = DotProduct(zDirLocal, pf.Normal);
                                    if (IsZero(dotNormalZ))
                                    {
                                        return (pf);
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Null means no planar face perpendicular to the direction was found, either at the
            // top level or inside a single instance level, so callers must check for it.
            return (null);
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="fi"></param>
        /// <returns></returns>
        public static PlanarFace GetAnyFaceWithNormalOrthogonalToZ(FamilyInstance fi)
        {
            // Uses the global Z axis, which gives a face standing vertically in the element's
            // geometry.
            XYZ BasisZ = new XYZ(0.0, 0.0, 1.0);
            return (GetAnyFaceWithNormalOrthogonalToZ(fi, BasisZ));
        }

        #endregion Faces

        #region PointsVectors

        /// <summary>
        /// Trafo local element point to global (inverse to TrafoGlobal2FamilyLocal)
        /// </summary>
        /// <param name="points"></param>
        /// <param name="transform"></param>
        /// <returns></returns>
        public static XYZArray TransformManyPt2Global(IList<XYZ> points, TransformRvt transform)
        {
            // A null transform means identity: the points are copied into a new array unchanged
            // rather than transformed.
            if (transform != null)
            {
                var pdouble = points.ConvertXYZArrayToList();
                return TransformManyPt2Global(pdouble, 
                    transform.GetTransformDbl()).ConvertToXYZArray();
            }

            // The same point objects go into the new array, so the result has the same count and
            // order as the input.
            return new XYZArray(points);
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="point"></param>
        /// <param name="transform"></param>
        /// <returns></returns>
        public static XYZ TransformSinglePt2Global(XYZ point, TransformRvt transform)
        {
            // With a null transform the same point object is returned, not a copy.
            if (transform != null)
            {
                //double[]
                var pdouble = point.ToArray();
                return TransformSinglePt2Global(pdouble, 
                    transform.GetTransformDbl()).ConvertToXYZ();
            }

            return point;
        }

        /// <summary>
        /// Trafo global point to local element (inverse to TrafoLocal2FamilyGlobal)
        /// </summary>
        /// <param name="points"></param>
        /// <param name="transform"></param>
        /// <returns></returns>
        public static XYZArray TransformManyPt2Local(IList<XYZ> points, TransformRvt transform)
        {
            if (transform != null)
            {
                var pdouble = points.ConvertXYZArrayToList();
                return TransformManyPt2Local(pdouble, 
                    transform.GetTransformDbl()).ConvertToXYZArray();
            }

            return new XYZArray(points);
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="point"></param>
        /// <param name="transform"></param>
        /// <returns></returns>
        public static XYZ TransformSinglePt2Local(XYZ point, TransformRvt transform)
        {
            if (transform != null)
            {
                //double[]
                var pdouble = point.ToArray();
                return TransformSinglePt2Local(pdouble, 
                    transform.GetTransformDbl()).ConvertToXYZ();
            }

            return point;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="vector"></param>
        /// <param name="transform"></param>
        /// <returns></returns>
        public static XYZ TransformVector2Global(XYZ vector, TransformRvt transform)
        {
            // With a null transform the vector is returned as it is.
            if (transform != null)
            {
                //double[]
                var pdouble = vector.ToArray();
                return TransformVector2Global(pdouble, transform.GetTransformDbl()).
                    ConvertToXYZ();
            }

            return vector;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="vector"></param>
        /// <param name="transform"></param>
        /// <returns></returns>
        public static XYZ TransformVector2Local(XYZ vector, TransformRvt transform)
        {
            if (transform != null)
            {
                //double[]
                var pdouble = vector.ToArray();
                return TransformVector2Local(pdouble, 
                    transform.GetTransformDbl()).ConvertToXYZ();
            }

            return vector;
        }

        /// <param name="points"></param>
        /// <param name="Ang"></param>
        /// <returns></returns>
        public static XYZArray TransofrmManyPtFlat2Global(IList<XYZ> points, double Ang)
        {
            // There is no null check here; the angle-based flat transform is always applied.
            var pdouble = points.ConvertXYZArrayToList();
            return TransofrmManyPtFlat2Global(pdouble, Ang).ConvertToXYZArray();
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="points"></param>
        /// <param name="Ang"></param>
        /// <returns></returns>
        public static XYZArray TransofrmManyPtFlat2Local(IList<XYZ> points, double Ang)
        {
            var pdouble = points.ConvertXYZArrayToList();
            return TransofrmManyPtFlat2Local(pdouble, Ang).ConvertToXYZArray();
        }

        /// <param name="point"></param>
        /// <param name="Ang"></param>
        /// <returns></returns>
        public static XYZ TransofrmSinglePtFlat2Global(XYZ point, double Ang)
        {
            var pdouble = point.ToArray();
            return TransofrmSinglePtFlat2Global(pdouble, Ang).ConvertToXYZ();
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="point"></param>
        /// <param name="Ang"></param>
        /// <returns></returns>
        public static XYZ TransofrmSinglePtFlat2Local(XYZ point, double Ang)
        {
            var pdouble = point.ToArray();
            return TransofrmSinglePtFlat2Local(pdouble, Ang).ConvertToXYZ();
        }

        /// <summary>
        /// Поворот по часовой стрелке вокруг глобальной оси Z
        /// </summary>
        /// <param name="pt"></param>
        /// <param name="angle"></param>
        /// <returns></returns>
        public static XYZ RotateXY(XYZ pt, double angle)
        {
            var p = pt.ToArray();
            return RotateXY(p, angle).ConvertToXYZ();
        }

        /// <summary>
        /// Поворот по часовой стрелке вокруг глобальной оси Z
        /// </summary>
        /// <param name="pt"></param>
        /// <param name="center"></param>
        /// <param name="angle"></param>
        /// <returns></returns>
        public static XYZ RotateXY(XYZ pt, XYZ center, double angle)
        {
            var p = pt.ToArray();
            var c = center.ToArray();
            return RotateXY(p, c, angle).ConvertToXYZ();
        }

        /// <summary>
        /// Computes arc tangents in a 2D plane. the probe of left hand.
        /// </summary>
        /// <param name="P1"></param>
        /// <param name="P2"></param>
        /// <returns></returns>
        public static double AngleAlpha(XYZ P1, XYZ P2)
        {
            var p1 = P1.ToArray();
            var p2 = P2.ToArray();
            return AngleAlpha(p1, p2);
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="section"></param>
        /// <returns></returns>
        public static XYZArray GetBoundaryBox(IList<XYZ> section)
        {
            var dbls = section.ConvertXYZArrayToList();
            var BBox = GetBoundaryBox(dbls);

            // The base calculation can return null, for example when it has no usable points; the
            // null is passed on instead of being converted.
            if (BBox != null)
            {
                return BBox.ConvertToXYZArray();
            }
            return null;
        }

        /// <summary>
        /// ориентация freePt относительно плоскости 
        /// pt1Plane,  pt2Plane, pt3Plane : 
        /// ++возвращает 1 если вектор нормали(pt1Plane,  pt2Plane, pt3Plane) 
        /// смотрит от плоскости к точке freePt,
        /// --возвращает -1 если на противоположную сторону
        /// 0 - freePt pt находится в плоскости (с учетом округлений)
        /// </summary>
        /// <param name="pt1Plane"></param>
        /// <param name="pt2Plane"></param>
        /// <param name="pt3Plane"></param>
        /// <param name="freePt"></param>
        /// <returns></returns>
        public static int OrientFreePtOnFace(XYZ pt1Plane, XYZ pt2Plane, XYZ pt3Plane, XYZ freePt)
        {
            var pl1 = pt1Plane.ToArray();
            var pl2 = pt2Plane.ToArray();
            var pl3 = pt3Plane.ToArray();
            var p = freePt.ToArray();
            return OrientFreePtOnFace(pl1, pl2, pl3, p);
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="P11Line"></param>
        /// <param name="P12Line"></param>
        /// <param name="P21Line"></param>
        /// <param name="P22Line"></param>
        /// <param name="CheckCommon"></param>
        /// <param name="PtCross"></param>
        /// <returns></returns>
        public static bool PointCorssLine2D(XYZ P11Line, XYZ P12Line, // 1st
            XYZ P21Line, XYZ P22Line, // 2nd
            bool CheckCommon, out XYZ PtCross)
        {
            // PtCross stays null whenever the lines give no crossing point, so read it only when
            // the method returns true.
            PtCross = null;
            var l1 = P11Line.ToArray();
            var l2 = P12Line.ToArray();
            var L1 = P21Line.ToArray();
            var L2 = P22Line.ToArray();
            double[] pCross;
            bool chk=PointCorssLine2D(l1, l2, L1, L2, CheckCommon, out pCross);
            if (chk)
            {
                PtCross = pCross.ConvertToXYZ();
            }
            return chk;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="P11Line"></param>
        /// <param name="P12Line"></param>
        /// <param name="P21Line"></param>
        /// <param name="P22Line"></param>
        /// <param name="CheckCommonLine1">collinear flat for 1st</param>
        /// <param name="CheckCommonLine2">collinear flat for 2nd</param>
        /// <param name="PtCross"></param>
        /// <returns></returns>
        public static bool PointCorssLine2D(XYZ P11Line, XYZ P12Line, // 1st
            XYZ P21Line, XYZ P22Line, // 2nd
            bool CheckCommonLine1, bool CheckCommonLine2, // collinear flat for 1st & 2nd
            out XYZ PtCross)
        {
            // Same rule: PtCross is set only when the result is true.
            PtCross = null;
            var l1 = P11Line.ToArray();
            var l2 = P12Line.ToArray();
            var L1 = P21Line.ToArray();
            var L2 = P22Line.ToArray();
            double[] pCross;
            bool chk = PointCorssLine2D(l1, l2, L1, L2, CheckCommonLine1, 
                CheckCommonLine2,
                out pCross);
            if (chk)
            {
                PtCross = pCross.ConvertToXYZ();
            }
            return chk;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="P11Line"></param>
        /// <param name="P12Line"></param>
        /// <param name="P21Line"></param>
        /// <param name="P22Line"></param>
        /// <param name="CheckCommon"></param>
        /// <param name="PtCross"></param>
        /// <returns></returns>
        public static bool PointCorssLine3D(XYZ P11Line, XYZ P12Line, // 1st
            XYZ P21Line, XYZ P22Line, // 2nd
            bool CheckCommon, out XYZ PtCross)
        {
            // In 3D, PtCross is likewise null unless a crossing point was found.
            PtCross = null;
            var l1 = P11Line.ToArray();
            var l2 = P12Line.ToArray();
            var L1 = P21Line.ToArray();
            var L2 = P22Line.ToArray();
            double[] pCross;
            bool chk = PointCorssLine3D(l1, l2, L1, L2, CheckCommon, 
                out pCross);
            if (chk)
            {
                PtCross = pCross.ConvertToXYZ();
            }
            return chk;
        }

        /// <summary>
        /// Determines if point Pt is located between the start and end points
        /// pt1Line,pt2Line, assuming that it lies on an infinite line defined by 
        /// the two points. Same sign means outside.
        /// </summary>
        /// <param name="pt1Line"></param>
        /// <param name="pt2Line"></param>
        /// <param name="Pt"></param>
        /// <returns></returns>
        public static bool PointOnLine(XYZ pt1Line, XYZ pt2Line, XYZ Pt)
        {
            return PointOnLine(pt1Line.ToArray(), pt2Line.ToArray(), Pt.ToArray());
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="Vers1"></param>
        /// <param name="Vers2"></param>
        /// <returns></returns>
        public static double DotProduct(XYZ Vers1, XYZ Vers2)
        {
            return DotProduct(Vers1.ToArray(), Vers2.ToArray());
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="vector1"></param>
        /// <param name="vector2"></param>
        /// <returns></returns>
        public static bool PerpendicularVectors(XYZ vector1, XYZ vector2)
        {
            return PerpendicularVectors(vector1.ToArray(), vector2.ToArray());
        }

        /// <summary>
		/// 
		///</summary>
        /// <param name="vector1"></param>
        /// <param name="vector2"></param>
        /// <returns></returns>
        public static XYZ CrossProduct(XYZ vector1, XYZ vector2)
        {
            return CrossProduct(vector1.ToArray(), vector2.ToArray()).ConvertToXYZ();
        }

        /// <summary>
		/// The plane is defined by three points
		///</summary> 
		/// <param name="pt1Plane"></param>
        /// <param name="pt2Plane"></param>
        /// <param name="pt3Plane"></param>
        /// <returns></returns>
        public static XYZ CrossProductFace(XYZ pt1Plane, XYZ pt2Plane, XYZ pt3Plane)
        {
            return CrossProductFace(pt1Plane.ToArray(), pt2Plane.ToArray(), pt3Plane.ToArray()).ConvertToXYZ();
        }

        /// <param name="ptPlane"></param>
        /// 
        /// <param name="normal"></param>
        /// <returns></returns>
        public static double GetD(XYZ ptPlane, XYZ normal)
        {
            return GetD(ptPlane.ToArray(), normal.ToArray());
        }
        
        /// <summary>
        /// Определяется перечение линии, заданной двумя точками,
        /// с плоскостью
        /// </summary>
        /// <param name="pt1Plane">three points define the plane</param>
        /// <param name="pt2Plane"></param>
        /// <param name="pt3Plane"></param>
        /// <param name="pt1Line">two points define the line</param>
        /// <param name="pt2Line"></param>
        /// <returns></returns>
        public static XYZ PointCrossFlat(XYZ pt1Plane, XYZ pt2Plane, XYZ pt3Plane, XYZ pt1Line, XYZ pt2Line)
        {
            return PointCrossFlat(pt1Plane.ToArray(), pt2Plane.ToArray(), pt3Plane.ToArray(), pt1Line.ToArray(), pt2Line.ToArray()).ConvertToXYZ();
        }

        /// <summary>
        /// Определяется перечение линии, заданной двумя точками,
        /// с плоскостью
        /// </summary>
        /// <param name="origin">any origin</param>
        /// <param name="Normal"></param>
        /// <param name="pt1Line">two points define the line</param>
        /// <param name="pt2Line"></param>
        /// <returns></returns>
        public static XYZ PointCrossFlat(XYZ origin, XYZ Normal,
            XYZ pt1Line, XYZ pt2Line)
        {
            return PointCrossFlat(origin.ToArray(), Normal.ToArray(),
                pt1Line.ToArray(), pt2Line.ToArray()).ConvertToXYZ();
        }

        /// <summary>
        /// Additional condition: Z coordinates are the same
        /// </summary>
        /// <param name="pt1"></param>
        /// <param name="pt2"></param>
        /// <returns></returns>
        public static bool CheckTheSamePoint(XYZ pt1, XYZ pt2)
        {
            return CheckTheSamePoint(pt1.ToArray(), pt2.ToArray());
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="pt1Line"></param>
        /// <param name="pt2Line"></param>
        /// <param name="Pt"></param>
        /// <returns></returns>
        public static int InSideLineXY(XYZ pt1Line, XYZ pt2Line, XYZ Pt)
        {
            return InSideLineXY(pt1Line.ToArray(), pt2Line.ToArray(), Pt.ToArray());
        }

        /// <summary>
        /// check this the point InsrtPt is inside Object or the opposite
        /// </summary>
        /// <param name="Object"></param>
        /// <param name="InsrtPt"></param>
        /// <returns></returns>
        public static bool InsideObjectXY(IList<XYZ> Object, XYZ InsrtPt)
        {
            var ob = Object.ConvertXYZArrayToList();
            Boolean isInside = InsideObjectXY(ob, InsrtPt.ToArray());
            return isInside;
        }

        /// <summary>
        /// Делает последовательный обход вершин так чтобы внутреннее периметра оказалось справа от обхода
        /// </summary>
        /// <param name="Object"></param>
        /// <returns></returns>
        public static Boolean OrientSection(IList<XYZ> Object)
        {
            var ob = Object.ConvertXYZArrayToList();
            bool isInside = OrientSection(ob);
            return isInside;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="polyline"></param>
        /// <returns></returns>
        public static int OrientationXY(IList<XYZ> polyline)
        {
            var po = polyline.ConvertXYZArrayToList();
            int orient = OrientationXY(po);
            return orient;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="pt1Line"></param>
        /// <param name="pt2Line"></param>
        /// <param name="Pt"></param>
        /// <returns></returns>
        public static double LineRelativeRatio(XYZ pt1Line, XYZ pt2Line, XYZ Pt)
        {
            return LineRelativeRatio(pt1Line.ToArray(), pt2Line.ToArray(), Pt.ToArray());
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="pt1Line"></param>
        /// <param name="pt2Line"></param>
        /// <param name="ratio"></param>
        /// <returns></returns>
        public static XYZ RelativeRatioLine(XYZ pt1Line, XYZ pt2Line, double ratio)
        {
            return RelativeRatioLine(pt1Line.ToArray(), pt2Line.ToArray(), ratio).ConvertToXYZ();
        }

        /// <summary>
        /// расчет круга
        /// </summary>
        /// <param name="pt1"></param>
        /// <param name="pt2"></param>
        /// <param name="pt3"></param>
        /// <param name="Center"></param>
        /// <param name="radius"></param>
        /// <returns></returns>
        public static bool CalculateCircle2D(XYZ pt1, XYZ pt2, XYZ pt3, out XYZ Center, out double radius)
        {
            // The initial value is replaced by the out argument of the base call and is never
            // read.
            double[] center = new double[3] { 0, 0, 0 };
            bool isGoodCircle = CalculateCircle2D(pt1.ToArray(), pt2.ToArray(), pt3.ToArray(), out center, out radius);
            if (isGoodCircle)
            {
                Center = center.ConvertToXYZ();
                return true;
            }

            // On failure the center is set to the origin and the radius is whatever the base
            // method left, so callers must check the return value before using either.
            Center = new XYZ();
            return false;
        }

        /// <param name="points"></param>
        /// <returns></returns>
        public static double GetRadius(IList<XYZ> points)
        {
            var pList = points.ConvertXYZArrayToList();
            double r = GetRadius(pList);
            return r;
        }

        /// <summary>
        /// Вычисляется локальная ориентация для двух направляющих векторов,
        /// как местный минимум, по приближению по трём точкам.
        /// </summary>
        /// <param name="points"></param>
        /// <returns></returns>
        public static double GetAngleSection(IList<XYZ> points)
        {
            var pList = points.ConvertXYZArrayToList();
            double ang = GetAngleSection(pList);
            return ang;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="points"></param>
        /// <param name="IndxOut"></param>
        /// <param name="Side"></param>
        /// <returns></returns>
        public static double GetAngleSection(IList<XYZ> points, ref int IndxOut, ref int Side)
        {
            var pList = points.ConvertXYZArrayToList();
            double ang = GetAngleSection(pList, ref IndxOut, ref Side);
            return ang;
        }

        #endregion

        #region Revit

        /// <param name="element"></param>
        /// 
        /// <param name="parameterName"></param>
        /// <returns></returns>
        public static double GetParameterDbl(Element element,
            string parameterName)
        {
            if (element != null)
            {
                var parameters = element.Parameters;
                foreach (Parameter param in parameters)
                {
                    // Parameters are matched by their display name, and the first match in the
                    // element's parameter set wins. If two parameters share a name, the one
                    // returned depends on the set's order.
                    if (param.Definition.Name == parameterName)
                    {
                        return param.AsDouble(); ;
                    }
                }
            }
            // Zero is returned both for a null element and for a name that is not found, so it
            // cannot be told apart from a parameter whose real value is zero.
            return 0;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="element"></param>
        /// <param name="parameterName"></param>
        /// <returns></returns>
        public static double GetParameterDbl(Element element,
            BuiltInParameter parameterName)
        {
            if (element != null)
            {
                // Built-in lookup avoids the name match, so it is not affected by display names or
                // by duplicates.
                var param = element.get_Parameter(parameterName);
                if (param != null)
                {
                    return param.AsDouble();
                }
            }
            // As with the name-based version, zero also stands for a missing element or parameter.
            return 0;
        }

        /// <param name="element"></param>
        /// 
        /// <param name="parameterName"></param>
        /// <returns></returns>
        public static String GetParameterStr(Element element,
            string parameterName)
        {
            if (element != null)
            {
                var parameters = element.Parameters;
                foreach (Parameter param in parameters)
                {
                    if (param.Definition.Name == parameterName)
                    {
                        return param.AsString(); ;
                    }
                }
            }
            // An empty string comes back for a null element or a name that is not found, so it
            // looks the same as a parameter that is set but empty.
            return "";
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="element"></param>
        /// <param name="parameterName"></param>
        /// <returns></returns>
        public static string GetParameterStr(Element element,
            BuiltInParameter parameterName)
        {
            if (element != null)
            {
                var param = element.get_Parameter(parameterName);
                if (param != null)
                {
                    return param.AsString();
                }
            }
            return "";
        }

        /// <param name="element"></param>
        /// 
        /// <param name="parameterName"></param>
        /// <returns></returns>
        public static ElementId GetParameterId(Element element,
            string parameterName)
        {
            if (element != null)
            {
                var parameters = element.Parameters;
                foreach (Parameter param in parameters)
                {
                    if (param.Definition.Name == parameterName)
                    {
                        return param.AsElementId();
                    }
                }
            }
            // An id of 0 is the fallback for a missing element or parameter; callers compare
            // against it to detect absence.
            return new ElementId (0);
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="element"></param>
        /// <param name="parameterName"></param>
        /// <returns></returns>
        public static ElementId GetParameterId(Element element,
            BuiltInParameter parameterName)
        {
            if (element != null)
            {
                var param = element.get_Parameter(parameterName);
                if (param != null)
                {
                    return param.AsElementId();
                }
            }
            // Same id 0 fallback as the name-based version.
            return new ElementId(0);
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="element"></param>
        /// <param name="parameterName"></param>
        /// <param name="Value"></param>
        /// <returns></returns>
        public static bool SetParameter(Element element,
            string parameterName, double Value)
        {
            if (element != null)
            {
                ParameterSet parameters = element.Parameters;
                foreach (Parameter param in parameters)
                {
                    // Read-only parameters with a matching name are passed over and the search
                    // goes on, so a later writable parameter with the same name can still be set.
                    if (param.Definition.Name == parameterName && !param.IsReadOnly)
                    {
                        // Writing a parameter changes the model, and the host allows that only
                        // inside an open transaction on the document.
                        param.Set(Value);
                        // True means a writable parameter with this name was found and Set was
                        // called on it. False means the element was null, or no writable parameter
                        // with that name exists.
                        return true;
                    }
                }
            }
            return false;
        }

        /// <param name="element"></param>
        /// 
        /// <param name="parameterName"></param>
        /// <param name="Value"></param>
        /// <returns></returns>
        public static bool SetParameter(Element element,
            string parameterName, int Value)
        {
            if (element != null)
            {
                ParameterSet parameters = element.Parameters;
                foreach (Parameter param in parameters)
                {
                    if (param.Definition.Name == parameterName && !param.IsReadOnly)
                    {
                        // The int overload suits integer, yes/no and enumeration parameters; the
                        // value is passed through unchanged.
                        param.Set(Value);
                        return true;
                    }
                }
            }
            return false;
        }

        /// <param name="element"></param>
        /// 
        /// <param name="parameterName"></param>
        /// <param name="Value"></param>
        /// <returns></returns>
        public static bool SetParameter(Element element,
            string parameterName, string Value)
        {
            if (element != null)
            {
                ParameterSet parameters = element.Parameters;
                foreach (Parameter param in parameters)
                {
                    if (param.Definition.Name == parameterName && !param.IsReadOnly)
                    {
                        param.Set(Value);
                        return true;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="element"></param>
        /// <param name="parameterName"></param>
        /// <param name="Value"></param>
        /// <returns></returns>
        public static bool SetParameter(Element element,
            BuiltInParameter parameterName, double Value)
        {
            if (element != null)
            {
                var param = element.get_Parameter(parameterName);
                // Both a missing and a read-only built-in parameter make the method return false
                // without writing.
                if (param != null && !param.IsReadOnly)
                {
                    param.Set(Value);
                    return true;
                }
            }
            return false;
        }

        /// <param name="element"></param>
        /// 
        /// <param name="parameterName"></param>
        /// <param name="Value"></param>
        /// <returns></returns>
        public static bool SetParameter(Element element,
            BuiltInParameter parameterName, int Value)
        {
            if (element != null)
            {
                var param = element.get_Parameter(parameterName);
                if (param != null && !param.IsReadOnly)
                {
                    param.Set(Value);
                    return true;
                }
            }
            return false;
        }

        /// <param name="element"></param>
        /// 
        /// <param name="parameterName"></param>
        /// <param name="Value"></param>
        /// <returns></returns>
        public static bool SetParameter(Element element,
            BuiltInParameter parameterName, String Value)
        {
            if (element != null)
            {
                var param = element.get_Parameter(parameterName);
                if (param != null && !param.IsReadOnly)
                {
                    param.Set(Value);
                    return true;
                }
            }
            return false;
        }

        /// <param name="element"></param>
        /// 
        /// <param name="parameterName"></param>
        /// <param name="Value"></param>
        /// <returns></returns>
        public static bool SetParameter(Element element,
            BuiltInParameter parameterName, ElementId Value)
        {
            if (element != null)
            {
                var param = element.get_Parameter(parameterName);
                if (param != null && !param.IsReadOnly)
                {
                    // The id is passed through unchanged, with no check that the element it refers
                    // to exists.
                    param.Set(Value);
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="element"></param>
        /// <returns></returns>
        public static StructuralMaterialType GetFamilyMaterial(Element element)
        {
            // Accepts either a type or an instance; for an instance its symbol is used, so the
            // material always comes from the family, not from the instance.
            var symbol = element as FamilySymbol;
            if (symbol == null)
            {
                var instance = element as FamilyInstance;
                if (instance != null)
                {
                    symbol = instance.Symbol;
                }
            }
            if (symbol != null)
            {
                // The structural material type is read from the family that owns the symbol, not
                // from the symbol itself.
                var param = symbol.Family.get_Parameter(
                    BuiltInParameter.STRUCTURAL_MATERIAL_TYPE);
                if (param != null)
                {
                    // The stored integer is cast directly to the enum, so any value the host
                    // stores comes through without a range check.
                    var type = (StructuralMaterialType)param.AsInteger();
                    return type;
                }
            }
            // Undefined covers every other element kind and a family that lacks the parameter.
            return StructuralMaterialType.Undefined;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="rebarType"></param>
        /// <returns></returns>
        public static RebarBarType CastRebarBarType(Element rebarType, 
            Document doc)
        {
            // A direct cast is tried first. Otherwise the element's id is looked up among the
            // document's bar types, which catches an element that shares its id with a bar type.
            var barType = rebarType as RebarBarType;
            if (barType != null)
            {
                return barType;
            }
            return FindRebarBarType(rebarType.Id, doc);
        }

        /// <summary>
        /// Linear search over every bar type in the document, comparing integer ids; returns null
        /// when nothing matches.
        /// </summary>
        private static RebarBarType FindRebarBarType(ElementId id, Document doc)
        {
            foreach (RebarBarType item in doc.RebarBarTypes)
            {
                if (item.Id.IntegerValue == id.IntegerValue)
                {
                    return item;
                }
            }

            return null;
        }

        /// <summary>
        /// not cover rebarbartype inside families because usually they identical in project
        /// </summary>
        /// <param name="rebar"></param>
        /// <param name="doc"></param>
        /// <returns></returns>
        public static RebarBarType GetRebarBarType(Rebar rebar, Document doc)
        {
            // The rebar's own bar type is tried first. The type parameter is read only when that
            // comes back null.
            if (rebar.BarType != null)
            {
                return rebar.BarType;
            }

            var param = rebar.get_Parameter(BuiltInParameter.REBAR_ELEM_TYPE_PARAM);
            if (param != null)
            {
                var typeId = param.AsElementId();
                if (typeId != null)
                {
                    // The id read from the parameter is resolved against the project's bar types
                    // only. Bar types defined inside families are not searched, as the summary
                    // says.
                    return FindRebarBarType(typeId, doc);
                }
            }

            // Null means neither the property nor the type parameter led to a bar type in the
            // document.
            return null;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="types"></param>
        /// <returns></returns>
        public static IList<Element> FilterElements(Document doc,
            params System.Type[] types)
        {
            FilteredElementCollector collector
                = new FilteredElementCollector(doc);

            IList<ElementFilter> classFilters
                = new List<ElementFilter>();

            // One class filter is built per type, and the filters are joined with OR, so an
            // element matching any of the given classes is returned once.
            foreach (System.Type t in types)
            {
                classFilters.Add(new ElementClassFilter(t));
            }

            LogicalOrFilter logOr
                = new LogicalOrFilter(classFilters);

            return collector.WherePasses(logOr).ToElements();
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="categories"></param>
        /// <returns></returns>
        public static IList<Element> FilterElements(Document doc,
            params BuiltInCategory[] categories)
        {
            FilteredElementCollector collector
                = new FilteredElementCollector(doc);

            IList<ElementFilter> catFilters
                = new List<ElementFilter>();

            // Category filters are joined with OR in the same way: an element in any of the given
            // categories passes.
            foreach (BuiltInCategory bic in categories)
            {
                catFilters.Add(new ElementCategoryFilter(bic));
            }

            LogicalOrFilter logOr
                = new LogicalOrFilter(catFilters);

            return collector.WherePasses(logOr).ToElements();
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="doc"></param>
        /// <returns></returns>
        public static IList<Element> GetAllElements(Document doc)
        {
            // Two separate collectors are used because a collector keeps the restriction applied
            // to it. Instances and types therefore each need a fresh collector over the whole
            // document.
            var collector = new FilteredElementCollector(doc);
            var elems = new List<Element>(
              collector.WhereElementIsNotElementType().ToElements());

            collector = new FilteredElementCollector(doc);
            var types = new List<Element>(
              collector.WhereElementIsElementType().ToElements());

            // Instances come first in the result and element types follow; together the two sets
            // cover every element in the document, with none listed twice.
            elems.AddRange(types);

            return elems;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="Myarray"></param>
        /// <returns></returns>
        public static XYZArray XYZArrayConvert(double[] Myarray)
        {
            return Myarray.ConvertToXYZArray();
        }

        /// <param name="Myarray"></param>
        /// <returns></returns>
        public static double[] XYZArrayConvert(IList<XYZ> Myarray)
        {
            return Myarray.ConvertXYZArrayToList();
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="_Pnt"></param>
        /// <returns></returns>
        public static XYZ XYZConvert(double[] _Pnt)
        {
            return _Pnt.ConvertToXYZ();
        }
        
        /// <summary>
        /// 
        /// </summary>
        /// <param name="_Pnt"></param>
        /// <returns></returns>
        public static double[] XYZConvert(XYZ _Pnt)
        {
            return _Pnt.ToArray();
        }

        /// <param name="point1"></param>
        /// <param name="point2"></param>
        /// <returns></returns>
        public static int GetTypeLineOrient(XYZ point1, XYZ point2)
        {
            return GetTypeLineOrient(point1.ToArray(), point2.ToArray());
        }

        /// <summary>
        /// Преобразует xyz Autodesk в массив REXxyz
        /// </summary>
        /// <param name="Myarray"></param>
        /// <returns></returns>
        public static List<REXxyz> REXxyzArrayConvert(IList<XYZ> Myarray)
        {
            var resultxyz = new List<REXxyz>();
            // The points are converted one by one and keep their input order; an empty list gives
            // an empty result.
            for (int i = 0; i < Myarray.Count; i++)
            {
                REXxyz xyz = REXxyzConvert(Myarray[i]);
                resultxyz.Add(xyz);
            }
            return resultxyz;
        }

        /// <summary>
		/// Преобразует массив REXxyz в XYZArray Autodesk
		///</summary>
        /// <param name="Myarray"></param>
        /// <returns></returns>
        public static XYZArray REXxyzArrayConvert(List<REXxyz> Myarray)
        {
            var resultxyz = new XYZArray();
            for (int i = 0; i < Myarray.Count; i++)
            {
                XYZ xyz = REXxyzConvert(Myarray[i]);
                resultxyz.Add(xyz);
            }
            return resultxyz;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="_Pnt"></param>
        /// <returns></returns>
        public static REXxyz REXxyzConvert(XYZ _Pnt)
        {
            // Copies X, Y and Z one component at a time, so the new point is unaffected by later
            // changes to the source object.
            REXxyz p = new REXxyz();
            p.x = _Pnt.X;
            p.y = _Pnt.Y;
            p.z = _Pnt.Z;
            return p;
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="_Pnt"></param>
        /// <returns></returns>
        public static XYZ REXxyzConvert(REXxyz _Pnt)
        {
            // Builds a new host point from the three components; no tolerance or rounding is
            // applied.
            XYZ p = new XYZ(_Pnt.x, _Pnt.y, _Pnt.z);
            return p;
        }

        #endregion
    }
}
