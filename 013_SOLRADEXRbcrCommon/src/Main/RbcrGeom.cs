using System;
using System.Collections.Generic;
using System.Linq;
using SOLRADEX.RbcrCommon.Types;
using System.Collections;

namespace SOLRADEX.RbcrCommon.Main
{
    /// <summary>
    /// třída pro geometrické výpočty
    /// </summary>
    public static class RbcrGeom
    {
        /// <summary>
        /// citlivost operací s body v radech desetinnych cisel
        /// </summary>
        public static double EpsylonPoint = 0.0000000001;
        /// <summary>
        /// citlivost operací s vektory (smeru)
        /// </summary>
        public static double EpsylonVector = 0.000000000001;

        #region Matematicke operace

        /// <summary>
        /// vypocitani uhlu založeneho na znamenku sinu a cosinu
        /// </summary>
        /// <param name="dblCos">cosinus uhlu</param>
        /// <param name="dblSin">sinus uhlu</param>
        /// <returns>hodnota uhlu v radianech</returns>
        public static double GetAngle(double dblCos, double dblSin)
        {
            // vypoctu arccos
            double dblAlfa = RbcrGeom.ArcCos(dblCos);
            // osetruje se situace kdy je sinus cela blizko nuly
            if (dblSin < 0 && Math.Abs(dblSin) > RbcrGeom.EpsylonPoint)
            {
                // sinus zaporny => uhel je v rozsahu od 180 do 360 stupnu	
                dblAlfa = Math.PI * 2 - dblAlfa;
            }
            // Result lies in [0, 2PI). A sine that is negative but no larger in magnitude than
            // EpsylonPoint is treated as zero, so angles just below 0 come back near 0 instead of
            // near 2PI.
            return dblAlfa;
        }

        /// <summary>
        /// vypocitani uhlu založeneho na hodnote cosinu
        /// </summary>
        /// <param name="dblCos">cosinus uhlu</param>
        /// <returns>hodnota uhlu v radianech</returns>
        public static double ArcCos(double dblCos)
        {
            double dblRet;
            //osetreni chyby u hodnot zaokrouhlenych na 1 a mensich jak Epsylon
            if (Math.Round(Math.Abs(dblCos) / EpsylonPoint) * EpsylonPoint == 1)
            {
                // Only the sign decides between 0 and PI here; zero itself cannot reach this
                // branch because its rounded absolute value is 0.
                if (dblCos > 0)
                    dblRet = 0; //vracim 0
                else
                    dblRet = Math.PI; //vracim PI
            }
            else
            {
                // Acos written through atan: atan(-c/sqrt(1-c^2)) + pi/2. Example: c = 0 gives
                // atan(0) + pi/2 = pi/2. Inputs within EpsylonPoint of |1| are caught above
                // because the square root would reach zero there.
                dblRet = Math.Atan(-dblCos / Math.Sqrt(-dblCos * dblCos + 1)) + 2 * Math.Atan(1);
            }

            return dblRet;
        }

        /// <summary>
        /// cosinus uhlu
        /// </summary>
        /// <param name="alpha">uhel v radianech</param>
        /// <returns>cosinus</returns>
        public static double Cosinus(double alpha)
        {
            double multiply = 1 / EpsylonPoint;
            // Truncates toward zero to a grid of EpsylonPoint (1e-10), so cos(PI/2) comes out as
            // exactly 0 rather than about 6e-17. Example: cos = 0.123456789012345 gives
            // 0.1234567890.
            long unit = (long)(multiply * Math.Cos(alpha));
            return unit / multiply;
        }

        /// <summary>
        /// sinus uhlu
        /// </summary>
        /// <param name="alpha">uhel v radianech</param>
        /// <returns>sinus</returns>
        public static double Sinus(double alpha)
        {
            double multiply = 1 / EpsylonPoint;
            // Same truncation to 1e-10 steps as Cosinus; sin(PI) becomes exactly 0. Truncation
            // rather than rounding means negative values move toward zero too.
            long unit = (long)(multiply * Math.Sin(alpha));
            return unit / multiply;
        }

        /// <summary>
        /// prevod radianu na stupne
        /// </summary>
        /// <param name="rad">uhel v radianech</param>
        /// <returns>uhel ve stupnich</returns>
        public static double RadToDeg(double rad)
        {
            return rad / Math.PI * 180;
        }

        /// <summary>
        /// prevod stupnu na radiany
        /// </summary>
        /// <param name="deg">uhel ve stupnich</param>
        /// <returns>uhel v radianech</returns>
        public static double DegToRad(double deg)
        {
            return deg / 180 * Math.PI;
        }
        #endregion Matematicke operace

        #region Vypocty kolem body

        /// <summary>
        /// trasnformace souradnic bodu podle vnitrni mape
        /// </summary>
        public static bool Transform(Queue toDoQueue, RbcrPoint[] source, out RbcrPoint[] result)
        {
            result = null;
            if (null == toDoQueue || null == source)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            if (1 > toDoQueue.Count || 1 > source.Length)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterZero;
                return false;
            }
            RbcrPointArray sourceArr = new RbcrPointArray(source);
            RbcrPointArray resultArr;
            if (!RbcrGeom.Transform(toDoQueue, sourceArr, out resultArr))
                return false;
            result = resultArr.asArrayOfPoints();
            return true;
        }

        /// <summary>
        /// trasnformace souradnic bodu podle vnitrni mape
        /// </summary>
        public static bool Transform(Queue toDoQueue, RbcrPointArray source, out RbcrPointArray result)
        {
            result = null;
            if (null == toDoQueue || null == source)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            if (1 > toDoQueue.Count || 1 > source.Count)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterZero;
                return false;
            }

            // vytvorim si matici a provedu vsechny transformace
            RbcrMatrixUcs matrix = new RbcrMatrixUcs();

            // The queue is emptied here, so the caller's queue cannot be reused. Items are applied
            // in queue order: translation vectors, and axis followed by an angle in radians. Items
            // of any other type are dequeued and skipped.
            while (0 < toDoQueue.Count)
            {
                if (toDoQueue.Peek() is RbcrVector)
                    matrix.AddTranslation((RbcrVector)toDoQueue.Dequeue());
                else if (toDoQueue.Peek() is ERbcrAxis)
                {
                    ERbcrAxis axis = (ERbcrAxis)toDoQueue.Dequeue();
                    // An axis is used only when the next queued item is a number; otherwise the
                    // axis is dropped and that next item is handled on the following pass. Peek
                    // throws when the axis was the last item in the queue.
                    if (toDoQueue.Peek() is Double || toDoQueue.Peek() is int)
                        matrix.AddRotation(axis, Convert.ToDouble(toDoQueue.Dequeue()));
                }
                else
                    //pripadna chyba -> dalsi vec z fronty
                    toDoQueue.Dequeue();
            }

            //trasnformace
            result = new RbcrPointArray();
            for (int i = 0; i < source.Count; i++)
            {
                // Each point is passed through ToGlobal of the accumulated matrix, so the result
                // has the same count and order as the source.
                result.Add(matrix.ToGlobal(source[i]));
            }

            return true; //vse OK
        }

        /// <summary>
        /// pokud je bod na primce vraci bod, v opacnem pripade vraci odpovidajici bod na primce
        /// </summary>
        /// <param name="pt">bod</param>
        /// <param name="line">primka</param>
        /// <returns>projekce</returns>
        public static RbcrPoint ProjectPointOnLine(RbcrPoint pt, RbcrLine line)
        {
            if (null == (Rbcr3DItem)pt || null == line)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return null;
            }
            RbcrPoint result;
            if (!RbcrGeom.ProjectPointOnLine(pt, line, out result))
                return null;
            else
                return result;
        }

        /// <summary>
        /// pokud je bod na primce vraci true, v opacnem pripade vraci odpovidajici bod na primce
        /// </summary>
        /// <param name="pt">bod</param>
        /// <param name="line">primka</param>
        /// <param name="result">projekce</param>
        /// <returns>logicka hodnota (uspech provedeni)</returns>
        public static bool ProjectPointOnLine(RbcrPoint pt, RbcrLine line, out RbcrPoint result)
        {
            result = null;
            if (null == (Rbcr3DItem)pt || null == line)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            RbcrVector unitVector = line.Vector.Unit();
            RbcrVector lineVector0ToPoint = new RbcrVector(line.Point, pt);
            double ratio;
            if (!RbcrVector.dotProduct(lineVector0ToPoint, unitVector, out ratio))
                return false;

            // Foot of the perpendicular: the base point plus the scalar projection of (pt -
            // line.Point) onto the unit direction. Example: base (0,0,0), direction (2,0,0), pt
            // (3,4,0) gives ratio 3 and the result (3,0,0).
            result = line.Point + (ratio * unitVector);
            return true;
        }

        /// <summary>
        /// pokud je bod na primce vraci bod, v opacnem pripade vraci odpovidajici bod na primce ve smeru vektoru
        /// </summary>
        /// <param name="pt">bod</param>
        /// <param name="line">primka</param>
        /// <param name="view">smerovy vektor</param>
        /// <returns>odpovidajici bod ve smeru vektoru</returns>
        public static RbcrPoint ProjectPointOnLine(RbcrPoint pt, RbcrLine line, RbcrVector view)
        {
            if (null == (Rbcr3DItem)pt || null == line || null == (Rbcr3DItem)view)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return null;
            }
            RbcrPoint result;
            if (!RbcrGeom.ProjectPointOnLine(pt, line, view, out result))
                return null;
            else
                return result;
        }

        /// <summary>
        /// pokud je bod na primce vraci true, v opacnem pripade vraci odpovidajici bod na primce ve smeru vektoru
        /// </summary>
        /// <param name="pt">bod</param>
        /// <param name="line">primka</param>
        /// <param name="view">smerovy vektor</param>
        /// <param name="result">odpovidajici bod ve smeru vektoru</param>
        /// <returns>logicka hodnoda (uspech provedeni)</returns>
        public static bool ProjectPointOnLine(RbcrPoint pt, RbcrLine line, RbcrVector view, out RbcrPoint result)
        {
            result = null;
            if (null == (Rbcr3DItem)pt || null == line || null == (Rbcr3DItem)view)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            // Projects along the view direction by intersecting the line with a line through pt in
            // that direction. Fails with ParallelLines when view is parallel to the line.
            return RbcrGeom.Intersection(line, new RbcrLine(pt, view), out result);
        }

        /// <summary>
        ///metoda vraci kruznicovy stred pro 3 body
        /// </summary>
        /// <param name="pt1">bod 1</param>
        /// <param name="pt2">bod 2</param>
        /// <param name="pt3">bod 3</param>
        /// <param name="center">kruz. stred</param>
        /// <returns>logicka hodnota</returns>
        public static bool CircleCenter(RbcrPoint pt1, RbcrPoint pt2, RbcrPoint pt3, out RbcrPoint center)
        {
            center = null;
            if (null == (Rbcr3DItem)pt1 || null == (Rbcr3DItem)pt2 || null == (Rbcr3DItem)pt3)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            RbcrSegment vec1 = new RbcrSegment(pt1, pt2);
            RbcrSegment vec2 = new RbcrSegment(pt2, pt3);
            RbcrPlane plane = new RbcrPlane(pt1, pt2, pt3);
            // Perpendicular bisectors of the two chords lie in the plane of the three points, and
            // the circumcentre is where they meet. With collinear points the bisectors are
            // parallel and the intersection fails.
            RbcrSegment perp1 = new RbcrSegment(vec1.Mid, vec1.Mid + vec1.NormalOnPlane(plane));
            RbcrSegment perp2 = new RbcrSegment(vec2.Mid, vec2.Mid + vec2.NormalOnPlane(plane));
            return (RbcrGeom.Intersection(perp1, perp2, out center));
        }

        /// <summary>
        /// metoda slouzi k vypoctu kruznicoveho stredu
        /// </summary>
        /// <param name="points">pole trech bodu</param>
        /// <param name="center">kruz. stred</param>
        /// <returns>logicka hodnota</returns>
        public static bool CircleCenter(RbcrPointArray points, out RbcrPoint center)
        {
            center = null;
            if (null == points)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }

            if (3 > points.Count)
            {
                RbcrError.Code = ERbcrErrorCode.CanNotCalculate;
                return false;
            }

            // Only the first three points are used; any further points are ignored.
            return CircleCenter(points[0], points[1], points[2], out center);
        }

        /// <summary>
        /// vraci pruisecik 2 entit
        /// </summary>
        /// <param name="vec1">entita 1</param>
        /// <param name="vec2">entita 2</param>
        /// <param name="point">pruisecik</param>
        /// <returns>true - pruisecik existuje, false - nelze nalezt pruisecik </returns>
        public static bool Intersection(RbcrSegment vec1, RbcrSegment vec2, out RbcrPoint point)
        {
            return RbcrGeom.Intersection(vec1.asLine(), vec2.asLine(), out point);
        }

        /// <summary>
        /// vraci pruisecik 2 priemok (XY-metoda, Z = 0.0)
        /// </summary>
        /// <param name="line1">primka 1</param>
        /// <param name="line2">primka 2</param>
        /// <param name="point">pruisecik</param>
        /// <returns>true - pruisecik existuje, false - nelze nalezt pruisecik </returns>
        public static bool Intersection(RbcrLineXY line1, RbcrLineXY line2, out RbcrPoint point)
        {
            point = null;
            if (null == line1 || null == line2)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }

            // Cramer's rule for the lines A x + B y = C form; det is near zero when the normals
            // are parallel. Z of the result is always 0.
            double det = line1.A * line2.B - line2.A * line1.B;
            if (Math.Abs(det) < EpsylonPoint)
            {
                // Lines are parallel.
                RbcrError.Code = ERbcrErrorCode.CanNotCalculate;
                return false;
            }
            double r = (line2.C * line1.B - line1.C * line2.B) / det;
            double s = (line1.C * line2.A - line2.C * line1.A) / det;
            point = new RbcrPoint(r, s, 0.0);
            return true;
        }

        /// <summary>
        /// vraci pruisecik 2 priemok ve 3D prostoru
        /// </summary>
        /// <param name="line1">primka 1</param>
        /// <param name="line2">primka 2</param>
        /// <param name="point">pruisecik</param>
        /// <returns>true - pruisecik existuje, false - nelze nalezt pruisecik </returns>
        public static bool Intersection(RbcrLine line1, RbcrLine line2, out RbcrPoint point)
        {
            point = null;
            bool result;

            if (!RbcrGeom.isParallel(line1, line2, out result))
                return false;

            if (result)
            {
                RbcrError.Code = ERbcrErrorCode.ParallelLines;
                return false;
            }

            RbcrVector normalVector1;

            // The normal of both directions becomes the local Z axis, and line1 direction becomes
            // local X. In that frame both lines should have constant Z.
            if (!RbcrVector.crossProduct(line1.Vector, line2.Vector, out normalVector1))
                return false;

            RbcrVector u1 = new RbcrVector(line1.Vector);
            RbcrVector u2 = normalVector1.crossProduct(u1);
            RbcrMatrixUcs ucs = new RbcrMatrixUcs(line1.Point, u1.Unit(), u2.Unit(), normalVector1.Unit());

            RbcrPoint p11 = ucs.ToLocal(line1.Point);
            RbcrPoint p12 = ucs.ToLocal(line1.Point + line1.Vector);
            RbcrPoint p21 = ucs.ToLocal(line2.Point);
            RbcrPoint p22 = ucs.ToLocal(line2.Point + line2.Vector);

            // Different local Z means the lines are skew and do not meet, so the call fails with
            // CanNotCalculate rather than returning the nearest point.
            if (Math.Abs(p11.Z - p21.Z) > EpsylonPoint)
            {
                RbcrError.Code = ERbcrErrorCode.CanNotCalculate;
                return false;
            }

            if (!RbcrGeom.Intersection(new RbcrLineXY(p11, p12), new RbcrLineXY(p21, p22), out point))
                return false;

            // The 2D intersection is mapped back from the local frame to global coordinates.
            point = ucs.ToGlobal(point);
            return true;
        }

        /// <summary>
        /// metoda slouzi k pozjisteni zda jsou 2 primky rovnobezne
        /// </summary>
        /// <param name="line1">1. primka</param>
        /// <param name="line2">2. primka</param>
        /// <param name="result">true - rovnobezne, false neni-li rovnobezne</param>
        /// <returns>true - uspesne provedeni</returns>
        public static bool isParallel(RbcrLine line1, RbcrLine line2, out bool result)
        {
            result = false;
            if (null == line1 || null == line2)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            else
                return RbcrGeom.isColinear(line1.Vector, line2.Vector, out result);
        }

        /// <summary>
        /// metoda vraci vzdalenost mezi dvema rovnobeznymi priemkami
        /// </summary>
        /// <param name="line1">primka 1</param>
        /// <param name="line2">primka 2</param>
        /// <param name="value">vystup</param>
        /// <returns>true - uspesne provedeni</returns>
        public static bool Dist(RbcrLine line1, RbcrLine line2, out double value)
        {
            value = Double.NegativeInfinity;
            if (null == line1 || null == line2)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            bool parallel;
            bool result = RbcrGeom.isParallel(line1, line2, out parallel);
            if (result)
            {
                if (parallel)
                    return RbcrGeom.Dist2Lines(line1, line2, out value);
                else
                    return RbcrGeom.Dist3Lines(line1, line2, out value);
            }
            else
                return false;                
        }

        private static bool Dist2Lines(RbcrLine line1, RbcrLine line2, out double value)
        {
            value = Double.NegativeInfinity;
            RbcrPlane plane = new RbcrPlane(line1.Point, line1.Vector);
            RbcrVector vec = new RbcrVector(line1.Point, line2.Point);
            // Removes the component along line1 direction: n x (v x n) equals v minus its
            // along-normal part, when the normal has unit length.
            if (!RbcrGeom.ProjectVectorToPlane(vec, plane, out vec))
                return false;
            value = vec.Len;
            return true;
        }

        private static bool Dist3Lines(RbcrLine line1, RbcrLine line2, out double value)
        {
            value = Double.NegativeInfinity;
            RbcrVector crVec = RbcrVector.crossProduct(line1.Vector, line2.Vector);
            if (crVec.Len < EpsylonPoint)
            {
                RbcrError.Code = ERbcrErrorCode.ParallelLines;
                return false;
            }
            RbcrVector vec = new RbcrVector(line1.Point, line2.Point);
            if (!RbcrVector.dotProduct(crVec, vec, out value))
                return false;
            // Scalar triple product divided by |d1 x d2| gives the shortest distance between skew
            // lines. Its sign depends on the vector order.
            value = value / crVec.Len;
            return true;
        }

        /// <summary>
        /// metoda vraci pruisecik primky s rovinou
        /// </summary>
        /// <param name="line">primka</param>
        /// <param name="plane">rovina</param>
        /// <param name="point">pruisecik</param>
        /// <returns>true - pruisecik existuje, false - nelze nalezt pruisecik </returns>
        public static bool Intersection(RbcrLine line, RbcrPlane plane, out RbcrPoint point)
        {
            point = null;
            double tmpNorVecDotLineVec;
            if (!RbcrVector.dotProduct(line.Vector, plane.Normal, out tmpNorVecDotLineVec))
                return false;
            // A direction nearly perpendicular to the normal means the line is parallel to the
            // plane, and no single intersection exists.
            if (Math.Abs(tmpNorVecDotLineVec) < EpsylonPoint)
            {
                RbcrError.Code = ERbcrErrorCode.ParallelLineAndPlane;
                return false;
            }
            // Evaluates the plane equation at line.Point. The parameter t then equals (n.P +
            // D)/(n.d), and the point is P - t d.
            double tmpNorVecDotPlanePoint = plane.A * line.Point.X + plane.B * line.Point.Y + plane.C * line.Point.Z + plane.D;
            double t = tmpNorVecDotPlanePoint / tmpNorVecDotLineVec;
            point = line.Point - t * line.Vector;
            return true;
        }

        /// <summary>
        /// metoda vraci vektor s jeho pritomnou roviny
        /// </summary>
        /// <param name="vector">vektor ve 3D</param>
        /// <param name="plane">rovina</param>
        /// <param name="projection">vystupni vektor (projekce)</param>
        /// <returns>logicka hodnota</returns>
        public static bool ProjectVectorToPlane(RbcrVector vector, RbcrPlane plane, out RbcrVector projection)
        {
            projection = null;

            if (null == (Rbcr3DItem)vector || null == plane)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }

            RbcrVector aux;
            if(!RbcrVector.crossProduct(vector, plane.Normal, out aux))
                return false;
            
            return RbcrVector.crossProduct(plane.Normal, aux, out projection);
        }

        /// <summary>
        ///  metda vraci minimalni uhel mezi 2 vektory
        /// </summary>
        /// <param name="u">vektor 1</param>
        /// <param name="v">vektor 2</param>
        /// <param name="result">uhel v rad.</param>
        public static bool Angle(RbcrVector u, RbcrVector v, out double result)
        {
            result = Double.NegativeInfinity;
            if (null == (Rbcr3DItem)u || null == (Rbcr3DItem)v)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            if (u.Len < EpsylonPoint || v.Len < EpsylonPoint)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterZero;
                return false;
            }
            double dot;
            if (!RbcrVector.dotProduct(u, v, out dot))
                return false;
            double cos = dot / (u.Len * v.Len);
            // A cosine within EpsylonPoint of +/-1 maps directly to 0 or PI. This avoids the zero
            // square root in the atan form of acos below.
            if (Math.Abs(cos - 1) < EpsylonPoint)
                result = 0;
            else if (Math.Abs(cos + 1) < EpsylonPoint)
                result = Math.PI;
            else
                result = Math.Atan(-cos / Math.Sqrt(1 - cos * cos)) + 2 * Math.Atan(1);

            // Snaps results near a right angle or near PI to the exact values, so that later
            // equality tests hit them.
            if (Math.Abs(result - (Math.PI/2)) < EpsylonPoint)
                result = Math.PI/2;
            else if (Math.Abs(result - Math.PI) < EpsylonPoint)
                result = Math.PI;
            return true;
        }

        /// <summary>
        /// metda vraci uhel v rovine mezi 2 vektory
        /// </summary>
        /// <param name="u">vektor 1</param>
        /// <param name="v">vektor 2</param>
        /// <param name="plane">rovina</param>
        /// <param name="result">uhel v rad.</param>
        public static bool AngleDirectional(RbcrVector u, RbcrVector v, RbcrPlane plane, out double result)
        {
            result = Double.NegativeInfinity;
            if (null == (Rbcr3DItem)u || null == (Rbcr3DItem)v || null == plane)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }

            u = u.ProjectToPlane(plane);
            v = v.ProjectToPlane(plane);
            if (!Angle(u, v, out result))
                return false;

            //pokud je vektor v0 v zapornem oboru vektoru vp = rodic(v0), pak vypocteny uhel ca se zmeni na 2PI - ca
	        RbcrVector ca;
            if (!RbcrVector.crossProduct(u, v, out ca))
                return false;
	        double res;
            if (!RbcrVector.dotProduct(ca, plane.Normal, out res))
                return false;
	        // Angle gives only 0..PI. When u x v points against the plane normal, the rotation
	        // from u to v is clockwise seen from the normal, so the result becomes 2PI - angle, in
	        // the range 0..2PI.
	        if (res < 0)
	        {
		        result = Math.PI * 2 - result;
	        }
            return true;
        }

        /// <summary>
        /// metoda slouzi k zjisteni kolinearity 2 vektoru
        /// </summary>
        /// <param name="vector1">vektor 1</param>
        /// <param name="vector2">vektor 2</param>
        /// <param name="result">true - kolinearni, false nejsou-li kolinearni</param>
        public static bool isColinear(RbcrVector vector1, RbcrVector vector2, out bool result)
        {
            result = false;
            if (null == (Rbcr3DItem)vector1 || null == (Rbcr3DItem)vector2)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            if (vector1 == RbcrVector.Zero || vector2 == RbcrVector.Zero)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterZero;
                return false;
            }
            double lambda;
            // The ratio is taken from the first component of vector2 that is not near zero.
            // Vector2 is nonzero here, so Z is the fallback, and the full vectors are then
            // compared for equality using the vector's own tolerance.
            if (Math.Abs(vector2.X) > EpsylonPoint)
                lambda = vector1.X / vector2.X;
            else if (Math.Abs(vector2.Y) > EpsylonPoint)
                lambda = vector1.Y / vector2.Y;
            else
                lambda = vector1.Z / vector2.Z;
            result = vector1 == (lambda * vector2);
            return true;
        }

        /// <summary>
        /// metoda slouzi k zjisteni komplanarity 3 vektoru
        /// </summary>
        /// <param name="vector1">vektor 1</param>
        /// <param name="vector2">vektor 2</param>
        /// <param name="vector3">vektor 3</param>
        /// <param name="result">true - komplanarni, false nejsou-li komplanarni</param>
        public static bool isCoplanar(RbcrVector vector1, RbcrVector vector2, RbcrVector vector3, out bool result)
        {
            result = false;
            if (null == (Rbcr3DItem)vector1 || null == (Rbcr3DItem)vector2 || null == (Rbcr3DItem)vector3)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            if (vector1 == RbcrVector.Zero || vector2 == RbcrVector.Zero || vector3 == RbcrVector.Zero)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterZero;
                return false;
            }
            // Determinant of the three vectors as rows, i.e. the scalar triple product. Zero
            // within EpsylonPoint means coplanar. The threshold is absolute, so long vectors need
            // a much smaller relative tilt to fail.
            double determinant = vector1.X * vector2.Y * vector3.Z;
            determinant += vector1.Y * vector2.Z * vector3.X;
            determinant += vector1.Z * vector2.X * vector3.Y;
            determinant -= vector1.Z * vector2.Y * vector3.X;
            determinant -= vector1.X * vector2.Z * vector3.Y;
            determinant -= vector1.Y * vector2.X * vector3.Z;

            result = Math.Abs(determinant) < EpsylonPoint;
            return true;
        }

        #endregion Vypocty kolem body
    }
}
