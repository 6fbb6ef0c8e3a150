using System;
using System.Collections;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.DB.Electrical;
using dbg=System.Diagnostics.Debug;
using REX.Common.Geometry;
using REX.Common.Revit.Geometry; 

namespace REX.Common.Revit.Geometry { 
	/// <summary>
	/// Revit-facing wrapper over REXGeomUtilityBase: each overload converts XYZ arguments to double
	/// arrays, calls the base routine of the same name, and converts the result back, so all
	/// tolerances and geometric rules come from the base class.
	/// </summary>
	public class REXGeomUtility : REXGeomUtilityBase
	{
		#region углы и направления

		//----------------------------------------------------------
		/// <summary> Длина вектора  </summary>
		public static double GetLength(XYZ p1, XYZ p2)
		{
			// The points are passed in the order p1, p2 to the array overload; the result is the
			// distance between them.
			return GetLength(p1.getDblArray(), p2.getDblArray());
		}

		//----------------------------------------------------------
		/// <summary> Длина вектора  </summary>
		public static double GetLength(XYZ vector)
		{
			return GetLength(vector.getDblArray());
		}
		//----------------------------------------------------------
		static public double AngleBetweenVect(XYZ Vect1, XYZ Vect2)
		{
			return AngleBetweenVect(Vect1.getDblArray(), Vect2.getDblArray());
		}
		#endregion
		#region XYZ actions
		//==========================================================
		/// <summary> Вычитание lу координатамm точки</summary>
		/// <returns> pEnd-pSart</returns>
		static public XYZ SubXYZ(XYZ pEnd, XYZ pStart)
		{
			// Argument order matters: the result is pEnd minus pStart, so swapping the points
			// reverses the vector.
			return SubXYZ(pEnd.getDblArray(), pStart.getDblArray()).getXYZ();
		}

		//----------------------------------------------------------
		/// <summary> Добавление двух точек </summary>
		/// <returns> p1+p2</returns>
		static public XYZ AddXYZ(XYZ p1, XYZ p2)
		{
			return AddXYZ(p1.getDblArray(), p2.getDblArray()).getXYZ();
		}

		//----------------------------------------------------------
		/// <summary> Умножение вектора на коэф</summary>
		/// <returns>vector*ratio</returns>
		static public XYZ MultiplyVector(XYZ vector,double ratio)
		{
			return MultiplyVector(vector.getDblArray(), ratio).getXYZ();
		}
		/// <summary> Векторное умножение векторов</summary>
		/// <returns>метод кросс-продукт</returns>
		public static XYZ MultiplyVector(XYZ vector1, XYZ vector2) {
			// This overload shares the name MultiplyVector with the scaling overload but returns
			// the cross product; the second argument's type decides which one is called.
			return MultiplyVector(vector1.getDblArray(), vector2.getDblArray()).getXYZ();
		}

		//----------------------------------------------------------
		/// <summary> Скалярное умножение векторов</summary>
		static public double MultiplyScalar(XYZ vector1, XYZ vector2) 
		{
			return MultiplyScalar(vector1.getDblArray(), vector2.getDblArray());
		}

		//----------------------------------------------------------
		/// <summary> Вектор единичной длины</summary>
		static public XYZ UnitVector(XYZ vector)
		{
			return UnitVector(vector.getDblArray()).getXYZ();
		}
		#endregion
		#region TransformRvt
		//==============================================================
		static public TransformRvt GetAnyTransformOfPlane(XYZ Origin, XYZ Normal)
		{
			// Only the plane's origin and normal are given, so the in-plane axes are whatever the
			// base routine picks; callers must not rely on a particular X or Y direction.
			return new TransformRvt(GetAnyTransformOfPlane(Origin.getDblArray(), Normal.getDblArray()));
		}

		/// <summary> получить любую плоскую грань, имеющую нормаль (Origin,Нормаль),  ортогональную Z.. </summary>
        static public PlanarFace GetAnyFaceWithNormalOrthogonalToZ(FamilyInstance fi,  XYZ BasisZ)
        {
            // Medium detail with references computed, so the returned PlanarFace carries a
            // reference that can be used for hosting or dimensioning.
            Options Options = new Options();
            Options.DetailLevel =  DetailLevels.Medium;
            Options.ComputeReferences = true;
            GeometryElement geomElem = fi.get_Geometry(Options);
            // A clone is used so the caller's vector is never touched by the later transform.
            XYZ UBasisZ = BasisZ.Clone();
            // Returns the first planar face found whose normal has zero dot product with BasisZ;
            // iteration order comes from Revit, so which face wins is not defined beyond that.
            foreach (GeometryObject object1 in geomElem.Objects)
            {
                Solid sld = object1 as Solid;
                if (sld != null)
                {
                    foreach (Face face in sld.Faces)
                    {
                        PlanarFace pf = face as PlanarFace;
                        if (pf != null)
                        {
                            // A zero dot product means the face normal is perpendicular to BasisZ,
                            // i.e. the face is parallel to that axis (a side face when BasisZ is
                            // vertical).
                            double d3 = DotProduct(UBasisZ,pf.Normal);
                            if (IsZero(d3)) return pf;
                        }
                    }
                }
                else if (object1 is GeometryInstance)
                {
                    GeometryInstance geomInstance = object1 as GeometryInstance;
                    // Only the rotation part of the instance transform is copied and the origin is
                    // set to zero, because BasisZ is a direction: translating it would corrupt the
                    // dot product test.
                    TransformRvt tr = new TransformRvt();
                    tr.BasisX = geomInstance.Transform.BasisX;
                    tr.BasisY = geomInstance.Transform.BasisY;
                    tr.BasisZ = geomInstance.Transform.BasisZ;
                    tr.Origin = new XYZ();
                    // The axis is converted into symbol coordinates, which is why the normals
                    // below are compared against pt2Local instead of UBasisZ.
                    XYZ pt2Local = TransformSinglePt2Local(UBasisZ, tr);
                    // Only solids directly inside the instance are scanned; nested
                    // GeometryInstance objects are not searched.
                    foreach (GeometryObject object2 in geomInstance.SymbolGeometry.Objects)
                    {
                        sld = object2 as Solid;
                        if (sld != null)
                        {
                            foreach (Face face in sld.Faces)
                            {
                                PlanarFace pf = face as PlanarFace;
                                if (pf != null)
                                {
                                    double d3 = DotProduct(pt2Local, pf.Normal);
                                    if (IsZero(d3)) return pf;
                                }
                            }
                        }
                    }
                }
            }
            // Null when no solid face satisfies the test, including when the element has no solid
            // geometry.
            return null;
        }

        /// <summary> получить любую плоскую грань, имеющую нормаль, ортогональную оси (0,0,1).. </summary>
        /// <remarks> Первой попавшейся. </remarks>
        static public PlanarFace GetAnyFaceWithNormalOrthogonalToZ(FamilyInstance fi)
        {
            // The global vertical axis is used, so this finds a face whose normal lies in the
            // horizontal plane.
            return GetAnyFaceWithNormalOrthogonalToZ(fi, new XYZ(0,0,1));
        }

		//===========================================================
		/// <summary> Преобразование массива точек из локальной СК в Глобальную  </summary>		
		static public XYZArray TransformManyPt2Global(System.Collections.Generic.IList<XYZ> points, TransformRvt transform) {
				// A null transform means identity: the points are copied into a new XYZArray
				// unchanged.
				if(transform!=null)
					return TransformManyPt2Global(points.getDblArray(),transform.GetTransformDbl()).getXYZArray();
				else return new XYZArray(points);
		}

		//----------------------------------------------------------
		/// <summary> Преобразование точки из локальной СК в Глобальную  </summary>
		static public XYZ TransformSinglePt2Global(XYZ point,TransformRvt transform) {
				// With a null transform the same point object is returned, not a copy.
				if (transform != null)
					return TransformSinglePt2Global(point.getDblArray(), transform.GetTransformDbl()).getXYZ();
				else return point;
		}



		//----------------------------------------------------------
		/// <summary> Преобразование массива точек из Глобальной СК в Локальную  </summary>
		static public XYZArray TransformManyPt2Local(IList<XYZ> points, TransformRvt transform) {
			if (transform != null)
				return TransformManyPt2Local(points.getDblArray(), transform.GetTransformDbl()).getXYZArray();
			else return new XYZArray(points);
		}

		//----------------------------------------------------------
		/// <summary> Преобразование точки Из Глобальная СК в Локальную   </summary>
		static public XYZ TransformSinglePt2Local(XYZ point, TransformRvt transform) {
			if (transform != null)
				return TransformSinglePt2Local(point.getDblArray(), transform.GetTransformDbl()).getXYZ();
			else return point;
		}

		//--------------------------------------------------------------------
		/// <summary> Преобразование вектора Из Локальная СК в Глобальная   </summary>
		static public XYZ TransformVector2Global(XYZ vector, TransformRvt transform) {
			// Vector overloads are separate from point overloads because a vector must be rotated
			// only, not shifted by the origin.
			if (transform != null)
				return TransformVector2Global(vector.getDblArray(), transform.GetTransformDbl()).getXYZ();
			else return vector;
		}
		//--------------------------------------------------------------------
		/// <summary> Преобразование вектора Из Глобальная СК в Локальная   </summary>
		static public XYZ TransformVector2Local(XYZ vector, TransformRvt transform) {
			if (transform != null)
				return TransformVector2Local(vector.getDblArray(), transform.GetTransformDbl()).getXYZ();
			else return vector;
		}

		//---------------------------------------------------------------
		/// <summary> Преобразование из 2D глобал -> 2D локал в плоскости   </summary>
		static public XYZArray TransofrmManyPtFlat2Global(System.Collections.Generic.IList<XYZ> points, double Ang)
		{
				// Flat transforms rotate in the XY plane by Ang alone; there is no origin shift.
				return TransofrmManyPtFlat2Global(points.getDblArray(), Ang).getXYZArray();
		}

		//---------------------------------------------------------------
		/// <summary> Преобразование из глобал в локал в плоскости   </summary>
		static public XYZArray TransofrmManyPtFlat2Local(System.Collections.Generic.IList<XYZ> points, double Ang)
		{
			return TransofrmManyPtFlat2Local(points.getDblArray(), Ang).getXYZArray();
		}

		//---------------------------------------------------------------
		/// <summary> Преобразование из 2D глобал -> 2D локал в плоскости   </summary>
		static public XYZ TransofrmSinglePtFlat2Global(XYZ point, double Ang)
		{
			return TransofrmSinglePtFlat2Global(point.getDblArray(), Ang).getXYZ();
		}

		//---------------------------------------------------------------
		/// <summary> Преобразование из глобал в локал в плоскости   </summary>
		static public XYZ TransofrmSinglePtFlat2Local(XYZ point, double Ang)
		{
			return TransofrmSinglePtFlat2Local(point.getDblArray(), Ang).getXYZ();
		}
		#endregion

		//===========================================================
		/// <summary> Поворот точки вокруг оси (0,0,0) на угол rotation по часовой стрелке   </summary>
		static public XYZ RotateXY(XYZ pt, double angle)
		{
			// Rotation is about the global origin; use the overload with a center to rotate about
			// another vertical axis.
			return RotateXY(pt.getDblArray(), angle).getXYZ();
		}

		//===========================================================
		/// <summary> Поворот точки вокруг оси (Центр перпенд. XY) на угол rotation по часовой стрелке   </summary>
		static public XYZ RotateXY(XYZ pt, XYZ center, double angle)
		{
			return RotateXY(pt.getDblArray(), center.getDblArray(), angle).getXYZ();
		}

		//===========================================================
		/// <summary> расчет угла между векторами   </summary>
		static public double AngleAlpha(XYZ P1, XYZ P2)
		{
			return AngleAlpha(P1.getDblArray(), P2.getDblArray());
		}

		/// <summary> Вычисление ограничивающего прямоугольника для сечения или линии  </summary>
		/// <remarks> Если надо коробочку по произвольной ориентации - повернуть сечение на -а, потом коробочку на +а </remarks>
		static public XYZArray GetBoundaryBox(System.Collections.Generic.IList<XYZ> section)
		{
			// The base routine can return null, for example for input it cannot box; that null is
			// passed on instead of being converted.
			double[] dBox = GetBoundaryBox(section.getDblArray());
			return (dBox != null) ? dBox.getXYZArray() : null;
		}

		//==============================================================
		/// <summary> В какой стороне Pt от плоскости   </summary>
		/// <param name="pt1Plane">это нормальная точка (которая даёт insign), остальные 2-е просто для ориентации</param>
		/// <returns>  -1(=false) точка снаружи,</returns>
		/// <returns>   1(=true) внутри и OnPlane=false</returns>
		/// <returns>   0 индидактор, что точка лежит на плоскости  (Если проверку нужно производить на равенство - вместо этого метода использовать: <see cref="PointOnLine" />)</returns>
		static public int OrientFreePtOnFace(XYZ pt1Plane, XYZ pt2Plane, XYZ pt3Plane, XYZ freePt)
		{	
			// pt1Plane sets the sign convention of the result; changing the order of the three
			// plane points can flip the inside and outside answer.
			return OrientFreePtOnFace(pt1Plane.getDblArray(), pt2Plane.getDblArray(), pt3Plane.getDblArray(), freePt.getDblArray());
		}

		//==============================================================
		/// <summary> Поиск точки пересечения 2-х прямых   </summary>
		/// <param name="CheckCommon">проверят, лежит ли точка пересечения на обеих линиях </param>
		/// <param name="PtCross">точка пересеч</param>
		/// <returns>false линии не пересекаются</returns>
		static public bool PointCorssLine2D(XYZ P11Line, XYZ P12Line, XYZ P21Line, XYZ P22Line, bool CheckCommon, out XYZ PtCross)
		{			
			// PtCross stays null whenever false is returned, so callers must check the result
			// before using the point.
			PtCross = null;			
			double[] _PtCross;
			// With CheckCommon set, an intersection of the infinite lines that lies outside either
			// segment is reported as false.
			bool b = PointCorssLine2D(P11Line.getDblArray(), P12Line.getDblArray(), P21Line.getDblArray(), P22Line.getDblArray(), CheckCommon, out _PtCross);
			if (b) PtCross = _PtCross.getXYZ();
			return b;
		}

		//==============================================================
		/// <summary> Поиск точки пересечения 2-х прямых   </summary>
		/// <param name="CheckCommonLine1">проверят, лежит ли точка пересечения на 1-й линии </param>
		/// <param name="CheckCommonLine2">проверят, лежит ли точка пересечения на 2-й линии </param>
		/// <param name="PtCross">точка пересеч</param>
		/// <returns>false линии не пересекаются</returns>
		static public bool PointCorssLine2D(XYZ P11Line, XYZ P12Line, XYZ P21Line, XYZ P22Line, bool CheckCommonLine1, bool CheckCommonLine2, out XYZ PtCross)
		{
			PtCross = null;			
			double[] _PtCross;
			// Each segment can be checked on its own, for example to intersect a segment with an
			// infinite line by setting only CheckCommonLine1.
			bool b = PointCorssLine2D(P11Line.getDblArray(), P12Line.getDblArray(), P21Line.getDblArray(), P22Line.getDblArray(), CheckCommonLine1,CheckCommonLine2, out _PtCross);
			if (b) PtCross = _PtCross.getXYZ();
			return b;
		}

		//==============================================================
		/// <summary> Поиск точки пересечения 2-х прямых  в 3-D    </summary>
		/// <param name="CheckCommon">проверят, лежит ли точка пересечения на обеих линиях </param>
		/// <param name="PtCross">точка пересеч</param>
		/// <returns>false линии не пересекаются</returns>
		static public bool PointCorssLine3D(XYZ P11Line, XYZ P12Line, XYZ P21Line, XYZ P22Line, bool CheckCommon, out XYZ PtCross)
		{
			PtCross = null;
			double[] _PtCross;
			bool b = PointCorssLine3D(P11Line.getDblArray(), P12Line.getDblArray(), P21Line.getDblArray(), P22Line.getDblArray(), CheckCommon, out _PtCross);
			if (b) PtCross = _PtCross.getXYZ();
			return b;
		}

		//==============================================================
		/// <summary> Точка лежит на прямой? </summary>
		/// <param name="pt1Line">координаты прямой</param>
		/// <param name="pt2Line">координаты прямой</param>
		/// <param name="Pt">координаты проверяемой точки</param>
		static public bool PointOnLine(XYZ pt1Line, XYZ pt2Line, XYZ Pt)
		{
			return PointOnLine(pt1Line.getDblArray(), pt2Line.getDblArray(), Pt.getDblArray());
		}

		//--------------------------------------------------------------
		/// <summary> Скалярное произведение  </summary>
		static public double DotProduct(XYZ Vers1, XYZ Vers2)
		{
			return DotProduct(Vers1.getDblArray(), Vers2.getDblArray());
		}

		//--------------------------------------------------------------
		/// <summary> Проверка на перпендикулярность векторов  </summary>
		static public bool PerpendicularVectors(XYZ vector1, XYZ vector2)
		{
			return PerpendicularVectors(vector1.getDblArray(), vector2.getDblArray());
		}

		//--------------------------------------------------------------
		/// <summary> Vector1 ^ Vector2   </summary>
		static public XYZ CrossProduct(XYZ vector1, XYZ vector2)
		{
			return CrossProduct(vector1.getDblArray(), vector2.getDblArray()).getXYZ();
		}

		//--------------------------------------------------------------
		/// <summary> Нормаль к плоскости   </summary>
		/// <summary> Порядок точек влияет на направление normal</summary>
		static public XYZ CrossProductFace(XYZ pt1Plane, XYZ pt2Plane, XYZ pt3Plane)
		{
			// Swapping two of the three points reverses the normal, and that direction controls
			// OrientFreePtOnFace and GetD.
			return CrossProductFace(pt1Plane.getDblArray(), pt2Plane.getDblArray(), pt3Plane.getDblArray()).getXYZ();
		}

		//--------------------------------------------------------------
		//--------------------------------------------------------------
		/// <summary> Возвращает свободный член уравнения плоскости по пересечению с осью  </summary>
		/// <param name="ptPlane">Одна из точек плоскости</param>
		/// <param name="normal">Нормаль к плоскости</param>
		/// <returns> Normal.X*origX+Normal.Y*origY+Normal.Z*origZ</returns>
		static public double GetD(XYZ ptPlane, XYZ normal)
		{
			// For a plane through (0,0,5) with normal (0,0,1), D is 5.
			return GetD(ptPlane.getDblArray(), normal.getDblArray());
		}

		//--------------------------------------------------------------
		/// <summary> Точка пересечения прямой и плоскости </summary>
		/// <param name="pt1Plane">точка плоскости</param>
		/// <param name="pt2Plane">точка плоскости</param>
		/// <param name="pt3Plane">точка плоскости</param>
		/// <param name="pt1Line">точка прямой</param>
		/// <param name="pt2Line">точка прямой</param>
		static public XYZ PointCrossFlat(XYZ pt1Plane, XYZ pt2Plane, XYZ pt3Plane, XYZ pt1Line, XYZ pt2Line)
		{
			// When the line is parallel to the plane the result depends on what the base routine
			// returns; that is converted with getXYZ as it stands.
			return PointCrossFlat(pt1Plane.getDblArray(), pt2Plane.getDblArray(), pt3Plane.getDblArray(), pt1Line.getDblArray(), pt2Line.getDblArray()).getXYZ();
		}

		//--------------------------------------------------------------
		/// <summary> Точка пересечения прямой и плоскости </summary>
		/// <param name="origin">точка плоскости</param>
		/// <param name="Normal">нормаль к плоскости</param>
		/// <param name="pt1Line">точка прямой</param>
		/// <param name="pt2Line">точка прямой</param>
		static public XYZ PointCrossFlat(XYZ origin, XYZ Normal, XYZ pt1Line, XYZ pt2Line)
		{
			return PointCrossFlat(origin.getDblArray(), Normal.getDblArray(), pt1Line.getDblArray(), pt2Line.getDblArray()).getXYZ();
		}

		//--------------------------------------------------------------
		/// <summary> Проверка на совпадение двух точек  </summary>
		static public bool CheckTheSamePoint(XYZ pt1, XYZ pt2)
		{
			return CheckTheSamePoint(pt1.getDblArray(), pt2.getDblArray());
		}

		//=============================================================
		/// <summary> В какой стороне точка от прямой  </summary>
		/// <param name="pt1Line">прямая</param>
		/// <param name="pt2Line">прямая</param>
		/// <param name="Pt">проверяемая точка</param>
		/// <returns>   -1(=false) точка снаружи,</returns>
		/// <returns>   1(=true) внутри</returns>
		/// <returns>   0 индидактор, что точка лежит на плоскости  (Если проверку нужно производить на равенство - вместо этого метода использовать: <see cref="PointOnLine" />)</returns>
		static public int InSideLineXY(XYZ pt1Line, XYZ pt2Line, XYZ Pt)
		{
			// The test uses only X and Y; the sign depends on the direction from pt1Line to
			// pt2Line.
			return InSideLineXY(pt1Line.getDblArray(), pt2Line.getDblArray(), Pt.getDblArray());
		}

		//==============================================================
		/// <summary> Проверка, лежит ли точка внутри области  </summary>
		/// <param name="Object">Полигональная область (массив точек)</param>
		/// <returns>    false -точка снаружи </returns>
		/// <returns>    true - внутри</returns>
		static public bool InsideObjectXY(IList<XYZ> Object, XYZ InsrtPt)
		{
			return InsideObjectXY(Object.getDblArray(), InsrtPt.getDblArray());
		}

		//--------------------------------------------------------------
		/// <summary> Определение ориентации полученного сечения  </summary>
		/// <param name="Object">массив точек полигона</param>
		/// <summary>    true - против часовой стрелки </summary>
		/// <summary>    false - по часовой</summary>
		static public bool OrientSection(IList<XYZ> Object)
		{
			return OrientSection(Object.getDblArray());
		}

		/// <summary>
		/// Unlike OrientSection, this returns an integer orientation code from the base routine.
		/// </summary>
		static public int OrientationXY(System.Collections.Generic.IList<XYZ> polyline)
		{
			return OrientationXY(polyline.getDblArray());
		}


		//--------------------------------------------------------------
		/// <summary> Расчет относительного положения(частное расстояний от точки до начала и до конца) точки в долях от длины прямой </summary>
		/// <param name="pt1Line">начало прямой</param>
		/// <param name="pt2Line">конец прямой</param>
		/// <param name="Pt">точка относительно которой ведется расчет</param>
		static public double LineRelativeRatio(XYZ pt1Line, XYZ pt2Line, XYZ Pt)
		{
			// For a line from (0,0,0) to (10,0,0) and Pt at (4,0,0), the distances to the start
			// and end are 4 and 6.
			return LineRelativeRatio(pt1Line.getDblArray(), pt2Line.getDblArray(), Pt.getDblArray());
		}

		//==============================================================
		//
		/// <summary> Расчет положения точки на отрезке в долях от длины отрезка </summary>
		static public XYZ RelativeRatioLine(XYZ pt1Line, XYZ pt2Line, double ratio)
		{
			return RelativeRatioLine(pt1Line.getDblArray(), pt2Line.getDblArray(), ratio).getXYZ();
		}

		//==============================================================
		//
		/// <summary> Расчет центра и радиуса окружности по 3-м точкам </summary>
		static public bool CalculateCircle2D(XYZ pt1, XYZ pt2, XYZ pt3, out XYZ Center, out double radius)
		{
			// The array set here is replaced by the out argument of the base call.
			double[] _Center = new double[3];
			if (CalculateCircle2D(pt1.getDblArray(), pt2.getDblArray(), pt3.getDblArray(), out _Center, out radius))
			{
				Center = _Center.getXYZ();
				return true;
			}
			else
			{
				// On failure Center is the zero point, not null, so callers must use the returned
				// flag to tell failure from a circle centred at the origin.
				Center = new XYZ();
				return false;
			}
		}

		//==============================================================
		/// <summary> Расчет радиуса окружности, вмещающей переданную кривую points </summary>
		static public double GetRadius(IList<XYZ> points)
		{
			return GetRadius(points.getDblArray());
		}

		//=======================================================
		     
		static public double GetAngleSection(IList<XYZ> points)
		{
			 return GetAngleSection(points.getDblArray());
		
		}
		//=======================================================    
		static public double GetAngleSection(IList<XYZ> points, ref int IndxOut, ref int Side)
		{
			// IndxOut and Side are passed through by reference so the base routine's extra results
			// reach the caller.
			return GetAngleSection(points.getDblArray(), ref IndxOut, ref Side);		
		}
		//--------------------------------------------------------------
		/// <summary> Получить параметр элемента </summary>
		/// <param name="element">Элемент</param>
		/// <param name="parameterName">Имя параметра</param>
		static public double GetParameterDbl(Element element, string parameterName)
		{
			if (element != null)
			{
				ParameterSet parSet = element.Parameters;
				// Parameters are matched by display name, so the first match wins when several
				// share a name, and the match depends on the name's language.
				foreach (Parameter par in parSet)
				{
					if (par.Definition.Name == parameterName)
						return par.AsDouble();
				}
			}
			// Zero is returned both for a missing element and for a missing parameter, so it
			// cannot be told apart from a real zero value.
			return 0;
		}

		//--------------------------------------------------------------
		/// <summary> Получить параметр элемента </summary>
		/// <param name="element">Элемент</param>
		/// <param name="parameterName">Имя параметра</param>
		static public double GetParameterDbl(Element element, BuiltInParameter parameterName)
		{
			if (element != null)
			{
				Parameter param = element.get_Parameter(parameterName);
				if (param != null)
				{
					return param.AsDouble();
				}
			}
			return 0;
		}

		//--------------------------------------------------------------
		/// <summary> Получить параметр элемента </summary>
		/// <param name="element">Элемент</param>
		/// <param name="parameterName">Имя параметра</param>
		static public string GetParameterStr(Element element, string parameterName)
		{
			if (element != null)
			{
					ParameterSet parSet = element.Parameters;
					foreach (Parameter par in parSet)
					{
						if (par.Definition.Name == parameterName)
							return par.AsString();
					}
			}
			// An empty string means either no such parameter or no element; a found parameter can
			// still return null from AsString.
			return "";
		}

		//--------------------------------------------------------------
		/// <summary> Получить параметр элемента </summary>
		/// <param name="element">Элемент</param>
		/// <param name="parameterName">Имя параметра</param>
		static public string GetParameterStr(Element element, BuiltInParameter parameterName)
		{
			if (element != null)
			{
				Parameter param = element.get_Parameter(parameterName);
				if (param != null)
				{
					return param.AsString();
				}
			}
			return "";
		}
		//--------------------------------------------------------------
		/// <summary> Получить параметр элемента </summary>
		/// <param name="element">Элемент</param>
		/// <param name="parameterName">Имя параметра</param>
		static public ElementId GetParameterId(Element element, string parameterName)
		{
			if (element != null)
			{
				ParameterSet parSet = element.Parameters;
				foreach (Parameter par in parSet)
				{
					if (par.Definition.Name == parameterName)
						return par.AsElementId();
				}
			}
			// ElementId(0) is the not-found value here, not ElementId.InvalidElementId.
			return new ElementId(0);
		}

		//--------------------------------------------------------------
		/// <summary> Получить параметр элемента </summary>
		/// <param name="element">Элемент</param>
		/// <param name="parameterName">Имя параметра</param>
		static public ElementId GetParameterId(Element element, BuiltInParameter parameterName)
		{
			if (element != null)
			{
				Parameter param = element.get_Parameter(parameterName);
				if (param != null)
				{
					return param.AsElementId();
				}
			}
			return new ElementId(0);
		}

		//--------------------------------------------------------------
		/// <summary> Установить параметр элемента </summary>
		/// <param name="element">Элемент</param>
		/// <param name="parameterName">Имя параметра</param>
		/// <param name="Value">Значение для установки</param>
		static public bool SetParameter(Element element, string parameterName, double Value)
		{
			if (element != null)
			{
				ParameterSet parSet = element.Parameters;
				foreach (Parameter par in parSet)
				{
					// Read-only parameters are skipped and the search goes on, so a writable
					// parameter with the same name later in the set can still be set.
					if (par.Definition.Name == parameterName && !par.IsReadOnly)
					{
						// The result of Set is ignored; true only means a writable parameter was
						// found, not that the value was accepted.
						par.Set(Value);
						return true;
					}
				}
			}
			return false;
		}

		//--------------------------------------------------------------
		/// <summary> Установить параметр элемента </summary>
		/// <param name="element">Элемент</param>
		/// <param name="parameterName">Имя параметра</param>
		/// <param name="Value">Значение для установки</param>
		static public bool SetParameter(Element element, string parameterName, int Value)
		{
			if (element != null)
			{
				ParameterSet parSet = element.Parameters;
				foreach (Parameter par in parSet)
				{
					if (par.Definition.Name == parameterName && !par.IsReadOnly)
					{
						par.Set(Value);
						return true;
					}
				}
			}
			return false;
		}

		//--------------------------------------------------------------
		/// <summary> Установить параметр элемента </summary>
		/// <param name="element">Элемент</param>
		/// <param name="parameterName">Имя параметра</param>
		/// <param name="Value">Значение для установки</param>
		static public bool SetParameter(Element element, string parameterName, string Value)
		{
			if (element != null)
			{
				ParameterSet parSet = element.Parameters;
				foreach (Parameter par in parSet)
				{
					if (par.Definition.Name == parameterName && !par.IsReadOnly)
					{
						par.Set(Value);
						return true;
					}
				}
			}
			return false;
		}
		//--------------------------------------------------------------
		/// <summary> Установить параметр элемента </summary>
		/// <param name="element">Элемент</param>
		/// <param name="parType">Тип параметра</param>
		/// <param name="mat">Материал для установки</param>
		static private bool SetParameter(Element element, ParameterType parType, Material mat)
		{
			// Private helper: the first parameter of the given type receives the material id
			// whether or not it is read-only, and unlike the other overloads the result of Set is
			// returned; a null element or material throws.
			IEnumerator iterat = element.Parameters.GetEnumerator();
			// The enumerator is reset before it is read, so iteration starts from the first
			// parameter.
			iterat.Reset();
			while (iterat.MoveNext()) {
				Parameter param = iterat.Current as Parameter;
				if (param.Definition.ParameterType == parType) {
					ElementId id = mat.Id;
					return param.Set(id);
				}
			}
			return false;
		}


		//--------------------------------------------------------------
		/// <summary> Установить параметр элемента </summary>
		/// <param name="element">Элемент</param>
		/// <param name="parameterName">Имя параметра</param>
		/// <param name="Value">Значение для установки</param>
		static public bool SetParameter(Element element, BuiltInParameter parameterName, double Value)
		{
			if (element != null)
			{
				Parameter param = element.get_Parameter(parameterName);
				// A built-in parameter the element does not have gives null and the method returns
				// false without throwing.
				if (param != null && !param.IsReadOnly)
				{
					param.Set(Value);
					return true;
				}
			}
			return false;
		}

		//--------------------------------------------------------------
		/// <summary> Установить параметр элемента </summary>
		/// <param name="element">Элемент</param>
		/// <param name="parameterName">Имя параметра</param>
		/// <param name="Value">Значение для установки</param>
		static public bool SetParameter(Element element, BuiltInParameter parameterName, int Value)
		{
			if (element != null)
			{
				Parameter param = element.get_Parameter(parameterName);
				if (param != null && !param.IsReadOnly)
				{

					param.Set(Value);
					return true;
				}
			}
			return false;
		}

		//--------------------------------------------------------------
		/// <summary> Установить параметр элемента </summary>
		/// <param name="element">Элемент</param>
		/// <param name="parameterName">Имя параметра</param>
		/// <param name="Value">Значение для установки</param>
		static public bool SetParameter(Element element, BuiltInParameter parameterName, string Value)
		{
			if (element != null)
			{
				Parameter param = element.get_Parameter(parameterName);
				if (param != null && !param.IsReadOnly)
				{

					param.Set(Value);
					return true;
				}
			}
			return false;
		}
		//--------------------------------------------------------------
		/// <summary> Установить параметр элемента </summary>
		/// <param name="element">Элемент</param>
		/// <param name="parameterName">Имя параметра</param>
		/// <param name="Value">Значение для установки</param>
		static public bool SetParameter(Element element, BuiltInParameter parameterName, ElementId Value)
		{
			if (element != null)
			{
				Parameter param = element.get_Parameter(parameterName);
				if (param != null && !param.IsReadOnly)
				{

					param.Set(Value);
					return true;
				}
			}
			return false;
		}

        /// <summary>
        /// Accepts a family type or a placed instance; for an instance the material is read from
        /// its type's family.
        /// </summary>
        static public Autodesk.Revit.DB.Structure.StructuralMaterialType  GetFamilyMaterial(Element element)
        {
	        FamilySymbol fs = element as FamilySymbol;
	        if (fs == null) {
		        FamilyInstance fi = element as FamilyInstance;
		        if (fi != null)
			        fs = fi.Symbol;
	        }
	        if (fs != null)
	        {
		        // The material kind is stored on the Family as an integer and is cast to the enum.
		        Parameter param = fs.Family.get_Parameter(BuiltInParameter.FAMILY_STRUCT_MATERIAL_TYPE);
		        if (param != null)
			        return (StructuralMaterialType) param.AsInteger();
	        }
	        // Undefined covers other element kinds, a missing parameter and a family with no type.
	        return StructuralMaterialType.Undefined;
        }
        /// <summary>
        /// Non-RebarBarType elements are resolved by id against the document's rebar types; a null
        /// rebarType throws.
        /// </summary>
        static public RebarBarType CastRebarBarType(Element rebarType, Document doc) {
            RebarBarType rbt = rebarType as RebarBarType;
            if (rbt != null)
                return rbt;
            return CastRebarBarType(rebarType.Id, doc);
        }

        static private RebarBarType CastRebarBarType(ElementId rebarType, Document doc) {
            // A linear scan comparing integer ids; null when no bar type has that id.
            foreach (RebarBarType item in doc.RebarBarTypes) {
                if (item.Id.IntegerValue == rebarType.IntegerValue)
                    return item;
            }
            return null;
        }

        static public RebarBarType GetRebarBarType(Rebar rebar, Document doc) {
            // BarType is used first; the type-id parameter is the fallback when it is null.
            if (rebar.BarType != null)
                return rebar.BarType;
            Parameter param = rebar.get_Parameter(BuiltInParameter.SYMBOL_ID_PARAM);
            if (param != null) {
                ElementId id = param.AsElementId();
                if (id != null)
                    return CastRebarBarType(id, doc);
            }
            return null;
        }
        /// <summary>
        /// Element classes are joined with OR, so an element matching any listed type is returned;
        /// each type must be one ElementClassFilter accepts.
        /// </summary>
        static public IList<Element> FilterElements(Document doc, params Type[] types) {
            FilteredElementCollector collector = new FilteredElementCollector(doc);
            IList<ElementFilter> filters = new List<ElementFilter>();
            foreach (Type type in types) {
                filters.Add(new ElementClassFilter(type));
            }
            // The filter list must not be empty, so call with at least one type.
            LogicalOrFilter filter = new LogicalOrFilter(filters);
            return collector.WherePasses(filter).ToElements();
        }

        /// <summary>
        /// The same OR rule applies to categories, and at least one category must be given.
        /// </summary>
        static public IList<Element> FilterElements(Document doc, params BuiltInCategory[] categories) {
            FilteredElementCollector collector = new FilteredElementCollector(doc);
            IList<ElementFilter> filters = new List<ElementFilter>();
            foreach (BuiltInCategory category in categories) {
                filters.Add(new ElementCategoryFilter(category));
            }
            LogicalOrFilter filter = new LogicalOrFilter(filters);
            return collector.WherePasses(filter).ToElements();
        }

        /// <summary>
        /// Two collectors are needed because a collector limited to instances cannot be widened to
        /// types; the result is instances first, then types.
        /// </summary>
        static public IList<Element> GetAllElements(Document doc) {
            FilteredElementCollector collector = new FilteredElementCollector(doc);
            List<Element> elements = new List<Element>((IEnumerable<Element>)collector.WhereElementIsNotElementType().ToElements());
            // A new collector is created because the first one was already narrowed by
            // WhereElementIsNotElementType.
            collector = new FilteredElementCollector(doc);
            List<Element> types = new List<Element>((IEnumerable<Element>)collector.WhereElementIsElementType().ToElements());
            elements.AddRange((IEnumerable<Element>)types);
            return elements;
        }
		//--------------------------------------------------------------
		static public XYZArray XYZArrayConvert(double[] Myarray)
		{
			return Myarray.getXYZArray();
		}

		//--------------------------------------------------------------
		static public double[] XYZArrayConvert(IList<XYZ> Myarray)
		{
			return Myarray.getDblArray();
		}

		//-------------------------------------------------------------
		static public XYZ XYZConvert(double[] _Pnt)
		{
			return _Pnt.getXYZ();
		}

		//-------------------------------------------------------------
		static public double[] XYZConvert(XYZ _Pnt)
		{
			return _Pnt.getDblArray();
		}

		//===========================================================
		/// <summary> Определение типа ориентации </summary>
		//------------------------
		static public int GetTypeLineOrient(XYZ point1, XYZ point2)
		{
			return GetTypeLineOrient(point1.getDblArray(), point2.getDblArray());
		}

		//-------------------------------------------------------------
		static public List<REXxyz> REXxyzArrayConvert(IList<XYZ> Myarray)
		{
			//получение данных
			List<REXxyz> sections = new List<REXxyz>();

			// The output keeps the order and count of the input; an empty list gives an empty
			// list.
			for (int i = 0; i < Myarray.Count; i++)
			{
				REXxyz item = REXxyzConvert(Myarray[i]);
				sections.Add(item);
			}
			return sections;
		}

		static public XYZArray REXxyzArrayConvert(List<REXxyz> Myarray)
		{
			XYZArray shArr = new XYZArray();
			//получение данных
			for (int i = 0; i < Myarray.Count; i++)
			{
				XYZ item = REXxyzConvert(Myarray[i]);
				shArr.Add(item);
			}

			return shArr;
		}

		//-------------------------------------------------------------
		static public REXxyz REXxyzConvert(XYZ _Pnt)
		{
			// Coordinates are copied one for one with no unit or axis change, so the two
			// conversions are exact inverses.
			REXxyz res = new REXxyz();
			res.x = _Pnt.X;
			res.y = _Pnt.Y;
			res.z = _Pnt.Z;
			return res;
		}

		//-------------------------------------------------------------
		static public XYZ REXxyzConvert(REXxyz _Pnt)
		{
			XYZ res = new XYZ(_Pnt.x, _Pnt.y, _Pnt.z);
			return res;
		}
	}
}
