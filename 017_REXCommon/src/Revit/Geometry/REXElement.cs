/*
 * Wraps one Revit element and derives from its geometry a local frame, bounding boxes and flat
 * cross-section outlines. GetGeomElement splits a GeometryElement into curves and solid face sets
 * and classifies the curve kind. The CreateTransform helpers build a frame from those curves or
 * faces, the GetBox overloads box the points (optionally in that frame), and the GetSectionList
 * helpers cut faces into top, bottom and side outlines. GetSectionForListArray chains curve pieces
 * into closed loops, and the nested ShapeAnalize merges outlines from several solids into one
 * outer loop with holes. CreateGeomSection stores an analysed outline in one of four section
 * slots, and Dispose releases those slots and the element.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using REX.Common;
using REX.Common.Revit;
using REX.Common.Geometry;

namespace REX.Common.Revit.Geometry
{
    using Math = System.Math;
    /// <summary>
    /// Keeps the analysed element with its frame, end points and four section slots. The protected
    /// helpers take faces, curves and frames as arguments and return new arrays, so a derived class
    /// chooses which of them to call and stores the results through the fields and setters.
    /// </summary>
    public class REXElement : IDisposable
    {
        /// <summary>
        /// Tolerance for unit-vector alignment tests of the form Abs(Abs(dot) - 1) &lt; m_Eps, used
        /// for cylinder axes and face normals.
        /// </summary>
        protected const double m_Eps = 0.00001;
        /// <summary>
        /// Tolerance for coordinate and length comparisons, such as matching a face's Z to a box
        /// level, grouping points with equal Y or comparing curve lengths.
        /// </summary>
        protected const double m_Epsilon = 0.0001;
        /// <summary>
        /// Only CreateGeomSection writes these slots, picking one by REXSectionTypeCut; each stays
        /// null until an analysis for its cut succeeds.
        /// </summary>
        protected ParamSection m_sectionTop;
        protected ParamSection m_sectionBase;
        protected ParamSection m_sectionLong;
        protected ParamSection m_sectionWidth;
        /// <summary>
        /// Analysis mode handed to REXSectionGeometry.Analyse; the constructor sets ONLY_LINE and
        /// no method of this class changes it.
        /// </summary>
        protected REXAnalizeType m_anlizeType;
        protected REXElementType m_typeElement;
        protected REXCurveType m_typeCurveObj;
        protected Element m_familyInst;
        /// <summary>
        /// Starts null and no method of this class assigns it, so rvtBox returns null unless a
        /// derived class sets it.
        /// </summary>
        protected XYZArray m_Box;
        protected XYZ m_EndPoint;
        protected XYZ m_StartPoint;
        protected TransformRvt m_transform;
        /// <summary>
        /// Starts null; no method of this class assigns it.
        /// </summary>
        protected List<PatternFace> m_faces;
        protected ExternalCommandData m_CommandData;
        public TransformRvt rvtTransform { get { return m_transform; } }
        public XYZArray rvtBox { get { return m_Box; } }
        public XYZ rvtEndPoint { get { return m_EndPoint; } set { m_EndPoint = value; } }
        public XYZ rvtStartPoint { get { return m_StartPoint; } set { m_StartPoint = value; } }
        /// <summary>
        /// Builds a fresh TransformDbl on every read, copying the four vectors of m_transform as
        /// double arrays, so editing the result never changes the stored frame.
        /// </summary>
        public TransformDbl dblTransform 
        {
            get 
            {
                TransformDbl trf = new TransformDbl();
                trf.BasisX = m_transform.BasisX.XYZConvert();
                trf.BasisY = m_transform.BasisY.XYZConvert();
                trf.BasisZ = m_transform.BasisZ.XYZConvert();
                trf.Origin = m_transform.Origin.XYZConvert();
                return trf; 
            } 
        }
        /// <summary>
        /// Each of these converts the stored XYZ data to double arrays on every read; nothing is
        /// cached.
        /// </summary>
        public double[] dblBox { get { return m_Box.XYZArrayConvert(); } }
        public double[] dblEndPoint { get { return m_EndPoint.XYZConvert(); } }
        public double[] dblStartPoint { get { return m_StartPoint.XYZConvert(); } }
        public Element familyInst { get { return m_familyInst; } }
        public REXElementType typeElement { get { return m_typeElement; } }
        public REXCurveType typeCurveObj { get { return m_typeCurveObj; } }
        public ParamSection sectionTop { get { return m_sectionTop; } }
        public ParamSection sectionBase { get { return m_sectionBase; } }
        public ParamSection sectionLong { get { return m_sectionLong; } }
        public ParamSection sectionWidth { get { return m_sectionWidth; } }
        public List<PatternFace> faces { get { return m_faces; } }

        /// <summary>
        /// Only records the element and the command data. Geometry and sections stay empty until
        /// analysis methods or the setters fill them.
        /// </summary>
        public REXElement(Element familyInst, ExternalCommandData CommandData)
        {
            this.m_typeCurveObj = REXCurveType.NULL;
            this.m_typeElement = REXElementType.NULL;
            this.m_anlizeType = REXAnalizeType.ONLY_LINE;
            this.m_Box = null;
            this.m_EndPoint = new XYZ();
            this.m_StartPoint = new XYZ();
            this.m_transform = new TransformRvt(); // filled in place by the analysis (CreateTransform)
            this.m_familyInst = familyInst;
            this.m_sectionTop = null;
            this.m_sectionBase = null;
            this.m_sectionLong = null;
            this.m_sectionTop = null;
            this.m_sectionWidth = null;
            this.m_faces = null;
            this.m_CommandData = CommandData;
        }

        /// <summary>
        /// Runs the basic constructor first, then analyses points as the section for sectionCut.
        /// The success flag is dropped, so a failed analysis only shows as a null slot.
        /// </summary>
        public REXElement(Element familyInstance, XYZArray points, REXSectionTypeCut sectionCut, ExternalCommandData CommandData)
            : this(familyInstance, CommandData)
        {
            CreateGeomSection(points, sectionCut);
        }

        /// <summary>
        /// Straight-line distance between the two stored end points. The setter discards its value,
        /// so Length always follows rvtStartPoint and rvtEndPoint.
        /// </summary>
        public virtual double Length
        {
            get { return m_StartPoint.GetLength(m_EndPoint); }
            set { return; }
        }

        /// <summary>
        /// These write-only setters store the given reference itself, so later changes to that
        /// object are seen through the matching getters.
        /// </summary>
        public TransformRvt Set_Transform { set { m_transform = value; } }

        public XYZ Set_StartPoint { set { m_StartPoint = value; } }

        public XYZ Set_EndPoint { set { m_EndPoint = value; } }
        
        /// <summary>
        /// Converts the points and runs REXSectionGeometry.Analyse with the current mode. On
        /// success it wraps the parameters in a ParamSection whose transformSect is a plan rotation
        /// by the section angle. The chosen slot is overwritten either way: a failure sets it to
        /// null, so an older result for that cut cannot survive. A cut value outside the four cases
        /// leaves every slot untouched but still returns the analysis result.
        /// </summary>
        protected bool CreateGeomSection(XYZArray points, REXSectionTypeCut sectionCut)
        {
            REXSectionGeometry SectGetTyp = new REXSectionGeometry();
            if (SectGetTyp.Analyse(points.REXxyzArrayConvert(), this.m_anlizeType))
            {
                ParamSection sect = new ParamSection(SectGetTyp.Params);
                // GetTransformSect rotates the three unit axes by the section angle and leaves the
                // origin at the TransformRvt default.
                sect.transformSect = GetTransformSect(sect.angle);
                switch (sectionCut)
                {
                    case REXSectionTypeCut.BASE: m_sectionBase = sect; break;
                    case REXSectionTypeCut.TOP: m_sectionTop = sect; break;
                    case REXSectionTypeCut.ALONG: m_sectionLong = sect; break;
                    case REXSectionTypeCut.WIDTH: m_sectionWidth = sect; break;
                }
                return true;
            }
            else
            {
                switch (sectionCut)
                {
                    case REXSectionTypeCut.BASE: m_sectionBase = null; break;
                    case REXSectionTypeCut.TOP: m_sectionTop = null; break;
                    case REXSectionTypeCut.ALONG: m_sectionLong = null; break;
                    case REXSectionTypeCut.WIDTH: m_sectionWidth = null; break;
                }
                return false;
            }
        }
        
        #region Protected Function

        /// <summary>
        /// Shortcut for callers that need only the curves, faces and curve kind; the frame and the
        /// local-coordinate flag are computed and then dropped.
        /// </summary>
        protected REXCurveType GetGeomElement(GeometryElement geoElement, List<Curve> curves, List<Face[]> faces, bool analyzeInstance)
        {
            bool localCoord = false;
            TransformRvt transform = null;
            return GetGeomElement(geoElement, curves, faces, ref transform, ref localCoord, analyzeInstance);
        }

        /// <summary>
        /// Sorts each object of geoElement into curves or face sets, appending both to the caller's
        /// lists, and reports the curve kind. The first arc fixes IS_ARC, a line sets IS_LINE only
        /// until an arc is found, and any other curve forces NULL for good. For example, Line then
        /// Arc gives IS_ARC, Arc then Line gives IS_ARC, and Arc then a spline gives NULL. More
        /// than 50 curves yields IS_OTHER, and a NULL kind with any faces also becomes IS_OTHER.
        /// With no curves and no faces the result is NULL.
        /// </summary>
        protected REXCurveType GetGeomElement(GeometryElement geoElement, List<Curve> curves, List<Face[]> faces, ref TransformRvt transform, ref bool localCoord, bool analyzeInstance)
        {
            // Reset first, so a true value left over from the caller cannot leak into this result.
            localCoord = false;
            bool findTypeCurve = false;
            Transform trf = null;

            REXCurveType type = REXCurveType.NULL;

            // Each object is tested against every kind in turn; only the branch that matches its
            // runtime type does any work.
            foreach (GeometryObject geomObj in geoElement.Objects)
            {
                #region Arc
                Arc arc = geomObj as Arc;
                if (arc != null)
                {
                    curves.Add(arc as Curve);
                    if (!findTypeCurve)
                    {
                        type = REXCurveType.IS_ARC;
                        findTypeCurve = true;
                    }
                }
                #endregion
                #region Line
                Line line = geomObj as Line;
                if (line != null)
                {
                    curves.Add(line as Curve);
                    // findTypeCurve is not set here, so a later arc can still turn the kind into
                    // IS_ARC.
                    if (!findTypeCurve)
                    {
                        type = REXCurveType.IS_LINE;
                    }
                }
                #endregion
                #region Curve
                // Arc and Line objects also match Curve, so the extra checks keep them from being
                // added twice. Any other curve kind makes the type NULL, even if an arc was seen
                // earlier.
                Curve crve = geomObj as Curve;
                if (crve != null && arc == null && line == null)
                {
                    curves.Add(crve as Curve);

                    type = REXCurveType.NULL;
                    findTypeCurve = true;
                }
                #endregion
                #region .Solid
                Solid solid = geomObj as Solid;
                if (solid != null)
                {
                    // Only solids with non-zero volume and with both faces and edges are kept;
                    // empty solids add no face set.
                    if (0 != solid.Volume && solid.Faces.Size != 0 && solid.Edges.Size != 0)
                    {
                        FaceArray fArr = solid.Faces;
                        // The faces are copied out of the FaceArray so that each solid is kept as
                        // one plain array.
                        Face[] fVec = new Face[fArr.Size];
                        for (int i = 0; i < fArr.Size; i++)
                        {
                            fVec[i] = fArr[i];
                        }
                        if (fVec.Length != 0)
                        {
                            faces.Add(fVec);
                        }
                    }
                }
                #endregion
                #region .GeometryInstance
                GeometryInstance geomInst = geomObj as GeometryInstance;
                if (geomInst != null)
                {
                    // Nested family geometry is read only when analyzeInstance is set. Its solids
                    // come from SymbolGeometry, so their faces are in the symbol's own
                    // coordinates. localCoord is set to true so that later steps skip mapping them
                    // into the frame.
                    if (analyzeInstance)
                    {
                        foreach (GeometryObject geomObject in geomInst.SymbolGeometry.Objects)
                        {
                            solid = geomObject as Solid;
                            if (solid != null)
                            {
                                if (0 != solid.Volume && solid.Faces.Size != 0 && solid.Edges.Size != 0)
                                {
                                    FaceArray fArr = solid.Faces;
                                    Face[] fVec = new Face[fArr.Size];
                                    for (int i = 0; i < fArr.Size; i++)
                                    {
                                        fVec[i] = fArr[i];
                                    }
                                    if (fVec.Length != 0)
                                    {
                                        faces.Add(fVec);
                                        localCoord = true;
                                    }
                                }
                            }
                        }

                        // Taken for every instance met, even one without usable solids, so with
                        // several instances the transform of the last one is returned.
                        trf = geomInst.Transform;
                    }
                }
                #endregion
            }

            // A null trf, when no instance was read, becomes a new TransformRvt with default
            // members rather than null.
            transform = ConvertTransformRvt(trf);

            // Above 50 curves the element is treated as general geometry, whatever curve kind was
            // found.
            if (curves.Count > 50)
            {
                type = REXCurveType.IS_OTHER;
            }

            if (type == REXCurveType.NULL && faces.Count != 0)
            {
                return REXCurveType.IS_OTHER;
            }
            return type;
        }

        /// <summary>
        /// Boxes all triangulation vertices of all faces in the coordinates the faces already have.
        /// AddPt only skips repeats of the last or first point, which does not change the box.
        /// </summary>
        protected XYZArray GetBox(List<Face[]> faces)
        {
            XYZArray output = new XYZArray();
            foreach (Face[] fArray in faces)
            {
                for (int i = 0; i < fArray.Length; i++)
                {
                    XYZArray pts = GetArrayFromFace(fArray[i]);
                    foreach (XYZ pt in pts)
                    {
                        AddPt(pt, output);
                    }
                }
            }
            return output.GetBoundaryBox();
        }
        
        /// <summary>
        /// Uses only the two end points of each curve, so the bulge of an arc between them does not
        /// widen the box.
        /// </summary>
        protected XYZArray GetBox(List<Curve> curve)
        {
            XYZArray output = new XYZArray();
            foreach (Curve cur in curve)
            {
                AddPt(cur.get_EndPoint(0), output);
                AddPt(cur.get_EndPoint(1), output);
            }
            return output.GetBoundaryBox();
        }

        /// <summary>
        /// Boxes the corners of each outline's own box, giving the box that encloses every outline.
        /// </summary>
        protected XYZArray GetBox(List<XYZArray> section)
        {
            XYZArray loc = new XYZArray();
            for (int i = 0; i < section.Count; i++)
            {
                XYZArray temp = section[i].GetBoundaryBox();
                AddPt(temp.get_Item(0), loc);
                AddPt(temp.get_Item(1), loc);
            }
            XYZArray result = loc.GetBoundaryBox();
            return result;
        }

        /// <summary>
        /// Same as the face version, but every vertex is mapped into the local frame of transform
        /// first, so the box is aligned with that frame's axes instead of the model axes.
        /// </summary>
        protected XYZArray GetBox(List<Face[]> faces, TransformRvt transform) 
        {
            XYZArray output = new XYZArray();
            foreach (Face[] fArray in faces)
            {
                for (int i = 0; i < fArray.Length; i++)
                {
                    XYZArray pts = GetArrayFromFace(fArray[i]);
                    foreach (XYZ pt in pts)
                    {
                        AddPt(pt.TransformSinglePt2Local(transform), output);
                    }
                }
            }
            return output.GetBoundaryBox();
        }

        /// <summary>
        /// Curve end points are mapped into the local frame before boxing; as in the model-space
        /// version, arc bulges are not included.
        /// </summary>
        protected XYZArray GetBox(List<Curve> curve, TransformRvt transform)
        {
            XYZArray output = new XYZArray();
            foreach (Curve cur in curve)
            {
                AddPt(cur.get_EndPoint(0).TransformSinglePt2Local(transform), output);
                AddPt(cur.get_EndPoint(1).TransformSinglePt2Local(transform), output);
            }
            return output.GetBoundaryBox();
        }

        /// <summary>
        /// Only the two corners of each outline's own box are mapped into the frame and boxed, not
        /// every outline vertex.
        /// </summary>
        protected XYZArray GetBox(List<XYZArray> section, TransformRvt transform)
        {
            XYZArray loc = new XYZArray();
            for (int i = 0; i < section.Count; i++)
            {
                XYZArray temp = section[i].GetBoundaryBox();
                AddPt(temp.get_Item(0).TransformSinglePt2Local(transform), loc);
                AddPt(temp.get_Item(1).TransformSinglePt2Local(transform), loc);
            }
            XYZArray result = loc.GetBoundaryBox();
            return result;
        }

        /// <summary>
        /// Width of the outline as the X extent of its box. Abs makes the corner order irrelevant,
        /// and an empty box gives 0; an outline spanning X from 1 to 4 gives 3.
        /// </summary>
        protected double GetRect_B(XYZArray section)
        {
            XYZArray loc = section.GetBoundaryBox();
            if (loc.Size != 0)
            {
                XYZ minLoc = loc.get_Item(0);
                XYZ maxLoc = loc.get_Item(1);
                return Math.Abs(minLoc.X - maxLoc.X);
            }
            return 0;
        }

        /// <summary>
        /// Height of the outline as the Y extent of its box, handled the same way as GetRect_B.
        /// </summary>
        protected double GetRect_H(XYZArray section)
        {
            XYZArray loc = section.GetBoundaryBox();
            if (loc.Size != 0)
            {
                XYZ minLoc = loc.get_Item(0);
                XYZ maxLoc = loc.get_Item(1);
                return Math.Abs(minLoc.Y - maxLoc.Y);
            }
            return 0;
        }

        /// <summary>
        /// Turns a two-corner box into a closed rectangle at Z = 0, walking corner 0, (X0, Y1),
        /// corner 1, (X1, Y0) and back to the start. Corners (0,0) and (2,1) give (0,0), (0,1),
        /// (2,1), (2,0), (0,0).
        /// </summary>
        protected virtual XYZArray GetSectionForBox(XYZArray boxLoc) 
        {
            XYZArray result = new XYZArray();
            XYZ lowerLeft = boxLoc.get_Item(0);
            XYZ upperLeft = boxLoc.get_Item(1);

            XYZ point1 = new XYZ(lowerLeft.X, lowerLeft.Y, 0.0);
            XYZ point2 = new XYZ(lowerLeft.X, upperLeft.Y, 0.0);
            XYZ point3 = new XYZ(upperLeft.X, upperLeft.Y, 0.0);
            XYZ point4 = new XYZ(upperLeft.X, lowerLeft.Y, 0.0);
            AddPt(point1, result);
            AddPt(point2, result);
            AddPt(point3, result);
            AddPt(point4, result);
            // The closing point equals the first one, which AddPt would refuse with checking on,
            // so the check is turned off here.
            AddPt(point1, result, false);
            return result;
        }

        /// <summary>
        /// Takes the first curve loop of the sketch profile and expresses its chained points in a
        /// frame built from the plane. When the plane's Y axis points downward, the frame is first
        /// passed through RotateTransformAixsX; it is then always passed through
        /// RotateTransformAixsY. A null profile or one with no loops gives an empty array, and a
        /// null plane leaves the default frame.
        /// </summary>
        protected virtual XYZArray GetSectionForSketch(Sketch profile, Plane plane)
        {
            CurveArray curve = null;
            TransformRvt transform = new TransformRvt();
            if (profile != null)
            {
                // Only the first loop of the profile is used.
                curve = profile.Profile.Size > 0 ? profile.Profile[0] : null;
            }
            if (plane != null)
            {
                transform.BasisX = plane.XVec;
                transform.BasisY = plane.YVec;
                transform.BasisZ = plane.Normal;
                transform.Origin = plane.Origin;
               if (plane.YVec.Z < 0)
                {
                    transform = RotateTransformAixsX(transform);
                }
               transform = RotateTransformAixsY(transform);
            }
            if (curve != null)
            {
                XYZArray section = GetSectionForCurveArray(curve);
                // The chained model points are expressed in the turned plane frame.
                return section.TransformManyPt2Local(transform);
            }
            return new XYZArray();
        }

        /// <summary>
        /// Chains the profile's curves into loops; profile itself is read without a null check.
        /// </summary>
        protected virtual XYZArray GetSectionForProfile(Autodesk.Revit.DB.Profile profile)
        {
            CurveArray curveA = profile.Curves;
            if (curveA != null)
            {
                return GetSectionForCurveArray(curveA);
            }
            return new XYZArray();
        }

        /// <summary>
        /// Tessellates every curve into a polyline and hands the list to GetSectionForListArray,
        /// which joins the polylines end to end.
        /// </summary>
        protected virtual XYZArray GetSectionForCurveArray(CurveArray curves)
        {
            XYZArray pt;
            List<XYZArray> loc = new List<XYZArray>();
            for (int iNumerator = 0; iNumerator < curves.Size; iNumerator++)
            {
                pt = new XYZArray(curves[iNumerator].Tessellate() as IEnumerable<XYZ>);
                loc.Add(pt);
            }
            return GetSectionForListArray(loc);
        }

        /// <summary>
        /// Joins polylines that share end points into closed loops and returns all closed loops one
        /// after another in a single array. Chains that never close are dropped. The input list is
        /// consumed, because each used or dropped piece is removed from listArray. A single piece
        /// can never be matched, so it gives an empty result. Example: pieces (0,0)-(1,0),
        /// (1,1)-(1,0), (0,1)-(1,1) and (0,0)-(0,1) grow the chain to (0,0),(1,0),(1,1),(0,1), and
        /// the last piece then closes it back at (0,0).
        /// </summary>
        protected virtual XYZArray GetSectionForListArray(List<XYZArray> listArray)
        {
            int i = -1;
            XYZArray loc = null;
            XYZArray locMain = new XYZArray();
            XYZArray locOutput = new XYZArray();
            if (listArray.Count > 0)
            {
                loc = listArray[0];
                if (loc != null)
                {
                    for (int j = 0; j < loc.Size; j++) 
                    { 
                        AddPt(loc.get_Item(j), locMain); 
                    }
                    listArray.RemoveAt(0);
                }
                // i is the scan position in the remaining pieces. It is set to -1 after every
                // successful join, so the next pass restarts the scan at 0.
                if (locMain.Size != 0 && listArray.Count >= 1)
                {
                    do
                    {
                        i++;
                        loc = listArray[i];
                        if (loc != null)
                        {
                            XYZ pt1f = loc.get_Item(0);
                            XYZ pt1l = loc.get_Item(loc.Size - 1);
                            XYZ pt2f = locMain.get_Item(0);
                            XYZ pt2l = locMain.get_Item(locMain.Size - 1);

                            // The candidate touches both ends of the chain, so it closes the loop.
                            // Its points are appended in whichever direction ends at the chain's
                            // first point, with checking off so that the closing point is kept.
                            if ((pt2l.CheckTheSamePoint(pt1l) && pt2f.CheckTheSamePoint(pt1f)) ||
                                (pt2l.CheckTheSamePoint(pt1f) && pt2f.CheckTheSamePoint(pt1l))) 
                            {
                                bool reverse = pt2l.CheckTheSamePoint(pt1l) && pt2f.CheckTheSamePoint(pt1f);
                                for (int j = 1; j < loc.Size; j++) 
                                {
                                    XYZ pt1 = loc.get_Item(reverse ? loc.Size - 1 - j : j);
                                    AddPt(pt1, locMain, false);
                                }
                                // The finished loop is copied to the output. If pieces remain, a
                                // new chain starts from the next piece.
                                listArray.RemoveAt(i);
                                i = 0;
                                for (int j = 0; j < locMain.Size; j++)
                                {
                                    AddPt(locMain.get_Item(j), locOutput, false);
                                }
                                if (listArray.Count == 0)
                                {
                                    break; 
                                }
                                locMain = new XYZArray();
                                loc = listArray[0];
                                for (int j = 0; j < loc.Size; j++) 
                                {
                                    XYZ pt1 = loc.get_Item(j);
                                    AddPt(pt1, locMain);
                                }
                                listArray.RemoveAt(0);
                                i = -1;
                            }
                            else if (pt2l.CheckTheSamePoint(pt1f)) 
                            {
                                // The candidate starts at the chain end, so it is appended
                                // forward, skipping its first point, which is already present.
                                for (int j = 1; j < loc.Size; j++)
                                {
                                    XYZ pt1 = loc.get_Item(j);
                                    AddPt(pt1, locMain);
                                }
                                listArray.RemoveAt(i);
                                i = -1;
                            }
                            else if (pt2l.CheckTheSamePoint(pt1l))
                            {
                                // The candidate ends at the chain end, so it is appended backwards
                                // from its second-to-last point.
                                for (int j = loc.Size - 2; j >= 0; j--)
                                {
                                    XYZ pt1 = loc.get_Item(j);
                                    AddPt(pt1, locMain);
                                }
                                listArray.RemoveAt(i);
                                i = -1;
                            }
                        }
                        // A full scan found no piece touching the chain, so the open chain is
                        // discarded and a new one starts from the first remaining piece.
                        if (i == listArray.Count - 1 && listArray.Count != 0)
                        {
                            locMain.Clear();
                            loc = listArray[0];
                            for (int j = 0; j < loc.Size; j++) 
                            {
                                XYZ pt1 = loc.get_Item(j);
                                AddPt(pt1, locMain);
                            }
                            listArray.RemoveAt(0);
                            i = -1;
                        }
                    } while (listArray.Count > 0);
                }
            }
            return locOutput;
        }

        /// <summary>
        /// Looks for the six planar faces of a box-shaped solid, one per axis at each box corner,
        /// and wraps each face it finds with its face type. Returns null when boxLoc does not hold
        /// exactly two corners. Any exception ends the search, and the faces gathered so far are
        /// returned.
        /// </summary>
        protected virtual List<PatternFace> GetPatternFaces(List<Face[]> faces, XYZArray boxLoc, XYZArray section, TransformRvt transform, bool localCoord)
        {
            List<PatternFace> face = null;
            try
            {
                if (boxLoc.Size == 2)
                {
                    face = new List<PatternFace>();
                    // Holds the six coordinates of the two corners; index i picks both the corner
                    // and the axis.
                    double[] pt = boxLoc.getDblArray();
                    int i = 0, j = 0;
                    for (; i < pt.Length; i++)
                    {
                        // i / 3 is integer division, so j is 0 for i = 0..2 and 1 for i = 3..5,
                        // and i - 3 * j is the axis. For example, i = 4 gives corner 1 with normal
                        // (0,1,0), which GetFaceType maps to BACK_1.
                        double tmp = i / 3;
                        j = (int)Math.Floor(tmp);
                        double[] normPt = new double[] { 0, 0, 0 };
                        normPt[i - 3 * j] = 1;

                        XYZ normal = normPt.getXYZ();
                        XYZ location = boxLoc.get_Item(j);
                        REXFaceType faceType = GetFaceType(REXSectionType.RECTANGLE, i);

                        List<XYZArray> contour;
                        // Location checks are off, so a face is accepted by its normal direction
                        // and plane position alone.
                        Face fs = SearchFaceList(faces, location, normal, transform, localCoord, out contour, false);
                        if (fs != null)
                        {
                            PatternFace patFace = new PatternFace(location, normal, fs, faceType, transform, contour);
                            face.Add(patFace);
                        }
                    }
                }
            }
            catch (Exception)
            {

            }

            return face;
        }

        /// <summary>
        /// Maps an index to a face type through a fixed table for each section shape. For a
        /// rectangle the order matches GetPatternFaces: X, Y, Z at corner 0, then X, Y, Z at corner
        /// 1. An index past the end of the table throws, and a section type without a table gives
        /// NONE.
        /// </summary>
        protected REXFaceType GetFaceType(REXSectionType sectionType, int index)
        {
            REXFaceType faceType = REXFaceType.NONE;
            REXFaceType[] rectangleFaces = new REXFaceType[] 
            { 
                REXFaceType.LEFT_1, REXFaceType.FRONT_1, REXFaceType.BOTTOM, 
                REXFaceType.RIGHT_1, REXFaceType.BACK_1, REXFaceType.TOP 
            };
            REXFaceType[] tSectionFaces = new REXFaceType[] 
            { 
                REXFaceType.RIGHT_1, REXFaceType.FRONT_3, REXFaceType.RIGHT_2, REXFaceType.FRONT_2, REXFaceType.LEFT_2, 
                REXFaceType.FRONT_1, REXFaceType.LEFT_1, REXFaceType.BACK_1, REXFaceType.BOTTOM, REXFaceType.TOP 
            };
            REXFaceType[] lSectionFaces = new REXFaceType[] 
            { 
                REXFaceType.LEFT_1, REXFaceType.BACK_1, REXFaceType.RIGHT_1, REXFaceType.BACK_2, 
                REXFaceType.RIGHT_2, REXFaceType.FRONT_1, REXFaceType.BOTTOM, REXFaceType.TOP 
            };
            switch (sectionType)
            {
                case REXSectionType.RECTANGLE: faceType = rectangleFaces[index]; break;
                case REXSectionType.T_SECTION: faceType = tSectionFaces[index]; break;
                case REXSectionType.L_SECTION: faceType = lSectionFaces[index]; break;
            }
            return faceType;
        }
        
        /// <summary>
        /// Returns a planar face whose normal lies along the given axis and whose plane passes
        /// through orgin along that axis. contour collects the box of every matching face, and when
        /// several faces match, the last one is returned. Normals are compared by absolute
        /// components, so faces facing +axis and -axis both qualify. With analyzeOrginLocation set,
        /// orgin must also lie inside the face outline in XY.
        /// </summary>
        protected virtual Autodesk.Revit.DB.Face SearchFaceList(List<Face[]> faces, XYZ orgin, XYZ normal, TransformRvt transform, bool localCoord, out List<XYZArray> contour, bool analyzeOrginLocation)
        {
            Face fs = null;
            contour = new List<XYZArray>();
            double[] orginArr = orgin.getDblArray();
            double[] normalArr = normal.getDblArray();

            foreach (Face[] fArray in faces)
            {
                foreach (Face face in fArray)
                {
                    PlanarFace fc = face as PlanarFace;
                    if (fc != null)
                    {
                        XYZ faceNormal = fc.Normal;
                        // Faces taken from instance symbol geometry are already local, so only
                        // model-space faces are mapped into the frame.
                        if (!localCoord)
                        {
                            faceNormal = faceNormal.TransformVector2Local(transform);
                        }                        
                        double[] faceNormalArr = faceNormal.getDblArray();
                        for (int i = 0; i < faceNormalArr.Length; i++)
                        {
                            faceNormalArr[i] = Math.Abs(faceNormalArr[i]);
                        }
                        // The absolute normal is compared with the search axis, so a normal of
                        // (0,0,-1) matches (0,0,1).
                        if (faceNormalArr.CheckTheSamePoint(normalArr))
                        {
                            XYZArray cntrVert = GetArrayFromFace(fc);
                            if (!localCoord)
                            {
                                cntrVert = cntrVert.TransformManyPt2Local(transform);
                            }
                            // An outline turned in plan is rotated back by its own angle, so the
                            // box and the comparison below use the outline's own axes.
                            double angl = cntrVert.GetAngleSection();
                            if (angl != 0)
                            {
                                cntrVert = cntrVert.TransofrmManyPtFlat2Local(angl);
                            }

                            XYZArray cntr = cntrVert.GetBoundaryBox();
                            double[] cntrArr = cntr.get_Item(0).getDblArray();
                            // Zeroes every coordinate except the one along the axis. orginArr is
                            // multiplied again for each face, which leaves it unchanged when the
                            // normal's components are 0 or 1, as they are from GetPatternFaces.
                            // Example: with normal (0,0,1) and orgin at z = 3, a face whose box
                            // starts at z = 3 matches.
                            for (int i = 0; i < normalArr.Length; i++)
                            {
                                cntrArr[i] = cntrArr[i] * normalArr[i];
                                orginArr[i] = orginArr[i] * normalArr[i];
                            }

                            if (orginArr.CheckTheSamePoint(cntrArr)) 
                            {
                                if (!analyzeOrginLocation || cntrVert.InsideObjectXY(orgin))
                                {
                                    fs = fc;
                                    contour.Add(cntr);
                                }
                            }
                        }
                    }
                }
            }
            return fs;
        }

        /// <summary>
        /// Builds four closed five-point rectangles at Z = 0 from the box: two identical copies in
        /// X-Y, one in X-Z and one in Y-Z. They are returned in the order X-Y, X-Y, Y-Z, X-Z.
        /// Points are appended directly, so a flat box keeps repeated corners.
        /// </summary>
        protected virtual List<XYZArray> GetSectionListForBox(XYZArray boxLoc)
        {
            XYZArray X1 = new XYZArray();
            XYZArray X2 = new XYZArray();
            XYZArray Y1 = new XYZArray();
            XYZArray Y2 = new XYZArray();
            XYZ lowerLeft = boxLoc.get_Item(0);
            XYZ upperRight = boxLoc.get_Item(1);
            XYZ point1 = new XYZ(lowerLeft.X, lowerLeft.Y, 0.0);
            XYZ point2 = new XYZ(lowerLeft.X, upperRight.Y, 0.0);
            XYZ point3 = new XYZ(upperRight.X, upperRight.Y, 0.0);
            XYZ point4 = new XYZ(upperRight.X, lowerLeft.Y, 0.0);
            X1.Append(point1);
            X1.Append(point2);
            X1.Append(point3);
            X1.Append(point4);
            X1.Append(point1);
            point1 = new XYZ(lowerLeft.X, lowerLeft.Y, 0.0);
            point2 = new XYZ(lowerLeft.X, upperRight.Y, 0.0);
            point3 = new XYZ(upperRight.X, upperRight.Y, 0.0);
            point4 = new XYZ(upperRight.X, lowerLeft.Y, 0.0);
            X2.Append(point1);
            X2.Append(point2);
            X2.Append(point3);
            X2.Append(point4);
            X2.Append(point1);
            point1 = new XYZ(lowerLeft.X, lowerLeft.Z, 0.0);
            point2 = new XYZ(lowerLeft.X, upperRight.Z, 0.0);
            point3 = new XYZ(upperRight.X, upperRight.Z, 0.0);
            point4 = new XYZ(upperRight.X, lowerLeft.Z, 0.0);
            Y1.Append(point1);
            Y1.Append(point2);
            Y1.Append(point3);
            Y1.Append(point4);
            Y1.Append(point1);
            point1 = new XYZ(lowerLeft.Y, lowerLeft.Z, 0.0);
            point2 = new XYZ(lowerLeft.Y, upperRight.Z, 0.0);
            point3 = new XYZ(upperRight.Y, upperRight.Z, 0.0);
            point4 = new XYZ(upperRight.Y, lowerLeft.Z, 0.0);
            Y2.Append(point1);
            Y2.Append(point2);
            Y2.Append(point3);
            Y2.Append(point4);
            Y2.Append(point1);
            List<XYZArray> section = new List<XYZArray>();
            section.Add(X1);
            section.Add(X2);
            section.Add(Y2);
            section.Add(Y1);
            return section;
        }
         
        /// <summary>
        /// Default overload: the top and bottom outlines follow the face vertices instead of the
        /// inner rectangle.
        /// </summary>
        protected virtual List<XYZArray> GetSectionListForSolid(List<Face[]> faces, XYZArray boxLoc, TransformRvt transform, bool localCoord)
        {
            return GetSectionListForSolid(faces, boxLoc, transform, localCoord, false);
        }
        
        /// <summary>
        /// Builds four outlines of a solid in the given frame and returns them in the order top,
        /// bottom, side seen along X, side seen along Y. Horizontal planar faces at the box's two Z
        /// levels give the top and bottom. The side outlines come from AnalizeFace along the
        /// rotated X and Y axes. Outlines from several solids are merged by
        /// GetSectionFromMultiSolid, and an empty top or bottom is rebuilt from the side outlines.
        /// </summary>
        protected virtual List<XYZArray> GetSectionListForSolid(List<Face[]> faces, XYZArray boxLoc, TransformRvt transform, bool localCoord, bool middleBotTopSection)
        {
            List<XYZArray> topSect = new List<XYZArray>();
            List<XYZArray> botSect = new List<XYZArray>();
            List<XYZArray> rightSect = new List<XYZArray>();
            List<XYZArray> leftSect = new List<XYZArray>();

            double zTop = 0.0;
            double zBot = 0.0;
            double angle = 0;
            double test = 0;

            // zTop and zBot are read from box corners 0 and 1; with any other box size both stay
            // 0.
            if (boxLoc.Size == 2)
            {
                zTop = boxLoc.get_Item(0).Z;
                zBot = boxLoc.get_Item(1).Z;
            }
            XYZ vecNormal = new XYZ(0, 0, 1);

            foreach (Face[] faceF in faces)
            {
                foreach (Face face in faceF)
                {
                    PlanarFace pFace = face as PlanarFace;
                    if (pFace != null)
                    {
                        XYZ fNorm = pFace.Normal;
                        if (!localCoord)
                        {
                            fNorm = fNorm.TransformVector2Local(transform);
                        }
                        // Only faces whose normal is along Z within m_Epsilon are treated as
                        // horizontal enough to give a top or bottom outline.
                        if (Math.Abs(Math.Abs(fNorm.Z) - Math.Abs(vecNormal.Z)) < m_Epsilon)
                        {
                            XYZArray fPts = GetArrayFromFace(pFace);
                            if (!localCoord)
                            {
                                fPts = fPts.TransformManyPt2Local(transform);
                            }
                            // Each horizontal face is flattened by its own plan angle before
                            // boxing, and the same angle turns its outline back afterwards.
                            angle = fPts.GetAngleSection();
                            if (angle != 0)
                            {
                                fPts = fPts.TransofrmManyPtFlat2Local(angle);
                            }
                            XYZArray box = fPts.GetBoundaryBox();
                            XYZArray secLeft = new XYZArray();
                            XYZArray secRight = new XYZArray();
                            // A face counts as top or bottom only if its whole box sits at that Z
                            // level; faces in between are ignored.
                            if (Math.Abs(box.get_Item(0).Z - zTop) < m_Epsilon && Math.Abs(box.get_Item(1).Z - zTop) < m_Epsilon)
                            {
                                GetSectionTopBotSolid(box, fPts, middleBotTopSection, secLeft);
                            }
                            else if (Math.Abs(box.get_Item(0).Z - zBot) < m_Epsilon && Math.Abs(box.get_Item(1).Z - zBot) < m_Epsilon)
                            {
                                GetSectionTopBotSolid(box, fPts, middleBotTopSection, secRight);
                            }
                            if (secLeft.Size != 0)
                            {
                                // Each outline is turned back into the frame by the angle it was
                                // flattened with and is given a common orientation through
                                // CheckClockOrient.
                                topSect.Add(CheckClockOrient(secLeft.TransofrmManyPtFlat2Global(angle)));
                            }
                            if (secRight.Size != 0)
                            {
                                botSect.Add(CheckClockOrient(secRight.TransofrmManyPtFlat2Global(angle)));
                            }
                        }
                    }
                }
            }
            
            XYZArray topCurve = GetSectionFromMultiSolid(topSect);
            XYZArray botCurve = GetSectionFromMultiSolid(botSect);

            // The side cuts use the top outline's angle. When the bottom outline's angle is within
            // m_Epsilon of zero and the two angles differ, no rotation is used.
            test = botCurve.GetAngleSection();
            angle = topCurve.GetAngleSection();
            if ((Math.Abs(test - angle) > m_Epsilon) && Math.Abs(test) < m_Epsilon && Math.Abs(test) < 0.01)
            {
                angle = 0;
            }

            XYZArray topFace;
            XYZArray botRecTopArrEm;
            foreach (Face[] faceF in faces)
            {
                topFace = new XYZArray();
                botRecTopArrEm = new XYZArray();
                
                // Each solid is cut along the rotated X and Y axes. The first result is then
                // re-read as (Y, Z) and the second as (X, Z), so both side outlines lie in a flat
                // XY array.
                AnalizeFace(faceF, angle, transform, localCoord, new XYZ(1, 0, 0), out topFace);
                AnalizeFace(faceF, angle, transform, localCoord, new XYZ(0, 1, 0), out botRecTopArrEm);
                for (int index = 0; index < topFace.Size; index++)
                {
                    // The point is replaced in place, dropping its X and keeping Y and Z.
                    XYZ pt = topFace.get_Item(index);
                    ((List<XYZ>)topFace)[index] = new XYZ(pt.Y, pt.Z, 0);
                }
                for (int i = 0; i < botRecTopArrEm.Size; i++)
                {
                    XYZ pt = botRecTopArrEm.get_Item(i);
                    ((List<XYZ>)botRecTopArrEm)[i] = new XYZ(pt.X, pt.Z, 0);
                }
                rightSect.Add(CheckClockOrient(topFace));
                leftSect.Add(CheckClockOrient(botRecTopArrEm));
            }
            // Side outlines from every solid are merged the same way as the top and bottom
            // outlines.
            topFace = GetSectionFromMultiSolid(rightSect);
            botRecTopArrEm = GetSectionFromMultiSolid(leftSect);
            // When either outline is missing, GetNewTopBottomSect appends a rectangle to the empty
            // one in place, sized from the side outlines.
            if (topCurve.Size == 0 || botCurve.Size == 0)
            {
                GetNewTopBottomSect(topFace, botRecTopArrEm, boxLoc, topCurve, botCurve);
            }

            List<XYZArray> result = new List<XYZArray>();
            result.Add(topCurve);
            result.Add(botCurve);
            result.Add(topFace);
            result.Add(botRecTopArrEm);
            return result;
        }

        /// <summary>
        /// Builds the sections of a curved member from its solids in the arc's frame. Each vertical
        /// cylinder face yields a vertical segment at its radial offset, and each horizontal planar
        /// face yields a segment between its outer and inner radius. The segments of one solid are
        /// chained into a loop, and the loops of all solids are merged. An offset is Radius minus
        /// the distance from the arc centre, so radius 10 and distance 9.5 give 0.5 or -0.5.
        /// </summary>
        protected virtual List<XYZArray> GetSectionListForSolid(List<Face[]> faces, Arc arc, TransformRvt transform, bool localCoord)
        {
            // ch is -1 when GetOrientSetionArc reports true and 1 otherwise, and it multiplies
            // every radial offset.
            int ch = GetOrientSetionArc(arc) ? -1 : 1;
            XYZ cntr = arc.Center.TransformSinglePt2Local(transform);
            List<XYZArray> gohaSect = new List<XYZArray>();
            List<XYZArray> sectDiam = new List<XYZArray>();
            XYZ normW = new XYZ(0, 0, 1);

            foreach (Face[] fArray in faces)
            {
                gohaSect.Clear();
                for (int i = 0; i < fArray.Length; i++)
                {
                    CylindricalFace gofaCilinder = fArray[i] as CylindricalFace;
                    if (gofaCilinder != null)
                    {
                        // The axis is always mapped with transform, while the face points are
                        // mapped only for model-space faces.
                        XYZ fNorm = gofaCilinder.Axis.TransformVector2Local(transform);
                        if (Math.Abs(Math.Abs(fNorm.MultiplyScalar(normW)) - 1) < m_Eps)
                        {
                            XYZArray fPts = GetArrayFromFace(gofaCilinder);
                            if (!localCoord)
                            {
                                fPts = fPts.TransformManyPt2Local(transform);
                            }
                            XYZArray box = fPts.GetBoundaryBox();
                            XYZ locOutPt = fPts.get_Item(0);
                            // The centre is lifted to the height of the face's first vertex so the
                            // distance is taken at equal Z. This Z stays in cntr for the faces
                            // that follow.
                            cntr = new XYZ(cntr.X, cntr.Y, locOutPt.Z);
                            double height = locOutPt.GetLength(cntr);
                            XYZArray outPts = new XYZArray();
                            // The vertical segment spans the Z range of the face's box.
                            locOutPt = new XYZ((arc.Radius - height) * ch, box.get_Item(0).Z, 0);
                            AddPt(locOutPt, outPts);
                            locOutPt = new XYZ((arc.Radius - height) * ch, box.get_Item(1).Z, 0);
                            AddPt(locOutPt, outPts);
                            gohaSect.Add(outPts);
                        }
                    }
                    PlanarFace plFace = fArray[i] as PlanarFace;
                    if (plFace != null)
                    {
                        XYZ fNorm = plFace.Normal.TransformVector2Local(transform);
                        if (Math.Abs(Math.Abs(fNorm.MultiplyScalar(normW)) - 1) < m_Eps)
                        {
                            XYZArray fPts = GetArrayFromFace(plFace);
                            if (!localCoord)
                            {
                                fPts = fPts.TransformManyPt2Local(transform);
                            }
                            XYZArray box = fPts.GetBoundaryBox();
                            // range[0] is the largest and range[1] the smallest plan distance from
                            // the centre, giving the outer and inner edges of the face.
                            double[] range = GetRadius(fPts, cntr);
                            XYZArray outPts = new XYZArray();
                            XYZ locOutPt = new XYZ((arc.Radius - range[0]) * ch, box.get_Item(0).Z, 0);
                            AddPt(locOutPt, outPts);
                            locOutPt = new XYZ((arc.Radius - range[1]) * ch, box.get_Item(1).Z, 0);
                            AddPt(locOutPt, outPts);
                            gohaSect.Add(outPts);
                        }
                    }
                }
                // Chaining consumes gohaSect; the Clear at the start of the next pass removes
                // anything left over.
                sectDiam.Add(GetSectionForListArray(gohaSect));
            }
            XYZArray section = GetSectionFromMultiSolid(sectDiam);
            if (section != null)
            {
                return GetSectionListForArc(arc, section);
            }
            return new List<XYZArray>();
        }
       
        /// <summary>
        /// Turns the merged arc outline into three rectangles of length arc.Length and returns them
        /// with the outline itself, in the order outHigh, outSusp, sectionW, outBottSusp. The
        /// points are sorted in place by QuickSortSpec. Among points whose Y matches the first
        /// sorted point, iL and iU find the smallest and largest X; jL and jR do the same for the
        /// last sorted point. Each X range becomes the Y range of a rectangle running from 0 to
        /// arc.Length. An empty outline gives an empty list.
        /// </summary>
        protected virtual List<XYZArray> GetSectionListForArc(Arc arc, XYZArray sectionW)
        {
            XYZArray outSusp = new XYZArray();
            XYZArray outBottSusp = new XYZArray();
            XYZArray outHigh = new XYZArray();
            if (sectionW != null && sectionW.Size > 0)
            {
                // The rows of convert hold X, Y and Z, and each column is one point.
                double[,] convert = GetConvertToDouble(sectionW);
                REXGeomUtilityBase.QuickSortSpec(ref convert, 1);
                int iL = 0, iU = 0;
                int jL = convert.GetUpperBound(1), jR = convert.GetUpperBound(1);
                for (int i = 0; i <= convert.GetUpperBound(1); i++)
                {
                    if (Math.Abs(convert[1, iL] - convert[1, i]) < m_Epsilon && convert[0, iL] > convert[0, i])
                    {
                        iL = i;
                    }
                    if (Math.Abs(convert[1, jL] - convert[1, i]) < m_Epsilon && convert[0, jL] > convert[0, i])
                    {
                        jL = i;
                    }
                    if (Math.Abs(convert[1, iU] - convert[1, i]) < m_Epsilon && convert[0, iU] < convert[0, i])
                    {
                        iU = i;
                    }
                    if (Math.Abs(convert[1, jR] - convert[1, i]) < m_Epsilon && convert[0, jR] < convert[0, i])
                    {
                        jR = i;
                    }
                }
                // radius is set to arc.Length, the extent of every rectangle along X.
                double radius = arc.Length;

                XYZ pt = new XYZ(0, convert[0, iL], 0);
                AddPt(pt, outHigh);
                pt = new XYZ(radius, convert[0, iL], 0);
                AddPt(pt, outHigh);
                pt = new XYZ(radius, convert[0, iU], 0);
                AddPt(pt, outHigh);
                pt = new XYZ(0, convert[0, iU], 0);
                AddPt(pt, outHigh);
                pt = new XYZ(0, convert[0, iL], 0);
                AddPt(pt, outHigh, false);

                pt = new XYZ(0, convert[0, jL], 0);
                AddPt(pt, outSusp);
                pt = new XYZ(radius, convert[0, jL], 0);
                AddPt(pt, outSusp);
                pt = new XYZ(radius, convert[0, jR], 0);
                AddPt(pt, outSusp);
                pt = new XYZ(0, convert[0, jR], 0);
                AddPt(pt, outSusp);
                pt = new XYZ(0, convert[0, jL], 0);
                AddPt(pt, outSusp, false);
                double jRp = 0;
                // When the last sorted X equals the first, the next-to-last column is used
                // instead, so the two equal values do not give a zero-height bottom rectangle.
                if (Math.Abs(convert[0, convert.GetUpperBound(1)] - convert[0, 0]) < m_Epsilon)
                {
                    jRp = convert[0, convert.GetUpperBound(1) - 1];
                }
                else
                {
                    jRp = convert[0, convert.GetUpperBound(1)];
                }
                pt = new XYZ(0, convert[0, 0], 0);
                AddPt(pt, outBottSusp);
                pt = new XYZ(0, jRp, 0);
                AddPt(pt, outBottSusp);
                pt = new XYZ(radius, jRp, 0);
                AddPt(pt, outBottSusp);
                pt = new XYZ(radius, convert[0, 0], 0);
                AddPt(pt, outBottSusp);
                pt = new XYZ(0, convert[0, 0], 0);
                AddPt(pt, outBottSusp, false);

                List<XYZArray> outPut = new List<XYZArray>();
                outPut.Add(outHigh);
                outPut.Add(outSusp);
                outPut.Add(sectionW);
                outPut.Add(outBottSusp);
                return outPut;
            }
            return new List<XYZArray>();
        }
        
        /// <summary>
        /// Returns a new frame with Z reversed, X kept and Y recomputed from the new Z and X by
        /// MultiplyVector. The input is not modified, but its X vector and origin objects are
        /// shared with the result.
        /// </summary>
        protected TransformRvt RotateTransformAixsX(TransformRvt transform) 
        {
            TransformRvt transNew = new TransformRvt();
            transNew.BasisZ = new XYZ(-transform.BasisZ.X, -transform.BasisZ.Y, -transform.BasisZ.Z);
            transNew.BasisX = transform.BasisX;
            transNew.BasisY = transNew.BasisZ.MultiplyVector(transNew.BasisX);
            transNew.Origin = transform.Origin;
            return transNew;
        }

        /// <summary>
        /// Returns a new frame with X reversed, Y and the origin cloned, and Z recomputed from the
        /// new X and Y.
        /// </summary>
        protected TransformRvt RotateTransformAixsY(TransformRvt transform)
        {
            TransformRvt transNew = new TransformRvt();
            transNew.BasisY = transform.BasisY.Clone();
            transNew.BasisX = new XYZ(-transform.BasisX.X, -transform.BasisX.Y, -transform.BasisX.Z);
            transNew.BasisZ = transNew.BasisX.MultiplyVector(transNew.BasisY);
            transNew.Origin = transform.Origin.Clone();
            return transNew;
        }

        /// <summary>
        /// Returns a new frame whose X is the old Y and whose Y is the reversed old X, with Z
        /// recomputed from them; the origin is shared.
        /// </summary>
        protected TransformRvt RotateTransformAixsZ(TransformRvt transform)
        {
            TransformRvt transNew = new TransformRvt();
            XYZ vec = new XYZ(-transform.BasisX.X, -transform.BasisX.Y, -transform.BasisX.Z);
            transNew.BasisX = transform.BasisY;
            transNew.BasisY = vec;
            transNew.BasisZ = transNew.BasisX.MultiplyVector(transNew.BasisY);
            transNew.Origin = transform.Origin;
            return transNew;
        }

        /// <summary>
        /// Swaps the Y and Z axes without changing signs; the vectors and origin are shared with
        /// the input.
        /// </summary>
        protected TransformRvt ReplaceTransformAixsX(TransformRvt transform) 
        {
            TransformRvt transNew = new TransformRvt();
            transNew.BasisX = transform.BasisX;
            transNew.BasisY = transform.BasisZ;
            transNew.BasisZ = transform.BasisY;
            transNew.Origin = transform.Origin;
            return transNew;
        }

        /// <summary>
        /// Swaps the X and Z axes without changing signs; the vectors and origin are shared.
        /// </summary>
        protected TransformRvt ReplaceTransformAixsY(TransformRvt transform)
        {
            TransformRvt transNew = new TransformRvt();
            transNew.BasisX = transform.BasisZ;
            transNew.BasisY = transform.BasisY;
            transNew.BasisZ = transform.BasisX;
            transNew.Origin = transform.Origin;
            return transNew;
        }

        /// <summary>
        /// Swaps the X and Y axes without changing signs; the vectors and origin are shared.
        /// </summary>
        protected TransformRvt ReplaceTransformAixsZ(TransformRvt transform)
        {
            TransformRvt transNew = new TransformRvt();
            transNew.BasisX = transform.BasisY;
            transNew.BasisY = transform.BasisX;
            transNew.BasisZ = transform.BasisZ;
            transNew.Origin = transform.Origin;
            return transNew;
        }
         
        /// <summary>
        /// A null transform gives a default TransformDbl rather than null.
        /// </summary>
        protected TransformDbl ConvertTransformDbl(Transform transform)
        {
            TransformDbl transNew = new TransformDbl();
            if (transform != null)
            {
                transNew.BasisX = transform.BasisX.XYZConvert();
                transNew.BasisY = transform.BasisY.XYZConvert();
                transNew.BasisZ = transform.BasisZ.XYZConvert();
                transNew.Origin = transform.Origin.XYZConvert();
            }
            return transNew;
        }

        /// <summary>
        /// Copies the Revit transform's vectors by reference. A null transform gives a default
        /// TransformRvt, which GetGeomElement returns when no instance was read.
        /// </summary>
        protected TransformRvt ConvertTransformRvt(Transform transform)
        {
            TransformRvt transNew = new TransformRvt();
            if (transform != null)
            {
                transNew.BasisX = transform.BasisX;
                transNew.BasisY = transform.BasisY;
                transNew.BasisZ = transform.BasisZ;
                transNew.Origin = transform.Origin;
            }
            return transNew;
        }

        /// <summary>
        /// Builds a frame from the first two points. X runs along point 0 to point 1, Y is (-X.y,
        /// X.x, 0) normalised, Z is derived from X and Y, and the origin is point 0. For (0,0,0) to
        /// (3,4,0), X is (0.6,0.8,0) and Y is (-0.8,0.6,0).
        /// </summary>
        protected TransformRvt CreateTransformFromArray(XYZArray drivingLine) 
        {
            TransformRvt transNew = new TransformRvt();

            XYZ pt1 = drivingLine.get_Item(0);
            XYZ pt2 = drivingLine.get_Item(1);

            XYZ dir = pt2.SubXYZ(pt1);
            transNew.BasisX = dir.UnitVector();
            transNew.BasisY = new XYZ(-transNew.BasisX.Y, transNew.BasisX.X, 0.0);
            transNew.BasisY = transNew.BasisY.UnitVector();
            transNew.BasisZ = transNew.BasisX.MultiplyVector(transNew.BasisY);
            transNew.Origin = pt1;

            return transNew;
        }

        /// <summary>
        /// Builds a frame at the curve's start point. For a straight curve, X runs to the end point
        /// and Y comes from TransofrmSinglePtFlat2Global of X by π/2 with its Z dropped. For an
        /// arc, Y points towards the centre, Z is up and X is derived from Y and Z. If
        /// MultiplyScalar of the first tessellated segment's direction with that X is below 0.9, Y
        /// is turned to point from the centre to the start and X is recomputed.
        /// </summary>
        protected TransformRvt CreateTransformFromCurve(Curve curve)
        {
            XYZ pt1 = curve.get_EndPoint(0);
            XYZ pt2 = curve.get_EndPoint(1);
            TransformRvt transNew = new TransformRvt();
            XYZ origin = pt1;
            XYZ vecX = pt2.SubXYZ(pt1);
            vecX = vecX.UnitVector();
            XYZ vecY = vecX.TransofrmSinglePtFlat2Global(Math.PI / 2);
            vecY = new XYZ(vecY.X, vecY.Y, 0);
            XYZ vecZ = vecX.MultiplyVector(vecY);
            Arc arc = curve as Arc;
            if (arc != null)
            {
                XYZArray array = new XYZArray(curve.Tessellate() as IEnumerable<XYZ>);
                // At least two tessellation points are needed to get the first segment's
                // direction; otherwise the straight-curve frame is kept.
                if (array.Size >= 2)
                {
                    XYZ mulPt = array.get_Item(1).SubXYZ(array.get_Item(0));
                    mulPt = mulPt.UnitVector();
                    vecY = arc.Center.SubXYZ(pt1);
                    vecY = vecY.UnitVector();
                    vecZ = new XYZ(0, 0, 1);
                    vecX = vecY.MultiplyVector(vecZ);

                    double dot = mulPt.MultiplyScalar(vecX);
                    if (dot < 0.9)
                    {
                        vecY = pt1.SubXYZ(arc.Center);
                        vecY = vecY.UnitVector();
                        vecX = vecY.MultiplyVector(vecZ);
                    }
                }
            }
            transNew.BasisX = vecX;
            transNew.BasisY = vecY;
            transNew.BasisZ = vecZ;
            transNew.Origin = origin;

            return transNew;
        }

        /// <summary>
        /// Builds a frame from a set of edge curves. The longest horizontal non-arc curve gives X,
        /// the longest sloped curve gives an upward Z, and Y is derived from Z and X. The origin is
        /// the start of the X curve in plan, at the mid-height of the Z curve. Example:
        /// (0,0,5)-(4,0,5) and (0,0,0)-(0,0,5) give X (1,0,0), Z (0,0,1) and origin (0,0,2.5). If
        /// an arc is present, the frame comes from the first arc instead, lifted to the same
        /// mid-height.
        /// </summary>
        protected TransformRvt CreateTransformFromCurves(List<Curve> curves)
        {
            double comp1 = 0.0;
            double comp2 = 0.0;
            Arc arc = null;
            XYZ pt1Comp1 = new XYZ();
            XYZ pt2Comp1 = new XYZ();
            XYZ pt1Comp2 = new XYZ();
            XYZ pt2Comp2 = new XYZ();
            XYZ pt1;
            XYZ pt2;
            double dist;
            TransformRvt transNew = new TransformRvt();
            foreach (Curve cur in curves)
            {
                pt1 = cur.get_EndPoint(0);
                pt2 = cur.get_EndPoint(1);
                dist = pt2.GetLength(pt1);

                if (arc == null)
                {
                    // Once an arc is found, later horizontal curves are no longer compared; only
                    // sloped curves still update the Z candidate.
                    arc = cur as Arc;
                }
                if (Math.Abs(pt1.Z - pt2.Z) < m_Epsilon && arc == null)
                {
                    // A horizontal curve replaces the current one only if it is longer by more
                    // than m_Epsilon, so among equal lengths the first one is kept.
                    if (comp1 < dist && Math.Abs(comp1 - dist) > m_Epsilon)
                    {
                        pt1Comp1 = pt1;
                        pt2Comp1 = pt2;
                        comp1 = dist;
                    }
                }
                else if (Math.Abs(pt1.Z - pt2.Z) > m_Epsilon && comp2 < dist)
                {
                    pt1Comp2 = pt1;
                    pt2Comp2 = pt2;
                    comp2 = dist;
                }
            }
            if (arc == null)
            {
                XYZ vecX = pt2Comp1.SubXYZ(pt1Comp1).UnitVector();
                transNew.BasisX = vecX;
                XYZ vecZ = new XYZ(0, 0, 1);
                // With no sloped curve, both candidate points stay at the origin, Z stays (0,0,1)
                // and the origin height is 0.
                if (pt1Comp2.Z < pt2Comp2.Z)
                {
                    vecZ = pt2Comp2.SubXYZ(pt1Comp2).UnitVector();
                }
                if (pt1Comp2.Z > pt2Comp2.Z)
                {
                    vecZ = pt1Comp2.SubXYZ(pt2Comp2).UnitVector();
                }
                transNew.BasisZ = vecZ;
                transNew.BasisY = transNew.BasisZ.MultiplyVector(transNew.BasisX);
                XYZ origin = new XYZ(pt1Comp1.X, pt1Comp1.Y, pt1Comp2.Z + (pt2Comp2.Z - pt1Comp2.Z) / 2);
                transNew.Origin = origin;
            }
            else
            {
                transNew = CreateTransformFromCurve(arc);
                transNew.Origin = new XYZ(transNew.Origin.X, transNew.Origin.Y, pt1Comp2.Z + (pt2Comp2.Z - pt1Comp2.Z) / 2);
            }
            return transNew;
        }

        /// <summary>
        /// Moves the frame's origin to the middle of the left side of the faces' box in that frame,
        /// at local height 0, mapped back to model space. The passed frame object is changed in
        /// place and also returned.
        /// </summary>
        protected TransformRvt CreateTransformFromSolid(List<Face[]> faces, TransformRvt transformRvt) 
        {
            XYZArray box = GetBox(faces, transformRvt);
            XYZ orig = new XYZ(box.get_Item(0).X, box.get_Item(0).Y + (box.get_Item(1).Y - box.get_Item(0).Y) / 2, 0);
            orig = orig.TransformSinglePt2Global(transformRvt);
            transformRvt.Origin = orig;
            return transformRvt;
        }

        /// <summary>
        /// Passes the first, middle and last tessellation points of the arc to OrientSection; the
        /// answer decides the sign of the radial offsets in the arc sections.
        /// </summary>
        protected bool GetOrientSetionArc(Arc arc)
        {
            XYZArray points = new XYZArray((arc as Curve).Tessellate() as IEnumerable<XYZ>);
            XYZArray array = new XYZArray();
            XYZ pt = points.get_Item(0).Clone();
            AddPt(pt, array);
            pt = points.get_Item(points.Size / 2).Clone();
            AddPt(pt, array);
            pt = points.get_Item(points.Size - 1).Clone();
            AddPt(pt, array);
            return array.OrientSection();
        }

        /// <summary>
        /// Returns the first arc in list order, or null.
        /// </summary>
        protected Arc GetArc(List<Curve> curves)
        {
            foreach (Curve crve in curves)
            {
                Arc arc = crve as Arc;
                if (arc != null)
                {
                    return arc;
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the first line in list order, or null.
        /// </summary>
        protected Line GetLine(List<Curve> curves)
        {
            foreach (Curve crve in curves)
            {
                Line line = crve as Line;
                if (line != null)
                {
                    return line;
                }
            }
            return null;
        }

        protected bool AddPt(XYZ point, XYZArray section)
        {
            return AddPt(point, section, true);
        }
        
        /// <summary>
        /// Appends point and reports whether it did. With checkTheSame, a point equal to the last
        /// or the first point is refused, so a loop cannot be closed this way; callers close loops
        /// with checkTheSame set to false. The first point of an empty array is always accepted.
        /// </summary>
        protected bool AddPt(XYZ point, XYZArray section, bool checkTheSame)
        {
            if (section.Size != 0)
            {
                if (checkTheSame)
                {
                    if (!section.get_Item(section.Size - 1).CheckTheSamePoint(point) 
                        && !section.get_Item(0).CheckTheSamePoint(point))
                    {
                        section.Append(point);
                        return true;
                    }
                    return false;
                }
                else
                { 
                    section.Append(point);
                    return true;
                }
            }
            else
            {
                section.Append(point);
                return true;
            }
        }

        #endregion

        #region Private Function

        /// <summary>
        /// Builds three rows (X, Y, Z) with one column per point; returns null for an empty array.
        /// </summary>
        private double[,] GetConvertToDouble(XYZArray ptList)
        {
            double[,] output = null;
            if (ptList.Size != 0)
            {
                output = new double[3, ptList.Size];
                for (int i = 0; i < ptList.Size; i++)
                {
                    output[0, i] = ptList.get_Item(i).X;
                    output[1, i] = ptList.get_Item(i).Y;
                    output[2, i] = ptList.get_Item(i).Z;
                }
            }
            return output;
        }

        /// <summary>
        /// Turns the unit axes in plan by alpha; the origin stays at the TransformRvt default.
        /// </summary>
        private TransformRvt GetTransformSect(double alpha)
        {
            XYZ xOrt = new XYZ(1.0, 0.0, 0.0);
            XYZ yOrt = new XYZ(0.0, 1.0, 0.0);
            XYZ zOrt = new XYZ(0.0, 0.0, 1.0);

            xOrt = xOrt.TransofrmSinglePtFlat2Local(alpha);
            yOrt = yOrt.TransofrmSinglePtFlat2Local(alpha);
            zOrt = zOrt.TransofrmSinglePtFlat2Local(alpha);

            TransformRvt transform = new TransformRvt();

            transform.BasisX = xOrt;
            transform.BasisY = yOrt;
            transform.BasisZ = zOrt;

            return transform;
        }

        /// <summary>
        /// Cuts one solid along an axis (definAxis turned by angRot) and returns its outline as
        /// seen along that axis. If more than one cylinder face has its axis along the cut axis,
        /// the tessellated edges of those faces, pressed onto the box's corner-0 X, are chained.
        /// Otherwise each planar face parallel to the axis adds one segment from AnalizeBoxFace.
        /// These segments are chained together with any edges gathered from a single cylinder face,
        /// because potokSect is not cleared in between.
        /// </summary>
        private void AnalizeFace(Face[] fArray, double angRot, TransformRvt transform, bool localCoord, XYZ definAxis, out XYZArray sectOut)
        {
            int sum = 0;
            XYZArray dopRec;
            List<XYZArray> potokSect = new List<XYZArray>();
            TransformRvt transLoc = new TransformRvt();
            // The cut axis is turned in plan by angRot, matching the rotation applied to the face
            // data below.
            XYZ axis = definAxis.TransofrmSinglePtFlat2Local(angRot);
            for (int i = 0; i < fArray.Length; i++)
            {
                CylindricalFace plFace = fArray[i] as CylindricalFace;
                if (plFace != null)
                {
                    XYZ fNorm = plFace.Axis;
                    if (!localCoord)
                    {
                        fNorm = fNorm.TransformVector2Local(transform);
                    }
                    if (angRot != 0)
                    {
                        fNorm = fNorm.TransofrmSinglePtFlat2Local(angRot);
                    }
                    if (Math.Abs(Math.Abs(fNorm.DotProduct(axis)) - 1) < m_Eps)
                    {
                        sum++;
                        foreach (EdgeArray eArr in plFace.EdgeLoops)
                        {
                            foreach (Edge edg in eArr)
                            {
                                XYZArray fPts = new XYZArray(edg.Tessellate() as IEnumerable<XYZ>);
                                // Edges that tessellate into two points or fewer are skipped, so
                                // only curved edges are used.
                                if (fPts.Size > 2)
                                {
                                    if (!localCoord)
                                    {
                                        fPts = fPts.TransformManyPt2Local(transform);
                                    }
                                    if (angRot != 0)
                                    {
                                        fPts = fPts.TransofrmManyPtFlat2Local(angRot);
                                    }
                                    XYZArray box = fPts.GetBoundaryBox();
                                    dopRec = new XYZArray();
                                    for (int j = 0; j < fPts.Size; j++)
                                    {
                                        XYZ pt = fPts.get_Item(j);
                                        // Every point is moved to the box's corner-0 X, pressing
                                        // the edge onto one plane before chaining.
                                        pt = new XYZ(box.get_Item(0).X, pt.Y, pt.Z);
                                        AddPt(pt, dopRec);
                                    }
                                    potokSect.Add(dopRec);
                                }
                            }
                        }
                    }
                }
            }
            // With more than one aligned cylinder face, only their edges are chained; otherwise
            // the planar faces are added as well.
            if (sum > 1)
            {
                sectOut = GetSectionForListArray(potokSect);
            }
            else
            {
                sectOut = new XYZArray();
                for (int i = 0; i < fArray.Length; i++)
                {
                    PlanarFace plFace = fArray[i] as PlanarFace;
                    if (plFace != null)
                    {
                        XYZ normFace = plFace.Normal;
                        if (!localCoord)
                        {
                            normFace = normFace.TransformVector2Local(transform);
                        }
                        if (angRot != 0)
                        {
                            normFace = normFace.TransofrmSinglePtFlat2Local(angRot);
                        }
                        // A face normal perpendicular to the axis means the face runs along it.
                        // Its frame uses the axis as X and the normal as Z.
                        if (Math.Abs(normFace.DotProduct(axis)) < m_Epsilon)
                        {
                            transLoc.BasisX = axis;
                            transLoc.BasisY = normFace.MultiplyVector(axis);
                            transLoc.BasisZ = normFace;
                            XYZArray fPts = GetArrayFromFace(plFace);
                            if (!localCoord)
                            {
                                fPts = fPts.TransformManyPt2Local(transform);
                            }
                            // In that frame the face lies flat, so AnalizeBoxFace can reduce it to
                            // two spanning points, which are then mapped back with
                            // TransformSinglePt2Global.
                            fPts = fPts.TransformManyPt2Local(transLoc);
                            fPts = AnalizeBoxFace(fPts);
                            if (fPts.Size >= 2)
                            {
                                XYZ pt1 = fPts.get_Item(0).TransformSinglePt2Global(transLoc);
                                XYZ pt2 = fPts.get_Item(1).TransformSinglePt2Global(transLoc);
                                dopRec = new XYZArray();
                                AddPt(pt1, dopRec, false);
                                AddPt(pt2, dopRec, false);
                                potokSect.Add(dopRec);
                            }
                        }
                    }
                }
                sectOut = GetSectionForListArray(potokSect);
            }
        }

        /// <summary>
        /// Reduces a flat point set to two points: on each of the box's two Y levels, the point
        /// with the smallest X, both placed at the box's corner-0 Z. For points (0,0), (2,0),
        /// (1,3), (4,3) with box corners (0,0) and (4,3), the result is (0,0) and (1,3).
        /// </summary>
        private XYZArray AnalizeBoxFace(XYZArray ptArray)
        {
            XYZArray box = ptArray.GetBoundaryBox();
            double Ycomp1 = box.get_Item(0).Y;
            double Ycomp2 = box.get_Item(1).Y;
            double Xcomp1 = box.get_Item(1).X;
            double Xcomp2 = Xcomp1;

            for (int i = 0; i < ptArray.Size; i++)
            {
                if (Math.Abs(Ycomp1 - ptArray.get_Item(i).Y) < m_Epsilon)
                {
                    if (Xcomp1 > ptArray.get_Item(i).X)
                    {
                        Xcomp1 = ptArray.get_Item(i).X;
                    }
                }
                else if (Math.Abs(Ycomp2 - ptArray.get_Item(i).Y) < m_Epsilon)
                {
                    if (Xcomp2 > ptArray.get_Item(i).X)
                    {
                        Xcomp2 = ptArray.get_Item(i).X;
                    }
                }
            }

            XYZArray output = new XYZArray();
            XYZ pt1 = new XYZ(Xcomp1, Ycomp1, box.get_Item(0).Z);
            XYZ pt2 = new XYZ(Xcomp2, Ycomp2, box.get_Item(0).Z);
            AddPt(pt1, output);
            AddPt(pt2, output);

            return output;
        }
        
        /// <summary>
        /// Fills whichever of sectB and sectT is empty with a rectangle at Z = 0, in place. sectW
        /// and sectL are side outlines whose Y values are heights. Points above the box's mid
        /// height widen the ranges used for sectT, and points below widen those used for sectB.
        /// Points exactly at mid height are ignored. Without a side outline, the box range is used
        /// for that direction.
        /// </summary>
        private void GetNewTopBottomSect(XYZArray sectW, XYZArray sectL, XYZArray boxLoc, XYZArray sectB, XYZArray sectT)
        {
            if (boxLoc.Size >= 2)
            {
                double[] XleftB = new double[] { boxLoc.get_Item(0).X, boxLoc.get_Item(1).X };
                double[] XrightB = new double[] { boxLoc.get_Item(0).X, boxLoc.get_Item(1).X };
                double[] YleftT = new double[] { boxLoc.get_Item(0).Y, boxLoc.get_Item(1).Y };
                double[] YrightT = new double[] { boxLoc.get_Item(0).Y, boxLoc.get_Item(1).Y };
                // Mid height between the box's two Z levels, compared against the side outlines' Y
                // values.
                double zTop = boxLoc.get_Item(0).Z + (boxLoc.get_Item(1).Z - boxLoc.get_Item(0).Z) / 2;
                if (sectW.Size != 0)
                {
                    // The ranges start inverted (high, low), so the first point on each side sets
                    // both ends; a side with no points keeps the inverted range.
                    YrightT[0] = boxLoc.get_Item(1).Y;
                    YrightT[1] = boxLoc.get_Item(0).Y;
                    YleftT[0] = boxLoc.get_Item(1).Y;
                    YleftT[1] = boxLoc.get_Item(0).Y;

                    for (int index = 0; index < sectW.Size; index++)
                    {
                        if (sectW.get_Item(index).Y > zTop)
                        {
                            if (YleftT[0] > sectW.get_Item(index).X)
                            {
                                YleftT[0] = sectW.get_Item(index).X;
                            }
                            if (YleftT[1] < sectW.get_Item(index).X)
                            {
                                YleftT[1] = sectW.get_Item(index).X;
                            }
                        }
                        else if (sectW.get_Item(index).Y < zTop)
                        {
                            if (YrightT[0] > sectW.get_Item(index).X)
                            {
                                YrightT[0] = sectW.get_Item(index).X;
                            }
                            if (YrightT[1] < sectW.get_Item(index).X)
                            {
                                YrightT[1] = sectW.get_Item(index).X;
                            }
                        }
                    }
                }

                if (sectL.Size != 0)
                {
                    XleftB[0] = boxLoc.get_Item(1).X;
                    XleftB[1] = boxLoc.get_Item(0).X;
                    XrightB[0] = boxLoc.get_Item(1).X;
                    XrightB[1] = boxLoc.get_Item(0).X;

                    for (int i = 0; i < sectL.Size; i++)
                    {
                        if (sectL.get_Item(i).Y > zTop)
                        {
                            if (XrightB[0] > sectL.get_Item(i).X)
                            {
                                XrightB[0] = sectL.get_Item(i).X;
                            }
                            if (XrightB[1] < sectL.get_Item(i).X)
                            {
                                XrightB[1] = sectL.get_Item(i).X;
                            }
                        }
                        else if (sectL.get_Item(i).Y < zTop)
                        {
                            if (XleftB[0] > sectL.get_Item(i).X)
                            {
                                XleftB[0] = sectL.get_Item(i).X;
                            }
                            if (XleftB[1] < sectL.get_Item(i).X)
                            {
                                XleftB[1] = sectL.get_Item(i).X;
                            }
                        }
                    }
                }

                if (sectB.Size == 0)
                {
                    sectB.Append(new XYZ(XleftB[0], YrightT[0], 0.0));
                    sectB.Append(new XYZ(XleftB[0], YrightT[1], 0.0));
                    sectB.Append(new XYZ(XleftB[1], YrightT[1], 0.0));
                    sectB.Append(new XYZ(XleftB[1], YrightT[0], 0.0));
                    sectB.Append(new XYZ(XleftB[0], YrightT[0], 0.0));
                }
                if (sectT.Size == 0)
                {
                    sectT.Append(new XYZ(XrightB[0], YleftT[0], 0.0));
                    sectT.Append(new XYZ(XrightB[0], YleftT[1], 0.0));
                    sectT.Append(new XYZ(XrightB[1], YleftT[1], 0.0));
                    sectT.Append(new XYZ(XrightB[1], YleftT[0], 0.0));
                    sectT.Append(new XYZ(XrightB[0], YleftT[0], 0.0));
                }
            }
        }

        /// <summary>
        /// Returns the outline unchanged when OrientSection is true, otherwise a reversed copy; the
        /// input itself is not modified here.
        /// </summary>
        private XYZArray CheckClockOrient(XYZArray array)
        {
            if (!array.OrientSection())
            {
                XYZArray arrayOut = new XYZArray();
                for (int i = array.Size - 1; i >= 0; i--)
                {
                    AddPt(array.get_Item(i), arrayOut, false);
                }
                return arrayOut;
            }
            return array;
        }

        /// <summary>
        /// Merges several outlines into one shape and returns only its outer loop; holes are not
        /// returned. Outlines refused on the first pass, such as one lying apart from the shape
        /// stored first, are offered once more after all the others. AddShapeSect may reverse the
        /// given arrays in place. No outlines, or no stored shape, gives an empty array.
        /// </summary>
        private XYZArray GetSectionFromMultiSolid(List<XYZArray> secMulti)
        {
            if (secMulti.Count > 0)
            {
                ShapeAnalize anal = new ShapeAnalize();
                List<int> findGeom = new List<int>();
                for (int iterator = 0; iterator < secMulti.Count; iterator++)
                {
                    // A first-pass refusal is remembered so that the outline is offered again on
                    // the second pass.
                    if (anal.AddShapeSect(secMulti[iterator]))
                    {
                        findGeom.Add(1);
                    }
                    else
                    {
                        findGeom.Add(0);
                    }
                }
                for (int iterator = 0; iterator < secMulti.Count; iterator++)
                {
                    if (findGeom[iterator] == 0)
                    {
                        anal.AddShapeSect(secMulti[iterator]);
                    }
                }

                if (anal.getShape.Count > 0)
                {
                    return anal.getShape[0].mainSect;
                }
            }
            return new XYZArray();
        }
 
        /// <summary>
        /// Finds where the segment pt1-pt2 crosses an edge of the closed outline sect, with the
        /// last point joined back to the first. Among crossings farther than m_Epsilon from pt1,
        /// the first one found is taken and then replaced by any closer one. ptCross receives the
        /// crossing and numPt the edge index plus one. It returns true at once, with pt2 as the
        /// point, when pt2Next lies on an edge running the same way as pt1Next to pt2Next, away
        /// from that edge's ends.
        /// </summary>
        private bool SearchCrossPt(XYZArray sect, XYZ pt1, XYZ pt2, XYZ pt1Next, XYZ pt2Next, ref int numPt, ref XYZ ptCross)
        {
            numPt = 0;
            bool setPtCrs = false;
            XYZ crossPt = new XYZ();
            double lineLength = pt1.GetLength(pt2);
            XYZ lineVector = pt2Next.SubXYZ(pt1Next).UnitVector();
            for (int iSearch = 0; iSearch < sect.Size; iSearch++)
            {
                // The last vertex connects back to vertex 0.
                int seacrhNextIndx = iSearch == sect.Size - 1 ? 0 : (iSearch + 1);
                XYZ pt1Sr1 = sect.get_Item(iSearch);
                XYZ pt2Sr1 = sect.get_Item(seacrhNextIndx);
                XYZ line2Vector = pt2Sr1.SubXYZ(pt1Sr1).UnitVector();
                bool sameDirect = lineVector.CheckTheSamePoint(line2Vector);

                if (!pt1Sr1.CheckTheSamePoint(pt2Sr1))
                {
                    if (pt1.PointCorssLine2D(pt2, pt1Sr1, pt2Sr1, true, out crossPt))
                    {
                        if (!pt1Sr1.PointOnLine(pt2Sr1, pt2) && !pt2.PointOnLine(pt2, pt2Sr1) || !sameDirect)
                        {
                            double packLine = crossPt.GetLength(pt1);
                            if (packLine > m_Epsilon)
                            {
                                if (Math.Abs(lineLength - packLine) < m_Epsilon && crossPt.CheckTheSamePoint(pt1Sr1))
                                {
                                    ptCross = crossPt;
                                    lineLength = packLine;
                                    numPt = iSearch + 1;
                                }
                                else if (lineLength > packLine && Math.Abs(lineLength - packLine) > m_Epsilon || !setPtCrs)
                                {
                                    ptCross = crossPt;
                                    lineLength = packLine;
                                    numPt = iSearch + 1;
                                }
                                setPtCrs = true;
                            }
                            continue;
                        }
                    }
                    if (pt2Next.PointOnLine(pt1Sr1, pt2Sr1))
                    {
                        if (sameDirect && !pt2Sr1.CheckTheSamePoint(pt2Next) && !pt1Sr1.CheckTheSamePoint(pt2Next))
                        {
                            ptCross = pt2;
                            numPt = iSearch + 1;
                            return true;
                        }
                    }
                }
            }
            return setPtCrs;
        }

        /// <summary>
        /// Returns true when pt matches the outline's first point, that is, when adding it would
        /// close the loop; an empty outline gives false.
        /// </summary>
        private bool CheckLoop(XYZArray sect, XYZ pt)
        {
            if (sect.Size != 0 && sect.get_Item(0).CheckTheSamePoint(pt))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Returns the largest and the smallest plan distance of the points from center, measuring
        /// each at the point's own height. A zero entry counts as unset and is overwritten by the
        /// next distance; distances 5, 3, 7 give {7, 3}.
        /// </summary>
        private double[] GetRadius(XYZArray array, XYZ center)
        {
            double[] range = new double[2] { 0, 0 };
            for (int i = 0; i < array.Size; i++)
            {
                XYZ pt = array.get_Item(i);
                XYZ cntr = new XYZ(center.X, center.Y, pt.Z);
                double length = pt.GetLength(cntr);
                if (range[0] == 0)
                {
                    range[0] = length;
                }
                if (range[1] == 0)
                {
                    range[1] = length;
                }
                if (range[0] < length)
                {
                    range[0] = length;
                }
                if (range[1] > length)
                {
                    range[1] = length;
                }
            }
            return range;
        }

        /// <summary>
        /// Writes the top or bottom outline of one face into sect. With middleBotTopSection, the
        /// points are split into four quadrants around the box centre and each quadrant keeps its
        /// outermost X and Y. The result is the rectangle where these extents overlap: X from the
        /// larger left value to the smaller right value, and Y likewise. A square (0,0)-(4,4) gives
        /// its own four corners. Without middleBotTopSection, every point is copied at Z = 0 with
        /// no filtering.
        /// </summary>
        private void GetSectionTopBotSolid(XYZArray boxArray, XYZArray array, bool middleBotTopSection, XYZArray sect)
        {
            if (middleBotTopSection)
            {
                // Centre of the face box, used to split the points into four quadrants.
                XYZ cnt = new XYZ(boxArray.get_Item(0).X + (boxArray.get_Item(1).X - boxArray.get_Item(0).X) / 2,
                    boxArray.get_Item(0).Y + (boxArray.get_Item(1).Y - boxArray.get_Item(0).Y) / 2,
                    boxArray.get_Item(0).Z + (boxArray.get_Item(1).Z - boxArray.get_Item(0).Z) / 2);

                if (array.Size != 0)
                {
                    // All four quadrant candidates start at the first point, so a quadrant without
                    // points keeps that point.
                    XYZ q1 = array.get_Item(0).Clone();
                    XYZ q2 = array.get_Item(0).Clone();
                    XYZ q3 = array.get_Item(0).Clone();
                    XYZ q4 = array.get_Item(0).Clone();

                    for (int i = 0; i < array.Size; i++)
                    {
                        XYZ pt = array.get_Item(i);
                        if (pt.X < cnt.X && pt.Y < cnt.Y)
                        {
                            if (q1.X > pt.X)
                            {
                                q1 = new XYZ(pt.X, q1.Y, q1.Z);
                            }
                            if (q1.Y > pt.Y)
                            {
                                q1 = new XYZ(q1.X, pt.Y, q1.Z);
                            }
                        }
                        if (pt.X < cnt.X && pt.Y > cnt.Y)
                        {
                            if (q2.X > pt.X)
                            {
                                q2 = new XYZ(pt.X, q2.Y, q2.Z);
                            }
                            if (q2.Y < pt.Y)
                            {
                                q2 = new XYZ(q2.X, pt.Y, q2.Z);
                            }
                        }
                        if (pt.X > cnt.X && pt.Y > cnt.Y)
                        {
                            if (q3.X < pt.X)
                            {
                                q3 = new XYZ(pt.X, q3.Y, q3.Z);
                            }
                            if (q3.Y < pt.Y)
                            {
                                q3 = new XYZ(q3.X, pt.Y, q3.Z);
                            }
                        }
                        if (pt.X > cnt.X && pt.Y < cnt.Y)
                        {
                            if (q4.X < pt.X)
                            {
                                q4 = new XYZ(pt.X, q4.Y, q4.Z);
                            }
                            if (q4.Y > pt.Y)
                            {
                                q4 = new XYZ(q4.X, pt.Y, q4.Z);
                            }
                        }
                    }
                    // q1 becomes the lower-left and q3 the upper-right corner of the overlap
                    // rectangle; q2 and q4 are derived from those two.
                    q1 = new XYZ(q1.X > q2.X ? q1.X : q2.X, q1.Y > q4.Y ? q1.Y : q4.Y, boxArray.get_Item(0).Z);
                    q3 = new XYZ(q3.X < q4.X ? q3.X : q4.X, q2.Y < q3.Y ? q2.Y : q3.Y, boxArray.get_Item(0).Z);
                    q2 = new XYZ(q1.X, q3.Y, q1.Z);
                    q4 = new XYZ(q3.X, q1.Y, q3.Z);

                    AddPt(q1, sect);
                    AddPt(q2, sect);
                    AddPt(q3, sect);
                    AddPt(q4, sect);
                    AddPt(q1, sect, false);
                }
            }
            else
            {
                for (int i = 0; i < array.Size; i++)
                {
                    XYZ pt = array.get_Item(i).Clone();
                    pt = new XYZ(pt.X, pt.Y, 0);
                    AddPt(pt, sect, false);
                }
            }
        }

        /// <summary>
        /// Returns the vertices of the face's triangulation mesh, closed by repeating the first
        /// vertex if needed. A null face gives an empty array.
        /// </summary>
        private XYZArray GetArrayFromFace(Face face)
        {
            Mesh mesh = null;
            XYZArray arr = new XYZArray();
            XYZArray outArr = new XYZArray();
            if (face != null)
            {
                mesh = face.Triangulate();
            }
            if (mesh != null)
            {
                arr = new XYZArray(mesh.Vertices);
            }
            for (int i = 0; i < arr.Size; i++)
            {
                outArr.Append(arr.get_Item(i));
            }
            // Closes the vertex list unless it already ends where it starts.
            if (outArr.Size > 0 && !outArr.get_Item(0).CheckTheSamePoint(outArr.get_Item(outArr.Size - 1)))
            {
                outArr.Append(outArr.get_Item(0));
            }
            return outArr;
        }


        #endregion

        /// <summary>
        /// Disposes every section that is set, clears the slots, end points and frame, and disposes
        /// the wrapped element as well, so callers must not use that element afterwards.
        /// </summary>
        public void Dispose()
        {
            if (m_sectionTop != null)
            {
                m_sectionTop.Dispose();
            }
            if (m_sectionBase != null)
            {
                m_sectionBase.Dispose();
            }
            if (m_sectionLong != null)
            {
                m_sectionLong.Dispose();
            }
            if (m_sectionWidth != null)
            {
                m_sectionWidth.Dispose();
            }
            m_sectionTop = null;
            m_sectionBase = null;
            m_sectionLong = null;
            m_sectionWidth = null;
            m_familyInst.Dispose();
            m_EndPoint = null;
            m_StartPoint = null;
            m_transform = null;
        }

        #region ShapeAnalize

        /// <summary>
        /// One merged shape: an outer loop and its hole loops.
        /// </summary>
        private class ShapeObject
        {
            public void Clear()
            {
                mainSect = null;
                holeSect.Clear();
            }

            /// <summary>
            /// True only when an outer loop exists and has points; AddShapeSect stores a shape only
            /// in that case.
            /// </summary>
            public bool CheckInitialize
            {
                get
                {
                    if (mainSect != null)
                    {
                        if (mainSect.Size == 0)
                        {
                            return false;
                        }
                        return true;
                    }
                    return false;
                }
            }
            public XYZArray mainSect;
            public List<XYZArray> holeSect = new List<XYZArray>();
        }

        /// <summary>
        /// Holds the merged shapes built so far. Each new outline is compared with the stored
        /// shapes in turn, and it either merges with a shape, takes a shape in as a hole, becomes a
        /// hole in a shape, or stays apart.
        /// </summary>
        private class ShapeAnalize
        {
            /// <summary>
            /// Orients the outline, reversing the caller's array in place if needed, then compares
            /// it with each stored shape. On Create or AddHole, the stored shape is removed and the
            /// combined result carries on to the next comparison; at the end a non-empty result is
            /// stored and true is returned. On Null or Aut, it returns false at once without
            /// storing; in the Aut case the outline has already been added as a hole of the stored
            /// shape. With no stored shapes, the outline is simply stored.
            /// </summary>
            public bool AddShapeSect(XYZArray section)
            {
                ShapeObject param1 = new ShapeObject();
                ShapeObject param2 = new ShapeObject();
                param1.mainSect = ConverToClockwise(section);
                int i = 0;
                if (m_Shape.Count > 0)
                {
                    do
                    {
                        // param2 is cleared by AnalizeShapes and filled with the combined shape.
                        typeAction act = AnalizeShapes(m_Shape[i], param1, param2);
                        switch (act)
                        {
                            case typeAction.Create:
                                param1 = param2;
                                param2 = new ShapeObject();
                                m_Shape.Remove(m_Shape[i]);
                                // Removing a shape shifts the later ones down, so i is stepped
                                // back to look at the same index again.
                                i--;
                                break;
                            case typeAction.AddHole:
                                param1 = param2;
                                param2 = new ShapeObject();
                                m_Shape.Remove(m_Shape[i]);
                                i--;
                                break;
                            case typeAction.Null:
                            case typeAction.Aut:
                                return false;
                        }
                        i++;
                    } while (i < m_Shape.Count);
                }
                if (param1.CheckInitialize)
                {
                    m_Shape.Add(param1);
                }
                return true;
            }
            
            public List<ShapeObject> getShape { get { return m_Shape; } }

            /// <summary>
            /// Outcome of comparing two shapes: Null means apart, Create means merged because the
            /// outlines cross, AddHole means the stored shape lies inside the new one, and Aut
            /// means the new one lies inside the stored one.
            /// </summary>
            private enum typeAction { Null, Create, AddHole, Aut }

            private List<ShapeObject> m_Shape = new List<ShapeObject>();

            /// <summary>
            /// The crossing points found on one edge of an outline, keyed by the edge index.
            /// </summary>
            private class shapeLine
            {
                public shapeLine(XYZ pt, int lineShape)
                {
                    m_pt.Add(pt);
                    m_LineShape = lineShape;
                }

                public int m_LineShape;
                public List<XYZ> m_pt = new List<XYZ>();
            }

            /// <summary>
            /// Walking state for one outline while AnalizeContour traces a merged loop. It holds
            /// the current edge index, the current point, the start point used to detect closing,
            /// whether the current point came from a crossing, and how many crossings the walk has
            /// used.
            /// </summary>
            private class shapeParam
            {
                private const double m_Eps = 0.00001;

                public void Clear()
                {
                    arraySect = null;
                    crossPt.Clear();
                    iNumerator = -1;
                    fstPt = null;
                    fstSem = false;
                    useCrossPt = 0;
                }

                /// <summary>
                /// Starts a new walk just before vertex startPt while keeping the crossings found
                /// earlier; Clear also drops the outline and the crossings.
                /// </summary>
                public void Start(int startPt)
                {
                    iNumerator = startPt - 1;
                    fstPt = null;
                    strPt = null;
                    fstSem = false;
                    useCrossPt = 0;
                }

                public XYZArray arraySect;
                private int useCrossPt = 0;
                private XYZ fstPt = null;
                private XYZ strPt = null;
                private bool fstSem = false;

                /// <summary>
                /// Files a crossing under its edge index, wrapped to the outline's vertex count,
                /// and creates the group on first use.
                /// </summary>
                public void Add(XYZ pt, int lineShape)
                {
                    int indx = getIndx(lineShape);
                    if (indx != -1)
                    {
                        crossPt[indx].m_pt.Add(pt);
                    }
                    else
                    {
                        crossPt.Add(new shapeLine(pt, lineShape));
                    }
                }

                public int CountCrossLine { get { return crossPt.Count; } }

                /// <summary>
                /// Counts distinct crossing points, skipping a point that also appears on a later
                /// edge and one equal to the last counted point. The count is compared with the
                /// crossings the walk used. False means some crossings were never visited, which
                /// AnalizeContourMain takes as the sign of a second loop.
                /// </summary>
                public bool CheckAllCrossPt
                {
                    get
                    {
                        int countCrossPt = 0;
                        XYZ lastCheck = null;
                        for (int i = 0; i < CountCrossLine; i++)
                        {
                            List<XYZ> list = crossPt[i].m_pt;
                            for (int j = 0; j < list.Count; j++)
                            {
                                bool unicalPt = true;
                                for (int k = i + 1; k < CountCrossLine; k++)
                                {
                                    if (searchTheSamePt(list[j], crossPt[k]))
                                    {
                                        unicalPt = false;
                                        break;
                                    }
                                }
                                if (unicalPt)
                                {
                                    if (lastCheck == null || !lastCheck.CheckTheSamePoint(list[j]))
                                    {
                                        lastCheck = list[j];
                                        countCrossPt++;
                                    }
                                }
                            }
                        }
                        if (useCrossPt != countCrossPt)
                        {
                            return false;
                        }
                        return true;
                    }
                }
                public List<shapeLine> crossPt = new List<shapeLine>();

                public XYZ GetPoint { get { return fstPt; } }

                /// <summary>
                /// Moves to the next vertex, which becomes the current point unless the current
                /// point came from a crossing. The first call records the start point. The walk
                /// continues until the current point returns to that start point, and then false is
                /// returned.
                /// </summary>
                public bool CheckNextLoop()
                {
                    iNumerator += 1;
                    int fstIndx = getMaxIndx;
                    int indx = REXGeomUtilityBase.GetIndxSect(fstIndx, iNumerator);
                    XYZ pt = arraySect.get_Item(indx);
                    if (!fstSem)
                    {
                        fstPt = pt;
                    }
                    if (strPt == null || !fstPt.CheckTheSamePoint(strPt))
                    {
                        if (strPt == null)
                        {
                            strPt = fstSem ? fstPt : pt;
                        }
                        fstSem = false;
                        return true;
                    }
                    return false;
                }

                /// <summary>
                /// If the current edge has crossings, jumps to the nearest one that lies ahead of
                /// the current point towards the edge's next vertex and is farther than m_Eps away.
                /// The point is marked so that the next CheckNextLoop keeps it. The first aligned
                /// crossing seeds the distance, and later ones replace it when they are no farther.
                /// </summary>
                public bool CheckCrossPt()
                {
                    int indx = getIndx(iNumerator);
                    if (indx != -1)
                    {
                        int indxNext = REXGeomUtilityBase.GetIndxSect(getMaxIndx, iNumerator + 1);
                        XYZ dirctionLoop = arraySect.get_Item(indxNext).SubXYZ(fstPt).UnitVector();
                        double length = 0;
                        List<XYZ> crsPt = crossPt[indx].m_pt;
                        indx = -1;
                        for (int i = 0; i < crsPt.Count; i++)
                        {
                            XYZ dirctionCross = crsPt[i].SubXYZ(fstPt);
                            double length1 = dirctionCross.GetLength();
                            dirctionCross = dirctionCross.UnitVector();
                            // Only crossings in the same direction as the edge, ahead of the
                            // current point, qualify.
                            if (dirctionCross.CheckTheSamePoint(dirctionLoop))
                            {
                                if (length < m_Eps)
                                {
                                    length = length1;
                                }
                                if (length1 <= length && length1 > m_Eps)
                                {
                                    indx = i;
                                    length = length1;
                                }
                            }
                        }
                        if (indx != -1)
                        {
                            useCrossPt += 1;
                            fstPt = crsPt[indx];
                            fstSem = true;
                            return true;
                        }
                    }
                    return false;
                }

                /// <summary>
                /// Places this outline's walk at the crossing pt, searching its crossing groups. If
                /// the vertex after that edge is not pt, the index is set one before the edge, so
                /// the next step stays on that edge. If pt is that vertex, the index is the edge
                /// itself, so the walk moves on. Returns false when pt is not a crossing of this
                /// outline.
                /// </summary>
                public bool SetNumByPt(XYZ pt)
                {
                    int indxMain = -2;
                    bool found = false;
                    for (int i = 0; i < crossPt.Count && !found; i++)
                        for (int j = 0; j < crossPt[i].m_pt.Count; j++)
                        {
                            if (crossPt[i].m_pt[j].CheckTheSamePoint(pt))
                            {
                                int indxNext = REXGeomUtilityBase.GetIndxSect(getMaxIndx, crossPt[i].m_LineShape + 1);
                                XYZ chkNext = arraySect.get_Item(indxNext);
                                if (!chkNext.CheckTheSamePoint(pt))
                                {
                                    indxMain = crossPt[i].m_LineShape - 1;
                                    found = true;
                                    break;
                                }
                                else
                                {
                                    indxMain = crossPt[i].m_LineShape;
                                }
                            }
                        }
                    if (indxMain != -2)
                    {
                        fstPt = pt;
                        fstSem = true;
                        useCrossPt += 1;
                        iNumerator = indxMain;
                        return true;
                    }
                    return false;
                }

                /// <summary>
                /// Wraps lineShape with GetIndxSect and returns the position of that edge's group,
                /// or -1.
                /// </summary>
                private int getIndx(int lineShape)
                {
                    lineShape = REXGeomUtilityBase.GetIndxSect(getMaxIndx, lineShape);
                    for (int i = 0; i < crossPt.Count; i++)
                    {
                        if (crossPt[i].m_LineShape == lineShape)
                        {
                            return i;
                        }
                    }
                    return -1;
                }

                private bool searchTheSamePt(XYZ pt, shapeLine param)
                {
                    if (pt != null)
                    {
                        for (int i = 0; i < param.m_pt.Count; i++)
                        {
                            if (pt.CheckTheSamePoint(param.m_pt[i]))
                            {
                                return true;
                            }
                        }
                    }
                    return false;
                }

                private int iNumerator = -1;

                /// <summary>
                /// Number of distinct vertices: the size, less one when the last point repeats the
                /// first.
                /// </summary>
                private int getMaxIndx
                {
                    get
                    {
                        if (arraySect.Size > 0 && arraySect.get_Item(0).CheckTheSamePoint(arraySect.get_Item(arraySect.Size - 1)))
                        {
                            return arraySect.Size - 1;
                        }
                        return arraySect.Size;
                    }
                }
            }

            /// <summary>
            /// Compares outline sect2 with stored shape sect1 and writes any combined shape into
            /// shpObj. If the outer loops cross, the merged outer loop is traced, each pair of
            /// holes is traced together or kept, and Create is returned. Otherwise containment
            /// decides. sect2 inside sect1 becomes a hole of sect1 (Aut). sect1 inside sect2 makes
            /// sect2 the outer loop with sect1 as its hole (AddHole). Anything else is Null.
            /// </summary>
            private typeAction AnalizeShapes(ShapeObject sect1, ShapeObject sect2, ShapeObject shpObj)
            {
                shpObj.Clear();
                shapeParam shp1Param = new shapeParam();
                shapeParam shp2Param = new shapeParam();
                shp1Param.Clear();
                shp1Param.arraySect = sect1.mainSect;
                shp2Param.Clear();
                shp2Param.arraySect = sect2.mainSect;
                if (AnalizeCrossSect(shp1Param, shp2Param))
                {
                    AnalizeContourMain(shp1Param, shp2Param, shpObj);
                    for (int i = 0; i < sect1.holeSect.Count; i++)
                    {
                        for (int j = 0; j < sect2.holeSect.Count; j++)
                        {
                            shp1Param.Clear();
                            shp1Param.arraySect = sect1.holeSect[i];
                            shp2Param.Clear();
                            shp2Param.arraySect = sect2.holeSect[j];
                            if (AnalizeCrossSect(shp1Param, shp2Param))
                            {
                                AnalizeContourOpen(shp1Param, shp2Param, shpObj);
                            }
                            else
                            {
                                // For holes that do not cross, the new hole is added to the result
                                // unless it lies inside the stored hole. The stored shape's hole
                                // is replaced by the new one when the new one contains it.
                                if (!CheckInside(shp1Param.arraySect, shp2Param.arraySect))
                                {
                                    shpObj.holeSect.Add(shp2Param.arraySect);
                                }
                                if (CheckInside(shp2Param.arraySect, shp1Param.arraySect))
                                {
                                    sect1.holeSect[i] = sect2.holeSect[j];
                                }
                            }
                        }
                    }
                    return typeAction.Create;
                }
                if (CheckInside(shp1Param.arraySect, shp2Param.arraySect))
                {
                    sect1.holeSect.Add(ConvertCoor(shp2Param.arraySect));
                    return typeAction.Aut;
                }
                if (CheckInside(shp2Param.arraySect, shp1Param.arraySect))
                {
                    shpObj.mainSect = shp2Param.arraySect;
                    shpObj.holeSect.Add(ConvertCoor(shp1Param.arraySect));
                    return typeAction.AddHole;
                }
                return typeAction.Null;
            }

            /// <summary>
            /// Records every point where an edge of one outline crosses an edge of the other, in
            /// both walking states, treating each loop as closed. Reports no crossing when none was
            /// recorded. It also reports none when the crossings at sect1 vertices that are also
            /// sect2 vertices number at least the vertex count of sect1.
            /// </summary>
            private bool AnalizeCrossSect(shapeParam shp1Param, shapeParam shp2Param)
            {
                int countCrossOutLoop = 0;
                XYZ pt = new XYZ();
                XYZArray sect1 = shp1Param.arraySect;
                XYZArray sect2 = shp2Param.arraySect;
                int maxSect1Loop = sect1.Size;
                int maxSect2Loop = sect2.Size;
                // A repeated closing point is left out of the edge count, so each edge is visited
                // once.
                if (sect1.Size > 0 && sect1.get_Item(0).CheckTheSamePoint(sect1.get_Item(sect1.Size - 1)))
                {
                    maxSect1Loop--;
                }
                if (sect2.Size > 0 && sect2.get_Item(0).CheckTheSamePoint(sect2.get_Item(sect2.Size - 1)))
                {
                    maxSect2Loop--;
                }
                for (int i = 0; i < maxSect1Loop; i++)
                {
                    int nextIndx = i + 1;
                    if (nextIndx == maxSect1Loop)
                    {
                        nextIndx = 0;
                    }
                    // Previous vertex index, wrapped by GetIndxSect, used for the direction of the
                    // incoming edge.
                    int prewIndx = REXGeomUtilityBase.GetIndxSect(maxSect1Loop, i - 1);
                    XYZ pt1p = sect1.get_Item(prewIndx);
                    XYZ pt1fLn = sect1.get_Item(i);
                    XYZ pt1lLn = sect1.get_Item(nextIndx);
                    XYZ vectr1p = pt1fLn.SubXYZ(pt1p);
                    XYZ vectr1f = pt1lLn.SubXYZ(pt1fLn);
                    vectr1p = vectr1p.UnitVector();
                    vectr1f = vectr1f.UnitVector();

                    for (int j = 0; j < maxSect2Loop; j++)
                    {
                        int nextIndx2 = j + 1;

                        if (nextIndx2 == maxSect2Loop)
                        {
                            nextIndx2 = 0;
                        }
                        XYZ pt2fLn = sect2.get_Item(j);
                        XYZ pt2lLn = sect2.get_Item(nextIndx2);

                        if (pt1fLn.PointCorssLine2D(pt1lLn, pt2fLn, pt2lLn, true, out pt))
                        {
                            int prewIndx2 = REXGeomUtilityBase.GetIndxSect(maxSect2Loop, j - 1);
                            XYZ pt2p = sect2.get_Item(prewIndx2);
                            XYZ vectr2p = pt2fLn.SubXYZ(pt2p);
                            XYZ vectr2f = pt2lLn.SubXYZ(pt2fLn);
                            vectr2p = vectr2p.UnitVector();
                            vectr2f = vectr2f.UnitVector();

                            // A crossing at a vertex where one outline's incoming edge runs the
                            // same way as the other's outgoing edge means the outlines only share
                            // a run, so no crossing is recorded.
                            if (pt2fLn.CheckTheSamePoint(pt) && vectr2p.CheckTheSamePoint(vectr1f) || 
                                pt1fLn.CheckTheSamePoint(pt) && vectr1p.CheckTheSamePoint(vectr2f))
                            {
                                continue;
                            }                            
                            if (pt1fLn.CheckTheSamePoint(pt))
                            {
                                if (pt2fLn.CheckTheSamePoint(pt) || pt2lLn.CheckTheSamePoint(pt))
                                {
                                    countCrossOutLoop++;
                                }                                
                            }
                            shp1Param.Add(pt, i);
                            shp2Param.Add(pt, j);
                        }
                    }
                }
                if (shp1Param.CountCrossLine == 0 || countCrossOutLoop >= maxSect1Loop)
                {
                    return false;
                }
                return true;
            }

            /// <summary>
            /// True when every point of sect2 is inside sect1 according to InsideObjectXY; an empty
            /// sect2 counts as inside.
            /// </summary>
            private bool CheckInside(XYZArray sect1, XYZArray sect2)
            {
                for (int i = 0; i < sect2.Size; i++)
                {
                    if (!sect1.InsideObjectXY(sect2.get_Item(i))) 
                    {
                        return false; 
                    }
                }
                return true;
            }

            /// <summary>
            /// Traces the merged outer loop, starting from the first vertex of sect1 outside sect2.
            /// If the walk left crossings unused, a second trace starts from an index given by
            /// GetInStartIndx against sect1, or failing that against sect2. That trace is stored
            /// reversed as a hole.
            /// </summary>
            private void AnalizeContourMain(shapeParam sect1, shapeParam sect2, ShapeObject shpObj)
            {
                int stIndx1 = GetOutStartIndx(sect1.arraySect, sect2.arraySect);
                XYZArray pt = AnalizeContour(sect1, sect2, stIndx1);
                shpObj.mainSect = pt;

                if (!sect1.CheckAllCrossPt)
                {
                    stIndx1 = GetInStartIndx(pt, sect1.arraySect);
                    if (stIndx1 >= 0)
                    {
                        pt = AnalizeContour(sect1, sect2, stIndx1);
                        shpObj.holeSect.Add(ConvertCoor(pt));
                    }
                    else
                    {
                        stIndx1 = GetInStartIndx(shpObj.mainSect, sect2.arraySect);
                        if (stIndx1 >= 0)
                        {
                            pt = AnalizeContour(sect2, sect1, stIndx1);
                            shpObj.holeSect.Add(ConvertCoor(pt));
                        }
                    }
                }
            }

            private void AnalizeContourOpen(shapeParam sect1, shapeParam sect2, ShapeObject shpObj)
            {
                int stIndx1 = GetOutStartIndx(sect1.arraySect, sect2.arraySect);
                XYZArray pt = AnalizeContour(sect1, sect2, stIndx1);
                shpObj.holeSect.Add(pt);
            }

            /// <summary>
            /// Walks sect1 from startIndx, switching to the other outline at every crossing and
            /// back again, and appends each point until the start point comes back. The walk stops
            /// early when the other outline does not know the crossing. It gives an empty result if
            /// it takes more steps than both outlines have points together. A non-empty result is
            /// closed by repeating its first point.
            /// </summary>
            private XYZArray AnalizeContour(shapeParam sect1, shapeParam sect2, int startIndx)
            {
                bool swapSect = false;
                XYZArray ptArr = new XYZArray();
                sect1.Start(startIndx);
                sect2.Start(0);
                shapeParam shpP = sect1;
                int count = 0;
                // Step limit that keeps the walk from circling forever.
                int checkMaxCount = sect1.arraySect.Size + sect2.arraySect.Size;
                while (shpP.CheckNextLoop())
                {
                    ptArr.Append(shpP.GetPoint);
                    if (shpP.CheckCrossPt())
                    {
                        XYZ chPt = shpP.GetPoint;
                        swapSect = !swapSect;
                        shpP = swapSect ? sect2 : sect1;
                        if (!shpP.SetNumByPt(chPt))
                        {
                            break;
                        }
                    }
                    count++;
                    if (count > checkMaxCount)
                    {
                        ptArr.Clear();
                        break;
                    }
                }
                if (ptArr.Size > 0)
                {
                    ptArr.Append(ptArr.get_Item(0));
                }
                return ptArr;
            }

            /// <summary>
            /// Index of the first vertex of sect1 outside sect2, or -1.
            /// </summary>
            private int GetOutStartIndx(XYZArray sect1, XYZArray sect2)
            {
                for (int i = 0; i < sect1.Size; i++)
                {
                    XYZ pt = sect1.get_Item(i);
                    if (!sect2.InsideObjectXY(pt))
                    {
                        return i; 
                    }
                }
                return -1;
            }

            /// <summary>
            /// Index of the first vertex of sect1 inside sect2, or -1.
            /// </summary>
            private int GetInStartIndx(XYZArray sect1, XYZArray sect2)
            {
                for (int i = 0; i < sect1.Size; i++)
                {
                    XYZ pt = sect1.get_Item(i);
                    if (sect2.InsideObjectXY(pt))
                    {
                        return i; 
                    }
                }
                return -1;
            }

            /// <summary>
            /// Returns the outline in the orientation where OrientSection is true, reversing the
            /// given array in place when it is not.
            /// </summary>
            private XYZArray ConverToClockwise(XYZArray sect) 
            {
                if (!sect.OrientSection())
                {
                    return ConvertCoor(sect);
                }
                return sect;
            }

            /// <summary>
            /// Reverses the array in place by swapping from both ends and returns the same
            /// instance; [a, b, c, d, a] becomes [a, d, c, b, a].
            /// </summary>
            private XYZArray ConvertCoor(XYZArray sect)
            {
                for (int j = sect.Size - 1, i = 0; i <= j; j--, i++)
                {
                    if (i != j)
                    {
                        XYZ ptI = sect.get_Item(i).Clone();
                        XYZ ptJ = sect.get_Item(j).Clone();
                        sect.set_Item(i, ptJ);
                        sect.set_Item(j, ptI);
                    }
                }
                return sect;
            }
        }

        #endregion

    }
}
