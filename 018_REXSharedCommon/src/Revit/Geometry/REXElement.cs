/*
 * Wraps a Revit element and turns its geometry into flat section outlines and section parameters.
 * Derived types collect the element's curves and solid faces with GetGeomElement, build a local
 * frame with one of the CreateTransform methods, and then use GetBox, the GetSection methods and
 * GetPatternFaces to get boxes, closed 2D polygons and matched faces in that frame.
 * CreateGeomSection passes a polygon to REXSectionGeometry and stores the resulting ParamSection
 * in one of four slots chosen by the cut type. Overlapping polygons from many faces are unioned
 * into an outline with holes by the nested SearchOutLine, which walks two polygons and switches
 * from one to the other at their crossings. Dispose releases the stored sections and the wrapped
 * element.
 */
namespace REX.Shared.Common.Revit.Geometry
{
    using Autodesk.Revit.DB;
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using Autodesk.Revit.UI;


    /// <summary>
    /// Holds one Revit element together with what has been derived from its geometry: start and end
    /// points, a local frame, a bounding box, matched faces and up to four analysed sections.
    /// Fields are protected and most helpers are protected or virtual, so derived types read the
    /// geometry and fill this state. The public Set_ properties and point setters let callers
    /// assign the frame and end points directly.
    /// </summary>
    public class REXElement : IDisposable
    {
        
        /// <summary>
        /// Tolerance for axis tests: a dot product of unit vectors whose absolute value lies within
        /// this of 1 counts as parallel, as in the cylinder-axis and horizontal-face checks of the
        /// arc section and in GetValuesSection.
        /// </summary>
        protected const double m_Eps = 1e-5;
        /// <summary>
        /// Tolerance for coordinate comparisons, such as matching a face's Z to the box bottom or
        /// top, testing a normal against Z, and grouping points of equal Y in GetSectionListForArc.
        /// </summary>
        protected const double m_Epsilon = 0.0001e0;

        /// <summary>
        /// One analysed section per cut direction; each stays null until CreateGeomSection succeeds
        /// for its cut, and a later failed analysis for the same cut sets it back to null.
        /// </summary>
        protected ParamSection m_sectionTop = null;
        protected ParamSection m_sectionBase = null;
        protected ParamSection m_sectionLong = null;
        protected ParamSection m_sectionWidth = null;
        /// <summary>
        /// Mode handed to REXSectionGeometry.Analyse in CreateGeomSection; the constructor sets it
        /// to ONLY_LINE and nothing in this class changes it.
        /// </summary>
        protected Common.Geometry.REXAnalizeType m_anlizeType;
        /// <summary>
        /// Classification of the element and of its curve; both start as NULL and are exposed here
        /// through getters only.
        /// </summary>
        protected REXElementType m_typeElement;
        protected REXCurveType m_typeCurveObj;
        /// <summary>
        /// The wrapped element; Dispose disposes it, so the reference the caller passed in cannot
        /// be used afterwards.
        /// </summary>
        protected Autodesk.Revit.DB.Element m_familyInst;
        /// <summary>
        /// Bounding box as a two-point XYZArray; it stays null until assigned, and dblBox converts
        /// whatever it holds at the time of the read.
        /// </summary>
        protected XYZArray m_Box = null;
        protected XYZ m_EndPoint;
        protected XYZ m_StartPoint;
        /// <summary>
        /// Local frame of the element; null until Set_Transform assigns it. dblTransform reads its
        /// members, so the frame must be set before that property is used.
        /// </summary>
        protected TransformRvt m_transform = null;
        /// <summary>
        /// List exposed through the faces property; null until assigned.
        /// </summary>
        protected List<PatternFace> m_faces = null;
        /// <summary>
        /// Command data given to the constructor, reachable by derived types through this protected
        /// field.
        /// </summary>
        protected ExternalCommandData m_CommandData = null;

        #region .ctr
        /// <summary>
        /// Records the element and command data and resets every derived slot to its empty state;
        /// no geometry is read here, so the sections stay null until CreateGeomSection or a derived
        /// type fills them.
        /// </summary>
        public REXElement(Autodesk.Revit.DB.Element familyInst, ExternalCommandData CommandData)
        {
            {
                m_typeCurveObj = REXCurveType.NULL;
                m_typeElement = REXElementType.NULL;
                m_anlizeType = Common.Geometry.REXAnalizeType.ONLY_LINE;
                m_Box = null;
                // End points start at the origin rather than null, so Length and the dbl point
                // properties return a value before real points are assigned.
                m_EndPoint = new XYZ();
                m_StartPoint = new XYZ();
                m_transform = null;
            }
            m_familyInst = familyInst;
            m_sectionTop = null;
            m_sectionBase = null;
            m_sectionLong = null;
            m_sectionTop = null;
            m_sectionWidth = null;
            m_faces = null;
            m_CommandData = CommandData;
        }

        /// <summary>
        /// Builds the empty state through the other constructor and then analyses points as the
        /// section for sectionCut. The bool from CreateGeomSection is dropped, so a failed analysis
        /// shows only as a null section property.
        /// </summary>
        public REXElement(Autodesk.Revit.DB.Element familyInstance, Autodesk.Revit.DB.XYZArray points, REXSectionTypeCut sectionCut, ExternalCommandData CommandData)
            : this(familyInstance, CommandData)
        {

            CreateGeomSection(points, sectionCut);
        }
        #endregion
        #region Properties
        public TransformRvt rvtTransform
        {
            get { return m_transform; }
        }


        public XYZArray rvtBox
        {
            get { return m_Box; }
        }

        public XYZ rvtEndPoint
        {
            get { return m_EndPoint; }
            set { m_EndPoint = value; }
        }

        public XYZ rvtStartPoint
        {
            get { return m_StartPoint; }
            set { m_StartPoint = value; }
        }

        /// <summary>
        /// Builds a new TransformDbl on each read by converting the three basis vectors and the
        /// origin of m_transform one by one; changing the returned object does not alter
        /// m_transform.
        /// </summary>
        public Common.Geometry.TransformDbl dblTransform
        {
            get
            {
                Common.Geometry.TransformDbl _transform = new Common.Geometry.TransformDbl();
                _transform.BasisX = Revit.Geometry.REXGeomUtility.XYZConvert(m_transform.BasisX);
                _transform.BasisY = Revit.Geometry.REXGeomUtility.XYZConvert(m_transform.BasisY);
                _transform.BasisZ = Revit.Geometry.REXGeomUtility.XYZConvert(m_transform.BasisZ);
                _transform.Origin = Revit.Geometry.REXGeomUtility.XYZConvert(m_transform.Origin);
                return _transform;
            }
        }
        /// <summary>
        /// Converts m_Box with XYZArrayConvert on every read, so the result reflects the box as it
        /// stands at that moment.
        /// </summary>
        public double[] dblBox
        {
            get { return Revit.Geometry.REXGeomUtility.XYZArrayConvert(m_Box); }
        }

        public double[] dblEndPoint
        {
            get { return Revit.Geometry.REXGeomUtility.XYZConvert(m_EndPoint); }
        }

        public double[] dblStartPoint
        {
            get { return Revit.Geometry.REXGeomUtility.XYZConvert(m_StartPoint); }
        }
        public Autodesk.Revit.DB.Element familyInst
        {
            get { return m_familyInst; }
        }

        public REXElementType typeElement
        {
            get { return m_typeElement; }
        }

        public REXCurveType typeCurveObj
        {
            get { return m_typeCurveObj; }
        }

        public ParamSection sectionTop
        {
            get { return m_sectionTop; }
        }

        public ParamSection sectionBase
        {
            get { return m_sectionBase; }
        }

        public ParamSection sectionLong
        {
            get { return m_sectionLong; }
        }

        public ParamSection sectionWidth
        {
            get { return m_sectionWidth; }
        }

        public List<PatternFace> faces
        {
            get { return m_faces; }
        }

        /// <summary>
        /// Distance between the start and the end point as computed by GetLength; virtual so
        /// derived types can supply another measure.
        /// </summary>
        public virtual double Length
        {
            get
            {
                return Revit.Geometry.REXGeomUtility.GetLength(m_StartPoint, m_EndPoint);
            }
            set
            {
            }
        }

        /// <summary>
        /// Write-only assignment of the frame; together with Set_StartPoint and Set_EndPoint these
        /// write the same fields as the read/write point properties above.
        /// </summary>
        public TransformRvt Set_Transform
        {
            set
            {
                m_transform = value;
            }
        }

        public XYZ Set_StartPoint
        {
            set
            {
                m_StartPoint = value;
            }
        }

        public XYZ Set_EndPoint
        {
            set
            {
                m_EndPoint = value;
            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Analyses points as a section and stores the outcome in the slot for sectionCut. The
        /// points are converted to the common form and analysed with m_anlizeType. On success the
        /// parameters are wrapped in a ParamSection and true is returned; on failure the slot is
        /// cleared and false is returned.
        /// </summary>
        protected bool CreateGeomSection(XYZArray points, REXSectionTypeCut sectionCut)
        {
            Common.Geometry.REXSectionGeometry section = new Common.Geometry.REXSectionGeometry();
            // Analyse works on the common point form, so the Revit points are converted first; its
            // result decides which branch runs.
            if (section.Analyse(Revit.Geometry.REXGeomUtility.REXxyzArrayConvert(points), m_anlizeType))
            {
                // transformSect is filled from the angle the analysis found, using the private
                // Transform helper, which rotates the three unit axes and leaves the origin unset.
                ParamSection paramSection = new ParamSection(section.Params);
                paramSection.transformSect = Transform(paramSection.angle);
                // Only the slot for this cut is replaced and the other three sections stay as they
                // were. A cut value outside the four listed stores nothing, yet the method still
                // returns true.
                switch (sectionCut)
                {
                    case REXSectionTypeCut.BASE:
                        m_sectionBase = paramSection;
                        break;
                    case REXSectionTypeCut.TOP:
                        m_sectionTop = paramSection;
                        break;
                    case REXSectionTypeCut.ALONG:
                        m_sectionLong = paramSection;
                        break;
                    case REXSectionTypeCut.WIDTH:
                        m_sectionWidth = paramSection;
                        break;
                    default:
                        break;
                }
                return true;
            }
            else
            {
                // Clearing the slot here means that a section from an earlier successful call does
                // not survive a failed re-analysis of the same cut.
                switch (sectionCut)
                {
                    case REXSectionTypeCut.BASE:
                        m_sectionBase = null;
                        break;
                    case REXSectionTypeCut.TOP:
                        m_sectionTop = null;
                        break;
                    case REXSectionTypeCut.ALONG:
                        m_sectionLong = null;
                        break;
                    case REXSectionTypeCut.WIDTH:
                        m_sectionWidth = null;
                        break;
                    default:
                        break;
                }
                return false;
            }


        }

     
        /// <summary>
        /// Convenience form for callers that need neither the instance transform nor the
        /// local-coordinate flag; both are computed into locals and discarded.
        /// </summary>
        protected REXCurveType GetGeomElement(GeometryElement geoElement, List<Curve> curves, List<Face[]> faces, bool analyzeInstance)
        {
            TransformRvt transformRvt = null;
            bool localCoord = false;
            return GetGeomElement(geoElement, curves, faces, ref transformRvt, ref localCoord, analyzeInstance);
        }

     
        /// <summary>
        /// Fills curves and faces from the top-level objects of geoElement and returns a
        /// classification of the curves. The lists are appended to, not cleared. Before the last
        /// two rules apply, a curve that is neither arc nor line gives NULL; otherwise any arc
        /// gives IS_ARC, else any line gives IS_LINE, else NULL. More than 50 curves gives
        /// IS_OTHER, and a NULL result with at least one face array also becomes IS_OTHER. Example:
        /// Line, Arc, Line gives IS_ARC; an Arc followed by a spline, plus one solid, gives
        /// IS_OTHER.
        /// </summary>
        protected REXCurveType GetGeomElement(GeometryElement geoElement,
                                              List<Curve> curves,
                                              List<Face[]> faces,
                                              ref TransformRvt transform,
                                              ref bool localCoord,
                                              bool analyzeInstance)
        {
            // localCoord is reset first so a value left in the caller's variable does not carry
            // over; the transform output is overwritten after the loop.
            localCoord = false;
            bool findCurveObject = false;
            Autodesk.Revit.DB.Transform transformSymbols = null;
            REXCurveType retCurveType = REXCurveType.NULL;

            foreach (var obj in geoElement.Objects)
            {
                Autodesk.Revit.DB.Arc arc = obj as Autodesk.Revit.DB.Arc;
                if (null != arc)
                {
                    curves.Add(arc);
                    // Only the first arc sets the type and locks it. Lines never set
                    // findCurveObject, so an arc that follows lines still turns IS_LINE into
                    // IS_ARC.
                    if (!findCurveObject)
                    {
                        retCurveType = REXCurveType.IS_ARC;
                        findCurveObject = true;
                    }
                }

                Autodesk.Revit.DB.Line line = obj as Autodesk.Revit.DB.Line;
                if (null != line)
                {
                    curves.Add(line);
                    // A line sets IS_LINE only while nothing has locked the type, so it does not
                    // override an arc or a generic curve seen earlier.
                    if (!findCurveObject)
                    {
                        retCurveType = REXCurveType.IS_LINE;
                    }
                }

                Autodesk.Revit.DB.Curve curve = obj as Autodesk.Revit.DB.Curve;
                // A curve that is neither an arc nor a line forces NULL and locks the type,
                // whatever was found before; the arc and line tests keep such curves from being
                // added a second time.
                if (null != curve && null == arc && null == line)
                {
                    curves.Add(curve);
                    retCurveType = REXCurveType.NULL;
                    findCurveObject = true;
                }


                Autodesk.Revit.DB.Solid solid1 = obj as Autodesk.Revit.DB.Solid;


                // Solids with no volume, faces or edges are skipped. Each remaining solid
                // contributes all of its faces as one array, so every entry added to faces stands
                // for one solid.
                if (null != solid1 && solid1.Volume != 0.0 && solid1.Faces.Size != 0 && solid1.Edges.Size != 0)
                {
                    FaceArray faceArray = solid1.Faces;
                    Face[] tmpfaces = new Face[faceArray.Size];
                    for (int i = 0; i < faceArray.Size; i++)
                    {
                        tmpfaces[i] = faceArray[i];
                    }
                    if (tmpfaces.Length != 0)
                        faces.Add(tmpfaces);
                }


                Autodesk.Revit.DB.GeometryInstance geoInstance = obj as Autodesk.Revit.DB.GeometryInstance;
                if (null != geoInstance)
                {
                    // Instance geometry is read only when analyzeInstance is set, and then only
                    // the solids directly inside the symbol geometry; curves and nested instances
                    // there are not collected.
                    if (analyzeInstance)
                    {
                        foreach (var obj2 in geoInstance.SymbolGeometry.Objects)
                        {
                            solid1 = obj2 as Autodesk.Revit.DB.Solid;
                            if (null != solid1 && solid1.Volume != 0.0 && solid1.Faces.Size != 0 && solid1.Edges.Size != 0)
                            {

                                FaceArray faceArray = solid1.Faces;
                                Face[] tmpfaces = new Face[faceArray.Size];
                                for (int i = 0; i < faceArray.Size; i++)
                                {
                                    tmpfaces[i] = faceArray[i];
                                }
                                if (tmpfaces.Length != 0)
                                {
                                    faces.Add(tmpfaces);
                                    // Symbol geometry is in the symbol's own coordinates rather
                                    // than the project's, so the flag tells later helpers to skip
                                    // their global-to-local conversion for these faces.
                                    localCoord = true;
                                }
                            }
                        }
                        // Each analysed instance overwrites this, so only the last instance's
                        // transform is returned. With no analysed instance it stays null, and
                        // ConvertTransformRvt then returns a TransformRvt with nothing assigned.
                        transformSymbols = geoInstance.Transform;
                    }
                }
            }
            transform = ConvertTransformRvt(transformSymbols);
            // A large curve count is treated as a shape outside the simple cases. The return that
            // follows keeps any non-NULL type and turns NULL into IS_OTHER when solids were found,
            // so geometry made only of faces is not reported as NULL.
            if (curves.Count > 50)
                retCurveType = REXCurveType.IS_OTHER;
            // Exist curves or exist only faces
            return REXCurveType.NULL != retCurveType || faces.Count == 0 ? retCurveType : REXCurveType.IS_OTHER;
        }

        /// <summary>
        /// Box of solids from their triangulated faces: every mesh vertex goes into one cloud, and
        /// GetBoundaryBox reduces the cloud to two corners in the faces' own coordinates. AddPt
        /// skips only points equal to the first or last kept point, which cannot change a box.
        /// </summary>
        protected XYZArray GetBox(List<Face[]> faces)
        {
            XYZArray boundingBox = new XYZArray();
            foreach (var faceArray in faces)
            {
                for (int i = 0; i < faceArray.Length; i++)
                {
                    XYZArray triangles = GetTriangles(faceArray[i]);
                    foreach (XYZ pt in triangles)
                    {
                        AddPt(pt, boundingBox);
                    }
                }
            }

            return Revit.Geometry.REXGeomUtility.GetBoundaryBox(boundingBox);
        }

        /// <summary>
        /// Box from curve end points only, so any part of an arc that bulges beyond its two ends
        /// lies outside the result.
        /// </summary>
        protected XYZArray GetBox(List<Curve> curve)
        {
            XYZArray boundingBox = new XYZArray();
            foreach (var _curve in curve)
            {
                AddPt(_curve.get_EndPoint(0), boundingBox);
                AddPt(_curve.get_EndPoint(1), boundingBox);
            }

            return Revit.Geometry.REXGeomUtility.GetBoundaryBox(boundingBox);
        }

        /// <summary>
        /// Box of several sections: each section is reduced to its two box corners first, and then
        /// the box of all these corners is taken.
        /// </summary>
        protected XYZArray GetBox(List<XYZArray> section)
        {
            XYZArray listBox = new XYZArray();
            for (int i = 0; i < section.Count; i++)
            {
                XYZArray tmpBox = Revit.Geometry.REXGeomUtility.GetBoundaryBox(section[i]);
                AddPt(tmpBox.get_Item(0), listBox);
                AddPt(tmpBox.get_Item(1), listBox);
            }

            XYZArray bBox = Revit.Geometry.REXGeomUtility.GetBoundaryBox(listBox);
            return bBox;
        }

        /// <summary>
        /// Same as the face box above, except that each vertex is mapped into transform with
        /// TransformSinglePt2Local first, so the box is aligned with that frame instead of the
        /// global axes.
        /// </summary>
        protected XYZArray GetBox(List<Face[]> faces, TransformRvt transform)
        {
            XYZArray boundingBox = new XYZArray();
            foreach (var faceArray in faces)
            {
                for (int i = 0; i < faceArray.Length; i++)
                {
                    XYZArray triangles = GetTriangles(faceArray[i]);
                    foreach (XYZ pt in triangles)
                    {
                        AddPt(Revit.Geometry.REXGeomUtility.TransformSinglePt2Local(pt, transform), boundingBox);
                    }
                }
            }

            return Revit.Geometry.REXGeomUtility.GetBoundaryBox(boundingBox);
        }

        /// <summary>
        /// Curve end-point box measured in the given frame; like the global version it ignores the
        /// bulge of arcs between their ends.
        /// </summary>
        protected XYZArray GetBox(List<Curve> curve, TransformRvt transform)
        {
            XYZArray boundingBox = new XYZArray();
            foreach (var _curve in curve)
            {
                AddPt(Revit.Geometry.REXGeomUtility.TransformSinglePt2Local(_curve.get_EndPoint(0), transform), boundingBox);
                AddPt(Revit.Geometry.REXGeomUtility.TransformSinglePt2Local(_curve.get_EndPoint(1), transform), boundingBox);
            }

            return Revit.Geometry.REXGeomUtility.GetBoundaryBox(boundingBox);
        }

        /// <summary>
        /// Section box in the given frame. The box of each section is taken before the transform,
        /// so only its two corners, not all of the section's points, are mapped into the frame.
        /// </summary>
        protected XYZArray GetBox(List<XYZArray> section, TransformRvt transform)
        {
            XYZArray listBox = new XYZArray();
            for (int i = 0; i < section.Count; i++)
            {
                XYZArray tmpBox = Revit.Geometry.REXGeomUtility.GetBoundaryBox(section[i]);
                AddPt(Revit.Geometry.REXGeomUtility.TransformSinglePt2Local(tmpBox.get_Item(0), transform), listBox);
                AddPt(Revit.Geometry.REXGeomUtility.TransformSinglePt2Local(tmpBox.get_Item(1), transform), listBox);
            }

            XYZArray bBox = Revit.Geometry.REXGeomUtility.GetBoundaryBox(listBox);
            return bBox;
        }

        /// <summary>
        /// Width of a section as the X extent of its box; an empty box gives 0. Example: points
        /// (0,0), (0.3,0), (0.3,0.5) and (0,0.5) give 0.3, and GetRect_H gives 0.5 for the same
        /// points.
        /// </summary>
        protected double GetRect_B(XYZArray section)
        {
            XYZArray bBox = Revit.Geometry.REXGeomUtility.GetBoundaryBox(section);
            if (bBox.Size != 0)
            {
                XYZ pt1 = bBox.get_Item(0);
                XYZ pt2 = bBox.get_Item(1);

                double size = Math.Abs(pt1.X - pt2.X);
                return size;
            }
            return 0;
        }

        /// <summary>
        /// Height counterpart of GetRect_B, using the Y extent of the box; an empty box likewise
        /// gives 0.
        /// </summary>
        protected double GetRect_H(XYZArray section)
        {
            XYZArray bBox = Revit.Geometry.REXGeomUtility.GetBoundaryBox(section);
            if (bBox.Size != 0)
            {
                XYZ pt1 = bBox.get_Item(0);
                XYZ pt2 = bBox.get_Item(1);
                double size = Math.Abs(pt1.Y - pt2.Y);
                return size;
            }
            return 0;
        }

        /// <summary>
        /// Turns a box into a closed rectangle in the XY plane at Z = 0. Example: corners (0,0,0)
        /// and (2,1,3) give (0,0), (0,1), (2,1), (2,0), (0,0). boxLoc needs at least two points.
        /// </summary>
        protected virtual XYZArray GetSectionForBox(XYZArray boxLoc)
        {
            XYZArray section = new XYZArray();
            XYZ pt1 = boxLoc.get_Item(0);
            XYZ pt2 = boxLoc.get_Item(1);
            XYZ newPt1 = new XYZ(pt1.X, pt1.Y, 0);
            XYZ newPt2 = new XYZ(pt1.X, pt2.Y, 0);
            XYZ newPt3 = new XYZ(pt2.X, pt2.Y, 0);
            XYZ newPt4 = new XYZ(pt2.X, pt1.Y, 0);
            AddPt(newPt1, section);
            AddPt(newPt2, section);
            AddPt(newPt3, section);
            AddPt(newPt4, section);
            // The closing point repeats the first, so the duplicate check is turned off; with the
            // check on, AddPt would reject the point as equal to the first one.
            AddPt(newPt1, section, false);
            return section;
        }

        /// <summary>
        /// Chains the first loop of a sketch profile into closed loops and expresses the points in
        /// a frame built from the sketch plane's X, Y, normal and origin. With no profile or no
        /// loops the result is empty; with a null plane the default TransformRvt is used.
        /// </summary>
        protected virtual XYZArray GetSectionForSketch(Sketch profile, Autodesk.Revit.DB.Plane plane)
        {
            CurveArray curvesArray = null;
            TransformRvt transform = new TransformRvt();
            // Only the first loop of the sketch profile is used; any further loops, such as
            // openings, are left out.
            if (null != profile)
                curvesArray = profile.Profile.Size > 0 ? profile.Profile[0] : null;
            if (null != plane)
            {
                transform.BasisX = plane.XVec;
                transform.BasisY = plane.YVec;
                transform.BasisZ = plane.Normal;
                transform.Origin = plane.Origin;

                // A frame whose Y axis points downward is first turned with RotateTransformAixsX;
                // RotateTransformAixsY is then applied in every case.
                if (plane.YVec.Z < 0)
                    transform = RotateTransformAixsX(transform);
                transform = RotateTransformAixsY(transform);
            }
            if (null != curvesArray)
            {
                XYZArray section = GetSectionForCurveArray(curvesArray);
                return Revit.Geometry.REXGeomUtility.TransformManyPt2Local(section, transform);
            }
            else
                return new XYZArray();
        }

        /// <summary>
        /// Chains the profile's curves into closed loops; profile itself must not be null, and a
        /// null curve array gives an empty section.
        /// </summary>
        protected virtual XYZArray GetSectionForProfile(Profile profile)
        {
            CurveArray curvesArray = profile.Curves;
            if (null != curvesArray)
                return GetSectionForCurveArray(curvesArray);
            else
                return new XYZArray();
        }

        /// <summary>
        /// Each curve is tessellated into its own polyline, in array order, and the polylines are
        /// then joined end to end by GetSectionForListArray.
        /// </summary>
        protected virtual XYZArray GetSectionForCurveArray(CurveArray curves)
        {
            XYZArray array;
            List<XYZArray> listArray = new List<XYZArray>();
            for (int i = 0; i < curves.Size; i++)
            {
                array = new XYZArray(curves[i].Tessellate());
                listArray.Add(array);
            }

            return GetSectionForListArray(listArray);
        }

        /// <summary>
        /// Joins polylines end to end into closed loops. The first polyline seeds an open chain.
        /// The remaining ones are scanned for one that closes the chain (its ends meet both chain
        /// ends), one that starts where the chain ends, or one that ends there and is reversed.
        /// Each closed chain is appended to the result and a new chain is seeded; a chain that
        /// nothing extends is dropped. listArray is emptied as pieces are used, and with a single
        /// polyline nothing is joined, so the result is empty.
        /// </summary>
        protected virtual XYZArray GetSectionForListArray(List<XYZArray> listArray)
        {
            int i = -1;
            XYZArray arr = null;
            XYZArray section = new XYZArray();
            XYZArray retSection = new XYZArray();

            if (listArray.Count > 0)
            {
                arr = listArray[0];

                if (null != arr)
                {
                    for (int j = 0; j < arr.Size; j++)
                    {
                        XYZ pt = arr.get_Item(j);
                        AddPt(pt, section);
                    }
                    // The seed piece is removed so the scan below sees only the pieces not yet
                    // used.
                    listArray.RemoveAt(0);
                }

                if (section.Size != 0 && listArray.Count >= 1)
                {
                    do
                    {
                        // i walks through the remaining pieces. Every successful join sets it back
                        // to -1, so the scan restarts at the first piece, since a piece skipped
                        // earlier may now fit the new chain end.
                        i++;
                        arr = listArray[i];
                        if (null != arr)
                        {
                            XYZ ptFirst = arr.get_Item(0);
                            XYZ ptEnd = arr.get_Item(arr.Size - 1);
                            XYZ ptExistFirst = section.get_Item(0);
                            XYZ ptExistEnd = section.get_Item(section.Size - 1);

                            // Closing case, forward or reversed. Example with unit-square sides A
                            // (0,0)-(1,0), B (1,1)-(1,0), C (0,1)-(1,1) and D (0,0)-(0,1): A seeds
                            // the chain, B and C are appended reversed through the third branch,
                            // and D then meets both ends with its first point on the chain's first
                            // point, so reverse is true and (0,0) is appended to close the loop.
                            if ((Revit.Geometry.REXGeomUtility.CheckTheSamePoint(ptExistFirst, ptEnd) && Revit.Geometry.REXGeomUtility.CheckTheSamePoint(ptExistEnd, ptFirst)) ||
                                (Revit.Geometry.REXGeomUtility.CheckTheSamePoint(ptExistFirst, ptFirst) && Revit.Geometry.REXGeomUtility.CheckTheSamePoint(ptExistEnd, ptEnd)))
                            {
                                bool reverse = Revit.Geometry.REXGeomUtility.CheckTheSamePoint(ptExistFirst, ptFirst) && Revit.Geometry.REXGeomUtility.CheckTheSamePoint(ptExistEnd, ptEnd);
                                // k starts at 1 to skip the shared junction point; duplicate
                                // checks are off so that the closing point, equal to the chain's
                                // first point, is kept.
                                for (int k = 1; k < arr.Size; k++)
                                {
                                    XYZ pt = arr.get_Item(reverse ? arr.Size - 1 - k : k);
                                    AddPt(pt, section, false);
                                }


                                listArray.RemoveAt(i);
                                i = 0;
                                // The closed loop is copied into the result; several loops end up
                                // one after another in the same array.
                                for (int j = 0; j < section.Size; j++)
                                {
                                    AddPt(section.get_Item(j), retSection, false);
                                }
                                if (listArray.Count == 0) break;

                                // Another chain is seeded from the next unused piece, and the scan
                                // restarts from the beginning of the list.
                                section = new XYZArray();
                                arr = listArray[0];
                                for (int j = 0; j < arr.Size; j++)
                                {
                                    XYZ pt = arr.get_Item(j);

                                    AddPt(pt, section);
                                }
                                listArray.RemoveAt(0);
                                i = -1;
                            }
                            else if (Revit.Geometry.REXGeomUtility.CheckTheSamePoint(ptExistEnd, ptFirst))
                            {
                                // The piece starts where the chain ends, so its points after the
                                // shared first one are appended in order.
                                for (int k = 1; k < arr.Size; k++)
                                {
                                    XYZ pt = arr.get_Item(k);
                                    AddPt(pt, section);
                                }
                                listArray.RemoveAt(i);
                                i = -1;
                            }
                            else if (Revit.Geometry.REXGeomUtility.CheckTheSamePoint(ptExistEnd, ptEnd))
                            {
                                // The piece ends where the chain ends, so it is appended backwards
                                // from its second-to-last point, again skipping the shared point.
                                for (int k = arr.Size - 2; k >= 0; k--)
                                {
                                    XYZ pt = arr.get_Item(k);
                                    AddPt(pt, section);
                                }
                                listArray.RemoveAt(i);
                                i = -1;
                            }
                        }

                        // The scan reached the last piece without a join, so the open chain cannot
                        // be closed: it is discarded and a new chain is seeded from the first
                        // remaining piece.
                        if (i == listArray.Count - 1 && listArray.Count != 0)
                        {
                            section.Clear();
                            arr = listArray[0];
                            for (int j = 0; j < arr.Size; j++)
                            {
                                XYZ pt = arr.get_Item(j);
                                AddPt(pt, section);
                            }
                            listArray.RemoveAt(0);
                            i = -1;
                        }
                    } while (listArray.Count > 0);
                }
            }
            return retSection;
        }

        /// <summary>
        /// Finds, for each side of the box, a planar face lying on that side and wraps it in a
        /// PatternFace with the side's type. A box without exactly two points gives null. The loop
        /// runs once per entry of the array from GetXYZNormalVectors: index i picks corner i / 3
        /// and unit axis i % 3, so i = 4 means corner 1, normal (0,1,0) and BACK_1. An exception
        /// ends the scan, and the faces collected so far are returned.
        /// </summary>
        protected virtual List<PatternFace> GetPatternFaces(List<Face[]> faces, XYZArray boxLoc, XYZArray section, TransformRvt transform, bool localCoord)
        {
            List<PatternFace> patterns = null;
            try
            {
                if (2 == boxLoc.Size)
                {
                    patterns = new List<PatternFace>();
                    double[] normals = Revit.Geometry.REXGeomUtility.GetXYZNormalVectors(boxLoc);
                    int j = 0;
                    for (int i = 0; i < normals.Length; i++)
                    {
                        // i / 3 is integer division already, so t holds the whole quotient and the
                        // floor leaves it unchanged; i - 3 * j is then the axis index 0, 1 or 2.
                        double t = System.Convert.ToDouble(i / 3);
                        j = (int)(Math.Floor(t));

                        double[] tmpXYZ = new double[3];
                        tmpXYZ[(i - 3 * j)] = 1.0;

                        XYZ normal = Revit.Geometry.REXGeomUtility.ArrayConvert(tmpXYZ);
                        XYZ origin = boxLoc.get_Item(j);
                        REXFaceType typeFace = GetFaceType(REX.Shared.Common.Geometry.REXSectionType.RECTANGLE, i);
                        List<XYZArray> contour;
                        Face faceList = SearchFaceList(faces, origin, normal, transform, localCoord, out contour, false);
                        if (null != faceList)
                        {
                            PatternFace pattern = new PatternFace(origin, normal, faceList, typeFace, transform, contour);
                            patterns.Add(pattern);
                        }
                    }
                }
            }
            catch (Exception) { }
            return patterns;
        }

        /// <summary>
        /// Maps a side index to a face type by position in a fixed table per section shape. For
        /// RECTANGLE the six entries follow the order GetPatternFaces uses: X, Y and Z at the first
        /// corner (LEFT_1, FRONT_1, BOTTOM), then at the second (RIGHT_1, BACK_1, TOP). Other
        /// shapes give NONE, and an index past the end of the table throws
        /// IndexOutOfRangeException.
        /// </summary>
        protected REXFaceType GetFaceType(REX.Shared.Common.Geometry.REXSectionType sectionType, int index)
        {
            REXFaceType type = REXFaceType.NONE;
            REXFaceType[] tmpTRect = new REXFaceType[] { REXFaceType.LEFT_1, REXFaceType.FRONT_1, REXFaceType.BOTTOM, REXFaceType.RIGHT_1, REXFaceType.BACK_1, REXFaceType.TOP };
            REXFaceType[] tmpTSect = new REXFaceType[] { REXFaceType.RIGHT_1, REXFaceType.FRONT_3, REXFaceType.RIGHT_2, REXFaceType.FRONT_2, REXFaceType.LEFT_2, REXFaceType.FRONT_1, REXFaceType.LEFT_1, REXFaceType.BACK_1, REXFaceType.BOTTOM, REXFaceType.TOP };
            REXFaceType[] tmpLSect = new REXFaceType[] { REXFaceType.LEFT_1, REXFaceType.BACK_1, REXFaceType.RIGHT_1, REXFaceType.BACK_2, REXFaceType.RIGHT_2, REXFaceType.FRONT_1, REXFaceType.BOTTOM, REXFaceType.TOP };
            switch (sectionType)
            {
                case REX.Shared.Common.Geometry.REXSectionType.RECTANGLE:
                    type = tmpTRect[index];
                    break;
                case REX.Shared.Common.Geometry.REXSectionType.T_SECTION:
                    type = tmpTSect[index];
                    break;
                case REX.Shared.Common.Geometry.REXSectionType.L_SECTION:
                    type = tmpLSect[index];
                    break;
                default:
                    break;
            }
            return type;
        }

        /// <summary>
        /// Returns a planar face whose normal lies along normal and whose level on that axis equals
        /// orgin's, and fills contour with the box of every face that matched. Normals and
        /// triangles are mapped into transform unless localCoord is set, then flattened by the
        /// face's section angle. If several faces match, the last one is returned while every
        /// match's box stays in contour. With analyzeOrginLocation set, orgin must also lie inside
        /// the face's points in XY.
        /// </summary>
        protected virtual Face SearchFaceList(List<Face[]> faces, XYZ orgin, XYZ normal, TransformRvt transform,
            bool localCoord, out List<XYZArray> contour, bool analyzeOrginLocation)
        {
            Face tempList = null;
            contour = new List<XYZArray>();
            double[] xyzOrigin = Revit.Geometry.REXGeomUtility.XYZConvert(orgin);
            double[] xyzNormial = Revit.Geometry.REXGeomUtility.XYZConvert(normal);

            foreach (Face[] faceArray in faces)
            {
                foreach (Face faceItem in faceArray)
                {
                    var face = faceItem as PlanarFace;
                    if (null != face)
                    {
                        XYZ normalFace = face.Normal;
                        if (!localCoord)
                            normalFace = Revit.Geometry.REXGeomUtility.TransformVector2Local(normalFace, transform);
                        double[] xyzNormialFace = Revit.Geometry.REXGeomUtility.XYZConvert(normalFace);
                        // Absolute values let a face pointing either way along the axis match, so
                        // a normal of (0,0,-1) matches (0,0,1).
                        for (int i = 0; i < xyzNormialFace.Length; i++)
                        {
                            xyzNormialFace[i] = Math.Abs(xyzNormialFace[i]);
                        }
                        if (Common.Geometry.REXGeomUtilityBase.CheckTheSamePoint(xyzNormialFace, xyzNormial))
                        {

                            XYZArray triangles2 = GetTriangles(face);
                            if (!localCoord)
                                triangles2 = Revit.Geometry.REXGeomUtility.TransformManyPt2Local(triangles2, transform);


                            double Angle = Revit.Geometry.REXGeomUtility.GetAngleSection(triangles2);

                            if (Angle != 0)
                                triangles2 = Revit.Geometry.REXGeomUtility.TransofrmManyPtFlat2Local(triangles2, Angle);
                            XYZArray bBoxFTemp = Revit.Geometry.REXGeomUtility.GetBoundaryBox(triangles2);
                            double[] pt1 = Revit.Geometry.REXGeomUtility.XYZConvert(bBoxFTemp.get_Item(0));

                            // Multiplying by the axis normal keeps only the coordinate along that
                            // axis, so origin and face are compared by their level on it. Example:
                            // normal (0,0,1), origin (0,0,3) and a face box corner (-1,2,3) both
                            // reduce to (0,0,3) and match. With the 0/1 normals GetPatternFaces
                            // passes, repeating this in-place scaling on later faces leaves
                            // xyzOrigin unchanged.
                            for (int i = 0; i < xyzNormial.Length; i++)
                            {
                                pt1[i] = pt1[i] * xyzNormial[i];
                                xyzOrigin[i] = xyzOrigin[i] * xyzNormial[i];
                            }


                            if (Common.Geometry.REXGeomUtilityBase.CheckTheSamePoint(xyzOrigin, pt1))
                            {
                                if (!analyzeOrginLocation || Revit.Geometry.REXGeomUtility.InsideObjectXY(triangles2, orgin))
                                {

                                    tempList = face;
                                    contour.Add(bBoxFTemp);

                                }
                            }
                        }

                    }

                }
            }
            return tempList;
        }

        /// <summary>
        /// Four closed rectangles from a box: two identical plan rectangles in (X,Y), one in (Y,Z)
        /// and one in (X,Z), each with its first point repeated at the end. They are returned as
        /// plan, plan, (Y,Z), (X,Z), the same order as the bottom, top, cut-along-X and cut-along-Y
        /// outlines returned by GetSectionListForSolid.
        /// </summary>
        protected virtual List<XYZArray> GetSectionListForBox(XYZArray boxLoc)
        {
            XYZArray arr1 = new XYZArray();
            XYZArray arr2 = new XYZArray();
            XYZArray arr3 = new XYZArray();
            XYZArray arr4 = new XYZArray();
            XYZ pt1 = boxLoc.get_Item(0);
            XYZ pt2 = boxLoc.get_Item(1);


            XYZ tmpPt = new XYZ(pt1.X, pt1.Y, 0);
            XYZ tmpPt2 = new XYZ(pt1.X, pt2.Y, 0);
            XYZ tmpPt3 = new XYZ(pt2.X, pt2.Y, 0);
            XYZ tmpPt4 = new XYZ(pt2.X, pt1.Y, 0);

            // Append is used instead of AddPt, so the closing point is kept without a duplicate
            // check.
            arr1.Append(tmpPt);
            arr1.Append(tmpPt2);
            arr1.Append(tmpPt3);
            arr1.Append(tmpPt4);
            arr1.Append(tmpPt);

            tmpPt = new XYZ(pt1.X, pt1.Y, 0);
            tmpPt2 = new XYZ(pt1.X, pt2.Y, 0);
            tmpPt3 = new XYZ(pt2.X, pt2.Y, 0);
            tmpPt4 = new XYZ(pt2.X, pt1.Y, 0);

            arr2.Append(tmpPt);
            arr2.Append(tmpPt2);
            arr2.Append(tmpPt3);
            arr2.Append(tmpPt4);
            arr2.Append(tmpPt);



            tmpPt = new XYZ(pt1.X, pt1.Z, 0);
            tmpPt2 = new XYZ(pt1.X, pt2.Z, 0);
            tmpPt3 = new XYZ(pt2.X, pt2.Z, 0);
            tmpPt4 = new XYZ(pt2.X, pt1.Z, 0);

            arr3.Append(tmpPt);
            arr3.Append(tmpPt2);
            arr3.Append(tmpPt3);
            arr3.Append(tmpPt4);
            arr3.Append(tmpPt);


            tmpPt = new XYZ(pt1.Y, pt1.Z, 0);
            tmpPt2 = new XYZ(pt1.Y, pt2.Z, 0);
            tmpPt3 = new XYZ(pt2.Y, pt2.Z, 0);
            tmpPt4 = new XYZ(pt2.Y, pt1.Z, 0);

            arr4.Append(tmpPt);
            arr4.Append(tmpPt2);
            arr4.Append(tmpPt3);
            arr4.Append(tmpPt4);
            arr4.Append(tmpPt);

            List<XYZArray> sectionList = new List<XYZArray>();
            sectionList.Add(arr1);
            sectionList.Add(arr2);
            sectionList.Add(arr4);
            sectionList.Add(arr3);
            return sectionList;

        }

        /// <summary>
        /// Variant that keeps the raw points of the bottom and top faces rather than reducing them
        /// to a rectangle.
        /// </summary>
        protected virtual List<XYZArray> GetSectionListForSolid(List<Face[]> faces, XYZArray boxLoc, TransformRvt transform, bool localCoord)
        {
            return GetSectionListForSolid(faces, boxLoc, transform, localCoord, false);
        }

        /// <summary>
        /// Builds four outlines of the solids in the local frame: bottom, top, and the sections
        /// seen along local X and local Y. Horizontal planar faces at the box's bottom or top level
        /// are unrotated by their own angle, reduced by GetNewPlanCurves, rotated back and unioned
        /// per level. Each solid is then cut along X and Y by GetValuesSection and the cuts are
        /// unioned. If the bottom or top outline ends up empty, SectionForBoundBox builds it from
        /// the side outlines and the box.
        /// </summary>
        protected virtual List<XYZArray> GetSectionListForSolid(List<Face[]> faces, XYZArray boxLoc, TransformRvt transform,
                                                                bool localCoord, bool middleBotTopSection)
        {
            PlanarFace planarFace;
            List<XYZArray> sectionListBot = new List<XYZArray>();
            List<XYZArray> sectionListTop = new List<XYZArray>();
            List<XYZArray> sectionListLeft = new List<XYZArray>();
            List<XYZArray> sectionListRight = new List<XYZArray>();

            double MinZ = 0;
            double MaxZ = 0;
            double angle = 0;
            double minOrMaxValue = 0;
            // With anything other than a two-point box both levels stay 0, so only faces at Z = 0
            // can count as bottom or top.
            if (boxLoc.Size == 2)
            {
                MinZ = boxLoc.get_Item(0).Z;
                MaxZ = boxLoc.get_Item(1).Z;
            }
            XYZ PtZ = new XYZ(0, 0, 1);
            foreach (Face[] fcsArray in faces)
            {
                foreach (Face fce in fcsArray)
                {
                    planarFace = fce as PlanarFace;
                    if (planarFace != null)
                    {
                        XYZ nrml = planarFace.Normal;
                        if (!localCoord)
                        {
                            nrml = Revit.Geometry.REXGeomUtility.TransformVector2Local(nrml, transform);
                        }
                        // Horizontal faces only: the normal, taken into the local frame, must
                        // point along plus or minus Z within m_Epsilon.
                        if (Math.Abs(Math.Abs(nrml.Z) - Math.Abs(PtZ.Z)) < m_Epsilon)
                        {


                            XYZArray secTmp = GetTriangles(planarFace);
                            if (!localCoord)
                            {
                                secTmp = Revit.Geometry.REXGeomUtility.TransformManyPt2Local(secTmp, transform);
                            }
                            // The face is turned by its own section angle so its box is
                            // axis-aligned; the reduced points are turned back with the same angle
                            // before they are stored.
                            angle = Revit.Geometry.REXGeomUtility.GetAngleSection(secTmp);

                            if (angle != 0)
                                secTmp = Revit.Geometry.REXGeomUtility.TransofrmManyPtFlat2Local(secTmp, angle);
                            XYZArray bBoxTemp2 = Revit.Geometry.REXGeomUtility.GetBoundaryBox(secTmp);

                            XYZArray arr1 = new XYZArray();
                            XYZArray arr2 = new XYZArray();
                            // Both Z values of the face box must sit at the level, so only faces
                            // lying flat at the box bottom or top are used; a horizontal step part
                            // way up is ignored.
                            if (Math.Abs(bBoxTemp2.get_Item(0).Z - MinZ) < m_Epsilon && Math.Abs(bBoxTemp2.get_Item(1).Z - MinZ) < m_Epsilon)
                            {

                                GetNewPlanCurves(bBoxTemp2, secTmp, middleBotTopSection, arr1);
                            }
                            else if (Math.Abs(bBoxTemp2.get_Item(0).Z - MaxZ) < m_Epsilon && Math.Abs(bBoxTemp2.get_Item(1).Z - MaxZ) < m_Epsilon)
                            {
                                GetNewPlanCurves(bBoxTemp2, secTmp, middleBotTopSection, arr2);
                            }

                            if (arr1.Size != 0)
                                sectionListBot.Add(GetOrientSection(Revit.Geometry.REXGeomUtility.TransofrmManyPtFlat2Global(arr1, angle)));
                            if (arr2.Size != 0)
                                sectionListTop.Add(GetOrientSection(Revit.Geometry.REXGeomUtility.TransofrmManyPtFlat2Global(arr2, angle)));

                        }
                    }
                }
            }
            // Faces at the same level are unioned. RetSectionOutLines returns only the first
            // stored outline, so disjoint pieces beyond it do not appear in the result.
            XYZArray arr3 = RetSectionOutLines(sectionListBot);
            XYZArray arr4 = RetSectionOutLines(sectionListTop);
            minOrMaxValue = Revit.Geometry.REXGeomUtility.GetAngleSection(arr4);
            angle = Revit.Geometry.REXGeomUtility.GetAngleSection(arr3);
            // When the bottom and top angles differ and the top one is zero within m_Epsilon, the
            // side cuts are made without rotation; otherwise the bottom outline's angle is used.
            if (Math.Abs(minOrMaxValue - angle) > m_Epsilon && (Math.Abs(minOrMaxValue) < m_Epsilon && Math.Abs(minOrMaxValue) < 0.01))
                angle = 0;


            // Each solid, that is each face array, is cut separately along the rotated X and Y
            // axes, and the pieces are unioned below.
            foreach (Face[] fcsArray in faces)
            {
                XYZArray arrTemp = new XYZArray();
                XYZArray arrTemp2 = new XYZArray();

                GetValuesSection(fcsArray, angle, transform, localCoord, new XYZ(1, 0, 0), ref arrTemp);
                GetValuesSection(fcsArray, angle, transform, localCoord, new XYZ(0, 1, 0), ref arrTemp2);

                // The cut along X is kept as (Y, Z) points and the cut along Y as (X, Z), so both
                // become flat 2D outlines with height as their second coordinate.
                for (int i = 0; i < arrTemp.Size; i++)
                {
                    XYZ tmpPoint = arrTemp.get_Item(i);
                    ((List<XYZ>)arrTemp)[i] = new XYZ(tmpPoint.Y, tmpPoint.Z, 0);
                }

                for (int i = 0; i < arrTemp2.Size; i++)
                {
                    XYZ tmpPoint = arrTemp2.get_Item(i);
                    ((List<XYZ>)arrTemp2)[i] = new XYZ(tmpPoint.X, tmpPoint.Z, 0);
                }

                sectionListLeft.Add(GetOrientSection(arrTemp));
                sectionListRight.Add(GetOrientSection(arrTemp2));

            }
            XYZArray temp = RetSectionOutLines(sectionListLeft);
            XYZArray temp2 = RetSectionOutLines(sectionListRight);
            // An empty bottom or top outline, for example when no flat face lies at that level, is
            // replaced by a rectangle derived from the side outlines.
            if ((arr3.Size == 0 || arr4.Size == 0))
            {
                SectionForBoundBox(temp, temp2, boxLoc, arr3, arr4);
            }

            List<XYZArray> sectionList = new List<XYZArray>();
            sectionList.Add(arr3);
            sectionList.Add(arr4);
            sectionList.Add(temp);
            sectionList.Add(temp2);
            return sectionList;


        }

        /// <summary>
        /// Section of solids curved along an arc, given in the plane of radial offset and height.
        /// For each solid, vertical cylindrical faces become vertical segments at offset (arc
        /// radius minus face radius), and horizontal planar faces become segments spanning their
        /// nearest and farthest radius; these are chained into a loop, and the loops are unioned.
        /// Example: radius 10, faces at radius 9.8 and 10.2 and heights 0 to 0.5 give a 0.4 by 0.5
        /// rectangle from offset -0.2 to 0.2. The result goes to GetSectionListForArc.
        /// </summary>
        protected virtual List<XYZArray> GetSectionListForSolid(List<Face[]> faces, Arc arc, TransformRvt transform, bool localCoord)
        {

            // sign is -1 when GetOrientSetionArc returns true and multiplies every offset below,
            // flipping the offset axis.
            int sign = GetOrientSetionArc(arc) ? -1 : 1;
            XYZ axisCenter = Revit.Geometry.REXGeomUtility.TransformSinglePt2Local(arc.Center, transform);
            List<XYZArray> sectionList = new List<XYZArray>();
            List<XYZArray> sectionListCylBot = new List<XYZArray>();
            XYZ axisCyl = new XYZ(0, 0, 1);
            foreach (Face[] faceArray in faces)
            {
                // Segments are collected per solid; GetSectionForListArray then consumes the list.
                sectionList.Clear();
                for (int i = 0; i < faceArray.Length; i++)
                {
                    CylindricalFace cylindFace = faceArray[i] as CylindricalFace;
                    if (cylindFace != null)
                    {
                        XYZ tmpAxis = Revit.Geometry.REXGeomUtility.TransformVector2Local(cylindFace.Axis, transform);
                        // Only cylinders whose axis is vertical in the local frame are used; such
                        // a surface is a wall at a fixed radius.
                        if (Math.Abs(Math.Abs(Revit.Geometry.REXGeomUtility.MultiplyScalar(tmpAxis, axisCyl)) - 1) < m_Eps)
                        {
                            // Get section of the cylinder
                            XYZArray section1 = GetTriangles(cylindFace);
                            //Transform from global to transform instance
                            if (!localCoord)
                            {
                                section1 = Revit.Geometry.REXGeomUtility.TransformManyPt2Local(section1, transform);
                            }
                            //Get Envelop cilinder (box cilinder)
                            XYZArray bBoxTemp2 = Revit.Geometry.REXGeomUtility.GetBoundaryBox(section1);
                            //Calculate R in our arc
                            XYZ pt = section1.get_Item(0);
                            // The center is moved to the vertex's height so the distance is purely
                            // horizontal, which makes R the face's radius.
                            axisCenter = new XYZ(axisCenter.X, axisCenter.Y, pt.Z);
                            double R = Revit.Geometry.REXGeomUtility.GetLength(pt, axisCenter);
                            //Create section circle
                            XYZArray arrCycl = new XYZArray();
                            XYZ tmpPt1 = new XYZ(((arc.Radius - R) * sign), bBoxTemp2.get_Item(0).Z, 0);
                            XYZ tmpPt2 = new XYZ(((arc.Radius - R) * sign), bBoxTemp2.get_Item(1).Z, 0);
                            AddPt(tmpPt1, arrCycl);
                            AddPt(tmpPt2, arrCycl);
                            sectionList.Add(arrCycl);
                        }
                    }


                    PlanarFace planarFace = faceArray[i] as PlanarFace;
                    if (planarFace != null)
                    {
                        XYZ nrml = Revit.Geometry.REXGeomUtility.TransformVector2Local(planarFace.Normal, transform);
                        // Only planar faces with a vertical normal, that is horizontal faces such
                        // as the top and bottom, add a segment.
                        if (Math.Abs(Math.Abs(Revit.Geometry.REXGeomUtility.MultiplyScalar(nrml, axisCyl)) - 1) < m_Eps)
                        {
                            // Get section line of the cut plane
                            XYZArray secTmp = GetTriangles(planarFace);
                            //Transform from global to transform instance
                            if (!localCoord)
                            {
                                secTmp = Revit.Geometry.REXGeomUtility.TransformManyPt2Local(secTmp, transform);
                            }
                            //Get Envelop Curve (box Curve)
                            XYZArray bBoxTemp2 = Revit.Geometry.REXGeomUtility.GetBoundaryBox(secTmp);
                            //Calculate DX and DY in our arc
                            double[] dXY = GetDisTanceFormArc(secTmp, axisCenter);
                            //Create section Line
                            XYZArray arrCycl = new XYZArray();
                            // dXY holds the largest and then the smallest radial distance, so the
                            // segment runs from the outer edge at the box's first Z to the inner
                            // edge at its second Z.
                            XYZ tmpPt1 = new XYZ(((arc.Radius - dXY[0]) * sign), bBoxTemp2.get_Item(0).Z, 0);
                            XYZ tmpPt2 = new XYZ(((arc.Radius - dXY[1]) * sign), bBoxTemp2.get_Item(1).Z, 0);
                            AddPt(tmpPt1, arrCycl);
                            AddPt(tmpPt2, arrCycl);
                            sectionList.Add(arrCycl);
                        }
                    }
                }
                // Chaining per solid gives each solid its own closed cross-section before the
                // union.
                sectionListCylBot.Add(GetSectionForListArray(sectionList));
            }


            XYZArray sectionCil = RetSectionOutLines(sectionListCylBot);

            if (sectionCil != null)
            {
                return GetSectionListForArc(arc, sectionCil);
            }
            else
                return new List<XYZArray>();
        }

        /// <summary>
        /// Unrolls the arc: every outline built here uses distance along the arc, 0 to the arc
        /// length, as X and an offset of the cross-section as Y. arr1 spans the X range of sorted
        /// points sharing the first point's Y, arr2 does the same for the last point's Y, and arr3
        /// spans from the first to the last sorted point's X. The list is arr1, arr2, sectionW
        /// unchanged, arr3; an empty or null sectionW gives an empty list. Example: first-row X
        /// from -0.2 to 0.2 and arc length 6 give arr1 (0,-0.2), (6,-0.2), (6,0.2), (0,0.2),
        /// (0,-0.2).
        /// </summary>
        protected virtual List<XYZArray> GetSectionListForArc(Arc arc, XYZArray sectionW)
        {


            XYZArray arr1 = new XYZArray();
            XYZArray arr2 = new XYZArray();
            XYZArray arr3 = new XYZArray();

            if (sectionW != null && sectionW.Size > 0)
            {
                double[,] arr_ = SectPointConvert(sectionW);
                Common.Geometry.REXGeomUtilityBase.QuickSortSpec(ref arr_, 1);

                int minValue = 0;
                int minValue2 = 0;
                int maxValue = arr_.GetUpperBound(1);
                int maxValue2 = arr_.GetUpperBound(1);
                double arcLength = arc.Length;
                // The min pair compares against the first column's Y and the max pair against the
                // last column's Y, each within m_Epsilon; the plain indices keep the smallest X
                // and the indices ending in 2 keep the largest.
                for (int i = 0; i <= arr_.GetUpperBound(1); i++)
                {
                    if (Math.Abs(arr_[1, minValue] - arr_[1, i]) < m_Epsilon)
                    {
                        if (arr_[0, minValue] > arr_[0, i]) minValue = i;
                    }

                    if (Math.Abs(arr_[1, maxValue] - arr_[1, i]) < m_Epsilon)
                    {
                        if (arr_[0, maxValue] > arr_[0, i]) maxValue = i;
                    }


                    if (Math.Abs(arr_[1, minValue2] - arr_[1, i]) < m_Epsilon)
                    {
                        if (arr_[0, minValue2] < arr_[0, i]) minValue2 = i;
                    }

                    if (Math.Abs(arr_[1, maxValue2] - arr_[1, i]) < m_Epsilon)
                    {
                        if (arr_[0, maxValue2] < arr_[0, i]) maxValue2 = i;
                    }
                }




                XYZ tmpPt = new XYZ(0, arr_[0, minValue], 0);
                AddPt(tmpPt, arr1);
                tmpPt = new XYZ(arcLength, arr_[0, minValue], 0);
                AddPt(tmpPt, arr1);
                tmpPt = new XYZ(arcLength, arr_[0, minValue2], 0);
                AddPt(tmpPt, arr1);
                tmpPt = new XYZ(0, arr_[0, minValue2], 0);
                AddPt(tmpPt, arr1);
                tmpPt = new XYZ(0, arr_[0, minValue], 0);
                // Closing points are added without the duplicate check because they repeat the
                // first point.
                AddPt(tmpPt, arr1, false);
                tmpPt = new XYZ(0, arr_[0, maxValue], 0);
                AddPt(tmpPt, arr2);
                tmpPt = new XYZ(arcLength, arr_[0, maxValue], 0);
                AddPt(tmpPt, arr2);
                tmpPt = new XYZ(arcLength, arr_[0, maxValue2], 0);
                AddPt(tmpPt, arr2);
                tmpPt = new XYZ(0, arr_[0, maxValue2], 0);
                AddPt(tmpPt, arr2);
                tmpPt = new XYZ(0, arr_[0, maxValue], 0);
                AddPt(tmpPt, arr2, false);


                // If the first and last columns share the same X, the second-to-last column's X is
                // used for the far side of arr3 instead.
                double val = Math.Abs(arr_[0, arr_.GetUpperBound(1)] - arr_[0, 0]) < m_Epsilon ? arr_[0, arr_.GetUpperBound(1) - 1] : arr_[0, arr_.GetUpperBound(1)];
                tmpPt = new XYZ(0, arr_[0, 0], 0);
                AddPt(tmpPt, arr3);
                tmpPt = new XYZ(0, val, 0);
                AddPt(tmpPt, arr3);
                tmpPt = new XYZ(arcLength, val, 0);
                AddPt(tmpPt, arr3);
                tmpPt = new XYZ(arcLength, arr_[0, 0], 0);
                AddPt(tmpPt, arr3);
                tmpPt = new XYZ(0, arr_[0, 0], 0);
                AddPt(tmpPt, arr3, false);

                List<XYZArray> listArray = new List<XYZArray>();
                listArray.Add(arr1);
                listArray.Add(arr2);
                listArray.Add(sectionW);
                listArray.Add(arr3);

                return listArray;
            }

            return new List<XYZArray>();
        }


        #region New TransformRvt
        /// <summary>
        /// Returns a new frame with Z negated, X kept and Y rebuilt from the new Z and X with
        /// MultiplyVector; the origin is carried over.
        /// </summary>
        protected TransformRvt RotateTransformAixsX(TransformRvt transform)
        {
            TransformRvt retransform = new TransformRvt();

            retransform.BasisZ = new XYZ(-transform.BasisZ.X, -transform.BasisZ.Y, -transform.BasisZ.Z);
            retransform.BasisX = transform.BasisX;
            retransform.BasisY = Revit.Geometry.REXGeomUtility.MultiplyVector(retransform.BasisZ, retransform.BasisX);
            retransform.Origin = transform.Origin;

            return retransform;
        }

        /// <summary>
        /// Keeps Y, negates X and rebuilds Z from the new X and Y; the input frame itself is left
        /// as it was.
        /// </summary>
        protected TransformRvt RotateTransformAixsY(TransformRvt transform)
        {
            TransformRvt retransform = new TransformRvt();

            retransform.BasisY = transform.BasisY.CreateCopy();
            retransform.BasisX = new XYZ(-transform.BasisX.X, -transform.BasisX.Y, -transform.BasisX.Z);
            retransform.BasisZ = Revit.Geometry.REXGeomUtility.MultiplyVector(retransform.BasisX, retransform.BasisY);
            retransform.Origin = transform.Origin.CreateCopy();

            return retransform;
        }


        /// <summary>
        /// Returns a frame whose X is the old Y and whose Y is the old X negated, with Z rebuilt
        /// from them and the origin carried over.
        /// </summary>
        protected TransformRvt RotateTransformAixsZ(TransformRvt transform)
        {
            TransformRvt retransform = new TransformRvt();
            XYZ tmpBasisX = new XYZ(-transform.BasisX.X, -transform.BasisX.Y, -transform.BasisX.Z);


            retransform.BasisX = transform.BasisY;
            retransform.BasisY = tmpBasisX;
            retransform.BasisZ = Revit.Geometry.REXGeomUtility.MultiplyVector(retransform.BasisX, retransform.BasisY);
            retransform.Origin = transform.Origin;

            return retransform;
        }

        /// <summary>
        /// The Replace variants swap two basis vectors and keep the third and the origin; nothing
        /// is renormalised or rebuilt, so the handedness of the frame is reversed.
        /// </summary>
        protected TransformRvt ReplaceTransformAixsX(TransformRvt transform)
        {
            TransformRvt retransform = new TransformRvt();

            retransform.BasisX = transform.BasisX;
            retransform.BasisY = transform.BasisZ;
            retransform.BasisZ = transform.BasisY;
            retransform.Origin = transform.Origin;

            return retransform;
        }

        /// <summary>
        /// Swaps X and Z, keeping Y and the origin.
        /// </summary>
        protected TransformRvt ReplaceTransformAixsY(TransformRvt transform)
        {
            TransformRvt retransform = new TransformRvt();

            retransform.BasisX = transform.BasisZ;
            retransform.BasisY = transform.BasisY;
            retransform.BasisZ = transform.BasisX;
            retransform.Origin = transform.Origin;

            return retransform;
        }

        /// <summary>
        /// Swaps X and Y, keeping Z and the origin.
        /// </summary>
        protected TransformRvt ReplaceTransformAixsZ(TransformRvt transform)
        {
            TransformRvt retransform = new TransformRvt();

            retransform.BasisX = transform.BasisY;
            retransform.BasisY = transform.BasisX;
            retransform.BasisZ = transform.BasisZ;
            retransform.Origin = transform.Origin;

            return retransform;
        }
        #endregion
        /// <summary>
        /// Copies a Revit transform into the double-array form; a null input gives a TransformDbl
        /// with nothing assigned.
        /// </summary>
        protected Common.Geometry.TransformDbl ConvertTransformDbl(Autodesk.Revit.DB.Transform transform)
        {
            Common.Geometry.TransformDbl retTransform = new Common.Geometry.TransformDbl();
            if (null != transform)
            {
                retTransform.BasisX = Revit.Geometry.REXGeomUtility.XYZConvert(transform.BasisX);
                retTransform.BasisY = Revit.Geometry.REXGeomUtility.XYZConvert(transform.BasisY);
                retTransform.BasisZ = Revit.Geometry.REXGeomUtility.XYZConvert(transform.BasisZ);
                retTransform.Origin = Revit.Geometry.REXGeomUtility.XYZConvert(transform.Origin);
            }
            return retTransform;
        }

        /// <summary>
        /// Copies a Revit transform member by member; a null input gives a TransformRvt with
        /// nothing assigned, which is what GetGeomElement returns when no instance was analysed.
        /// </summary>
        protected TransformRvt ConvertTransformRvt(Autodesk.Revit.DB.Transform transform)
        {
            TransformRvt retTransform = new TransformRvt();
            if (null != transform)
            {
                retTransform.BasisX = transform.BasisX;
                retTransform.BasisY = transform.BasisY;
                retTransform.BasisZ = transform.BasisZ;
                retTransform.Origin = transform.Origin;
            }
            return retTransform;
        }

        /// <summary>
        /// Frame from the first two points of a driving line: X points from the first to the
        /// second, Y is X turned a quarter turn in plan with Z dropped, and Z comes from X and Y.
        /// Example: (0,0,0) and (3,4,0) give X (0.6,0.8,0), Y (-0.8,0.6,0) and origin (0,0,0). The
        /// line needs at least two points.
        /// </summary>
        protected TransformRvt CreateTransformFromArray(XYZArray drivingLine)
        {
            TransformRvt retTransform = new TransformRvt();
            XYZ Pt1 = drivingLine.get_Item(0);
            XYZ Pt2 = drivingLine.get_Item(1);

            XYZ vec = Revit.Geometry.REXGeomUtility.SubXYZ(Pt2, Pt1);
            retTransform.BasisX = Revit.Geometry.REXGeomUtility.UnitVector(vec);
            retTransform.BasisY = new XYZ(-retTransform.BasisX.Y, retTransform.BasisX.X, 0);
            retTransform.BasisY = Revit.Geometry.REXGeomUtility.UnitVector(retTransform.BasisY);
            retTransform.BasisZ = Revit.Geometry.REXGeomUtility.MultiplyVector(retTransform.BasisX, retTransform.BasisY);

            retTransform.Origin = Pt1;
            return retTransform;
        }

        /// <summary>
        /// Frame at the curve's start point. For a straight curve, X runs along the chord, Y is X
        /// rotated a quarter turn in plan and flattened, and Z is built from them. For an arc, Y
        /// points to the center, Z is up and X is built from Y and Z; if that X differs from the
        /// direction of the first tessellated segment (dot product below 0.9, about 26 degrees), Y
        /// is flipped to point away from the center and X is rebuilt.
        /// </summary>
        protected TransformRvt CreateTransformFromCurve(Curve curve)
        {
            XYZ pointStart = curve.get_EndPoint(0);
            XYZ pointEnd = curve.get_EndPoint(1);
            TransformRvt transforTemp = new TransformRvt();
            XYZ tmpOrigin = pointStart;
            XYZ vecX = Revit.Geometry.REXGeomUtility.SubXYZ(pointEnd, pointStart);
            vecX = Revit.Geometry.REXGeomUtility.UnitVector(vecX);
            XYZ vecY = Revit.Geometry.REXGeomUtility.TransofrmSinglePtFlat2Global(vecX, (Math.PI / 2));
            vecY = new XYZ(vecY.X, vecY.Y, 0);
            XYZ vecZ = Revit.Geometry.REXGeomUtility.MultiplyVector(vecX, vecY);
            Arc arc = curve as Arc;
            if (null != arc)
            {
                XYZArray array = new XYZArray(curve.Tessellate());
                if (array.Size >= 2)
                {
                    XYZ vecF1 = Revit.Geometry.REXGeomUtility.SubXYZ(array.get_Item(1), array.get_Item(0));
                    vecF1 = Revit.Geometry.REXGeomUtility.UnitVector(vecF1);
                    vecY = Revit.Geometry.REXGeomUtility.SubXYZ(arc.Center, pointStart);
                    vecY = Revit.Geometry.REXGeomUtility.UnitVector(vecY);
                    vecZ = new XYZ(0, 0, 1);
                    vecX = Revit.Geometry.REXGeomUtility.MultiplyVector(vecY, vecZ);
                    double val = Revit.Geometry.REXGeomUtility.MultiplyScalar(vecF1, vecX);
                    if (val < 0.9)
                    {
                        vecY = Revit.Geometry.REXGeomUtility.SubXYZ(pointStart, arc.Center);
                        vecY = Revit.Geometry.REXGeomUtility.UnitVector(vecY);
                        vecX = Revit.Geometry.REXGeomUtility.MultiplyVector(vecY, vecZ);
                    }
                }
            }
            transforTemp.BasisX = vecX;
            transforTemp.BasisY = vecY;
            transforTemp.BasisZ = vecZ;
            transforTemp.Origin = tmpOrigin;
            return transforTemp;
        }

        protected TransformRvt CreateTransformFromCurves(List<Curve> curves)
        {
            double maxLength0 = 0;
            double maxLength1 = 0;
            Arc arc = null;

            XYZ pt0 = new XYZ();
            XYZ pt1 = new XYZ();
            XYZ maxPt0 = new XYZ();
            XYZ maxPt1 = new XYZ();
            XYZ minPt0 = new XYZ();
            XYZ minPt1 = new XYZ();
            TransformRvt retValue = new TransformRvt();
            foreach (Curve item in curves)
            {
                pt0 = item.get_EndPoint(0);
                pt1 = item.get_EndPoint(1);
                double reb = Revit.Geometry.REXGeomUtility.GetLength(pt1, pt0);
                // Only the first arc is remembered; once it is set, horizontal curves are no
                // longer considered, since the arc then decides the frame.
                if (null == arc)
                    arc = item as Autodesk.Revit.DB.Arc;
                // The longest horizontal non-arc curve, which must be longer than the current one
                // by more than m_Epsilon, gives the X direction; the longest sloped or vertical
                // curve gives the height range.
                if (Math.Abs(pt0.Z - pt1.Z) < m_Epsilon && null == arc)
                {
                    if (maxLength0 < reb && (Math.Abs(maxLength0 - reb) > m_Epsilon))
                    {
                        maxPt0 = pt0;
                        maxPt1 = pt1;
                        maxLength0 = reb;
                    }
                }
                else if (Math.Abs(pt0.Z - pt1.Z) > m_Epsilon)
                {
                    if (maxLength1 < reb)
                    {
                        minPt0 = pt0;
                        minPt1 = pt1;
                        maxLength1 = reb;
                    }
                }
            }

            // Straight case: X runs along the longest horizontal curve, Z points up along the
            // longest non-horizontal curve or is (0,0,1) if there is none, and the origin sits at
            // the horizontal curve's start with Z halfway up the other curve. Example: horizontal
            // (0,0,3)-(5,0,3) and vertical (0,0,0)-(0,0,3) give X (1,0,0), Z (0,0,1) and origin
            // (0,0,1.5).
            if (null == arc)
            {
                XYZ vecX = Revit.Geometry.REXGeomUtility.UnitVector(Revit.Geometry.REXGeomUtility.SubXYZ(maxPt1, maxPt0));
                retValue.BasisX = vecX;
                XYZ vecZ = new XYZ(0, 0, 1);
                if (minPt0.Z < minPt1.Z)
                    vecZ = Revit.Geometry.REXGeomUtility.UnitVector(Revit.Geometry.REXGeomUtility.SubXYZ(minPt1, minPt0));
                if (minPt0.Z > minPt1.Z)
                    vecZ = Revit.Geometry.REXGeomUtility.UnitVector(Revit.Geometry.REXGeomUtility.SubXYZ(minPt0, minPt1));
                retValue.BasisZ = vecZ;
                retValue.BasisY = Revit.Geometry.REXGeomUtility.MultiplyVector(retValue.BasisZ, retValue.BasisX);

                XYZ tmpPt = new XYZ(maxPt0.X, maxPt0.Y, (minPt0.Z + ((minPt1.Z - minPt0.Z) / 2)));
                retValue.Origin = tmpPt;
            }
            else
            {
                // Arc case: the arc's own frame, with its origin moved to the mid height of the
                // longest non-horizontal curve, or to Z = 0 when there is none.
                retValue = CreateTransformFromCurve(arc);
                retValue.Origin = new XYZ(retValue.Origin.X, retValue.Origin.Y, (minPt0.Z + ((minPt1.Z - minPt0.Z) / 2)));
            }



            return retValue;
        }

        /// <summary>
        /// Moves the frame's origin to the start of the solids along local X, centred across local
        /// Y, at local Z = 0. Example: a local box (0,-0.2,0) to (5,0.2,3) gives local origin
        /// (0,0,0), which is mapped back to global. The frame object passed in is modified and
        /// returned.
        /// </summary>
        protected TransformRvt CreateTransformFromSolid(List<Face[]> faces, TransformRvt transformRvt)
        {
            XYZArray myBoundBoxFirst = GetBox(faces, transformRvt);
            XYZ tmpXYZ = new XYZ(myBoundBoxFirst.get_Item(0).X, myBoundBoxFirst.get_Item(0).Y + ((myBoundBoxFirst.get_Item(1).Y - myBoundBoxFirst.get_Item(0).Y) / 2), 0);
            tmpXYZ = Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(tmpXYZ, transformRvt);
            transformRvt.Origin = tmpXYZ;
            return transformRvt;
        }
        /// <summary>
        /// Reduces the arc to its first, middle and last tessellated points and returns
        /// OrientSection for that three-point path; GetSectionListForSolid turns true into sign -1.
        /// </summary>
        protected bool GetOrientSetionArc(Arc arc)
        {
            XYZArray arrTmp = new XYZArray(arc.Tessellate());
            XYZArray arrFiltered = new XYZArray();

            XYZ ptTmp = arrTmp.get_Item(0).CreateCopy();
            AddPt(ptTmp, arrFiltered);
            ptTmp = arrTmp.get_Item(arrTmp.Size / 2).CreateCopy();
            AddPt(ptTmp, arrFiltered);
            ptTmp = arrTmp.get_Item(arrTmp.Size - 1).CreateCopy();
            AddPt(ptTmp, arrFiltered);

            return Revit.Geometry.REXGeomUtility.OrientSection(arrFiltered);
        }

        /// <summary>
        /// Returns the first arc in the list, or null when there is none; GetLine does the same for
        /// lines.
        /// </summary>
        protected Arc GetArc(List<Curve> curves)
        {
            foreach (Autodesk.Revit.DB.Curve item in curves)
            {
                Autodesk.Revit.DB.Arc arc = item as Autodesk.Revit.DB.Arc;
                if (null != arc)
                    return arc;
            }
            return null;
        }

        protected Autodesk.Revit.DB.Line GetLine(List<Curve> curves)
        {
            foreach (Autodesk.Revit.DB.Curve item in curves)
            {
                Autodesk.Revit.DB.Line line = item as Autodesk.Revit.DB.Line;
                if (null != line)
                    return line;
            }
            return null;
        }

        protected bool AddPt(XYZ point, XYZArray section)
        {
            return AddPt(point, section, true);
        }

        /// <summary>
        /// Appends point unless checkTheSame is set and the point equals the current last or first
        /// point, and returns whether it was added. Example: on (0,0), (1,0), adding (1,0) or (0,0)
        /// is rejected, while (1,1) is appended. Callers turn the check off to close a polygon,
        /// since the closing point equals the first.
        /// </summary>
        protected bool AddPt(XYZ point, XYZArray section, bool checkTheSame)
        {
            if (section.Size != 0 && checkTheSame && (Revit.Geometry.REXGeomUtility.CheckTheSamePoint(section.get_Item(section.Size - 1), point)
                                                 || Revit.Geometry.REXGeomUtility.CheckTheSamePoint(section.get_Item(0), point)))
            {
                return false;
            }
            section.Append(point);
            return true;
        }
        #endregion
        #region Private Metods

        /// <summary>
        /// Splits the points into a 3 x N array whose rows hold X, Y and Z; an empty array gives
        /// null.
        /// </summary>
        private double[,] SectPointConvert(XYZArray points)
        {
            double[,] retArr = null;
            if (points.Size != 0)
            {
                retArr = new double[3, points.Size];
                for (int i = 0; i < points.Size; i++)
                {
                    retArr[0, i] = points.get_Item(i).X;
                    retArr[1, i] = points.get_Item(i).Y;
                    retArr[2, i] = points.get_Item(i).Z;
                }
            }
            return retArr;
        }
        /// <summary>
        /// Frame rotated by angle: each unit axis is turned with TransofrmSinglePtFlat2Local, and
        /// the origin is not assigned.
        /// </summary>
        private TransformRvt Transform(double angle)
        {
            XYZ xDir = new XYZ(1, 0, 0);
            XYZ yDir = new XYZ(0, 1, 0);
            XYZ zDir = new XYZ(0, 0, 1);

            xDir = Revit.Geometry.REXGeomUtility.TransofrmSinglePtFlat2Local(xDir, angle);
            yDir = Revit.Geometry.REXGeomUtility.TransofrmSinglePtFlat2Local(yDir, angle);
            zDir = Revit.Geometry.REXGeomUtility.TransofrmSinglePtFlat2Local(zDir, angle);
            TransformRvt transform = new TransformRvt();
            transform.BasisX = xDir;
            transform.BasisY = yDir;
            transform.BasisZ = zDir;
            return transform;
        }

        /// <summary>
        /// Cuts one solid along axisX, first turned by angle into pixAxis, and returns the chained
        /// outline in arrayReturn. With two or more cylindrical faces whose axis lies along
        /// pixAxis, their curved edges, each pressed onto the plane at its own smallest X, form the
        /// outline. Otherwise each planar face parallel to pixAxis adds one edge segment from
        /// GetEdgeSegment; with exactly one such cylinder, its edge curves stay in the list and are
        /// chained together with these segments.
        /// </summary>
        private void GetValuesSection(Face[] faceArray, double angle, TransformRvt transform, bool localCoord, XYZ axisX, ref XYZArray arrayReturn)
        {
            int counter = 0;
            List<XYZArray> sectionListCyl = new List<XYZArray>();
            TransformRvt transformSect = new TransformRvt();
            XYZ pixAxis = Revit.Geometry.REXGeomUtility.TransofrmSinglePtFlat2Local(axisX, angle);
            for (int i = 0; i < faceArray.Length; i++)
            {
                CylindricalFace cylindFace = faceArray[i] as CylindricalFace;
                if (cylindFace != null)
                {
                    XYZ tmpAxis = cylindFace.Axis;
                    if (!localCoord)
                        tmpAxis = Revit.Geometry.REXGeomUtility.TransformVector2Local(tmpAxis, transform);
                    if (angle != 0)
                        tmpAxis = Revit.Geometry.REXGeomUtility.TransofrmSinglePtFlat2Local(tmpAxis, angle);
                    if (Math.Abs(Math.Abs(Revit.Geometry.REXGeomUtility.DotProduct(tmpAxis, pixAxis)) - 1) < m_Eps)
                    {
                        counter++;
                        foreach (EdgeArray boundry in cylindFace.EdgeLoops)
                        {
                            foreach (Autodesk.Revit.DB.Edge item in boundry)
                            {
                                XYZArray arrayTemp = new XYZArray(item.Tessellate());
                                // Edges that tessellate to only two points are straight and are
                                // skipped here; only curved edges contribute.
                                if (arrayTemp.Size > 2)
                                {
                                    if (!localCoord)
                                        arrayTemp = Revit.Geometry.REXGeomUtility.TransformManyPt2Local(arrayTemp, transform);

                                    if (angle != 0)
                                        arrayTemp = Revit.Geometry.REXGeomUtility.TransofrmManyPtFlat2Local(arrayTemp, angle);

                                    XYZArray bBoxTemp2 = Revit.Geometry.REXGeomUtility.GetBoundaryBox(arrayTemp);


                                    XYZArray arrCycl = new XYZArray();
                                    for (int ind = 0; ind < arrayTemp.Size; ind++)
                                    {
                                        XYZ ptTemp = arrayTemp.get_Item(ind);
                                        // Setting X to the box minimum presses the curve onto one
                                        // plane, leaving only its Y and Z shape.
                                        ptTemp = new XYZ(bBoxTemp2.get_Item(0).X, ptTemp.Y, ptTemp.Z);
                                        AddPt(ptTemp, arrCycl);
                                    }
                                    sectionListCyl.Add(arrCycl);
                                }
                            }
                        }
                    }
                }
            }

            if (counter > 1)
            {
                arrayReturn = GetSectionForListArray(sectionListCyl);
            }
            else
            {
                arrayReturn.Clear();
                for (int i = 0; i < faceArray.Length; i++)
                {
                    PlanarFace planarFace = faceArray[i] as PlanarFace;
                    if (planarFace != null)
                    {
                        XYZ nrml = planarFace.Normal;
                        if (!localCoord)
                            nrml = Revit.Geometry.REXGeomUtility.TransformVector2Local(nrml, transform);
                        if (angle != 0)
                            nrml = Revit.Geometry.REXGeomUtility.TransofrmSinglePtFlat2Local(nrml, angle);
                        // A normal perpendicular to pixAxis means the face runs parallel to the
                        // cut axis.
                        if (Math.Abs(Revit.Geometry.REXGeomUtility.DotProduct(nrml, pixAxis)) < m_Epsilon)
                        {
                            // Frame for this face: X along the cut axis, Z along the face normal
                            // and Y from the two, so the face lies flat in it and GetEdgeSegment
                            // can work in 2D.
                            transformSect.BasisX = pixAxis;
                            transformSect.BasisY = Revit.Geometry.REXGeomUtility.MultiplyVector(nrml, pixAxis);
                            transformSect.BasisZ = nrml;
                            XYZArray secTmp = GetTriangles(planarFace);
                            if (!localCoord)
                                secTmp = Revit.Geometry.REXGeomUtility.TransformManyPt2Local(secTmp, transform);
                            secTmp = Revit.Geometry.REXGeomUtility.TransformManyPt2Local(secTmp, transformSect);
                            secTmp = GetEdgeSegment(secTmp);
                            if (secTmp.Size >= 2)
                            {
                                // The two edge points are mapped back from the face frame, leaving
                                // them in the solid's local frame for chaining.
                                XYZ pt0 = Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(secTmp.get_Item(0), transformSect);
                                XYZ pt1 = Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(secTmp.get_Item(1), transformSect);
                                XYZArray arr = new XYZArray();
                                AddPt(pt0, arr, false);
                                AddPt(pt1, arr, false);
                                sectionListCyl.Add(arr);
                            }
                        }
                    }
                }
                arrayReturn = GetSectionForListArray(sectionListCyl);
            }
        }

        /// <summary>
        /// Picks one edge of a flat face: among points at the smallest Y, the one with the smallest
        /// X, and among points at the largest Y, the one with the smallest X, both at the box's
        /// first Z. Example: points (0,0), (4,0), (3,2) and (1,2) give (0,0) and (1,2). Equal
        /// points collapse to one, which is why callers check for two.
        /// </summary>
        private XYZArray GetEdgeSegment(XYZArray section)
        {
            XYZArray bBox = Revit.Geometry.REXGeomUtility.GetBoundaryBox(section);
            double minY = bBox.get_Item(0).Y;
            double maxY = bBox.get_Item(1).Y;
            double minXBottom = bBox.get_Item(1).X;
            double minXTop = minXBottom;
            for (int i = 0; i < section.Size; i++)
            {
                if (Math.Abs(minY - section.get_Item(i).Y) < m_Epsilon)
                {
                    if (minXBottom > section.get_Item(i).X)
                        minXBottom = section.get_Item(i).X;
                }
                else if (Math.Abs(maxY - section.get_Item(i).Y) < m_Epsilon && minXTop > section.get_Item(i).X)
                {
                    minXTop = section.get_Item(i).X;
                }
            }
            XYZArray edge = new XYZArray();
            XYZ pt1 = new XYZ(minXBottom, minY, bBox.get_Item(0).Z);
            XYZ pt2 = new XYZ(minXTop, maxY, bBox.get_Item(0).Z);
            AddPt(pt1, edge);
            AddPt(pt2, edge);
            return edge;
        }

        /// <summary>
        /// Returns sectionTemp itself when OrientSection accepts it, otherwise a new reversed copy,
        /// so every section passed through here has the orientation for which OrientSection returns
        /// true.
        /// </summary>
        private XYZArray GetOrientSection(XYZArray sectionTemp)
        {
            if (!Revit.Geometry.REXGeomUtility.OrientSection(sectionTemp))
            {
                XYZArray arr = new XYZArray();
                for (int i = sectionTemp.Size - 1; i >= 0; i--)
                {
                    AddPt(sectionTemp.get_Item(i), arr, false);
                }
                return arr;
            }
            return sectionTemp;
        }
        /// <summary>
        /// Unions sections with SearchOutLine. Sections rejected on the first pass, because they
        /// touch nothing stored yet or lie inside a stored outline, are offered once more after all
        /// the others, so a piece can join once its neighbours have merged. Only the outer loop of
        /// the first stored region is returned; holes and further disjoint regions are dropped, and
        /// an empty list gives an empty array.
        /// </summary>
        private XYZArray RetSectionOutLines(List<XYZArray> sections)
        {
            if (sections.Count > 0)
            {
                REXElement.SearchOutLine sOL = new REXElement.SearchOutLine();

                List<int> exist = new List<int>();
                for (int i = 0; i < sections.Count; i++)
                {
                    if (sOL.GetSectionOutlines(sections[i]))
                        exist.Add(1);
                    else
                        exist.Add(0);
                }

                for (int i = 0; i < sections.Count; i++)
                {
                    if (exist[i] == 0)
                    {
                        sOL.GetSectionOutlines(sections[i]);
                    }
                }
                if (sOL.RetVectorsPlane().Count > 0)
                {
                    return sOL.RetVectorsPlane()[0].LoopShape;
                }
            }
            return new XYZArray();
        }

        /// <summary>
        /// Looks for the polygon edge crossed by segment pt1-pt2 nearest to pt1, ignoring crossings
        /// at pt1 itself; ptReturn gets the point and number the 1-based edge index. The first
        /// crossing found is taken and a nearer one replaces it. If ptN lies inside an edge running
        /// in the pt-to-ptN direction, pt2 and that edge are returned at once. The result tells
        /// whether any crossing was found.
        /// </summary>
        private bool inOrOut(XYZArray pol, XYZ pt1, XYZ pt2, XYZ pt, XYZ ptN, ref int number, ref XYZ ptReturn)
        {
            number = 0;
            bool exist = false;
            XYZ interseacion = new XYZ();
            double pt1pt2Lng = Revit.Geometry.REXGeomUtility.GetLength(pt1, pt2);

            XYZ unitVectorPtPtN = Revit.Geometry.REXGeomUtility.UnitVector(Revit.Geometry.REXGeomUtility.SubXYZ(ptN, pt));
            for (int i = 0; i < pol.Size; i++)
            {
                // Edges wrap from the last point back to the first.
                int next = (i == pol.Size - 1) ? 0 : i + 1;
                XYZ tmpPt1 = pol.get_Item(i);
                XYZ tmpPt2 = pol.get_Item(next);
                XYZ unitVectorPt1Pt2 = Revit.Geometry.REXGeomUtility.UnitVector(Revit.Geometry.REXGeomUtility.SubXYZ(tmpPt2, tmpPt1));


                bool unitVectorPtPtNEqUnitVectorPt1Pt2 = Revit.Geometry.REXGeomUtility.CheckTheSamePoint(unitVectorPtPtN, unitVectorPt1Pt2);


                if (!Revit.Geometry.REXGeomUtility.CheckTheSamePoint(tmpPt1, tmpPt2))
                {
                    if (Revit.Geometry.REXGeomUtility.PointCorssLine2D(pt1, pt2, tmpPt1, tmpPt2, true, out interseacion))
                    {

                        if (!Revit.Geometry.REXGeomUtility.PointOnLine(tmpPt1, tmpPt2, pt2) && !Revit.Geometry.REXGeomUtility.PointOnLine(pt2, pt2, tmpPt2) || !unitVectorPtPtNEqUnitVectorPt1Pt2)
                        {
                            double LngPointInPlane = Revit.Geometry.REXGeomUtility.GetLength(interseacion, pt1);

                            if (LngPointInPlane <= m_Epsilon)
                                continue;
                            if (Math.Abs(pt1pt2Lng - LngPointInPlane) < m_Epsilon && Revit.Geometry.REXGeomUtility.CheckTheSamePoint(interseacion, tmpPt1))
                            {
                                ptReturn = interseacion;
                                pt1pt2Lng = LngPointInPlane;
                                number = i + 1;
                            }
                            else if (pt1pt2Lng > LngPointInPlane && Math.Abs(pt1pt2Lng - LngPointInPlane) > m_Epsilon || !exist)
                            {
                                ptReturn = interseacion;
                                pt1pt2Lng = LngPointInPlane;
                                number = i + 1;
                            }

                            exist = true;
                            continue;
                        }
                    }
                    if (Revit.Geometry.REXGeomUtility.PointOnLine(tmpPt1, tmpPt2, ptN))
                    {
                        if (unitVectorPtPtNEqUnitVectorPt1Pt2 && !Revit.Geometry.REXGeomUtility.CheckTheSamePoint(tmpPt2, ptN) && !Revit.Geometry.REXGeomUtility.CheckTheSamePoint(tmpPt1, ptN))
                        {
                            ptReturn = pt2;
                            number = i + 1;
                            return true;
                        }
                    }
                }
            }

            return exist;
        }

        /// <summary>
        /// True only when pt equals the first point of arr; no other point is checked.
        /// </summary>
        private bool Exist(XYZArray arr, XYZ pt)
        {
            if (arr.Size != 0)
            {
                if (Revit.Geometry.REXGeomUtility.CheckTheSamePoint(arr.get_Item(0), pt))
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Returns the largest and then the smallest horizontal distance from arcCenter to the
        /// section's points, each point compared with the center raised to its own height. An empty
        /// section gives {0, 0}; arr1 and values are the same array.
        /// </summary>
        private double[] GetDisTanceFormArc(XYZArray section, XYZ arcCenter)
        {
            double[] values = new double[2];
            double[] arr1 = values;
            foreach (XYZ pt in section)
            {
                XYZ newPt = new XYZ(arcCenter.X, arcCenter.Y, pt.Z);
                double LngTemp = Revit.Geometry.REXGeomUtility.GetLength(pt, newPt);
                // A slot still at 0 is seeded with the current distance before the min and max
                // checks.
                if (arr1[0] == 0)
                {
                    arr1[0] = LngTemp;
                }
                if (arr1[1] == 0)
                {
                    arr1[1] = LngTemp;
                }
                if (arr1[0] < LngTemp)
                {
                    arr1[0] = LngTemp;
                }
                if (arr1[1] > LngTemp)
                {
                    arr1[1] = LngTemp;
                }
            }
            return values;
        }

        /// <summary>
        /// Adds a face's outline to sectionListBotTop. In middle mode the face box is split at its
        /// centre into four quadrants, the extreme point reached in each quadrant is tracked, and
        /// an inner rectangle at the box's first Z is formed from the innermost of these extremes
        /// and closed by repeating its first corner. Otherwise every point is copied, flattened to
        /// Z = 0, with no duplicate check.
        /// </summary>
        private void GetNewPlanCurves(XYZArray bBoxTemp, XYZArray current, bool middleBotTopSection, XYZArray sectionListBotTop)
        {
            if (middleBotTopSection)
            {
                XYZ centerPtP = new XYZ(bBoxTemp.get_Item(0).X + (bBoxTemp.get_Item(1).X - bBoxTemp.get_Item(0).X) / 2, bBoxTemp.get_Item(0).Y + (bBoxTemp.get_Item(1).Y - bBoxTemp.get_Item(0).Y) / 2, bBoxTemp.get_Item(0).Z + (bBoxTemp.get_Item(1).Z - bBoxTemp.get_Item(0).Z) / 2);
                if (current.Size != 0)
                {
                    // All four trackers start at the first point and are pushed outward by points
                    // in their own quadrant: 1 lower left, 2 upper left, 3 upper right, 4 lower
                    // right.
                    XYZ mumPt1 = current.get_Item(0).CreateCopy();
                    XYZ mumPt2 = current.get_Item(0).CreateCopy();
                    XYZ mumPt3 = current.get_Item(0).CreateCopy();
                    XYZ mumPt4 = current.get_Item(0).CreateCopy();
                    for (int j = 0; j < current.Size; j++)
                    {
                        XYZ tmpPt = current.get_Item(j);
                        if (tmpPt.X < centerPtP.X && tmpPt.Y < centerPtP.Y)
                        {
                            if (mumPt1.X > tmpPt.X)
                                mumPt1 = new XYZ(tmpPt.X, mumPt1.Y, mumPt1.Z);
                            if (mumPt1.Y > tmpPt.Y)
                                mumPt1 = new XYZ(mumPt1.X, tmpPt.Y, mumPt1.Z);
                        }

                        if (tmpPt.X < centerPtP.X && tmpPt.Y > centerPtP.Y)
                        {
                            if (mumPt2.X > tmpPt.X)
                                mumPt2 = new XYZ(tmpPt.X, mumPt2.Y, mumPt2.Z);
                            if (mumPt2.Y < tmpPt.Y)
                                mumPt2 = new XYZ(mumPt2.X, tmpPt.Y, mumPt2.Z);
                        }

                        if (tmpPt.X > centerPtP.X && tmpPt.Y > centerPtP.Y)
                        {
                            if (mumPt3.X < tmpPt.X)
                                mumPt3 = new XYZ(tmpPt.X, mumPt3.Y, mumPt3.Z);
                            if (mumPt3.Y < tmpPt.Y)
                                mumPt3 = new XYZ(mumPt3.X, tmpPt.Y, mumPt3.Z);
                        }
                        if (tmpPt.X > centerPtP.X && tmpPt.Y < centerPtP.Y)
                        {
                            if (mumPt4.X < tmpPt.X)
                                mumPt4 = new XYZ(tmpPt.X, mumPt4.Y, mumPt4.Z);
                            if (mumPt4.Y > tmpPt.Y)
                                mumPt4 = new XYZ(mumPt4.X, tmpPt.Y, mumPt4.Z);
                        }
                    }

                    // The inner rectangle takes the larger left X of quadrants 1 and 2, the larger
                    // bottom Y of 1 and 4, the smaller right X of 3 and 4 and the smaller top Y of
                    // 2 and 3.
                    mumPt1 = new XYZ(mumPt1.X > mumPt2.X ? mumPt1.X : mumPt2.X, mumPt1.Y > mumPt4.Y ? mumPt1.Y : mumPt4.Y, bBoxTemp.get_Item(0).Z);
                    mumPt3 = new XYZ(mumPt3.X < mumPt4.X ? mumPt3.X : mumPt4.X, mumPt2.Y < mumPt3.Y ? mumPt2.Y : mumPt3.Y, bBoxTemp.get_Item(0).Z);
                    mumPt2 = new XYZ(mumPt1.X, mumPt3.Y, mumPt1.Z);
                    mumPt4 = new XYZ(mumPt3.X, mumPt1.Y, mumPt3.Z);
                    AddPt(mumPt1, sectionListBotTop);
                    AddPt(mumPt2, sectionListBotTop);
                    AddPt(mumPt3, sectionListBotTop);
                    AddPt(mumPt4, sectionListBotTop);
                    AddPt(mumPt1, sectionListBotTop, false);
                }
            }
            else
            {
                for (int j = 0; j < current.Size; j++)
                {
                    XYZ tmpPt = current.get_Item(j).CreateCopy();
                    tmpPt = new XYZ(tmpPt.X, tmpPt.Y, 0);
                    AddPt(tmpPt, sectionListBotTop, false);
                }
            }
        }

        /// <summary>
        /// Points of a face from its triangulation: the mesh's vertices in the mesh's own order,
        /// followed by the first vertex again if the last one differs, so the list is closed. A
        /// null face or mesh gives an empty list.
        /// </summary>
        private XYZArray GetTriangles(Autodesk.Revit.DB.Face face)
        {
            Autodesk.Revit.DB.Mesh mesh = null;
            XYZArray triangles = new XYZArray();
            XYZArray retTriangles = new XYZArray();
            if (null != face)
                mesh = face.Triangulate();
            if (null != mesh)
                triangles = new XYZArray(mesh.Vertices);
            for (int i = 0; i < triangles.Size; i++)
            {
                retTriangles.Append(triangles.get_Item(i));
            }
            if (retTriangles.Size > 0)
            {
                if (!Revit.Geometry.REXGeomUtility.CheckTheSamePoint(retTriangles.get_Item(0), retTriangles.get_Item(retTriangles.Size - 1)))
                {
                    retTriangles.Append(retTriangles.get_Item(0));
                }

            }
            return retTriangles;
        }

        /// <summary>
        /// Fills an empty bottom (arr3) or top (arr4) outline with a rectangle. X ranges come from
        /// the (X, Z) side outline arr6 and Y ranges from the (Y, Z) outline arr5: points below the
        /// box's mid height set the bottom range, points above it the top range, and points exactly
        /// at mid height are ignored. With an empty side outline the box's own range is used. A box
        /// with fewer than two points leaves both outlines untouched.
        /// </summary>
        private void SectionForBoundBox(XYZArray arr5, XYZArray arr6, XYZArray boxLoc, XYZArray arr3, XYZArray arr4)
        {
            if (boxLoc.Size < 2)
                return;

            double[] valuesX1 ={ boxLoc.get_Item(0).X,boxLoc.get_Item(1).X };
            double[] valuesX2 ={ boxLoc.get_Item(0).X,boxLoc.get_Item(1).X };
            double[] valuesY1 ={ boxLoc.get_Item(0).Y,boxLoc.get_Item(1).Y };
            double[] valuesY2 ={ boxLoc.get_Item(0).Y,boxLoc.get_Item(1).Y };

            double middleZ = boxLoc.get_Item(0).Z + ((boxLoc.get_Item(1).Z - boxLoc.get_Item(0).Z) / 2);
            // Ranges start inverted, as (max, min), so the first point below or above mid height
            // sets them; in these outlines a point's Y is its height and its X the horizontal
            // coordinate.
            if (arr5.Size != 0)
            {
                valuesY1[0] = boxLoc.get_Item(1).Y;
                valuesY1[1] = boxLoc.get_Item(0).Y;
                valuesY2[0] = boxLoc.get_Item(1).Y;
                valuesY2[1] = boxLoc.get_Item(0).Y;
                for (int i = 0; i < arr5.Size; i++)
                {
                    if (arr5.get_Item(i).Y > middleZ)
                    {
                        if (valuesY2[0] > arr5.get_Item(i).X)
                            valuesY2[0] = arr5.get_Item(i).X;
                        if (valuesY2[1] < arr5.get_Item(i).X)
                            valuesY2[1] = arr5.get_Item(i).X;
                    }
                    else if (arr5.get_Item(i).Y < middleZ)
                    {
                        if (valuesY1[0] > arr5.get_Item(i).X)
                            valuesY1[0] = arr5.get_Item(i).X;
                        if (valuesY1[1] < arr5.get_Item(i).X)
                            valuesY1[1] = arr5.get_Item(i).X;

                    }

                }
            }
            if (arr6.Size != 0)
            {
                valuesX1[0] = boxLoc.get_Item(1).X;
                valuesX1[1] = boxLoc.get_Item(0).X;
                valuesX2[0] = boxLoc.get_Item(1).X;
                valuesX2[1] = boxLoc.get_Item(0).X;
                for (int i = 0; i < arr6.Size; i++)
                {

                    if (arr6.get_Item(i).Y > middleZ)
                    {
                        if (valuesX2[0] > arr6.get_Item(i).X)
                            valuesX2[0] = arr6.get_Item(i).X;
                        if (valuesX2[1] < arr6.get_Item(i).X)
                            valuesX2[1] = arr6.get_Item(i).X;
                    }
                    else if (arr6.get_Item(i).Y < middleZ)
                    {
                        if (valuesX1[0] > arr6.get_Item(i).X)
                            valuesX1[0] = arr6.get_Item(i).X;
                        if (valuesX1[1] < arr6.get_Item(i).X)
                            valuesX1[1] = arr6.get_Item(i).X;

                    }
                }
            }
            // Example: box (0,0,0)-(2,1,3) with mid height 1.5, arr5 (0,0), (1,0), (1,3), (0,3)
            // and arr6 (0,0), (2,0), (2,3), (0,3) give the bottom rectangle (0,0), (0,1), (2,1),
            // (2,0), (0,0).
            if (arr3.Size == 0)
            {
                arr3.Append(new XYZ(valuesX1[0], valuesY1[0], 0));
                arr3.Append(new XYZ(valuesX1[0], valuesY1[1], 0));
                arr3.Append(new XYZ(valuesX1[1], valuesY1[1], 0));
                arr3.Append(new XYZ(valuesX1[1], valuesY1[0], 0));
                arr3.Append(new XYZ(valuesX1[0], valuesY1[0], 0));

            }
            if (arr4.Size == 0)
            {
                arr4.Append(new XYZ(valuesX2[0], valuesY2[0], 0));
                arr4.Append(new XYZ(valuesX2[0], valuesY2[1], 0));
                arr4.Append(new XYZ(valuesX2[1], valuesY2[1], 0));
                arr4.Append(new XYZ(valuesX2[1], valuesY2[0], 0));
                arr4.Append(new XYZ(valuesX2[0], valuesY2[0], 0));

            }

        }
        #endregion

        #region Help metods
        /// <summary>
        /// One region of the union: LoopShape is its outer loop and OutLines are its holes, which
        /// are stored reversed relative to the loop.
        /// </summary>
        private class CurvesSections
        {
            public XYZArray LoopShape = null;
            public List<XYZArray> OutLines = new List<XYZArray>();

            public void Clear()
            {
                LoopShape = null;
                OutLines.Clear();
            }

            /// <summary>
            /// A region counts as existing only when it has a non-empty outer loop.
            /// </summary>
            public bool Exist
            {
                get
                {
                    return null == LoopShape || 0 == LoopShape.Size ? false : true;
                }
            }
        }

        /// <summary>
        /// Accumulates sections into a list of regions. Each new section is compared with every
        /// stored region; regions it crosses or encloses are absorbed into it and removed, and the
        /// result is stored as one region. A section inside a stored region is recorded as a hole
        /// there and not stored on its own.
        /// </summary>
        private class SearchOutLine
        {
            /// <summary>
            /// Stored regions; the first entry is the one RetSectionOutLines returns.
            /// </summary>
            private List<CurvesSections> m_CallectionPlane = new List<CurvesSections>();

            /// <summary>
            /// Returns false when the section lies inside a stored region, or when regions exist
            /// and none of them crosses it or is enclosed by it; in both cases no new region is
            /// stored. GetSHape reverses the section array in place when its orientation is wrong.
            /// </summary>
            public bool GetSectionOutlines(XYZArray section)
            {

                CurvesSections CorrPlane = new CurvesSections();
                CurvesSections NewPlane = new CurvesSections();
                CorrPlane.LoopShape = GetSHape(section);
                int index = 0;
                // The very first section is stored without any comparison.
                bool joined = m_CallectionPlane.Count == 0;
                if (m_CallectionPlane.Count > 0)
                {
                    do
                    {
                        switch (GetCurvesSections(m_CallectionPlane[index], CorrPlane, NewPlane))
                        {
                            // The merged outline becomes the working shape; the absorbed region is
                            // removed and index is stepped back, so the region now at this
                            // position is examined next.
                            case SectionRelation.Merged:
                                CorrPlane = NewPlane;
                                NewPlane = new CurvesSections();
                                m_CallectionPlane.Remove(m_CallectionPlane[index]);
                                index--;
                                joined = true;
                                break;
                            // The new section encloses this loop, which becomes one of its holes;
                            // the stored loop is removed and the loop keeps scanning.
                            case SectionRelation.Covers:
                                CorrPlane = NewPlane;
                                NewPlane = new CurvesSections();
                                m_CallectionPlane.Remove(m_CallectionPlane[index]);
                                index--;
                                joined = true;
                                break;
                            case SectionRelation.Disjoint:
                                break;
                            // GetCurvesSections has already added the section as a hole of that
                            // region, and returning false leaves the section itself unstored.
                            case SectionRelation.Covered:
                                return false;
                        }
                        index++;
                    } while (index < m_CallectionPlane.Count);
                    if (!joined)
                        return false;
                }
                if (CorrPlane.Exist)
                    m_CallectionPlane.Add(CorrPlane);
                return true;
            }

            public List<CurvesSections> RetVectorsPlane()
            {
                return m_CallectionPlane;
            }

            /// <summary>
            /// Classifies how corrPlane relates to oldPlane. Crossing outer loops are merged into
            /// NewPlane, and their holes are combined pair by pair: crossing holes are merged, a
            /// non-crossing hole of corrPlane is kept unless it lies inside the old hole, and an
            /// old hole inside a new one is replaced by it. Without crossings, containment decides
            /// between Covered and Covers, and otherwise the result is Disjoint.
            /// </summary>
            private SectionRelation GetCurvesSections(CurvesSections oldPlane, CurvesSections corrPlane, CurvesSections NewPlane)
            {
                NewPlane.Clear();

                PolygonWalker oldWalker = new PolygonWalker();
                PolygonWalker corrWalker = new PolygonWalker();
                oldWalker.Clear();
                oldWalker.Shape = oldPlane.LoopShape;
                corrWalker.Clear();
                corrWalker.Shape = corrPlane.LoopShape;

                // FindCrossings records the crossing points on both walkers, and MergeShapes
                // depends on them, so it must run after this call on the same walkers.
                if (FindCrossings(oldWalker, corrWalker))
                {
                    MergeShapes(oldWalker, corrWalker, NewPlane);
                    for (int i = 0; i < oldPlane.OutLines.Count; i++)
                    {
                        for (int j = 0; j < corrPlane.OutLines.Count; j++)
                        {
                            // The walkers are cleared and reloaded for each hole pair, so
                            // crossings from the outer loops do not carry into the hole
                            // comparisons.
                            oldWalker.Clear();
                            oldWalker.Shape = oldPlane.OutLines[i];
                            corrWalker.Clear();
                            corrWalker.Shape = corrPlane.OutLines[j];
                            if (FindCrossings(oldWalker, corrWalker))
                            {
                                MergeOutLines(oldWalker, corrWalker, NewPlane);
                            }
                            else
                            {
                                if (!IsInside(oldWalker.Shape, corrWalker.Shape))
                                    NewPlane.OutLines.Add(corrWalker.Shape);
                                if (IsInside(corrWalker.Shape, oldWalker.Shape))
                                    oldPlane.OutLines[i] = corrPlane.OutLines[j];
                            }
                        }
                    }
                    return SectionRelation.Merged;
                }

                if (IsInside(oldWalker.Shape, corrWalker.Shape))
                {
                    oldPlane.OutLines.Add(ReverseSection(corrWalker.Shape));
                    return SectionRelation.Covered;
                }

                if (IsInside(corrWalker.Shape, oldWalker.Shape))
                {
                    NewPlane.LoopShape = corrWalker.Shape;
                    NewPlane.OutLines.Add(ReverseSection(oldWalker.Shape));
                    return SectionRelation.Covers;
                }

                return SectionRelation.Disjoint;
            }

            /// <summary>
            /// Compares every edge of the first loop with every edge of the second, leaving out the
            /// closing duplicate of each. Each intersection is stored on both walkers with its edge
            /// index, except where the loops merely continue along each other, that is an
            /// intersection at one loop's vertex whose adjacent edge has the direction of the other
            /// loop's edge. Returns false with no crossings, or when touches at shared vertices
            /// reach the first loop's vertex count.
            /// </summary>
            private bool FindCrossings(PolygonWalker firstWalker, PolygonWalker secondWalker)
            {
                int touches = 0;
                XYZ intersection = new XYZ();
                XYZArray first = firstWalker.Shape;
                XYZArray second = secondWalker.Shape;
                int firstCount = first.Size;
                int secondCount = second.Size;
                if (first.Size > 0 && Revit.Geometry.REXGeomUtility.CheckTheSamePoint(first.get_Item(0), first.get_Item(first.Size - 1)))
                    firstCount--;
                if (second.Size > 0 && Revit.Geometry.REXGeomUtility.CheckTheSamePoint(second.get_Item(0), second.get_Item(second.Size - 1)))
                    secondCount--;

                for (int i = 0; i < firstCount; i++)
                {
                    int next = i + 1;
                    if (next == firstCount)
                        next = 0;
                    int prev = Common.Geometry.REXGeomUtilityBase.GetIndxSect(firstCount, i - 1);
                    XYZ ptPrev = first.get_Item(prev);
                    XYZ pt = first.get_Item(i);
                    XYZ ptNext = first.get_Item(next);
                    XYZ vecPrev = Revit.Geometry.REXGeomUtility.SubXYZ(pt, ptPrev);
                    XYZ vecNext = Revit.Geometry.REXGeomUtility.SubXYZ(ptNext, pt);
                    vecPrev = Revit.Geometry.REXGeomUtility.UnitVector(vecPrev);
                    vecNext = Revit.Geometry.REXGeomUtility.UnitVector(vecNext);

                    for (int j = 0; j < secondCount; j++)
                    {
                        int nextSecond = j + 1;
                        if (nextSecond == secondCount)
                            nextSecond = 0;
                        XYZ ptSecond = second.get_Item(j);
                        XYZ ptSecondNext = second.get_Item(nextSecond);
                        if (Revit.Geometry.REXGeomUtility.PointCorssLine2D(pt, ptNext, ptSecond, ptSecondNext, true, out intersection))
                        {
                            int prevSecond = Common.Geometry.REXGeomUtilityBase.GetIndxSect(secondCount, j - 1);
                            XYZ ptSecondPrev = second.get_Item(prevSecond);
                            XYZ vecSecondPrev = Revit.Geometry.REXGeomUtility.SubXYZ(ptSecond, ptSecondPrev);
                            XYZ vecSecondNext = Revit.Geometry.REXGeomUtility.SubXYZ(ptSecondNext, ptSecond);
                            vecSecondPrev = Revit.Geometry.REXGeomUtility.UnitVector(vecSecondPrev);
                            vecSecondNext = Revit.Geometry.REXGeomUtility.UnitVector(vecSecondNext);

                            // Skips the case where the crossing is the second loop's vertex and
                            // the second loop arrives there in the direction the first loop
                            // leaves; the next test skips the mirror case.
                            if (!Revit.Geometry.REXGeomUtility.CheckTheSamePoint(ptSecond, intersection) || !Revit.Geometry.REXGeomUtility.CheckTheSamePoint(vecSecondPrev, vecNext))
                            {
                                if (!Revit.Geometry.REXGeomUtility.CheckTheSamePoint(pt, intersection) || !Revit.Geometry.REXGeomUtility.CheckTheSamePoint(vecPrev, vecSecondNext))
                                {
                                    // A crossing at this vertex that is also a vertex of the
                                    // second loop counts as a touch, but it is still recorded as a
                                    // crossing.
                                    if (Revit.Geometry.REXGeomUtility.CheckTheSamePoint(pt, intersection))
                                    {
                                        if (Revit.Geometry.REXGeomUtility.CheckTheSamePoint(ptSecond, intersection) || Revit.Geometry.REXGeomUtility.CheckTheSamePoint(ptSecondNext, intersection))
                                            touches++;
                                    }
                                    firstWalker.AddCrossing(intersection, i);
                                    secondWalker.AddCrossing(intersection, j);
                                }
                            }
                        }
                    }
                }

                // With as many touches as the first loop has vertices, the loops are treated as
                // not crossing.
                if (firstWalker.CrossingCount == 0 || touches >= firstCount)
                    return false;
                return true;
            }

            /// <summary>
            /// True when every point of inner lies inside outer according to InsideObjectXY; an
            /// empty inner gives true.
            /// </summary>
            private bool IsInside(XYZArray outer, XYZArray inner)
            {
                for (int i = 0; i < inner.Size; i++)
                {
                    if (!Revit.Geometry.REXGeomUtility.InsideObjectXY(outer, inner.get_Item(i)))
                        return false;
                }
                return true;
            }

            /// <summary>
            /// Traces the union starting at the first vertex of the first loop lying outside the
            /// second and stores it as the new outer loop. If the first walker has not passed all
            /// its crossings, the remaining part forms a hole: a second trace starts from a point
            /// chosen with FirstPointInside, first against the first loop and, only if that finds
            /// none, against the second, and its reversed loop is stored as a hole.
            /// </summary>
            private void MergeShapes(PolygonWalker firstWalker, PolygonWalker secondWalker, CurvesSections NewPlane)
            {
                int start = FirstPointOutside(firstWalker.Shape, secondWalker.Shape);
                XYZArray outline = TraceOutline(firstWalker, secondWalker, start);
                NewPlane.LoopShape = outline;
                if (!firstWalker.AllCrossingsVisited)
                {
                    start = FirstPointInside(outline, firstWalker.Shape);
                    if (start >= 0)
                    {
                        outline = TraceOutline(firstWalker, secondWalker, start);
                        NewPlane.OutLines.Add(ReverseSection(outline));
                        return;
                    }
                    start = FirstPointInside(NewPlane.LoopShape, secondWalker.Shape);
                    if (start >= 0)
                    {
                        outline = TraceOutline(secondWalker, firstWalker, start);
                        NewPlane.OutLines.Add(ReverseSection(outline));
                    }
                }
            }

            /// <summary>
            /// Traces the combined outline of two crossing holes, starting outside the second, and
            /// adds it as a hole of the new region.
            /// </summary>
            private void MergeOutLines(PolygonWalker firstWalker, PolygonWalker secondWalker, CurvesSections NewPlane)
            {
                int start = FirstPointOutside(firstWalker.Shape, secondWalker.Shape);
                XYZArray outline = TraceOutline(firstWalker, secondWalker, start);
                NewPlane.OutLines.Add(outline);
            }

            /// <summary>
            /// Walks the first loop from startIndex, appending each point; whenever the current
            /// edge has a crossing ahead, it switches to the other loop at that crossing and
            /// carries on there. It stops when the active walker returns to where it started or a
            /// crossing cannot be entered. If the walk takes more steps than both loops have points
            /// together, the outline is emptied. A non-empty result is closed by repeating its
            /// first point.
            /// </summary>
            private XYZArray TraceOutline(PolygonWalker firstWalker, PolygonWalker secondWalker, int startIndex)
            {
                bool onSecond = false;
                XYZArray outline = new XYZArray();
                firstWalker.Reset(startIndex);
                secondWalker.Reset(0);
                PolygonWalker walker = firstWalker;
                int steps = 0;
                // Step cap, so a walk that never returns to its start ends with an empty result
                // instead of running on without end.
                int maxSteps = firstWalker.Shape.Size + secondWalker.Shape.Size;
                while (walker.MoveNext())
                {
                    // After a jump the crossing is not appended at once; the other walker's
                    // MoveNext keeps it as current, so it is appended on the next pass.
                    outline.Append(walker.Current);
                    if (walker.JumpToCrossing())
                    {
                        XYZ crossing = walker.Current;
                        onSecond = !onSecond;
                        walker = onSecond ? secondWalker : firstWalker;
                        // If the crossing is not found on the other loop, the walk ends with what
                        // has been traced so far.
                        if (!walker.EnterAt(crossing))
                            break;
                    }
                    steps++;
                    if (steps > maxSteps)
                    {
                        outline.Clear();
                        break;
                    }
                }
                if (outline.Size > 0)
                    outline.Append(outline.get_Item(0));
                return outline;
            }

            /// <summary>
            /// Index of the first point not inside polygon, or -1 when all are inside;
            /// FirstPointInside below is the reverse test.
            /// </summary>
            private int FirstPointOutside(XYZArray points, XYZArray polygon)
            {
                for (int i = 0; i < points.Size; i++)
                {
                    XYZ pt = points.get_Item(i);
                    if (!Revit.Geometry.REXGeomUtility.InsideObjectXY(polygon, pt))
                        return i;
                }
                return -1;
            }

            private int FirstPointInside(XYZArray points, XYZArray polygon)
            {
                for (int i = 0; i < points.Size; i++)
                {
                    XYZ pt = points.get_Item(i);
                    if (Revit.Geometry.REXGeomUtility.InsideObjectXY(polygon, pt))
                        return i;
                }
                return -1;
            }

            /// <summary>
            /// Gives the section the orientation OrientSection accepts, reversing it in place if
            /// needed.
            /// </summary>
            private XYZArray GetSHape(XYZArray section)
            {
                if (!Revit.Geometry.REXGeomUtility.OrientSection(section))
                {
                    return ReverseSection(section);
                }
                return section;
            }

            /// <summary>
            /// Reverses the points in place by swapping ends toward the middle and returns the same
            /// array. Example: A, B, C, D becomes D, C, B, A; with an odd count the middle point
            /// stays where it is.
            /// </summary>
            private XYZArray ReverseSection(XYZArray section)
            {
                for (int last = section.Size - 1, first = 0; first <= last; last--, first++)
                {
                    if (first != last)
                    {
                        XYZ ptFirst = section.get_Item(first).CreateCopy();
                        XYZ ptLast = section.get_Item(last).CreateCopy();
                        section.set_Item(first, ptLast);
                        section.set_Item(last, ptFirst);
                    }
                }
                return section;
            }

            /// <summary>
            /// Crossing points found on one edge of a loop: Segment is the index of the edge's
            /// start point and Points holds every intersection on that edge in the order found.
            /// </summary>
            private class Crossing
            {
                public int Segment;
                public List<XYZ> Points = new List<XYZ>();

                public Crossing(XYZ pt, int lineShape)
                {
                    Points.Add(pt);
                    Segment = lineShape;
                }
            }

            /// <summary>
            /// Walks a closed loop point by point and can leave an edge at a recorded crossing.
            /// FindCrossings adds the crossings; Reset keeps them, so the same crossings can be
            /// traced several times, while Clear drops both the shape and the crossings.
            /// </summary>
            private class PolygonWalker
            {
                private const double Tolerance = 1e-5;
                public XYZArray Shape;
                /// <summary>
                /// Crossings passed on this loop, counted both when leaving at one and when
                /// entering at one; AllCrossingsVisited compares this count.
                /// </summary>
                private int m_jumps;
                private XYZ m_current;
                private XYZ m_start;
                /// <summary>
                /// True while the current point is a crossing rather than a vertex, so the next
                /// MoveNext keeps it instead of overwriting it with the vertex.
                /// </summary>
                private bool m_onCrossing;
                public List<Crossing> Crossings = new List<Crossing>();
                /// <summary>
                /// Index of the current edge's start point; -1 before the first MoveNext.
                /// </summary>
                private int m_index = -1;

                public void Clear()
                {
                    Shape = null;
                    Crossings.Clear();
                    m_index = -1;
                    m_current = null;
                    m_onCrossing = false;
                    m_jumps = 0;
                }

                /// <summary>
                /// Prepares a new walk from startIndex: the index is set one before it because
                /// MoveNext increments first, and the start point is cleared so the next point
                /// visited becomes the stop point.
                /// </summary>
                public void Reset(int startIndex)
                {
                    m_index = startIndex - 1;
                    m_current = null;
                    m_start = null;
                    m_onCrossing = false;
                    m_jumps = 0;
                }

                /// <summary>
                /// Crossings are grouped by edge, so a second intersection on the same edge is
                /// added to that edge's list.
                /// </summary>
                public void AddCrossing(XYZ point, int segment)
                {
                    int index = FindCrossingIndex(segment);
                    if (index != -1)
                    {
                        Crossings[index].Points.Add(point);
                        return;
                    }
                    Crossings.Add(new Crossing(point, segment));
                }

                public int CrossingCount
                {
                    get { return Crossings.Count; }
                }

                /// <summary>
                /// True when the jumps made equal the number of distinct crossing points. A point
                /// also listed on a later edge is counted there only, and a point equal to the last
                /// one counted is not counted again.
                /// </summary>
                public bool AllCrossingsVisited
                {
                    get
                    {
                        int count = 0;
                        XYZ lastPoint = null;
                        for (int i = 0; i < CrossingCount; i++)
                        {
                            List<XYZ> points = Crossings[i].Points;
                            for (int j = 0; j < points.Count; j++)
                            {
                                bool unique = true;
                                for (int k = i + 1; k < CrossingCount; k++)
                                {
                                    if (ContainsPoint(points[j], Crossings[k]))
                                    {
                                        unique = false;
                                        break;
                                    }
                                }
                                if (unique)
                                {
                                    if (null == lastPoint || !Revit.Geometry.REXGeomUtility.CheckTheSamePoint(lastPoint, points[j]))
                                    {
                                        lastPoint = points[j];
                                        count++;
                                    }
                                }
                            }
                        }
                        return m_jumps == count;
                    }
                }

                public XYZ Current
                {
                    get { return m_current; }
                }

                /// <summary>
                /// Advances to the next vertex, with the index passed through GetIndxSect, unless
                /// the current point is a crossing, which then stays current for one step. Returns
                /// false once the current point is back at the start point recorded on the first
                /// call.
                /// </summary>
                public bool MoveNext()
                {
                    m_index++;
                    int index = Common.Geometry.REXGeomUtilityBase.GetIndxSect(PointCount, m_index);
                    XYZ point = Shape.get_Item(index);
                    if (!m_onCrossing)
                        m_current = point;
                    if (null == m_start || !Revit.Geometry.REXGeomUtility.CheckTheSamePoint(m_current, m_start))
                    {
                        if (null == m_start)
                            m_start = m_onCrossing ? m_current : point;
                        m_onCrossing = false;
                        return true;
                    }
                    return false;
                }

                /// <summary>
                /// Looks on the current edge for a recorded crossing ahead of the current point, in
                /// the edge's direction and farther than Tolerance, and moves to the nearest one.
                /// Example: on edge (0,0)-(4,0) with crossings at (3,0) and (1,0), a walker at
                /// (0,0) jumps to (1,0); entered again at (1,0), it jumps to (3,0), because (1,0)
                /// lies within Tolerance.
                /// </summary>
                public bool JumpToCrossing()
                {
                    int index = FindCrossingIndex(m_index);
                    if (index != -1)
                    {
                        int next = Common.Geometry.REXGeomUtilityBase.GetIndxSect(PointCount, m_index + 1);
                        XYZ direction = Revit.Geometry.REXGeomUtility.SubXYZ(Shape.get_Item(next), m_current);
                        direction = Revit.Geometry.REXGeomUtility.UnitVector(direction);
                        double minLength = 0;
                        List<XYZ> points = Crossings[index].Points;
                        index = -1;
                        for (int i = 0; i < points.Count; i++)
                        {
                            XYZ vector = Revit.Geometry.REXGeomUtility.SubXYZ(points[i], m_current);
                            double length = Revit.Geometry.REXGeomUtility.GetLength(vector);
                            vector = Revit.Geometry.REXGeomUtility.UnitVector(vector);
                            if (Revit.Geometry.REXGeomUtility.CheckTheSamePoint(vector, direction))
                            {
                                // The first point in the edge direction seeds minLength, so any
                                // later point must be at least as near to replace it.
                                if (minLength < Tolerance)
                                    minLength = length;
                                if (length <= minLength && length > Tolerance)
                                {
                                    index = i;
                                    minLength = length;
                                }
                            }
                        }
                        if (index != -1)
                        {
                            m_jumps++;
                            m_current = points[index];
                            m_onCrossing = true;
                            return true;
                        }
                    }
                    return false;
                }

                /// <summary>
                /// Places the walker at a crossing found on the other loop. When the crossing is
                /// not at its edge's end vertex, index is set one before the edge, so the next
                /// MoveNext stays on that edge; when it lies at that vertex, the edge index itself
                /// is kept and the search goes on for a better match. -2 marks not found, since -1
                /// is a valid result for edge 0.
                /// </summary>
                public bool EnterAt(XYZ point)
                {
                    int index = -2;
                    bool found = false;
                    for (int i = 0; i < Crossings.Count && !found; i++)
                    {
                        for (int j = 0; j < Crossings[i].Points.Count; j++)
                        {
                            if (Revit.Geometry.REXGeomUtility.CheckTheSamePoint(Crossings[i].Points[j], point))
                            {
                                int next = Common.Geometry.REXGeomUtilityBase.GetIndxSect(PointCount, Crossings[i].Segment + 1);
                                XYZ nextPoint = Shape.get_Item(next);
                                if (!Revit.Geometry.REXGeomUtility.CheckTheSamePoint(nextPoint, point))
                                {
                                    index = Crossings[i].Segment - 1;
                                    found = true;
                                    break;
                                }
                                index = Crossings[i].Segment;
                            }
                        }
                    }
                    if (index != -2)
                    {
                        m_current = point;
                        m_onCrossing = true;
                        m_jumps++;
                        m_index = index;
                        return true;
                    }
                    return false;
                }

                /// <summary>
                /// Edge indices go through GetIndxSect with the point count, as the walk's own
                /// index does, before they are compared with the stored edges.
                /// </summary>
                private int FindCrossingIndex(int segment)
                {
                    segment = Common.Geometry.REXGeomUtilityBase.GetIndxSect(PointCount, segment);
                    for (int i = 0; i < Crossings.Count; i++)
                    {
                        if (Crossings[i].Segment == segment)
                            return i;
                    }
                    return -1;
                }

                private bool ContainsPoint(XYZ point, Crossing crossing)
                {
                    if (null != point)
                    {
                        for (int i = 0; i < crossing.Points.Count; i++)
                        {
                            if (Revit.Geometry.REXGeomUtility.CheckTheSamePoint(point, crossing.Points[i]))
                                return true;
                        }
                    }
                    return false;
                }

                /// <summary>
                /// Number of distinct points: a closing point equal to the first is not counted.
                /// </summary>
                private int PointCount
                {
                    get
                    {
                        if (Shape.Size > 0 && Revit.Geometry.REXGeomUtility.CheckTheSamePoint(Shape.get_Item(0), Shape.get_Item(Shape.Size - 1)))
                            return Shape.Size - 1;
                        return Shape.Size;
                    }
                }
            }

            /// <summary>
            /// Result of comparing a new section with a stored region in GetCurvesSections.
            /// </summary>
            private enum SectionRelation
            {
                /// <summary>
                /// No crossings, and neither outline lies inside the other.
                /// </summary>
                Disjoint = 0,
                /// <summary>
                /// The outlines cross and were traced into one region.
                /// </summary>
                Merged = 1,
                /// <summary>
                /// The new section encloses the stored region.
                /// </summary>
                Covers = 2,
                /// <summary>
                /// The new section lies inside the stored region.
                /// </summary>
                Covered = 3
            }
        }

        #endregion
        /// <summary>
        /// Disposes the four sections and the wrapped element and clears the references; the
        /// element passed to the constructor is disposed as well, so callers must not use it after
        /// this.
        /// </summary>
        public void Dispose()
        {
            if (m_sectionTop != null)
                m_sectionTop.Dispose();
            if (m_sectionBase != null)
                m_sectionBase.Dispose();
            if (m_sectionLong != null)
                m_sectionLong.Dispose();
            if (m_sectionWidth != null)
                m_sectionWidth.Dispose();
            m_sectionTop = null;
            m_sectionBase = null;
            m_sectionLong = null;
            m_sectionWidth = null;
            m_familyInst.Dispose();
            m_EndPoint = null;
            m_StartPoint = null;
            m_transform = null;
        }
    }
}
