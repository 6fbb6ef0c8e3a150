/*
 * Builds a REXElement description of a Revit element: its local transform, bounding box, start and
 * end points and up to four cross-sections. The GetElem, GetElemConcrete, GetElemSteel and
 * GetElemWood entry points pick a nested analyser by the element's runtime type and, for family
 * instances, by its built-in category. They call that analyser's RunModel and then pass the result
 * through ConvertToREXUnit, which rescales lengths only when the instance was built with that
 * flag. Each analyser reads the element geometry with the one shared Options object, collects
 * curves and faces, and fills the fields inherited from REXElement in a fixed order. It returns a
 * line, arc or plain REXElement, or null when a required piece is missing. TransformElem takes an
 * already analysed element and re-expresses its points, box and section frames in another
 * coordinate system through REXConvert.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using REX.Common.Geometry;


namespace REX.Common.Revit.Geometry
{
    using Math = System.Math;
    /// <summary>
    /// Entry point that holds the command data, the shared geometry options and the unit flag, and
    /// creates a fresh nested analyser for every element it is asked about, so no analysis state
    /// carries over from one element to the next.
    /// </summary>
    public class REXAnalyseElement
    {
        /// <summary>
        /// Used to create the geometry options and handed to every analyser, which needs it, for
        /// example, to look up a beam's type element from the active document.
        /// </summary>
        ExternalCommandData m_commandData;
        /// <summary>
        /// Created once per instance and passed unchanged to every get_Geometry call, so every
        /// element is read with the same settings, including computed references.
        /// </summary>
        Autodesk.Revit.DB.Options m_geoOptions;

        /// <summary>
        /// When true, ConvertToREXUnit multiplies every length of a finished result by the fixed
        /// scale factor; when false the result keeps Revit's internal values.
        /// </summary>
        bool m_calcToREXUnit;

        /// <summary>
        /// Lets the caller choose whether results are rescaled; geometry options are created from
        /// the application and have ComputeReferences switched on.
        /// </summary>
        public REXAnalyseElement(ExternalCommandData commandData, bool calcToREXUnit)
        {
            m_calcToREXUnit = calcToREXUnit;
            m_commandData = commandData;
            m_geoOptions = m_commandData.Application.Application.Create.NewGeometryOptions();
            m_geoOptions.ComputeReferences = true;   
        }

        /// <summary>
        /// Same setup as the two-argument constructor with rescaling turned off.
        /// </summary>
        public REXAnalyseElement(ExternalCommandData commandData)
        {
            m_calcToREXUnit = false;
            m_commandData = commandData;
            m_geoOptions = m_commandData.Application.Application.Create.NewGeometryOptions();
            m_geoOptions.ComputeReferences = true;
        }

        /// <summary>
        /// Shortcut for a line-only analysis with no retry when the section is not recognised.
        /// </summary>
        public REXElement GetElem(Autodesk.Revit.DB.Element familyInst)
        {
            return GetElem(familyInst, REXAnalizeType.ONLY_LINE);
        }

        /// <summary>
        /// Shortcut that keeps the retry switch off, so a column or beam whose section comes back
        /// NULL or OTHER is returned as it is.
        /// </summary>
        public REXElement GetElem(Autodesk.Revit.DB.Element familyInst, REXAnalizeType AnalizeType)
        {
            return GetElem(familyInst, AnalizeType, false);
        }

        /// <summary>
        /// Dispatch order matters: the FamilyInstance test runs first and routes by category, then
        /// ContFooting, Wall, Opening and Floor are tried in turn, and anything else yields null.
        /// Columns and beams may run twice; walls reached by type always analyse the instance
        /// solid; the result is rescaled once at the end.
        /// </summary>
        public REXElement GetElem(Autodesk.Revit.DB.Element familyInst, REXAnalizeType AnalizeType, bool tryWithoutAnalModelIfNotRecognized)
        {
            REXElement obj = null;

            // Each as-cast gives null for a non-matching type, so only the first matching branch
            // below does any work.
            Wall rvtWall = familyInst as Wall;
            Floor rvtFloor = familyInst as Floor;
            Opening rvtOpening = familyInst as Opening;
            ContFooting rvtContFooting = familyInst as ContFooting;
            FamilyInstance fInstance = familyInst as FamilyInstance;

            if (fInstance != null)
            {
                if (CheckCategory(fInstance.Category, BuiltInCategory.OST_StructuralColumns))
                {
                    REXAnalyseElement.REXColumn newObj = new REXAnalyseElement.REXColumn(familyInst, m_commandData);
                    obj = newObj.RunModel(m_geoOptions, fInstance, AnalizeType);
                    // For columns and beams the first run may take its section from the analytical
                    // swept profile; when that gives no element or an unrecognised section and the
                    // caller allows it, the model is rerun with the profile skipped so the section
                    // is cut from the solid geometry instead.
                    if (obj == null || obj.sectionBase.type == REXSectionType.NULL || obj.sectionBase.type == REXSectionType.OTHER)
                    {
                        if (tryWithoutAnalModelIfNotRecognized)
                        {
                            obj = newObj.RunModel(m_geoOptions, fInstance, AnalizeType, true);
                        }
                    }
                }
                else if (CheckCategory(fInstance.Category, BuiltInCategory.OST_StructuralFraming))
                {
                    REXAnalyseElement.REXBeam newObj = new REXAnalyseElement.REXBeam(familyInst, m_commandData);
                    obj = newObj.RunModel(m_geoOptions, fInstance, AnalizeType);
                    if (obj == null || obj.sectionBase.type == REXSectionType.NULL || obj.sectionBase.type == REXSectionType.OTHER)
                    {
                        if (tryWithoutAnalModelIfNotRecognized)
                        {
                            obj = newObj.RunModel(m_geoOptions, fInstance, AnalizeType, true);
                        }
                    }
                }
                else if (CheckCategory(fInstance.Category, BuiltInCategory.OST_StructuralFoundation))
                {
                    // Foundation family instances get a single run; RunModel picks the point-based
                    // path when an analytical model exists.
                    REXAnalyseElement.REXFoundation newObj = new REXAnalyseElement.REXFoundation(familyInst, m_commandData);
                    obj = newObj.RunModel(m_geoOptions, fInstance, AnalizeType);
                }
                else if (CheckCategory(fInstance.Category, BuiltInCategory.OST_Walls))
                {
                    // Wall-category family instances go through the geometry-only RunModel
                    // overload, which has no analytical-model requirement.
                    REXAnalyseElement.REXWall newObj = new REXAnalyseElement.REXWall(familyInst, m_commandData);
                    obj = newObj.RunModel(m_geoOptions, fInstance, AnalizeType);
                }
            }
            else if (rvtContFooting != null)
            {
                 // Continuous footings use the curve-based foundation path, which returns null
                 // without an analytical model.
                 REXAnalyseElement.REXFoundation newObj = new REXAnalyseElement.REXFoundation(familyInst, m_commandData);
                 obj = newObj.RunModel(m_geoOptions, rvtContFooting, AnalizeType);
            }
            else if (rvtWall != null)
            {
                REXAnalyseElement.REXWall newObj = new REXAnalyseElement.REXWall(familyInst, m_commandData);
                // The final true makes the wall analyser cut its sections from the solid rather
                // than build them from the bounding box.
                obj = newObj.RunModel(m_geoOptions, rvtWall, AnalizeType, true);
            }
            else if (rvtOpening != null)
            {
                REXAnalyseElement.REXOpening newObj = new REXAnalyseElement.REXOpening(familyInst, m_commandData);
                // Openings are analysed from their boundary rectangle and host; the analysis type
                // is only stored.
                obj = newObj.RunModel(m_geoOptions, rvtOpening, AnalizeType);
            }
            else if (rvtFloor != null)
            {
                REXAnalyseElement.REXFloor newObj = new REXAnalyseElement.REXFloor(familyInst, m_commandData);
                obj = newObj.RunModel(m_geoOptions, rvtFloor, AnalizeType);
            }

            // Runs on null as well; the conversion checks for null before touching any field.
            ConvertToREXUnit(obj);

            return obj;
        }

        /// <summary>
        /// Defaults to analysing the wall instance solid, the same choice GetElem makes for walls.
        /// </summary>
        public REXElement GetElemConcrete(Autodesk.Revit.DB.Element familyInst)
        {
            return GetElemConcrete(familyInst, true);
        }

        /// <summary>
        /// Same routing as GetElem, but every analyser is forced to ONLY_LINE and there is no
        /// retry; analyzeInstance only reaches the Wall branch, where false builds sections from
        /// the bounding box instead of the solid.
        /// </summary>
        public REXElement GetElemConcrete(Autodesk.Revit.DB.Element familyInst, bool analyzeInstance)
        {
            REXElement obj = null;

            Wall rvtWall = familyInst as Wall;
            Floor rvtFloor = familyInst as Floor;
            Opening rvtOpening = familyInst as Opening;
            ContFooting rvtContFooting = familyInst as ContFooting;
            FamilyInstance fInstance = familyInst as FamilyInstance;

            if (fInstance != null)
            {
                if (CheckCategory(fInstance.Category, BuiltInCategory.OST_StructuralColumns))
                {
                    REXAnalyseElement.REXColumn newObj = new REXAnalyseElement.REXColumn(familyInst, m_commandData);
                    obj = newObj.RunModel(m_geoOptions, fInstance, REXAnalizeType.ONLY_LINE);
                }
                else if (CheckCategory(fInstance.Category, BuiltInCategory.OST_StructuralFraming))
                {
                    REXAnalyseElement.REXBeam newObj = new REXAnalyseElement.REXBeam(familyInst, m_commandData);
                    obj = newObj.RunModel(m_geoOptions, fInstance, REXAnalizeType.ONLY_LINE);
                }
                else if (CheckCategory(fInstance.Category, BuiltInCategory.OST_StructuralFoundation))
                {
                    REXAnalyseElement.REXFoundation newObj = new REXAnalyseElement.REXFoundation(familyInst, m_commandData);
                    obj = newObj.RunModel(m_geoOptions, fInstance, REXAnalizeType.ONLY_LINE);
                }
                else if (CheckCategory(fInstance.Category, BuiltInCategory.OST_Walls))
                {
                    REXAnalyseElement.REXWall newObj = new REXAnalyseElement.REXWall(familyInst, m_commandData);
                    obj = newObj.RunModel(m_geoOptions, fInstance, REXAnalizeType.ONLY_LINE);
                }
            }
            else if (rvtContFooting != null)
            {
                REXAnalyseElement.REXFoundation newObj = new REXAnalyseElement.REXFoundation(familyInst, m_commandData);
                obj = newObj.RunModel(m_geoOptions, rvtContFooting, REXAnalizeType.ONLY_LINE);
            }
            else if (rvtWall != null)
            {
                REXAnalyseElement.REXWall newObj = new REXAnalyseElement.REXWall(familyInst, m_commandData);
                obj = newObj.RunModel(m_geoOptions, rvtWall, REXAnalizeType.ONLY_LINE, analyzeInstance);
            }
            else if (rvtOpening != null)
            {
                REXAnalyseElement.REXOpening newObj = new REXAnalyseElement.REXOpening(familyInst, m_commandData);
                obj = newObj.RunModel(m_geoOptions, rvtOpening, REXAnalizeType.ONLY_LINE);
            }
            else if (rvtFloor != null)
            {
                REXAnalyseElement.REXFloor newObj = new REXAnalyseElement.REXFloor(familyInst, m_commandData);
                obj = newObj.RunModel(m_geoOptions, rvtFloor, REXAnalizeType.ONLY_LINE);
            }

            ConvertToREXUnit(obj);

            return obj;
        }

        /// <summary>
        /// Only structural columns and framing are recognised here; every other element, including
        /// walls and floors, gives null. Both run with WITH_PROBABLE_ARC.
        /// </summary>
        public REXElement GetElemSteel(Autodesk.Revit.DB.Element familyInst)
        {
            REXElement obj = null;

            FamilyInstance fInstance = familyInst as FamilyInstance;

            if (fInstance != null)
            {
                if (CheckCategory(fInstance.Category, BuiltInCategory.OST_StructuralColumns))
                {
                    REXAnalyseElement.REXColumn newObj = new REXAnalyseElement.REXColumn(familyInst, m_commandData);
                    obj = newObj.RunModel(m_geoOptions, fInstance, REXAnalizeType.WITH_PROBABLE_ARC);
                }
                else if (CheckCategory(fInstance.Category, BuiltInCategory.OST_StructuralFraming))
                {
                    REXAnalyseElement.REXBeam newObj = new REXAnalyseElement.REXBeam(familyInst, m_commandData);
                    obj = newObj.RunModel(m_geoOptions, fInstance, REXAnalizeType.WITH_PROBABLE_ARC);
                }
            }

            ConvertToREXUnit(obj);

            return obj;
        }

        /// <summary>
        /// Same two categories as GetElemSteel, but analysed with ONLY_LINE.
        /// </summary>
        public REXElement GetElemWood(Autodesk.Revit.DB.Element familyInst)
        {
            REXElement obj = null;

            FamilyInstance fInstance = familyInst as FamilyInstance;

            if (fInstance != null)
            {
                if (CheckCategory(fInstance.Category, BuiltInCategory.OST_StructuralColumns))
                {
                    REXAnalyseElement.REXColumn newObj = new REXAnalyseElement.REXColumn(familyInst, m_commandData);
                    obj = newObj.RunModel(m_geoOptions, fInstance, REXAnalizeType.ONLY_LINE);
                }
                else if (CheckCategory(fInstance.Category, BuiltInCategory.OST_StructuralFraming))
                {
                    REXAnalyseElement.REXBeam newObj = new REXAnalyseElement.REXBeam(familyInst, m_commandData);
                    obj = newObj.RunModel(m_geoOptions, fInstance, REXAnalizeType.ONLY_LINE);
                }
            }

            ConvertToREXUnit(obj);

            return obj;
        }

        /// <summary>
        /// Wraps the TransformDbl in a TransformRvt and defers to the TransformRvt overload.
        /// </summary>
        public REXElement TransformElem(REXElement rexElem, TransformDbl transfDbl)
        {
            TransformRvt transfRvt = new TransformRvt(transfDbl);
            return TransformElem(rexElem, transfRvt);
        }

        /// <summary>
        /// A new REXConvert is made per call; it copies the input element's fields into itself, so
        /// the returned element is a separate object built from them.
        /// </summary>
        public REXElement TransformElem(REXElement rexElem, TransformRvt transfRvt)
        {
            REXAnalyseElement.REXConvert newObj = new REXAnalyseElement.REXConvert();
            return newObj.ConvertModel(rexElem, transfRvt);

        }

        /// <summary>
        /// Any exception thrown while building the advanced wall description is swallowed and
        /// reported as null, so callers must test the result.
        /// </summary>
        public REXWallAdvanced GetWallAdv(Wall rvtWall)
        {
            try
            {
                return new REXWallAdvanced(m_commandData, rvtWall);
            }
            catch (Exception)
            { 
                return null; 
            }
        }

        /// <summary>
        /// Rescales a finished element: the box points in place, both end points, the transform
        /// origin and all four sections; arc results also get radius, length and centre rescaled.
        /// Basis vectors are directions and are left alone. Nothing happens when the flag is off.
        /// </summary>
        private void ConvertToREXUnit(REXElement obj)
        {
            if (m_calcToREXUnit)
            {
                if (obj != null)
                {
                    REXUnitRef(obj.rvtBox);
                    obj.rvtEndPoint = REXUnit(obj.rvtEndPoint);
                    obj.rvtStartPoint = REXUnit(obj.rvtStartPoint);
                    REXUnitRef(ref obj.rvtTransform.Origin);
                    ConvertToREXUnit(obj.sectionBase);
                    ConvertToREXUnit(obj.sectionLong);
                    ConvertToREXUnit(obj.sectionTop);
                    ConvertToREXUnit(obj.sectionWidth);
                }

                // An as-cast of null is null, so for a null result this block is skipped as well.
                REXElementArc elemArc = obj as REXElementArc;
                if (elemArc != null)
                {
                    elemArc.radius = REXUnit(elemArc.radius);
                    elemArc.Length = REXUnit(elemArc.Length);
                    elemArc.rvtCenterPoint = REXUnit(elemArc.rvtCenterPoint);
                }
            }
        }

        /// <summary>
        /// Rescales a section's contour, the origins of both its frames and every one of its
        /// fifteen dimension values; a null section is skipped, which happens when an analyser
        /// never created that cut.
        /// </summary>
        private void ConvertToREXUnit(ParamSection obj)
        {
            if (m_calcToREXUnit)
            {
                if (obj != null)
                {
                    obj.rvtContour = REXUnit(obj.rvtContour);

                    obj.transformFace.Origin = REXUnit(obj.transformFace.Origin);
                    obj.transformSect.Origin = REXUnit(obj.transformSect.Origin);

                    obj.Dimens.b = REXUnit(obj.Dimens.b);
                    obj.Dimens.b2 = REXUnit(obj.Dimens.b2);
                    obj.Dimens.bf = REXUnit(obj.Dimens.bf);
                    obj.Dimens.bf2 = REXUnit(obj.Dimens.bf2);
                    obj.Dimens.h = REXUnit(obj.Dimens.h);
                    obj.Dimens.hadd = REXUnit(obj.Dimens.hadd);
                    obj.Dimens.hadd2 = REXUnit(obj.Dimens.hadd2);
                    obj.Dimens.r = REXUnit(obj.Dimens.r);
                    obj.Dimens.r2 = REXUnit(obj.Dimens.r2);
                    obj.Dimens.rad = REXUnit(obj.Dimens.rad);
                    obj.Dimens.tf = REXUnit(obj.Dimens.tf);
                    obj.Dimens.tf2 = REXUnit(obj.Dimens.tf2);
                    obj.Dimens.tw = REXUnit(obj.Dimens.tw);
                    obj.Dimens.w = REXUnit(obj.Dimens.w);
                    obj.Dimens.w2 = REXUnit(obj.Dimens.w2);
                }
            }
        }

        /// <summary>
        /// Converts an array in place; each XYZ is replaced by a new point because XYZ values are
        /// rebuilt rather than edited.
        /// </summary>
        private void REXUnitRef(XYZArray ptArray)
        {
            if (ptArray != null)
            {
                for (int i = 0; i < ptArray.Size; i++)
                {
                    XYZ pt = ptArray.get_Item(i);
                    REXUnitRef(ref pt);
                    ptArray[i] = pt;
                }
            }
        }

        /// <summary>
        /// Replaces the caller's point with a scaled copy; a null point is left as null.
        /// </summary>
        private void REXUnitRef(ref Autodesk.Revit.DB.XYZ pt)
        {
            if (pt != null)
            {
                Double X = REXUnit(pt.X);
                Double Y = REXUnit(pt.Y);
                Double Z = REXUnit(pt.Z);

                pt = new XYZ(X, Y, Z);
            }
        }

        /// <summary>
        /// Unlike the by-ref form this returns a new array and leaves the input untouched; null
        /// comes back as null.
        /// </summary>
        private XYZArray REXUnit(XYZArray ptArray)
        {
            if (ptArray != null)
            {
                XYZArray remArray = new XYZArray();

                for (int i = 0; i < ptArray.Size; i++)
                {
                    remArray.Append(REXUnit(ptArray.get_Item(i)));
                }

                return remArray;
            }
            else return ptArray;
        }

        private Autodesk.Revit.DB.XYZ REXUnit(Autodesk.Revit.DB.XYZ pt)
        {
            if (pt != null)
            {
                Autodesk.Revit.DB.XYZ remPt = new XYZ(REXUnit(pt.X), REXUnit(pt.Y), REXUnit(pt.Z));
                return remPt;
            }
            else return pt;
        }

        /// <summary>
        /// Worked example: an input of 10.0 becomes 3.048, since every length is multiplied by the
        /// same factor.
        /// </summary>
        private Double REXUnit(Double pt)
        {
            return pt * 0.3048;
        }

        /// <summary>
        /// Compares the category's element id with the enum value cast to int; for example, a
        /// structural column category id equals (int)BuiltInCategory.OST_StructuralColumns.
        /// </summary>
        private bool CheckCategory(Category cat, BuiltInCategory e_num)
        {
            ElementId id_num = cat.Id;
            if (id_num.IntegerValue == (int)e_num)
                return true;
            else 
                return false;
        }

        /// <summary>
        /// Column analyser; the slanted flag read from the instance changes how the end points and
        /// the output transform are built.
        /// </summary>
        private class REXColumn : REXElement
        {
            /// <summary>
            /// Set from IsSlantedColumn at the start of each RunModel; false keeps the column
            /// vertical when the real end points are computed.
            /// </summary>
            bool slanted;

            public REXColumn(Autodesk.Revit.DB.Element familyInst, ExternalCommandData CommandData) :
                    base(familyInst, CommandData)
            {
                this.m_typeElement = REXElementType.COLUMN;
                slanted = false;
            }

            /// <summary>
            /// Default entry that lets the analytical profile be used when one is available.
            /// </summary>
            public REXElement RunModel(Autodesk.Revit.DB.Options geoOptions, FamilyInstance fInstance, REXAnalizeType analizeType)
            {
                return RunModel(geoOptions, fInstance, analizeType, false);
            }

            /// <summary>
            /// Tries to fetch the analytical swept profile; any exception while doing so is
            /// swallowed and leaves the profile null. A null profile, or the skip flag, sends the
            /// work to the pure geometry path; otherwise the profile path is used.
            /// </summary>
            public REXElement RunModel(Autodesk.Revit.DB.Options geoOptions, FamilyInstance fInstance, REXAnalizeType analizeType, bool skipAnalyticalProfile)
            {
                this.m_anlizeType = analizeType;
                slanted = fInstance.IsSlantedColumn;

                Autodesk.Revit.DB.Structure.AnalyticalModelSweptProfile aprofile = null;
                Autodesk.Revit.DB.Structure.AnalyticalModel aModel = fInstance.GetAnalyticalModel();
                try
                {
                    if (aModel != null)
                    {
                        aprofile = aModel.GetSweptProfile();
                    }
                }
                catch 
                {
                }

                if (aprofile == null || skipAnalyticalProfile)
                {
                    return RunMain(geoOptions);
                }
                else
                {
                    if (aprofile != null)
                        return RunMain(geoOptions, aprofile);
                }

                return null;
            }

            /// <summary>
            /// Geometry-only path: reads the solid, takes the base section from a cut of the faces,
            /// then computes end points, pattern faces and the new local frame. Returns null unless
            /// a transform, curves and faces were all found and the section has more than two
            /// points and is accepted.
            /// </summary>
            private REXElement RunMain(Autodesk.Revit.DB.Options geoOptions)
            {
                GeometryElement LookGeometry;
                LookGeometry = m_familyInst.get_Geometry(geoOptions);

                if ((LookGeometry != null) && (LookGeometry.Objects.Size != 0))
                {
                    bool localCoord = false;
                    TransformRvt baseTransform = null;
                    List<Autodesk.Revit.DB.Face[]> faces = new List<Autodesk.Revit.DB.Face[]>();
                    List<Autodesk.Revit.DB.Curve> curves = new List<Autodesk.Revit.DB.Curve>();

                    // GetGeomElement fills curves and faces, sets baseTransform and tells through
                    // localCoord whether the faces are already in local coordinates; its return
                    // value classifies the driving curve.
                    this.m_typeCurveObj = GetGeomElement(LookGeometry, curves, faces, ref baseTransform, ref localCoord, true);

                    if ((baseTransform != null) && curves.Count != 0 && faces.Count != 0)
                    {
                        // When faces are already local the box is taken directly; otherwise it is
                        // expressed through the base transform.
                        if (localCoord)
                            this.m_Box = GetBox(faces);
                        else
                            this.m_Box = GetBox(faces, baseTransform);

                        // Arc columns take the section from the arc cut and skip pattern faces;
                        // the arc's centre, radius, length and side are copied onto an
                        // REXElementArc.
                        if (this.m_typeCurveObj == REXCurveType.IS_ARC)
                        {
                            Autodesk.Revit.DB.Arc arc = GetArc(curves);
                            XYZArray sectBase = GetSectionListForSolid(faces, arc, baseTransform, localCoord);

                            if ((sectBase.Size > 2) && CreateGeomSection(sectBase, REXSectionTypeCut.BASE))
                            {
                                // End points must be set before CreateTransform, which reads
                                // m_StartPoint.Z for the new origin of a non-slanted column.
                                CreateRealPoint2Global(curves, m_Box, sectBase, baseTransform);
                                this.m_transform.CreateTransform(CreateTransform(baseTransform));
                                // The box was expressed in the base frame; it is passed through
                                // global coordinates into the new frame built just before it.
                                this.m_Box = Transform2Local(this.m_Box, baseTransform, this.m_transform);
                                this.m_EndPoint = Transform2Local(this.m_EndPoint, this.m_transform);
                                this.m_StartPoint = Transform2Local(this.m_StartPoint, this.m_transform);

                                REXElementArc elemArc = new REXElementArc(this);
                                elemArc.rvtCenterPoint = Transform2Local(arc.Center, this.m_transform);
                                elemArc.radius = arc.Radius;
                                elemArc.Length = arc.Length;
                                // Records which side of the arc the section faces, as decided by
                                // GetOrientSetionArc.
                                elemArc.sideOrient = GetOrientSetionArc(arc);
                                return elemArc;
                            }
                        }
                        else
                        {
                            // Straight or other columns use the first section of the solid cut.
                            XYZArray sectBase = GetSectionListForSolid(faces, this.m_Box, baseTransform, localCoord);

                            if ((sectBase.Size > 2) && CreateGeomSection(sectBase, REXSectionTypeCut.BASE))
                            {
                                CreateRealPoint2Global(curves, this.m_Box, sectBase, baseTransform);
                                // Pattern faces are matched while the box is still in the base
                                // frame, so this call must stay ahead of the box rebasing below.
                                this.m_faces = GetPatternFaces(faces, this.m_Box, sectBase, baseTransform, localCoord);
                                this.m_transform.CreateTransform(CreateTransform(baseTransform));
                                this.m_Box = Transform2Local(this.m_Box, baseTransform, this.m_transform);
                                this.m_EndPoint = Transform2Local(this.m_EndPoint, this.m_transform);
                                this.m_StartPoint = Transform2Local(this.m_StartPoint, this.m_transform);

                                // A line driving curve gets a line wrapper; any other non-arc
                                // classification returns the analyser itself.
                                if (this.m_typeCurveObj == REXCurveType.IS_LINE)
                                {
                                    return new REXElementLine(this);
                                }
                                else
                                    return this;
                            }
                        }
                    }
                }
                return null;
            }

            /// <summary>
            /// Profile path: the base section comes from the analytical swept profile, the box is
            /// only built once that section has more than two points, and pattern faces are matched
            /// for both straight and arc columns.
            /// </summary>
            private REXElement RunMain(Autodesk.Revit.DB.Options geoOptions, Autodesk.Revit.DB.Structure.AnalyticalModelSweptProfile aprofile)
            {
                Autodesk.Revit.DB.GeometryElement LookGeometry;
                LookGeometry = m_familyInst.get_Geometry(geoOptions);

                if ((LookGeometry != null) && (LookGeometry.Objects.Size != 0))
                {
                    bool localCoord = false;
                    TransformRvt baseTransform = null;
                    List<Autodesk.Revit.DB.Face[]> faces = new List<Autodesk.Revit.DB.Face[]>();
                    List<Autodesk.Revit.DB.Curve> curves = new List<Autodesk.Revit.DB.Curve>();

                    this.m_typeCurveObj = GetGeomElement(LookGeometry, curves, faces, ref baseTransform, ref localCoord, true);

                    if ((baseTransform != null) && curves.Count != 0 && faces.Count != 0)
                    {
                        XYZArray sectBase = GetSectionForProfile(aprofile);

                        if (sectBase.Size > 2)
                        {
                            if (localCoord)
                                this.m_Box = GetBox(faces);
                            else
                                this.m_Box = GetBox(faces, baseTransform);

                            if (CreateGeomSection(sectBase, REXSectionTypeCut.BASE))
                            {
                                CreateRealPoint2Global(curves, this.m_Box, sectBase, baseTransform);
                                this.m_faces = GetPatternFaces(faces, this.m_Box, sectBase, baseTransform, localCoord);
                                this.m_transform.CreateTransform(CreateTransform(baseTransform));
                                this.m_Box = Transform2Local(this.m_Box, baseTransform, this.m_transform);
                                this.m_EndPoint = Transform2Local(this.m_EndPoint, this.m_transform);
                                this.m_StartPoint = Transform2Local(this.m_StartPoint, this.m_transform);

                                // The element type is chosen after the common frame work, so arc,
                                // line and other results share the same box, points and section.
                                if (this.m_typeCurveObj == REXCurveType.IS_ARC)
                                {
                                    Autodesk.Revit.DB.Arc arc = GetArc(curves);

                                    REXElementArc elemArc = new REXElementArc(this);
                                    elemArc.rvtCenterPoint = Transform2Local(arc.Center, this.m_transform);
                                    elemArc.radius = arc.Radius;
                                    elemArc.Length = arc.Length;
                                    elemArc.sideOrient = GetOrientSetionArc(arc);
                                    return elemArc;
                                }
                                else if (this.m_typeCurveObj == REXCurveType.IS_LINE)
                                {
                                    return new REXElementLine(this);
                                }
                                else
                                    return this;
                            }
                            
                        }
                    }
                }
                return null;
            }

            /// <summary>
            /// Returns an empty array when the profile has no swept profile, which makes the
            /// caller's more-than-two-points test fail.
            /// </summary>
            private XYZArray GetSectionForProfile(Autodesk.Revit.DB.Structure.AnalyticalModelSweptProfile aprofile)
            {
                Autodesk.Revit.DB.Profile profile = aprofile.GetSweptProfile();

                if (profile != null)
                {
                    return base.GetSectionForProfile(profile);
                }
                else
                    return new XYZArray();
            }

            /// <summary>
            /// The arc cut must yield at least three sections; the column uses the third one, and
            /// fewer gives an empty array.
            /// </summary>
            private XYZArray GetSectionListForSolid(List<Autodesk.Revit.DB.Face[]> faces, Autodesk.Revit.DB.Arc arc, TransformRvt transform, bool localCoord)
            {
                List<XYZArray> sectionList = base.GetSectionListForSolid(faces, arc, transform, localCoord);

                if (sectionList.Count >= 3)
                {
                    return sectionList[2];
                }
                else
                    return new XYZArray();
            }

            /// <summary>
            /// The box cut must also yield at least three sections, but here the first one is used.
            /// </summary>
            private XYZArray GetSectionListForSolid(List<Autodesk.Revit.DB.Face[]> faces, XYZArray boxLoc, TransformRvt transform, bool localCoord)
            {
                List<XYZArray> sectionList = base.GetSectionListForSolid(faces, boxLoc, transform, localCoord);

                if (sectionList.Count >= 3)
                {
                    return sectionList[0];
                }
                else
                    return new XYZArray();
            }

            /// <summary>
            /// Rectangles are handled by the base class. Other shapes: the outline is
            /// closed-trimmed and oriented, rotated to start at a chosen corner, and each edge is
            /// matched to a solid face by a horizontal normal; then each box point is matched to a
            /// face with a vertical normal. A GetFaceType counter runs across both loops. An
            /// exception stops matching and returns the faces found so far.
            /// </summary>
            private List<PatternFace> GetPatternFaces(List<Autodesk.Revit.DB.Face[]> faces, XYZArray boxLoc, XYZArray section, TransformRvt transform, bool localCoord)
            {
                if (this.sectionBase.type == REXSectionType.RECTANGLE) //Простейшее сечение
                {
                    return base.GetPatternFaces(faces, boxLoc, section, transform, localCoord);
                }

                List<PatternFace> patterns = new List<PatternFace>();
                List<XYZArray> localCoordFace;
                XYZ DrivingPt = new XYZ(0, 0, 1);

                try
                {
                    // A closing point equal to the first is dropped so each edge below is visited
                    // once.
                    if (REXGeomUtility.CheckTheSamePoint(section.get_Item(section.Count - 1), section.get_Item(0)))
                        section.RemoveAt(section.Count - 1);

                    // When OrientSection reports the wrong winding, the points after the first are
                    // reversed, so the start point stays at index 0.
                    bool isOrient = REXGeomUtility.OrientSection(section);
                    if (!isOrient)
                        section.Reverse(1, section.Count - 1);

                    XYZArray boundb = REXGeomUtility.GetBoundaryBox(section);
                    XYZArray boundPt = new XYZArray();
                    // Corners of the section's bounding rectangle in order (minX,minY),
                    // (minX,maxY), (maxX,maxY), (maxX,minY), all at the minimum Z.
                    boundPt.Add(new XYZ(boundb[0].X, boundb[0].Y, boundb[0].Z));
                    boundPt.Add(new XYZ(boundb[0].X, boundb[1].Y, boundb[0].Z));
                    boundPt.Add(new XYZ(boundb[1].X, boundb[1].Y, boundb[0].Z));
                    boundPt.Add(new XYZ(boundb[1].X, boundb[0].Y, boundb[0].Z));

                    XYZArray ptSquare = new XYZArray();
                    for (int i = 0; i < boundPt.Count; i++)
                    {
                        // For each corner lying outside the section, the corner two places further
                        // round, wrapping past the end, is kept; for example corner 3 steps to 0
                        // and then 1, so boundPt[1] is added.
                        if (!REXGeomUtility.InsideObjectXY(section, boundPt[i]))
                        {
                            int indx = i;
                            for (int j = 1; j <= 2; j++)
                            {
                                indx++;
                                if (indx == boundPt.Count) indx = 0;
                            }
                            ptSquare.Add(boundPt[indx]);
                        }
                    }

                    // When every corner lies inside the section, the first corner is used so there
                    // is always one candidate start point.
                    if (ptSquare.Count == 0) ptSquare.Add(boundPt[0]);

                    // Collects the outline indices that coincide with any candidate corner;
                    // duplicates are possible if several corners match the same point.
                    List<int> indxPt = new List<int>();
                    for (int i = 0; i < section.Count; i++)
                    {
                        for (int j = 0; j < ptSquare.Count; j++)
                        {
                            if (REXGeomUtility.CheckTheSamePoint(ptSquare[j], section[i]))
                            {
                                indxPt.Add(i);
                            }
                        }
                    }
                    // Start index: with one match it is that index; with two that are not
                    // neighbours the smaller is used (0 and 5 give 0), with neighbours the larger
                    // (2 and 3 give 3); no match means 0.
                    int indxSect = indxPt.Count > 0 ? indxPt[0] : 0;
                    if (indxPt.Count > 1)
                    {
                        if (Math.Abs(indxPt[0] - indxPt[1]) > 1)
                        {
                            indxSect = Math.Min(indxPt[0], indxPt[1]);
                        }
                        else
                        {
                            indxSect = Math.Max(indxPt[0], indxPt[1]);
                        }
                    }

                    // Rotates the outline to begin at the start index; with six points and a start
                    // of 3 the order becomes 3,4,5,0,1,2, and the first point is then repeated to
                    // close the loop.
                    XYZArray sectionTemp = new XYZArray();
                    for (int i = 0; i < section.Count; i++)
                    {
                        int indx = i + indxSect;
                        if (indx >= section.Count)
                            indx -= section.Count;
                        sectionTemp.Add(section[indx]);
                    }
                    if (sectionTemp.Count > 0)
                        sectionTemp.Add(sectionTemp[0]);

                    // mark numbers the faces in matching order and keeps counting into the
                    // top-face loop, so GetFaceType sees one continuous sequence.
                    int mark = 0;
                    for (int i = 0; i < sectionTemp.Count - 1; i++)
                    {
                        Double[] vectSect = REXGeomUtilityBase.SubXYZ(sectionTemp.get_Item(i + 1).getDblArray(), sectionTemp.get_Item(i).getDblArray());
                        XYZ vectUnit = REXGeomUtilityBase.UnitVector(vectSect).getXYZ();

                        // The edge direction crossed with the vertical gives the horizontal normal
                        // of the side face; taking absolute components makes edges of opposite
                        // direction search with the same normal.
                        XYZ normVect = REXGeomUtility.CrossProduct(vectUnit, DrivingPt);
                        normVect = new XYZ(Math.Abs(normVect.X), Math.Abs(normVect.Y), Math.Abs(normVect.Z));
                        XYZ pt = sectionTemp.get_Item(i);

                        REXFaceType type = GetFaceType(this.sectionBase.type, mark);
                        mark++;

                        // The final true marks this as a side-face search; the top-face loop
                        // passes false.
                        Autodesk.Revit.DB.Face frame = SearchFaceList(faces, pt, normVect, transform, localCoord, out localCoordFace, true);
                        if (frame != null)
                        {
                            PatternFace pFace = new PatternFace(pt, normVect, frame, type, transform, localCoordFace);
                            patterns.Add(pFace);
                        }
                    }
                    //*Construction Top Face

                    for (int i = 0; i < boxLoc.Size; i++)
                    {
                        // Each box point is tried as the anchor of a face whose normal is the
                        // vertical axis.
                        XYZ normVect = DrivingPt;
                        XYZ pt = boxLoc.get_Item(i);

                        REXFaceType type = GetFaceType(this.sectionBase.type, mark);
                        mark++;

                        Autodesk.Revit.DB.Face frame = SearchFaceList(faces, pt, normVect, transform, localCoord, out localCoordFace, false);
                        if (frame != null)
                        {
                            PatternFace pFace = new PatternFace(pt, normVect, frame, type, transform, localCoordFace);
                            patterns.Add(pFace);
                        }
                    }
                }
                catch (Exception)
                {
                }
                // Holds whatever faces were matched, which can be fewer than the edges and box
                // points, or none.
                return patterns;
            }

            /// <summary>
            /// Converts box points from the old local frame to global and then into the new local
            /// frame.
            /// </summary>
            private XYZArray Transform2Local(XYZArray array, TransformRvt oldTransf, TransformRvt newTransf)
            {
                XYZArray points = REXGeomUtility.TransformManyPt2Global(array, oldTransf);
                points = REXGeomUtility.TransformManyPt2Local(points, newTransf);
                return points;
            }

            /// <summary>
            /// Only the new frame is involved, so the point must already be in global coordinates.
            /// </summary>
            private XYZ Transform2Local(Autodesk.Revit.DB.XYZ pt, TransformRvt newTransf)
            {
                return REXGeomUtility.TransformSinglePt2Local(pt, newTransf);
            }
            
            /// <summary>
            /// Takes the start of the first curve and the end of the last, with the direction
            /// vector always pointing upward; slanted columns swap the ends when the end is lower.
            /// For a vertical column with a two-point box, the start is dropped to the box bottom
            /// in global Z and the end is placed one box height further along the direction.
            /// Example: box Z 0 to 3.5, base frame lifting the bottom to 0.2, curve (0,0,0) to
            /// (0,0,4) gives start (0,0,0.2), end (0,0,3.7).
            /// </summary>
            private void CreateRealPoint2Global(IList<Autodesk.Revit.DB.Curve> drivingLine, XYZArray boxLoc, XYZArray section, TransformRvt transform)
            {
                XYZ StartPoint = drivingLine[0].get_EndPoint(0).Clone();
                XYZ EndPoint = drivingLine[drivingLine.Count - 1].get_EndPoint(1).Clone();
                XYZ vectD;
                if (EndPoint.Z > StartPoint.Z)
                {
                    vectD = REXGeomUtility.SubXYZ(EndPoint, StartPoint);
                }
                else
                {
                    if (slanted)
                    {
                        XYZ tmpPt = StartPoint;
                        StartPoint = EndPoint;
                        EndPoint = tmpPt;
                    }
                    vectD = REXGeomUtility.SubXYZ(StartPoint, EndPoint);
                }

                // The box height is only usable when the box is given as its two extreme points.
                if (!slanted && boxLoc.Size == 2)
                {
                    Double b = boxLoc.get_Item(1).Z - boxLoc.get_Item(0).Z;
                    StartPoint = new XYZ(StartPoint.X, StartPoint.Y, boxLoc.get_Item(0).TransformSinglePt2Global(transform).Z);
                    XYZ vect = REXGeomUtility.MultiplyVector(REXGeomUtility.UnitVector(vectD), b);
                    EndPoint = REXGeomUtility.AddXYZ(StartPoint, vect);
                }

                // Both points are stored in global coordinates; RunMain later moves them into the
                // new frame.
                this.m_StartPoint = StartPoint;
                this.m_EndPoint = EndPoint;
            }

            /// <summary>
            /// Copies the base transform's axes; a vertical column gets its origin lowered or
            /// raised to the start point's Z, while a slanted column keeps the base origin.
            /// </summary>
            private TransformRvt CreateTransform(TransformRvt transform)
            {
                XYZ transPoint = this.m_StartPoint;

                TransformRvt transformNew = new TransformRvt(transform);
                transformNew.BasisX = transform.BasisX;
                transformNew.BasisY = transform.BasisY;
                transformNew.BasisZ = transform.BasisZ;

                if (!slanted)
                    transformNew.Origin = new XYZ(transform.Origin.X, transform.Origin.Y, transPoint.Z);

                return transformNew;
            }
           }

        /// <summary>
        /// Beam analyser; its end points are projected onto the local X axis and its section frame
        /// has both Z and X axes replaced.
        /// </summary>
        private class REXBeam : REXElement
        {
            public REXBeam(Autodesk.Revit.DB.Element familyInst, ExternalCommandData CommandData) :
                    base(familyInst, CommandData)
            {
                this.m_typeElement = REXElementType.BEAM;
            }

            public REXElement RunModel(Autodesk.Revit.DB.Options geoOptions, FamilyInstance fInstance, REXAnalizeType analizeType)
            {
                return RunModel(geoOptions, fInstance, analizeType, false);
            }

            /// <summary>
            /// Same profile lookup as the column: exceptions are swallowed, and a missing profile
            /// or the skip flag selects the geometry path.
            /// </summary>
            public REXElement RunModel(Autodesk.Revit.DB.Options geoOptions, FamilyInstance fInstance, REXAnalizeType analizeType, bool skipAnalyticalProfile)
            {
                this.m_anlizeType = analizeType;

                Autodesk.Revit.DB.Structure.AnalyticalModelSweptProfile aprofile = null;
                Autodesk.Revit.DB.Structure.AnalyticalModel aModel = fInstance.GetAnalyticalModel();

                try
                {
                    if (aModel != null)
                    {
                        aprofile = aModel.GetSweptProfile();
                    }
                }
                catch 
                {
                }

                if (aprofile == null || skipAnalyticalProfile)
                {
                    return RunMain(geoOptions);
                }
                else
                {
                    if (aprofile != null)
                        return RunMain(geoOptions, aprofile);
                }
                return null;
            }

            /// <summary>
            /// Geometry path for beams. Unlike the column, the box is computed before the
            /// transform, curve and face checks. Arc beams centre the third arc section on its
            /// bounding box; straight beams pass the third box section through GetMiddleProfile
            /// with a zero driving point.
            /// </summary>
            private REXElement RunMain(Autodesk.Revit.DB.Options geoOptions)
            {
                GeometryElement LookGeometry;
                LookGeometry = m_familyInst.get_Geometry(geoOptions);

                if ((LookGeometry != null) && (LookGeometry.Objects.Size != 0))
                {
                    bool localCoord = false;
                    TransformRvt baseTransform = null;
                    List<Autodesk.Revit.DB.Face[]> faces = new List<Autodesk.Revit.DB.Face[]>();
                    List<Autodesk.Revit.DB.Curve> curves = new List<Autodesk.Revit.DB.Curve>();

                    this.m_typeCurveObj = GetGeomElement(LookGeometry, curves, faces, ref baseTransform, ref localCoord, true);

                    if (localCoord)
                        this.m_Box = GetBox(faces);
                    else
                        this.m_Box = GetBox(faces, baseTransform);

                    if ((baseTransform != null) && (faces.Count != 0) && (curves.Count != 0))
                    {
                        if (this.m_typeCurveObj == REXCurveType.IS_ARC)
                        {
                            Autodesk.Revit.DB.Arc arc = GetArc(curves);
                            XYZArray sectBase = GetSectionListForSolid(faces, arc, baseTransform, localCoord);

                            if ((sectBase.Size > 2) && CreateGeomSection(sectBase, REXSectionTypeCut.BASE))
                            {
                                // End points here are the driving curve ends projected onto the
                                // base frame's X axis, so the beam line runs along that axis.
                                CreateRealPoint2Global(curves, baseTransform);

                                this.m_transform.CreateTransform(CreateTransform(baseTransform));
                                // The two axis replacements run in this order, each on the output
                                // of the one before, on the base section's face frame.
                                this.m_sectionBase.transformFace = ReplaceTransformAixsZ(this.m_sectionBase.transformFace);
                                this.m_sectionBase.transformFace = ReplaceTransformAixsX(this.m_sectionBase.transformFace);
                                this.m_Box = Transform2Local(this.m_Box, baseTransform, this.m_transform);
                                this.m_EndPoint = Transform2Local(this.m_EndPoint, this.m_transform);
                                this.m_StartPoint = Transform2Local(this.m_StartPoint, this.m_transform);

                                //* Рисуем дуги или радиусы
                                REXElementArc elemArc = new REXElementArc(this);
                                // The arc centre is expressed in the new frame built just above.
                                XYZ XZarc = REXGeomUtility.TransformSinglePt2Local(arc.Center, this.m_transform);
                                elemArc.rvtCenterPoint = XZarc;
                                elemArc.radius = arc.Radius;
                                elemArc.Length = arc.Length;
                                elemArc.sideOrient = GetOrientSetionArc(arc);
                                return elemArc;
                            }
                        }
                        else
                        {
                            // The geoOptions argument lets GetMiddleProfile look up the type's b
                            // and h parameters when replacing a five-point section.
                            XYZArray sectBase = GetSectionListForSolid(faces, this.m_Box, baseTransform, localCoord, geoOptions);

                            if ((sectBase.Size > 2) && CreateGeomSection(sectBase, REXSectionTypeCut.BASE))
                            {
                                CreateRealPoint2Global(curves, baseTransform);
                                // Beams pass no section outline to the pattern-face search.
                                this.m_faces = GetPatternFaces(faces, this.m_Box, null, baseTransform, localCoord);
                                this.m_transform.CreateTransform(CreateTransform(baseTransform));
                                this.m_sectionBase.transformFace = ReplaceTransformAixsZ(this.m_sectionBase.transformFace);
                                this.m_sectionBase.transformFace = ReplaceTransformAixsX(this.m_sectionBase.transformFace);
                                this.m_Box = Transform2Local(this.m_Box, baseTransform, this.m_transform);
                                this.m_EndPoint = Transform2Local(this.m_EndPoint, this.m_transform);
                                this.m_StartPoint = Transform2Local(this.m_StartPoint, this.m_transform);

                                if (this.m_typeCurveObj == REXCurveType.IS_LINE)
                                {
                                    return new REXElementLine(this);
                                }
                                else
                                    return this;
                            }
                        }
                    }
                }

                return null;
            }

            /// <summary>
            /// Profile path for beams: the section comes from the swept profile, centred on the
            /// driving curve's start, and both the end points and the new origin come from the
            /// analytical driving curve.
            /// </summary>
            private REXElement RunMain(Autodesk.Revit.DB.Options geoOptions, Autodesk.Revit.DB.Structure.AnalyticalModelSweptProfile aprofile)
            {
                GeometryElement LookGeometry;
                LookGeometry = m_familyInst.get_Geometry(geoOptions);

                if ((LookGeometry != null) && (LookGeometry.Objects.Size != 0))
                {
                    bool localCoord = false;
                    TransformRvt baseTransform = null;
                    List<Autodesk.Revit.DB.Face[]> faces = new List<Autodesk.Revit.DB.Face[]>();
                    List<Autodesk.Revit.DB.Curve> curves = new List<Autodesk.Revit.DB.Curve>();

                    this.m_typeCurveObj = GetGeomElement(LookGeometry, curves, faces, ref baseTransform, ref localCoord, true);

                    if ((baseTransform != null) && (curves.Count != 0) && (faces.Count != 0))
                    {
                        if (localCoord)
                            this.m_Box = GetBox(faces);
                        else
                            this.m_Box = GetBox(faces, baseTransform);

                        // The profile section must have more than two points and be accepted
                        // before any frame work happens.
                        XYZArray sectBase = GetSectionForProfile(aprofile, baseTransform, geoOptions);

                        if ((sectBase.Size > 2) && CreateGeomSection(sectBase, REXSectionTypeCut.BASE))
                        {
                            // End points come from the analytical driving curve rather than the
                            // solid's curves.
                            CreateRealPoint2Global(aprofile, baseTransform);
                            this.m_faces = GetPatternFaces(faces, this.m_Box, null, baseTransform, localCoord);
                            // The overload taking the profile pins the origin to the driving curve
                            // start in X and Z.
                            this.m_transform.CreateTransform(CreateTransform(baseTransform, aprofile));
                            this.m_sectionBase.transformFace = ReplaceTransformAixsZ(this.m_sectionBase.transformFace);
                            this.m_sectionBase.transformFace = ReplaceTransformAixsX(this.m_sectionBase.transformFace);
                            this.m_Box = Transform2Local(this.m_Box, baseTransform, this.m_transform);
                            this.m_EndPoint = Transform2Local(this.m_EndPoint, this.m_transform);
                            this.m_StartPoint = Transform2Local(this.m_StartPoint, this.m_transform);

                            if (this.m_typeCurveObj == REXCurveType.IS_ARC)
                            {
                                Autodesk.Revit.DB.Arc arc = GetArc(curves);

                                //* Рисуем дуги или радиусы
                                REXElementArc elemArc = new REXElementArc(this);
                                XYZ XZarc = Transform2Local(arc.Center, this.m_transform);
                                elemArc.rvtCenterPoint = XZarc;
                                elemArc.radius = arc.Radius;
                                elemArc.Length = arc.Length;
                                elemArc.sideOrient = GetOrientSetionArc(arc);
                                return elemArc;
                            }
                            else if (this.m_typeCurveObj == REXCurveType.IS_LINE)
                            {
                                return new REXElementLine(this);
                            }
                            else
                                return this;
                        }
                    }
                }

                return null;
            }

            /// <summary>
            /// Builds the profile outline and rebuilds it around the driving curve's start
            /// expressed in the base frame; a missing profile gives an empty array.
            /// </summary>
            private XYZArray GetSectionForProfile(Autodesk.Revit.DB.Structure.AnalyticalModelSweptProfile aprofile, TransformRvt transform, Autodesk.Revit.DB.Options geoOptions)
            {
                Autodesk.Revit.DB.Profile profile = aprofile.GetSweptProfile();

                if (profile != null)
                {
                    XYZArray mainArray = base.GetSectionForProfile(profile);
                    
                    Autodesk.Revit.DB.Curve curve = aprofile.GetDrivingCurve();
                    XYZ drivingPt = curve.get_EndPoint(0);
                    drivingPt = REXGeomUtility.TransformSinglePt2Local(drivingPt, transform);
                    
                    return GetMiddleProfile(mainArray, drivingPt, geoOptions);
                }
                else
                    return new XYZArray();
            }

            /// <summary>
            /// Needs at least three arc sections; the third is shifted so its bounding-box centre
            /// lies at the origin.
            /// </summary>
            private XYZArray GetSectionListForSolid(List<Autodesk.Revit.DB.Face[]> faces, Autodesk.Revit.DB.Arc arc, TransformRvt transform, bool localCoord)
            {
                List<XYZArray> sectionList = base.GetSectionListForSolid(faces, arc, transform, localCoord);

                if (sectionList.Count >= 3)
                {
                    return GetMiddleProfile(sectionList[2]);
                }
                else
                    return new XYZArray();
            }

            /// <summary>
            /// The third section is handed on with a zero driving point, so a rebuilt rectangle is
            /// centred on the origin.
            /// </summary>
            private XYZArray GetSectionListForSolid(List<Autodesk.Revit.DB.Face[]> faces, XYZArray boxLoc, TransformRvt transform, bool localCoord, Autodesk.Revit.DB.Options geoOptions)
            {
                List<XYZArray> sectionList = base.GetSectionListForSolid(faces, boxLoc, transform, localCoord);

                if (sectionList.Count >= 3)
                {
                    return GetMiddleProfile(sectionList[2], new XYZ(), geoOptions);
                }
                else
                    return new XYZArray();
            }

            private XYZArray Transform2Local(XYZArray array, TransformRvt oldTransf, TransformRvt newTransf)
            {
                XYZArray points = REXGeomUtility.TransformManyPt2Global(array, oldTransf);
                points = REXGeomUtility.TransformManyPt2Local(points, newTransf);
                return points;
            }

            private XYZ Transform2Local(Autodesk.Revit.DB.XYZ pt, TransformRvt newTransf)
            {
                return REXGeomUtility.TransformSinglePt2Local(pt, newTransf);
            }

            /// <summary>
            /// Moves the first curve start and last curve end into the base frame, keeps only their
            /// X, and moves them back to global; for example local (0.5, 0.2, -0.3) becomes (0.5,
            /// 0, 0) before going back.
            /// </summary>
            private void CreateRealPoint2Global(IList<Autodesk.Revit.DB.Curve> drivingLine, TransformRvt transform)
            {
                XYZ StartPoint = drivingLine[0].get_EndPoint(0);
                XYZ EndPoint = drivingLine[drivingLine.Count - 1].get_EndPoint(1);

                XYZ startPnewtmp = REXGeomUtility.TransformSinglePt2Local(StartPoint, transform);
                XYZ endPntmp = REXGeomUtility.TransformSinglePt2Local(EndPoint, transform);

                startPnewtmp = new XYZ(startPnewtmp.X, 0, 0);
                endPntmp = new XYZ(endPntmp.X, 0, 0);

                StartPoint = startPnewtmp;
                EndPoint = endPntmp;

                this.m_StartPoint = REXGeomUtility.TransformSinglePt2Global(StartPoint, transform);
                this.m_EndPoint = REXGeomUtility.TransformSinglePt2Global(EndPoint, transform);
            }

            /// <summary>
            /// Like the curve version but keeps each point's local Z; for example local (2, 0.3,
            /// 0.4) becomes (2, 0, 0.4).
            /// </summary>
            private void CreateRealPoint2Global(Autodesk.Revit.DB.Structure.AnalyticalModelSweptProfile aprofile, TransformRvt transform)
            {
                Autodesk.Revit.DB.Curve curve = aprofile.GetDrivingCurve();
                XYZ StartPoint = curve.get_EndPoint(0);
                XYZ EndPoint = curve.get_EndPoint(1);

                XYZ startPnewtmp = REXGeomUtility.TransformSinglePt2Local(StartPoint, transform);
                XYZ endPntmp = REXGeomUtility.TransformSinglePt2Local(EndPoint, transform);
                startPnewtmp = new XYZ(startPnewtmp.X, 0, startPnewtmp.Z);
                endPntmp = new XYZ(endPntmp.X, 0, endPntmp.Z);
                StartPoint = startPnewtmp;
                EndPoint = endPntmp;

                this.m_StartPoint = REXGeomUtility.TransformSinglePt2Global(StartPoint, transform);
                this.m_EndPoint = REXGeomUtility.TransformSinglePt2Global(EndPoint, transform);
            }

            /// <summary>
            /// New frame with the base axes and an origin at the start point with its local Z set
            /// to 0; for example local (3, 0, 0.4) becomes (3, 0, 0) before conversion to global.
            /// </summary>
            private TransformRvt CreateTransform(TransformRvt transform)
            {
                XYZ pt = REXGeomUtility.TransformSinglePt2Local(this.m_StartPoint, transform);
                pt = new XYZ(pt.X, pt.Y, 0);
                pt = REXGeomUtility.TransformSinglePt2Global(pt, transform); 

                TransformRvt transformNew = new TransformRvt ();
                transformNew.BasisX = transform.BasisX;
                transformNew.BasisY = transform.BasisY;
                transformNew.BasisZ = transform.BasisZ;
                transformNew.Origin = pt;
                return transformNew;
            }

            /// <summary>
            /// As the single-argument version, then the global origin takes X and Z from the
            /// driving curve's start and keeps its own Y; origin (5, 2, 0) with driving start (1,
            /// 9, 3) gives (1, 2, 3).
            /// </summary>
            private TransformRvt CreateTransform(TransformRvt transform, Autodesk.Revit.DB.Structure.AnalyticalModelSweptProfile aprofile)
            {
                Autodesk.Revit.DB.Curve curve = aprofile.GetDrivingCurve();
                XYZ drivingPt = curve.get_EndPoint(0);

                XYZ pt = REXGeomUtility.TransformSinglePt2Local(this.m_StartPoint, transform);
                pt = new XYZ(pt.X, pt.Y, 0);
                pt = REXGeomUtility.TransformSinglePt2Global(pt, transform);
                pt = new XYZ(drivingPt.X, pt.Y, drivingPt.Z);

                TransformRvt transformNew = new TransformRvt();
                transformNew.BasisX = transform.BasisX;
                transformNew.BasisY = transform.BasisY;
                transformNew.BasisZ = transform.BasisZ;
                transformNew.Origin = pt;
                return transformNew;
            }

            /// <summary>
            /// Shifts every point by the centre of the outline's XY bounding box and leaves Z
            /// alone; with a box from (0,0) to (4,2) the point (4,2,0) becomes (2,1,0). If the
            /// bounding box does not have two points, the result is empty.
            /// </summary>
            private XYZArray GetMiddleProfile(XYZArray MianFace)
            {
                XYZArray faceR = new XYZArray();

                XYZArray pt = new XYZArray(REXGeomUtility.GetBoundaryBox(MianFace));
                if (pt.Size == 2)
                {
                    Double x = pt[0].X + (pt[1].X - pt[0].X) / 2;
                    Double y = pt[0].Y + (pt[1].Y - pt[0].Y) / 2;
                    for (int i = 0; i < MianFace.Size; i++)
                    {
                        XYZ pti = MianFace[i];
                        pti = new XYZ(pti.X - x, pti.Y - y, pti.Z);
                        AddPt(pti, faceR);
                    }
                }

                return faceR;
            }

            /// <summary>
            /// The driving point (x, y, z) is remapped to (y, -z, 0) in section coordinates. A
            /// five-point outline is replaced by a closed rectangle of the type's b and h
            /// parameters centred on that point; any other size, or a zero b or h, returns the
            /// outline unchanged. If the type element cannot be found, the result is the empty
            /// array.
            /// </summary>
            private XYZArray GetMiddleProfile(XYZArray MianFace, XYZ DrivingPt, Autodesk.Revit.DB.Options geoOptions)
            {
                XYZArray faceR = new XYZArray();
                
                XYZ drivingPt = new XYZ(DrivingPt.Y, -DrivingPt.Z, 0);

                if (MianFace.Size == 5)
                {
                    Autodesk.Revit.DB.ElementId typeId = m_familyInst.GetTypeId();
                    Autodesk.Revit.DB.Element familyType = m_CommandData.Application.ActiveUIDocument.Document.get_Element(typeId);
                    if (familyType != null)
                    {
                        Double b = REXGeomUtility.GetParameterDbl(familyType, "b");
                        Double h = REXGeomUtility.GetParameterDbl(familyType, "h");

                        if (b != 0 && h !=0)
                        {
                            //* Строим прямоугольник
                            XYZ pt = new XYZ(drivingPt.X - b / 2, drivingPt.Y - h / 2, 0);
                            AddPt(pt, faceR);

                            pt = new XYZ(drivingPt.X - b / 2, drivingPt.Y + h / 2, 0);
                            AddPt(pt, faceR);

                            pt = new XYZ(drivingPt.X + b / 2, drivingPt.Y + h / 2, 0);
                            AddPt(pt, faceR);

                            pt = new XYZ(drivingPt.X + b / 2, drivingPt.Y - h / 2, 0);
                            AddPt(pt, faceR);

                            pt = new XYZ(drivingPt.X - b / 2, drivingPt.Y - h / 2, 0);
                            AddPt(pt, faceR, false);
                        }
                        else
                            return MianFace;
                    }
                }
                else
                    return MianFace;

                return faceR;
            }
        }

        /// <summary>
        /// Wall analyser; every section it builds is reduced to a rectangle, and the width and
        /// along sections can be rebuilt from the base and top ones.
        /// </summary>
        private class REXWall : REXElement
        {

            public REXWall(Autodesk.Revit.DB.Element familyInst, ExternalCommandData CommandData) :
                    base(familyInst, CommandData)
            {
                this.m_typeElement = REXElementType.WALL;
            }

            /// <summary>
            /// Wall elements require an analytical model; without one the result is null.
            /// </summary>
            public REXElement RunModel(Autodesk.Revit.DB.Options geoOptions, Wall fInstance, REXAnalizeType analizeType, bool analyzeInstance)
            {
                this.m_anlizeType = analizeType;

                Autodesk.Revit.DB.Structure.AnalyticalModel aModel = fInstance.GetAnalyticalModel();

                if (aModel != null)
                {
                    return RunMain(geoOptions, fInstance, aModel, analyzeInstance);
                }
                else
                    return null;
            }

            /// <summary>
            /// Wall-category family instances skip the analytical model and use the geometry-only
            /// path.
            /// </summary>
            public REXElement RunModel(Autodesk.Revit.DB.Options geoOptions, FamilyInstance fInstance, REXAnalizeType analizeType)
            {
                this.m_anlizeType = analizeType;
                return RunMain(geoOptions);
            }

            /// <summary>
            /// Builds the frame from the location curve when there is one, else from the collected
            /// curves. Arc walls keep that frame; other walls refine it from the solid. End points
            /// come from the arc ends or from the box. Four sections are required, all normalised
            /// and accepted, before the face frames are adjusted and the face origins are moved to
            /// the box bottom and top.
            /// </summary>
            private REXElement RunMain(Autodesk.Revit.DB.Options geoOptions, Wall fInstance, Autodesk.Revit.DB.Structure.AnalyticalModel aModel, bool analyzeInstance)
            {
                GeometryElement LookGeometry;
                LookGeometry = m_familyInst.get_Geometry(geoOptions);

                if ((LookGeometry != null) && (LookGeometry.Objects.Size != 0))
                {
                    bool localCoord = false;
                    List<Autodesk.Revit.DB.Curve> curves = new List<Autodesk.Revit.DB.Curve>();
                    List<Autodesk.Revit.DB.Face[]> faces = new List<Autodesk.Revit.DB.Face[]>();

                    // This GetGeomElement overload returns no transform; analyzeInstance is passed
                    // through to it.
                    this.m_typeCurveObj = GetGeomElement(LookGeometry, curves, faces, analyzeInstance);

                    if ((curves.Count != 0) && (faces.Count != 0))
                    {
                        LocationCurve locCurve = fInstance.Location as LocationCurve;
                        if (locCurve != null)
                            this.m_transform.CreateTransform(CreateTransformFromCurve(locCurve.Curve));
                        else
                            this.m_transform.CreateTransform(CreateTransformFromCurves(curves));

                        // A straight location line overrides whatever curve type the geometry
                        // suggested.
                        Autodesk.Revit.DB.Line revitLine = locCurve.Curve as Autodesk.Revit.DB.Line;
                        if(revitLine != null)
                        {
                            this.m_typeCurveObj = REXCurveType.IS_LINE;
                        }

                        if (this.m_typeCurveObj == REXCurveType.IS_ARC)
                        {
                            if (localCoord)
                                this.m_Box = GetBox(faces);
                            else
                                this.m_Box = GetBox(faces, this.m_transform);

                            Autodesk.Revit.DB.Arc arc = GetArc(curves);
                            CreateRealPoint(this.m_Box, arc, this.m_transform);

                            // The arc branch reads four sections once the count test passes,
                            // relying on the cut returning them.
                            List<XYZArray> sectionList = GetSectionListForSolid(faces, arc, this.m_transform, localCoord);

                            if (sectionList.Count >= 3)
                            {
                                // Base and top are replaced by their bounding rectangles so later
                                // steps can read corner points by fixed index.
                                sectionList[0] = CorrectedSect(sectionList[0]);
                                sectionList[1] = CorrectedSect(sectionList[1]);
                                // An empty width section is built from the base and top
                                // rectangles; the along section is always rebuilt from base and
                                // width.
                                if (sectionList[2].Size == 0)
                                    sectionList[2] = CorrectedSectWidth(sectionList[0], sectionList[1]);
                                sectionList[3] = CorrectedSectLong(sectionList[0], sectionList[2]);

                                if (CreateGeomSection(sectionList[0], REXSectionTypeCut.BASE) && CreateGeomSection(sectionList[1], REXSectionTypeCut.TOP) && CreateGeomSection(sectionList[2], REXSectionTypeCut.WIDTH) && CreateGeomSection(sectionList[3], REXSectionTypeCut.ALONG))
                                {
                                    this.m_sectionLong.transformFace = ReplaceTransformAixsX(this.m_sectionLong.transformFace);
                                    this.m_sectionWidth.transformFace = ReplaceTransformAixsZ(this.m_sectionWidth.transformFace);
                                    this.m_sectionWidth.transformFace = ReplaceTransformAixsX(this.m_sectionWidth.transformFace);
                                    // Only the Z of each face origin changes: the base to the box
                                    // bottom, the top to the box top.
                                    CorrectedFace(this.m_sectionBase, this.m_Box[0]);
                                    CorrectedFace(this.m_sectionTop, this.m_Box[1]);

                                    //**Дуги или радиусы
                                    REXElementArc elemArc = new REXElementArc(this);
                                    XYZ XZarc = REXGeomUtility.TransformSinglePt2Local(arc.Center, this.m_transform);
                                    // The centre is flattened to Z 0 in the wall frame.
                                    XZarc = new XYZ(XZarc.X, XZarc.Y, 0);
                                    elemArc.rvtCenterPoint = XZarc;
                                    elemArc.radius = arc.Radius;
                                    elemArc.Length = arc.Length;
                                    elemArc.sideOrient = GetOrientSetionArc(arc);
                                    return elemArc;
                                }
                            }
                        }
                        else
                        {
                            // The curve-based frame is passed in and replaced by one derived from
                            // the solid faces.
                            this.m_transform.CreateTransform(CreateTransformFromSolid(faces, this.m_transform));

                            if (localCoord)
                                this.m_Box = GetBox(faces);
                            else
                                this.m_Box = GetBox(faces, this.m_transform);

                            this.m_faces = GetPatternFaces(faces, this.m_Box, null, this.m_transform, localCoord);
                            // Needs the box in the final frame, which is why it follows the
                            // transform and box steps.
                            CreateRealPoint(this.m_Box);

                            List<XYZArray> sectionList;
                            // Either cut the real solid or derive sections from the box alone, as
                            // chosen by the caller.
                            if(analyzeInstance)
                                sectionList = GetSectionListForSolid(faces, this.m_Box, this.m_transform, localCoord);
                            else
                                sectionList = GetSectionListForBox(this.m_Box);

                            if (sectionList.Count >= 4)
                            {
                                sectionList[0] = CorrectedSect(sectionList[0]);
                                sectionList[1] = CorrectedSect(sectionList[1]);
                                if (sectionList[2].Size == 0)
                                    sectionList[2] = CorrectedSectWidth(sectionList[0], sectionList[1]);
                                sectionList[3] = CorrectedSectLong(sectionList[0], sectionList[2]);

                                if (CreateGeomSection(sectionList[0], REXSectionTypeCut.BASE) && CreateGeomSection(sectionList[1], REXSectionTypeCut.TOP) && CreateGeomSection(sectionList[2], REXSectionTypeCut.WIDTH) && CreateGeomSection(sectionList[3], REXSectionTypeCut.ALONG))
                                {
                                    this.m_sectionLong.transformFace = ReplaceTransformAixsX(this.m_sectionLong.transformFace);
                                    this.m_sectionWidth.transformFace = ReplaceTransformAixsZ(this.m_sectionWidth.transformFace);
                                    this.m_sectionWidth.transformFace = ReplaceTransformAixsX(this.m_sectionWidth.transformFace);
                                    CorrectedFace(this.m_sectionBase, this.m_Box[0]);
                                    CorrectedFace(this.m_sectionTop, this.m_Box[1]);

                                    if (this.m_typeCurveObj == REXCurveType.IS_LINE)
                                    {
                                        return new REXElementLine(this);
                                    }
                                    else
                                        return this;
                                }
                            }
                        }
                    }
                }

                return null;
            }

            /// <summary>
            /// Geometry-only wall path: it proceeds only when the curve type is IS_OTHER, builds
            /// the frame from the curves and takes its sections from the box.
            /// </summary>
            private REXElement RunMain(Autodesk.Revit.DB.Options geoOptions)
            {
                GeometryElement LookGeometry;
                LookGeometry = m_familyInst.get_Geometry(geoOptions);

                if ((LookGeometry != null) && (LookGeometry.Objects.Size != 0))
                {
                    bool localCoord = false;
                    List<Autodesk.Revit.DB.Curve> curves = new List<Autodesk.Revit.DB.Curve>();
                    List<Autodesk.Revit.DB.Face[]> faces = new List<Autodesk.Revit.DB.Face[]>();

                    this.m_typeCurveObj = GetGeomElement(LookGeometry, curves, faces, true);

                    if ((faces.Count != 0) && (curves.Count != 0) && (this.m_typeCurveObj == REXCurveType.IS_OTHER))
                    {
                        this.m_transform.CreateTransform(CreateTransformFromCurves(curves));

                        if (this.m_typeCurveObj == REXCurveType.IS_ARC)
                        {
                            this.m_Box = GetBox(faces, this.m_transform);
                            Autodesk.Revit.DB.Arc arc = GetArc(curves);
                            CreateRealPoint(this.m_Box, arc, this.m_transform);

                            List<XYZArray> sectionList = GetSectionListForSolid(faces, arc, this.m_transform, localCoord);

                            if (sectionList.Count >= 3)
                            {
                                sectionList[0] = CorrectedSect(sectionList[0]);
                                sectionList[1] = CorrectedSect(sectionList[1]);
                                if (sectionList[2].Size == 0)
                                    sectionList[2] = CorrectedSectWidth(sectionList[0], sectionList[1]);
                                sectionList[3] = CorrectedSectLong(sectionList[0], sectionList[2]);

                                if (CreateGeomSection(sectionList[0], REXSectionTypeCut.BASE) && CreateGeomSection(sectionList[1], REXSectionTypeCut.TOP) && CreateGeomSection(sectionList[2], REXSectionTypeCut.WIDTH) && CreateGeomSection(sectionList[3], REXSectionTypeCut.ALONG))
                                {
                                    this.m_sectionLong.transformFace = ReplaceTransformAixsX(this.m_sectionLong.transformFace);
                                    this.m_sectionWidth.transformFace = ReplaceTransformAixsZ(this.m_sectionWidth.transformFace);
                                    this.m_sectionWidth.transformFace = ReplaceTransformAixsX(this.m_sectionWidth.transformFace);
                                    CorrectedFace(this.m_sectionBase, this.m_Box[0]);
                                    CorrectedFace(this.m_sectionTop, this.m_Box[1]);

                                    //**Дуги или радиусы
                                    REXElementArc elemArc = new REXElementArc(this);
                                    XYZ XZarc = REXGeomUtility.TransformSinglePt2Local(arc.Center, this.m_transform);
                                    XZarc = new XYZ(XZarc.X, XZarc.Y, 0);
                                    elemArc.rvtCenterPoint = XZarc;
                                    elemArc.radius = arc.Radius;
                                    elemArc.Length = arc.Length;
                                    elemArc.sideOrient = GetOrientSetionArc(arc);
                                    return elemArc;
                                }
                            }
                        }
                        else
                        {
                            // The solid-based frame replaces the curve frame before the box is
                            // taken, so the box is in the final frame.
                            this.m_transform.CreateTransform(CreateTransformFromSolid(faces, this.m_transform));
                            this.m_Box = GetBox(faces, this.m_transform);
                            CreateRealPoint(this.m_Box);

                            List<XYZArray> sectionList = GetSectionListForBox(this.m_Box);

                            if (sectionList.Count >= 4)
                            {
                                sectionList[0] = CorrectedSect(sectionList[0]);
                                sectionList[1] = CorrectedSect(sectionList[1]);
                                if (sectionList[2].Size == 0)
                                    sectionList[2] = CorrectedSectWidth(sectionList[0], sectionList[1]);
                                sectionList[3] = CorrectedSectLong(sectionList[0], sectionList[2]);

                                if (CreateGeomSection(sectionList[0], REXSectionTypeCut.BASE) && CreateGeomSection(sectionList[1], REXSectionTypeCut.TOP) && CreateGeomSection(sectionList[2], REXSectionTypeCut.WIDTH) && CreateGeomSection(sectionList[3], REXSectionTypeCut.ALONG))
                                {
                                    this.m_sectionLong.transformFace = ReplaceTransformAixsX(this.m_sectionLong.transformFace);
                                    this.m_sectionWidth.transformFace = ReplaceTransformAixsZ(this.m_sectionWidth.transformFace);
                                    this.m_sectionWidth.transformFace = ReplaceTransformAixsX(this.m_sectionWidth.transformFace);
                                    CorrectedFace(this.m_sectionBase, this.m_Box[0]);
                                    CorrectedFace(this.m_sectionTop, this.m_Box[1]);

                                    if (this.m_typeCurveObj == REXCurveType.IS_LINE)
                                    {
                                        return new REXElementLine(this);
                                    }
                                    else
                                        return this;
                                }
                            }
                        }
                    }
                }

                return null;
            }

            /// <summary>
            /// Start point is the box's min-X end at mid Y and mid Z; the end has max X and the
            /// same Y and Z. Box (0,0,0) to (5,0.2,3) gives start (0,0.1,1.5) and end (5,0.1,1.5).
            /// </summary>
            private void CreateRealPoint(XYZArray PtBox)
            {
                XYZ pt0 = PtBox[0].Clone();
                XYZ pt1 = PtBox[1].Clone();
                pt0 = new XYZ(pt0.X, pt0.Y + (pt1.Y - pt0.Y) / 2, pt0.Z + (pt1.Z - pt0.Z) / 2);
                pt1 = new XYZ(pt1.X, pt0.Y, pt0.Z);

                this.m_StartPoint = pt0;
                this.m_EndPoint = pt1;
            }

            /// <summary>
            /// Arc ends are taken into the frame, set to the box bottom and top Z, then both are
            /// put at the midpoint height; bottom 0 and top 3 give Z 1.5 for both ends.
            /// </summary>
            private void CreateRealPoint(XYZArray PtBox, Autodesk.Revit.DB.Arc arc, TransformRvt transform)
            {
                XYZ pt0 = REXGeomUtility.TransformSinglePt2Local(arc.get_EndPoint(0), transform);
                XYZ pt1 = REXGeomUtility.TransformSinglePt2Local(arc.get_EndPoint(1), transform);
                pt0 = new XYZ(pt0.X, pt0.Y, PtBox[0].Z);
                pt1 = new XYZ(pt1.X, pt1.Y, PtBox[1].Z);


                pt0 = new XYZ(pt0.X, pt0.Y, pt0.Z + (pt1.Z - pt0.Z) / 2);
                pt1 = new XYZ(pt1.X, pt1.Y, pt0.Z);

                this.m_StartPoint = pt0;
                this.m_EndPoint = pt1;
            }

            /// <summary>
            /// Moves only the frame origin's Z to the given point's Z; a null section is ignored.
            /// </summary>
            private void CorrectedFace(ParamSection parmSect, XYZ pt)
            {
                if (parmSect != null)
                {
                    parmSect.transformFace.Origin = new XYZ(parmSect.transformFace.Origin.X, parmSect.transformFace.Origin.Y, pt.Z);
                }
            }

            /// <summary>
            /// Replaces the section in place with its closed bounding rectangle: min, (minX,maxY),
            /// max, (maxX,minY), min. A section spanning X 0..5 and Y 0..0.2 becomes
            /// (0,0),(0,0.2),(5,0.2),(5,0),(0,0). An empty section is returned unchanged.
            /// </summary>
            private XYZArray CorrectedSect(XYZArray sect)
            {
                if (sect.Size > 0)
                {
                    XYZArray ptBound = REXGeomUtility.GetBoundaryBox(sect);
                    sect.Clear();
                    XYZ pt = new XYZ(ptBound[0].X, ptBound[1].Y, 0);
                    XYZ pt2 = new XYZ(ptBound[1].X, ptBound[0].Y, 0);
                    sect.Append(ptBound[0]);
                    sect.Append(pt);
                    sect.Append(ptBound[1]);
                    sect.Append(pt2);
                    sect.Append(ptBound[0]);
                }

                return sect;
            }

            /// <summary>
            /// Relies on the base section already being in CorrectedSect order, so its points 0 and
            /// 2 give minimum and maximum X; Y comes from the width section's bounding box. Returns
            /// an empty array if either input is empty.
            /// </summary>
            private XYZArray CorrectedSectLong(XYZArray sectBot, XYZArray sectWidth)
            {
                XYZArray Sect = new XYZArray();

                if (sectBot.Size > 0 && sectWidth.Size > 0)
                {
                    XYZArray ptW = REXGeomUtility.GetBoundaryBox(sectWidth);
                    XYZ pt = new XYZ(sectBot[0].X, ptW[0].Y, 0);
                    Sect.Append(pt);
                    pt = new XYZ(sectBot[0].X, ptW[1].Y, 0);
                    Sect.Append(pt);
                    pt = new XYZ(sectBot[2].X, ptW[1].Y, 0);
                    Sect.Append(pt);
                    pt = new XYZ(sectBot[2].X, ptW[0].Y, 0);
                    Sect.Append(pt);
                    pt = new XYZ(sectBot[0].X, ptW[0].Y, 0);
                    Sect.Append(pt);
                }

                return Sect;
            }

            /// <summary>
            /// Builds the cross-wall profile: X holds the Y extents of the base and top rectangles
            /// and Y holds the box bottom and top Z. Base Y 0..0.2, top Y 0.05..0.15 and box Z 0..3
            /// give (0,0),(0.2,0),(0.15,3),(0.05,3),(0,0).
            /// </summary>
            private XYZArray CorrectedSectWidth(XYZArray sectBot, XYZArray sectTop)
            {
                XYZArray Sect = new XYZArray();

                if (sectBot.Size > 0 && sectTop.Size > 0)
                {
                    XYZArray ptBot = REXGeomUtility.GetBoundaryBox(sectBot);
                    XYZArray ptTop = REXGeomUtility.GetBoundaryBox(sectTop);
                    XYZ pt = new XYZ(ptBot[0].Y, this.m_Box[0].Z, 0);
                    Sect.Append(pt);
                    pt = new XYZ(ptBot[1].Y, this.m_Box[0].Z, 0);
                    Sect.Append(pt);
                    pt = new XYZ(ptTop[1].Y, this.m_Box[1].Z, 0);
                    Sect.Append(pt);
                    pt = new XYZ(ptTop[0].Y, this.m_Box[1].Z, 0);
                    Sect.Append(pt);
                    pt = new XYZ(ptBot[0].Y, this.m_Box[0].Z, 0);
                    Sect.Append(pt);
                }

                return Sect;
            }
        }

        /// <summary>
        /// Foundation analyser with three paths: point-based for family instances with an
        /// analytical model, curve-based for continuous footings, and a geometry path for the rest.
        /// </summary>
        private class REXFoundation : REXElement
        {

            public REXFoundation(Autodesk.Revit.DB.Element familyInst, ExternalCommandData CommandData) :
                    base(familyInst, CommandData)
            {
                this.m_typeElement = REXElementType.FOUNDATION;
            }

            /// <summary>
            /// Presence of an analytical model decides between the point-based path and the
            /// geometry-only path.
            /// </summary>
            public REXElement RunModel(Autodesk.Revit.DB.Options geoOptions, FamilyInstance fInstance, REXAnalizeType analizeType)
            {
                this.m_anlizeType = analizeType;

                Autodesk.Revit.DB.Structure.AnalyticalModel aModel = fInstance.GetAnalyticalModel();
                if (aModel != null)
                {
                    return RunMainPointBased(geoOptions, aModel);
                }
                else
                    return RunMain(geoOptions);
            }

            /// <summary>
            /// Continuous footings need an analytical model; without one the result is null.
            /// </summary>
            public REXElement RunModel(Autodesk.Revit.DB.Options geoOptions, ContFooting fInstance, REXAnalizeType analizeType)
            {
                this.m_anlizeType = analizeType;

                Autodesk.Revit.DB.Structure.AnalyticalModel aModel = fInstance.GetAnalyticalModel();
                if (aModel != null)
                {
                    return RunMainCurveBased(geoOptions, aModel);
                }
                else
                    return null;
            }

            /// <summary>
            /// Uses the base transform as the frame, cuts four sections from the solid and requires
            /// base and top to be accepted. It may rotate the frame a quarter turn, then builds a
            /// vertical line through the analytical point from box bottom to box top, and always
            /// returns a line element.
            /// </summary>
            private REXElement RunMainPointBased(Autodesk.Revit.DB.Options geoOptions, Autodesk.Revit.DB.Structure.AnalyticalModel aModel)
            {
                GeometryElement LookGeometry;
                LookGeometry = m_familyInst.get_Geometry(geoOptions);

                if ((LookGeometry != null) && (LookGeometry.Objects.Size != 0))
                {
                    bool localCoord = false;
                    TransformRvt baseTransform = null;
                    List<Autodesk.Revit.DB.Face[]> faces = new List<Autodesk.Revit.DB.Face[]>();
                    List<Autodesk.Revit.DB.Curve> curves = new List<Autodesk.Revit.DB.Curve>();

                    this.m_typeCurveObj = GetGeomElement(LookGeometry, curves, faces, ref baseTransform, ref localCoord, true);

                    if ((baseTransform != null) && (faces.Count != 0) && (curves.Count != 0))
                    {
                        this.m_transform = baseTransform;

                        if (localCoord)
                            this.m_Box = GetBox(faces);
                        else
                            this.m_Box = GetBox(faces, this.m_transform);

                        List<XYZArray> sectionList = GetSectionListForSolid(faces, this.m_Box, this.m_transform, localCoord);

                        if (sectionList.Count >= 4 && CreateGeomSection(sectionList[0], REXSectionTypeCut.BASE) && CreateGeomSection(sectionList[1], REXSectionTypeCut.TOP))
                        {
                            // Width and along results are not checked, so either section may still
                            // be missing; the null tests below allow for that.
                            CreateGeomSection(sectionList[2], REXSectionTypeCut.WIDTH);
                            CreateGeomSection(sectionList[3], REXSectionTypeCut.ALONG);

                            // When the section was turned, the frame is rotated about Z to match.
                            if (ConvertSectFoundation(sectionList))
                                this.m_transform = RotateTransformAixsZ(this.m_transform);

                            // Example: analytical point at local (0.5, 0.5, z) with box Z -1..0
                            // gives start (0.5,0.5,-1) and end (0.5,0.5,0).
                            XYZ pt = aModel.GetPoint();
                            this.m_StartPoint = Transform2Local(pt, this.m_transform);
                            this.m_EndPoint = Transform2Local(pt, this.m_transform);

                            this.m_StartPoint = new XYZ(this.m_StartPoint.X, this.m_StartPoint.Y, this.m_Box[0].Z);
                            this.m_EndPoint = new XYZ(this.m_EndPoint.X, this.m_EndPoint.Y, this.m_Box[1].Z);

                            if (this.m_sectionLong != null)
                            {
                                this.m_sectionLong.transformFace = ReplaceTransformAixsX(this.m_sectionLong.transformFace);
                            }
                            if (this.m_sectionWidth != null)
                            {
                                this.m_sectionWidth.transformFace = ReplaceTransformAixsZ(this.m_sectionWidth.transformFace);
                            }
                            if (this.m_sectionWidth != null)
                            {
                                this.m_sectionWidth.transformFace = ReplaceTransformAixsX(this.m_sectionWidth.transformFace);
                            }

                            CorectedFace(this.m_sectionBase, this.m_Box[0]);
                            CorectedFace(this.m_sectionTop, this.m_Box[1]);

                            this.m_typeCurveObj = REXCurveType.IS_LINE;
                            return new REXElementLine(this);
                        }
                    }
                }

                return null;
            }

            /// <summary>
            /// Frame from the footing's curves; arc footings keep it and take end points from the
            /// arc, other footings replace it with a solid-based frame and use the first curve
            /// start and last curve end.
            /// </summary>
            private REXElement RunMainCurveBased(Autodesk.Revit.DB.Options geoOptions, Autodesk.Revit.DB.Structure.AnalyticalModel aModel)
            {
                GeometryElement LookGeometry;
                LookGeometry = m_familyInst.get_Geometry(geoOptions);

                if ((LookGeometry != null) && (LookGeometry.Objects.Size != 0))
                {
                    bool localCoord = false;

                    List<Autodesk.Revit.DB.Face[]> faces = new List<Autodesk.Revit.DB.Face[]>();
                    List<Autodesk.Revit.DB.Curve> curves = new List<Autodesk.Revit.DB.Curve>();

                    this.m_typeCurveObj = GetGeomElement(LookGeometry, curves, faces, true);

                    if ((faces.Count != 0) && (curves.Count != 0))
                    {
                        this.m_transform = CreateTransformFromCurves(curves);

                        if (this.m_typeCurveObj == REXCurveType.IS_ARC)
                        {
                            Autodesk.Revit.DB.Arc arc = GetArc(curves);

                            if (localCoord)
                                this.m_Box = GetBox(faces);
                            else
                                this.m_Box = GetBox(faces, this.m_transform);

                            List<XYZArray> sectionList = GetSectionListForSolid(faces, arc, this.m_transform, localCoord);

                            // Base and top must succeed; width and along are attempted without
                            // checking.
                            if (sectionList.Count >= 3 && CreateGeomSection(sectionList[0], REXSectionTypeCut.BASE) && CreateGeomSection(sectionList[1], REXSectionTypeCut.TOP))
                            {
                                CreateGeomSection(sectionList[2], REXSectionTypeCut.WIDTH);
                                CreateGeomSection(sectionList[3], REXSectionTypeCut.ALONG);

                                this.m_StartPoint = Transform2Local(arc.get_EndPoint(0), this.m_transform);
                                this.m_EndPoint = Transform2Local(arc.get_EndPoint(1), this.m_transform);

                                if (this.m_sectionLong != null)
                                {
                                    this.m_sectionLong.transformFace = ReplaceTransformAixsX(this.m_sectionLong.transformFace);
                                }
                                if (this.m_sectionWidth != null)
                                {
                                    this.m_sectionWidth.transformFace = ReplaceTransformAixsZ(this.m_sectionWidth.transformFace);
                                }
                                if (this.m_sectionWidth != null)
                                {
                                    this.m_sectionWidth.transformFace = ReplaceTransformAixsX(this.m_sectionWidth.transformFace);
                                }

                                CorectedFace(this.m_sectionBase, this.m_Box[0]);
                                CorectedFace(this.m_sectionTop, this.m_Box[1]);

                                //**Дуги или радиусы
                                REXElementArc elemArc = new REXElementArc(this);
                                // The centre is flattened to Z 0 in the footing frame.
                                XYZ XZarc = REXGeomUtility.TransformSinglePt2Local(arc.Center, this.m_transform);
                                XZarc = new XYZ(XZarc.X, XZarc.Y, 0);
                                elemArc.rvtCenterPoint = XZarc;
                                elemArc.radius = arc.Radius;
                                elemArc.Length = arc.Length;
                                elemArc.sideOrient = GetOrientSetionArc(arc);
                                return elemArc;
                            }
                        }
                        else
                        {
                            // The curve frame is replaced by one derived from the solid faces
                            // before the box is taken.
                            this.m_transform = CreateTransformFromSolid(faces, this.m_transform);

                            if (localCoord)
                                this.m_Box = GetBox(faces);
                            else
                                this.m_Box = GetBox(faces, this.m_transform);

                            List<XYZArray> sectionList = GetSectionListForSolid(faces, this.m_Box, this.m_transform, localCoord);

                            if (sectionList.Count >= 4 && CreateGeomSection(sectionList[0], REXSectionTypeCut.BASE) && CreateGeomSection(sectionList[1], REXSectionTypeCut.TOP))
                            {
                                CreateGeomSection(sectionList[2], REXSectionTypeCut.WIDTH);
                                CreateGeomSection(sectionList[3], REXSectionTypeCut.ALONG);

                                this.m_StartPoint = Transform2Local(curves[0].get_EndPoint(0), this.m_transform);
                                this.m_EndPoint = Transform2Local(curves[curves.Count - 1].get_EndPoint(1), this.m_transform);

                                if (this.m_sectionLong != null)
                                {
                                    this.m_sectionLong.transformFace = ReplaceTransformAixsX(this.m_sectionLong.transformFace);
                                }
                                if (this.m_sectionWidth != null)
                                {
                                    this.m_sectionWidth.transformFace = ReplaceTransformAixsZ(this.m_sectionWidth.transformFace);
                                }
                                if (this.m_sectionWidth != null)
                                {
                                    this.m_sectionWidth.transformFace = ReplaceTransformAixsX(this.m_sectionWidth.transformFace);
                                }

                                CorectedFace(this.m_sectionBase, this.m_Box[0]);
                                CorectedFace(this.m_sectionTop, this.m_Box[1]);

                                if (this.m_typeCurveObj == REXCurveType.IS_LINE)
                                {
                                    return new REXElementLine(this);
                                }
                                else
                                    return this;
                            }
                        }
                    }
                }

                return null;
            }

            /// <summary>
            /// Geometry path for foundation family instances without an analytical model; it goes
            /// further only when faces, a sketch, a curve and a plane are all present and the curve
            /// type is IS_OTHER.
            /// </summary>
            private REXElement RunMain(Autodesk.Revit.DB.Options geoOptions)
            {
                GeometryElement LookGeometry;
                LookGeometry = m_familyInst.get_Geometry(geoOptions);

                if ((LookGeometry != null) && (LookGeometry.Objects.Size != 0))
                {
                    bool localCoord = false;
                    Plane plane = null;
                    Autodesk.Revit.DB.Curve curve = null;
                    Sketch sketch = null;
                    TransformRvt transform = null;
                    List<Autodesk.Revit.DB.Face[]> faces = new List<Autodesk.Revit.DB.Face[]>();
                    List<Autodesk.Revit.DB.Curve> curves = new List<Autodesk.Revit.DB.Curve>();

                    this.m_typeCurveObj = GetGeomElement(LookGeometry, curves, faces, ref transform, ref localCoord, true);

                    if(transform != null)
                    {
                        FamilyInstance fi = m_familyInst as FamilyInstance;
                        if(fi != null)
                        {
                            Autodesk.Revit.DB.Family family = fi.Symbol.Family;
                        }
                    }

                    if ((faces.Count != 0) && (sketch != null) && (curve != null) && (plane != null) && (this.m_typeCurveObj == REXCurveType.IS_OTHER))
                    {
                        Autodesk.Revit.DB.Arc arc = curve as Autodesk.Revit.DB.Arc;
                        Autodesk.Revit.DB.Line line = curve as Autodesk.Revit.DB.Line;
                        this.m_transform = CreateTransformFromCurve(curve);

                        if (arc != null)
                        {
                            this.m_typeCurveObj = REXCurveType.IS_ARC;
                            this.m_Box = GetBox(faces, this.m_transform);

                            // Arc case: the sketch section in the given plane is swept along the
                            // arc by GetSectionListForArc.
                            List<XYZArray> sectionList = GetSectionListForArc(arc, GetSectionForSketch(sketch, plane));

                            if (sectionList.Count >= 3 && CreateGeomSection(sectionList[0], REXSectionTypeCut.BASE) && CreateGeomSection(sectionList[1], REXSectionTypeCut.TOP))
                            {
                                CreateGeomSection(sectionList[2], REXSectionTypeCut.WIDTH);
                                CreateGeomSection(sectionList[3], REXSectionTypeCut.ALONG);

                                this.m_StartPoint = Transform2Local(curve.get_EndPoint(0), this.m_transform);
                                this.m_EndPoint = Transform2Local(curve.get_EndPoint(1), this.m_transform);

                                if (this.m_sectionLong != null)
                                {
                                    this.m_sectionLong.transformFace = ReplaceTransformAixsX(this.m_sectionLong.transformFace);
                                }
                                if (this.m_sectionWidth != null)
                                {
                                    this.m_sectionWidth.transformFace = ReplaceTransformAixsZ(this.m_sectionWidth.transformFace);
                                }
                                if (this.m_sectionWidth != null)
                                {
                                    this.m_sectionWidth.transformFace = ReplaceTransformAixsX(this.m_sectionWidth.transformFace);
                                }

                                CorectedFace(this.m_sectionBase, this.m_Box[0]);
                                CorectedFace(this.m_sectionTop, this.m_Box[1]);

                                //**Дуги или радиусы
                                REXElementArc elemArc = new REXElementArc(this);
                                XYZ XZarc = REXGeomUtility.TransformSinglePt2Local(arc.Center, this.m_transform);
                                XZarc = new XYZ(XZarc.X, XZarc.Y, 0);
                                elemArc.rvtCenterPoint = XZarc;
                                elemArc.radius = arc.Radius;
                                elemArc.Length = arc.Length;
                                elemArc.sideOrient = GetOrientSetionArc(arc);
                                return elemArc;
                            }
                        }
                        else
                        {
                            this.m_transform = CreateTransformFromSolid(faces, this.m_transform);
                            this.m_Box = GetBox(faces, this.m_transform);

                            // Straight case: the solid is cut in world-to-frame mode, with the
                            // local-coordinate flag fixed to false.
                            List<XYZArray> sectionList = GetSectionListForSolid(faces, this.m_Box, this.m_transform, false);

                            if (sectionList.Count >= 4 && CreateGeomSection(sectionList[0], REXSectionTypeCut.BASE) && CreateGeomSection(sectionList[1], REXSectionTypeCut.TOP))
                            {
                                CreateGeomSection(sectionList[2], REXSectionTypeCut.WIDTH);
                                CreateGeomSection(sectionList[3], REXSectionTypeCut.ALONG);

                                this.m_StartPoint = Transform2Local(curve.get_EndPoint(0), this.m_transform);
                                this.m_EndPoint = Transform2Local(curve.get_EndPoint(1), this.m_transform);

                                if (this.m_sectionLong != null)
                                {
                                    this.m_sectionLong.transformFace = ReplaceTransformAixsX(this.m_sectionLong.transformFace);
                                }
                                if (this.m_sectionWidth != null)
                                {
                                    this.m_sectionWidth.transformFace = ReplaceTransformAixsZ(this.m_sectionWidth.transformFace);
                                }
                                if (this.m_sectionWidth != null)
                                {
                                    this.m_sectionWidth.transformFace = ReplaceTransformAixsX(this.m_sectionWidth.transformFace);
                                }

                                CorectedFace(this.m_sectionBase, this.m_Box[0]);
                                CorectedFace(this.m_sectionTop, this.m_Box[1]);

                                // Only a line curve gives a line element; any other curve returns
                                // the analyser itself with IS_OTHER.
                                if (line != null)
                                {
                                    this.m_typeCurveObj = REXCurveType.IS_LINE;
                                    return new REXElementLine(this);
                                }
                                else
                                    return this;
                            }
                        }
                    }
                }

                return null;
            }

            /// <summary>
            /// A rectangular base with h smaller than b is turned a quarter turn in plane; the
            /// width and along sections swap places and all four sections are rebuilt. For example
            /// b 2 and h 1 triggers the turn. Returns true so the caller rotates the frame to
            /// match.
            /// </summary>
            private bool ConvertSectFoundation(List<XYZArray> section)
            {
                if (sectionBase.Dimens.h < sectionBase.Dimens.b && sectionBase.type == REXSectionType.RECTANGLE)
                {
                    section[0] = REXGeomUtility.TransofrmManyPtFlat2Local(section[0], Math.PI / 2);
                    section[1] = REXGeomUtility.TransofrmManyPtFlat2Local(section[1], Math.PI / 2);
                    XYZArray sectW = section[2];
                    section[2] = section[3];
                    section[3] = sectW;

                    CreateGeomSection(section[0], REXSectionTypeCut.BASE);
                    CreateGeomSection(section[1], REXSectionTypeCut.TOP);
                    CreateGeomSection(section[2], REXSectionTypeCut.WIDTH);
                    CreateGeomSection(section[3], REXSectionTypeCut.ALONG);

                    return true;
                }

                return false;
            }

            /// <summary>
            /// Moves only the face frame origin's Z to the given point's Z; unlike the wall version
            /// it has no null check.
            /// </summary>
            private void CorectedFace(ParamSection parmSect, XYZ pt)
            {
                parmSect.transformFace.Origin = new XYZ(parmSect.transformFace.Origin.X, parmSect.transformFace.Origin.Y, pt.Z);
            }

            private XYZArray Transform2Local(XYZArray array, TransformRvt oldTransf, TransformRvt newTransf)
            {
                XYZArray points = REXGeomUtility.TransformManyPt2Global(array, oldTransf);
                points = REXGeomUtility.TransformManyPt2Local(points, newTransf);
                return points;
            }

            private XYZ Transform2Local(Autodesk.Revit.DB.XYZ pt, TransformRvt newTransf)
            {
                return REXGeomUtility.TransformSinglePt2Local(pt, newTransf);
            }

            /// <summary>
            /// Returns the first curve whose tessellated first and last points are not classified
            /// as orientation 2 by GetTypeLineOrient, or null when none qualifies.
            /// </summary>
            private Autodesk.Revit.DB.Curve GetCurveFromCurveArray(CurveArray cArray)
            {
                foreach (Autodesk.Revit.DB.Curve curve in cArray)
                {
                    XYZArray ptCurve = new XYZArray(curve.Tessellate());
                    XYZ pt0 = ptCurve[0];
                    XYZ pt1 = ptCurve[ptCurve.Size - 1];
                    if (REXGeomUtility.GetTypeLineOrient(pt0, pt1) != 2)
                    {
                        return curve;
                    }
                }

                return null;
            }
        }

        /// <summary>
        /// Opening analyser; the result carries only the along section, laid out in the host wall's
        /// vertical plane or the host floor's plane.
        /// </summary>
        private class REXOpening : REXElement
        {

            public REXOpening(Autodesk.Revit.DB.Element familyInst, ExternalCommandData CommandData) :
                    base(familyInst, CommandData)
            {
                this.m_typeElement = REXElementType.OPENING;
            }

            public REXElement RunModel(Autodesk.Revit.DB.Options geoOptions, Opening fInstance, REXAnalizeType analizeType)
            {
                this.m_anlizeType = analizeType;
                return RunMain(geoOptions, fInstance);
            }

            /// <summary>
            /// Needs a non-empty boundary rectangle and a wall or floor host. A frame is built from
            /// the first two boundary points at one height, and a degenerate pair shorter than
            /// m_Eps returns null. Wall hosts use a second frame with the axes replaced; other
            /// hosts use a default TransformRvt for that second frame. The box and section come
            /// from the boundary in that frame, and the box is then moved into the main frame.
            /// </summary>
            private REXElement RunMain(Autodesk.Revit.DB.Options geoOptions, Opening fInstance)
            {
                if (fInstance.BoundaryRect != null && fInstance.BoundaryRect.Count != 0)
                {
                    REXElementType typeElem = REXElementType.NULL;
                    Wall wall = fInstance.Host as Wall;

                    if (wall != null)
                    {
                        typeElem = REXElementType.WALL;
                    }
                    // Checked after the wall test, so a floor host sets the type last.
                    Floor floor = fInstance.Host as Floor;
                    if (floor != null)
                    {
                        typeElem = REXElementType.FLOOR;
                    }

                    XYZ pt1 = fInstance.BoundaryRect[0].Clone();
                    XYZ pt2 = fInstance.BoundaryRect[1].Clone();
                    // The second point is brought to the first point's height so the frame's axis
                    // is horizontal.
                    pt2 = new XYZ(pt2.X, pt2.Y, pt1.Z);

                    XYZArray CoordPlane = new XYZArray();
                    TransformRvt transform = new TransformRvt();
                    AddPt(pt1, CoordPlane);
                    AddPt(pt2, CoordPlane);
                    if (REXGeomUtility.GetLength(pt1, pt2) < m_Eps)
                    {
                        return null;
                    }
                    this.m_transform = CreateTransformFromArray(CoordPlane);
                    if (typeElem == REXElementType.WALL)
                        transform = ReplaceTransformAixsX(this.m_transform);

                    XYZArray bound = REXGeomUtility.TransformManyPt2Local(fInstance.BoundaryRect, transform);
                    this.m_Box = REXGeomUtility.GetBoundaryBox(bound);

                    // The section is derived from the box while it is still in the second frame,
                    // before the box is moved.
                    XYZArray sect = GetSectionForBox(this.m_Box);
                    this.m_Box = REXGeomUtility.TransformManyPt2Global(this.m_Box, transform);
                    this.m_Box = REXGeomUtility.TransformManyPt2Local(this.m_Box, this.m_transform);

                    if (sect.Size > 2)
                    {
                        // A host that is neither wall nor floor leaves the type NULL and gives no
                        // result.
                        if (typeElem != REXElementType.NULL && CreateGeomSection(sect, REXSectionTypeCut.ALONG))
                        {
                            if (typeElem == REXElementType.WALL)
                                this.m_sectionLong.transformFace = ReplaceTransformAixsX(this.m_sectionLong.transformFace);

                            this.m_typeCurveObj = REXCurveType.IS_OTHER;
                            return this;
                        }
                    }
                }

                return null;
            }
        }

        private class REXFloor : REXElement
        {

            public REXFloor(Autodesk.Revit.DB.Element familyInst, ExternalCommandData CommandData) :
                    base(familyInst, CommandData)
            {
                this.m_typeElement = REXElementType.FLOOR;
            }

            public REXElement RunModel(Autodesk.Revit.DB.Options geoOptions, Floor fInstance, REXAnalizeType analizeType)
            {
                this.m_anlizeType = analizeType;
                return RunMain(geoOptions, fInstance);
            }

            /// <summary>
            /// Needs an analytical model and non-empty geometry. Faces are gathered from solids
            /// with non-zero volume, faces and edges; at least two active analytical curves are
            /// required. The frame comes from those curves, the base section from their loop
            /// adjusted to the faces, and the box from the faces. Start and end sit at mid-depth,
            /// and the thickness is stored in the section's tw.
            /// </summary>
            private REXElement RunMain(Autodesk.Revit.DB.Options geoOptions, Floor fInstance)
            {
                Autodesk.Revit.DB.Structure.AnalyticalModel aModel = fInstance.GetAnalyticalModel();
                Autodesk.Revit.DB.GeometryElement Lookelement = m_familyInst.get_Geometry(geoOptions);

                if ((aModel != null) && (Lookelement != null) && (Lookelement.Objects.Size != 0))
                {

                    List<Autodesk.Revit.DB.Face[]> faces = new List<Autodesk.Revit.DB.Face[]>();
                    foreach (GeometryObject geometryObject in Lookelement.Objects)
                    {
                        Autodesk.Revit.DB.Solid solid = geometryObject as Autodesk.Revit.DB.Solid;
                        if ((solid != null) && (0 != solid.Volume) && (solid.Faces.Size != 0) && (solid.Edges.Size != 0))
                        {
                            Autodesk.Revit.DB.FaceArray fArray = solid.Faces;
                            Autodesk.Revit.DB.Face[] tmpFaces = new Autodesk.Revit.DB.Face[fArray.Size];
                            for (int i = 0; i < fArray.Size; i++)
                            {
                                tmpFaces[i] = fArray[i];
                            }
                            if (tmpFaces.Length != 0)
                                faces.Add(tmpFaces);
                        }
                    }

                    // Only the active analytical curves are used to build the outline.
                    IList<Autodesk.Revit.DB.Curve> curves = aModel.GetCurves(Autodesk.Revit.DB.Structure.AnalyticalCurveType.ActiveCurves);

                    if (curves.Count >= 2 && faces.Count != 0)
                    {
                        // Prefers a curve whose ends differ in height; otherwise the first curve
                        // gives the frame.
                        this.m_transform = GetTransformFromCurve(curves);

                        XYZArray sectBase = GetSectionFromCurve(curves, faces, this.m_transform);
                        if (sectBase.Size > 0 && CreateGeomSection(sectBase, REXSectionTypeCut.BASE))
                        {
                            // The box here uses the faces directly, in global coordinates, before
                            // being moved into the frame.
                            this.m_Box = GetBox(faces);
                            this.m_StartPoint = this.m_Box[0].Clone();
                            this.m_EndPoint = this.m_Box[1].Clone();

                            // Both points move to half the box height; box Z 0..0.3 puts both at
                            // 0.15.
                            this.m_StartPoint = new XYZ(this.m_StartPoint.X, this.m_StartPoint.Y, this.m_StartPoint.Z + (this.m_EndPoint.Z - this.m_StartPoint.Z) / 2);
                            this.m_EndPoint = new XYZ(this.m_EndPoint.X, this.m_EndPoint.Y, this.m_StartPoint.Z);
                            // The frame origin is lifted to that mid-depth so the box and points
                            // are measured from the slab middle.
                            this.m_transform.Origin = new XYZ(this.m_transform.Origin.X, this.m_transform.Origin.Y, this.m_StartPoint.Z);

                            this.m_Box = REXGeomUtility.TransformManyPt2Local(this.m_Box, this.m_transform);
                            this.m_StartPoint = REXGeomUtility.TransformSinglePt2Local(this.m_StartPoint, this.m_transform);
                            this.m_EndPoint = REXGeomUtility.TransformSinglePt2Local(this.m_EndPoint, this.m_transform);

                            // Box height in the frame gives the slab thickness; the example box
                            // gives 0.3.
                            this.m_sectionBase.Dimens.tw = this.m_Box[1].Z - this.m_Box[0].Z;
                            this.m_typeCurveObj = REXCurveType.IS_OTHER;
                            return this;
                        }
                    }
                }

                return null;
            }

            /// <summary>
            /// For each outline edge from i to i+1, builds its in-plane perpendicular and finds the
            /// nearest planar face whose normal is parallel to it. It then shifts the edge along
            /// that normal by the distance and moves both edge vertices to where the shifted line
            /// meets the neighbouring edges. Indices wrap through GetIndxSect, so the first edge's
            /// previous neighbour is the last point.
            /// </summary>
            private XYZArray GetSectionFromCurve(IList<Autodesk.Revit.DB.Curve> curves, List<Autodesk.Revit.DB.Face[]> faces, TransformRvt transform)
            {
                XYZArray Sect = GetSectionFromCurve(curves, transform);

                for (int i = 0; i < Sect.Size; i++)
                {
                    int i1 = REXGeomUtilityBase.GetIndxSect(Sect.Size, i - 1);
                    int i2 = REXGeomUtilityBase.GetIndxSect(Sect.Size, i + 1);
                    int i3 = REXGeomUtilityBase.GetIndxSect(Sect.Size, i + 2);

                    XYZ ptI1 = Sect.get_Item(i1);
                    XYZ ptI = Sect.get_Item(i);
                    XYZ ptI2 = Sect.get_Item(i2);
                    XYZ ptI3 = Sect.get_Item(i3);
                    XYZ ptVect = REXGeomUtility.UnitVector(REXGeomUtility.SubXYZ(ptI2, ptI));
                    // Rotating the unit edge direction a quarter turn in plane gives the
                    // perpendicular used to pick parallel faces.
                    ptVect = REXGeomUtility.TransofrmSinglePtFlat2Local(ptVect, Math.PI / 2);

                    // Sentinel distance; any real face closer than this replaces it.
                    Double distToFace = 100000000;
                    XYZ ptVectNormal = null;

                    foreach (Autodesk.Revit.DB.Face[] faceA in faces)
                    {
                        foreach (Autodesk.Revit.DB.Face face in faceA)
                        {
                            PlanarFace pFace = face as PlanarFace;
                            if (pFace != null)
                            {
                                XYZ pFacNorm = REXGeomUtility.TransformVector2Local(pFace.Normal, transform);
                                Double temp = Math.Abs(REXGeomUtility.DotProduct(pFacNorm, ptVect));
                                // Keeps faces whose normal is parallel or anti-parallel to the
                                // perpendicular, within m_Eps.
                                if (Math.Abs(temp - 1) < m_Eps)
                                {
                                    XYZ ptFace = REXGeomUtility.AddXYZ(ptI2, pFacNorm);
                                    XYZArray Pt = new XYZArray(pFace.Triangulate().Vertices);
                                    // The face's plane is fixed by its first, middle and last
                                    // triangulated vertices, so faces with three or fewer vertices
                                    // are skipped.
                                    if (Pt.Size > 3)
                                    {
                                        Pt = REXGeomUtility.TransformManyPt2Local(Pt, transform);
                                        XYZ CrossPt = REXGeomUtility.PointCrossFlat(Pt[0], Pt[Pt.Size / 2], Pt[Pt.Size - 1], ptI2, ptFace);
                                        Double dist = REXGeomUtility.GetLength(CrossPt, ptI2);
                                        if (distToFace > dist)
                                        {
                                            distToFace = dist;
                                            ptVectNormal = pFacNorm;
                                        }
                                    }

                                }
                            }
                        }
                    }

                    // Edges already lying on a face, within m_Eps, are left unchanged.
                    if (ptVectNormal != null && distToFace > m_Eps)
                    {
                        XYZ pt1 = REXGeomUtility.AddXYZ(ptI, REXGeomUtility.MultiplyVector(ptVectNormal, distToFace));
                        XYZ pt2 = REXGeomUtility.AddXYZ(ptI2, REXGeomUtility.MultiplyVector(ptVectNormal, distToFace));

                        XYZ newPtCross1 = null;
                        XYZ newPtCross2 = null;
                        // Each vertex moves only if the shifted line actually meets the
                        // neighbouring edge.
                        if (REXGeomUtility.PointCorssLine3D(pt1, pt2, ptI1, ptI, false, out newPtCross1))
                            Sect[i] = newPtCross1;
                        if (REXGeomUtility.PointCorssLine3D(pt1, pt2, ptI2, ptI3, false, out newPtCross2))
                            Sect[i2] = newPtCross2;
                    }
                }

                return Sect;
            }

            /// <summary>
            /// Splits the tessellated curves into closed loops in frame coordinates, then returns
            /// the first loop that contains every point of all the other loops. With no curves, or
            /// no loop that contains the rest, the result is an empty array.
            /// </summary>
            private XYZArray GetSectionFromCurve(IList<Autodesk.Revit.DB.Curve> curves, TransformRvt transform)
            {
                // indxVer counts points within a curve and is reset per curve; indxHor counts
                // points within the current loop and drops back to 1 when the loop closes.
                Int32 indxVer = 1;
                Int32 indxHor = 1;
                XYZ ptP = new XYZ();
                XYZArray variantOfSect = new XYZArray();
                List<XYZArray> variantSect = new List<XYZArray>();

                if (curves.Count > 0)
                {
                    foreach (Autodesk.Revit.DB.Curve curve in curves)
                    {
                        indxVer = 1;
                        XYZArray pt = REXGeomUtility.TransformManyPt2Local(curve.Tessellate(), transform);

                        for (int i = 0; i < pt.Size; i++)
                        {
                            XYZ pti = pt.get_Item(i);
                            // A new loop starts at the first point of a curve when the previous
                            // loop has closed; ptP remembers its start point.
                            if (indxVer == 1 && indxHor == 1)
                            {
                                XYZArray array = new XYZArray();
                                variantSect.Add(array);
                                variantOfSect = array;
                                ptP = pt.get_Item(i);
                                AddPt(pti, variantOfSect);
                                indxVer++;
                            }
                            else if (indxVer == 1)
                            {
                                indxVer++;
                                indxHor++;
                            }
                            else if (REXGeomUtility.CheckTheSamePoint(pt.get_Item(i), ptP))
                            {
                                indxHor = 1;
                            }
                            else
                            {
                                XYZ pt2 = new XYZ(pti.X, pti.Y, pti.Z);
                                AddPt(pt2, variantOfSect);
                                indxVer++;
                                indxHor++;
                            }
                        }
                    }

                    bool rez;
                    XYZArray variantSectClear = new XYZArray();
                    // A single loop passes trivially, since there are no other loops to test.
                    for (int i = 0; i < variantSect.Count; i++)
                    {
                        rez = true;
                        variantSectClear = variantSect[i];

                        for (indxVer = 0; indxVer < variantSect.Count; indxVer++)
                        {
                            if (indxVer != i)
                            {
                                foreach (XYZ pti in variantSect[indxVer])
                                {
                                    if (!REXGeomUtility.InsideObjectXY(variantSectClear, pti))
                                    {
                                        rez = false;
                                        break;
                                    }
                                }

                                if (!rez)
                                {
                                    break;
                                }
                            }

                        }

                        if (rez)
                        {
                            break;
                        }
                        else
                        {
                            variantSectClear = new XYZArray();
                        }
                    }

                    return variantSectClear;
                }
                else
                    return new XYZArray();
            }

            /// <summary>
            /// Builds the frame from the first curve whose end heights differ by more than m_Eps;
            /// the list must hold at least one curve for the fallback.
            /// </summary>
            private TransformRvt GetTransformFromCurve(IList<Autodesk.Revit.DB.Curve> curves)
            {
                for (int i = 0; i < curves.Count; i++)
                {
                    Autodesk.Revit.DB.Curve curve = curves[i];
                    XYZ StartPoint = curve.get_EndPoint(0);
                    XYZ EndPoint = curve.get_EndPoint(1);
                    if (Math.Abs(StartPoint.Z - EndPoint.Z) > m_Eps )
                    {
                        return CreateTransformFromCurve(curve);
                    }
                }

                return CreateTransformFromCurve(curves[0]);
            }
        }

        /// <summary>
        /// Carries an analysed element into another coordinate system; the base is built with no
        /// element and no command data because only the copied fields are used.
        /// </summary>
        private class REXConvert : REXElement
        {
            public REXConvert() :
                    base(null, null)
            {
            }

            /// <summary>
            /// Copies the source fields, works out the frame used for the section face frames, then
            /// moves end points and box from the source frame into the target frame.
            /// CreateTransform reads m_transform and m_EndPoint in the old frame, so it must run
            /// before the points are moved and before m_transform is replaced.
            /// </summary>
            public REXElement ConvertModel(REXElement rexElem, TransformRvt transform)
            {
                SetMe = rexElem;
                TransformRvt transfrNew = CreateTransform(rexElem, transform);
                
                // These conversions still use m_transform as the source element's frame; the
                // target frame is only stored in the branches below.
                this.m_EndPoint = TransformToNewCoordinate(this.m_EndPoint, transform);
                this.m_StartPoint = TransformToNewCoordinate(this.m_StartPoint, transform);
                this.m_Box = TransformToNewCoordinate(this.m_Box, transform);

                if (this.m_sectionTop != null)
                {
                    this.m_sectionTop.transformFace = TransformFaceSection(this.m_sectionTop.transformFace, transfrNew, transform);
                }
                if (this.m_sectionBase != null)
                {
                    this.m_sectionBase.transformFace = TransformFaceSection(this.m_sectionBase.transformFace, transfrNew, transform);
                }
                if (this.m_sectionLong != null)
                {
                    this.m_sectionLong.transformFace = TransformFaceSection(this.m_sectionLong.transformFace, transfrNew, transform);
                }
                if (this.m_sectionWidth != null)
                {
                    this.m_sectionWidth.transformFace = TransformFaceSection(this.m_sectionWidth.transformFace, transfrNew, transform);
                }

                // Every result type ends up with the target transform. Of the arc data, Length,
                // radius and sideOrient are copied into the new arc, and the centre transformed.
                if (rexElem.typeCurveObj == REXCurveType.IS_LINE)
                {
                    this.m_transform = transform;
                    REXElement elem = new REXElementLine(this);
                    return elem;
                }
                else if (rexElem.typeCurveObj == REXCurveType.IS_ARC)
                {
                    // An IS_ARC element is cast directly, so it has to be an REXElementArc.
                    REXElementArc elemArc = (REXElementArc)rexElem;
                    XYZ center = TransformToNewCoordinate(elemArc.rvtCenterPoint, transform);

                    this.m_transform = transform;

                    REXElementArc elem = new REXElementArc(this);
                    elem.Length = elemArc.Length;
                    elem.radius = elemArc.radius;
                    elem.sideOrient = elemArc.sideOrient;
                    elem.rvtCenterPoint = center;

                    return elem;
                }
                else if (rexElem.typeCurveObj == REXCurveType.IS_OTHER)
                {
                    this.m_transform = transform;
                    return this;
                }
                
                // Curve types other than line, arc and other give null.
                return null;
            }

            /// <summary>
            /// Copies the source element's field values into this converter; the sections are
            /// assigned from the source properties rather than rebuilt.
            /// </summary>
            private REXElement SetMe
            {
                set
                {
                    this.m_Box = value.rvtBox;
                    this.m_EndPoint = value.rvtEndPoint;
                    this.m_StartPoint = value.rvtStartPoint;
                    this.m_transform = value.rvtTransform;
                    this.m_sectionBase = value.sectionBase;
                    this.m_sectionLong = value.sectionLong;
                    this.m_sectionTop = value.sectionTop;
                    this.m_sectionWidth = value.sectionWidth;
                    this.m_familyInst = value.familyInst;
                    this.m_typeCurveObj = value.typeCurveObj;
                    this.m_typeElement = value.typeElement;
                    this.m_typeElement = value.typeElement;
                }
            }

            /// <summary>
            /// If the source X axis already points along the target X axis, returns target axes
            /// with the source origin. For arcs, the start and end angles about the centre are
            /// measured in global space, shifted into 0 to 2π when sideOrient is set, and combined
            /// as start minus end minus π. Start π/2 and end 0 give -π/2. The source X axis is
            /// turned by that angle, and if it then matches, the origin moves to the source end
            /// point. Otherwise the source frame is returned unchanged.
            /// </summary>
            private TransformRvt CreateTransform(REXElement rexElem, TransformRvt transform)
            {
                XYZ vect1 = transform.BasisX;
                XYZ vect2 = this.m_transform.BasisX;

                if (GetTheSameDirectionVector(vect1, vect2))
                    return GetTheSameTransform(transform);

                if (rexElem.typeCurveObj == REXCurveType.IS_ARC)
                {
                    REXElementArc element = rexElem as REXElementArc;

                    XYZ center = REXGeomUtility.TransformSinglePt2Global(element.rvtCenterPoint, this.m_transform);
                    XYZ start = REXGeomUtility.TransformSinglePt2Global(element.rvtStartPoint, this.m_transform);
                    XYZ end = REXGeomUtility.TransformSinglePt2Global(element.rvtEndPoint, this.m_transform);

                    Double StartToCenter = REXGeomUtility.AngleAlpha(center, start);
                    Double EndToCenter = REXGeomUtility.AngleAlpha(center, end);
                    if (element.sideOrient)
                    {
                        if (StartToCenter < 0)
                        {
                            StartToCenter += Math.PI * 2;
                        }
                        if (EndToCenter < 0)
                        {
                            EndToCenter += Math.PI * 2;
                        }
                    }
                    StartToCenter = StartToCenter - EndToCenter - Math.PI;

                    vect2 = REXGeomUtility.TransofrmSinglePtFlat2Local(this.m_transform.BasisX, StartToCenter);
                    if (GetTheSameDirectionVector(vect1, vect2))
                    {
                        TransformRvt newTransform = GetTheSameTransform(transform);
                        newTransform.Origin = REXGeomUtility.TransformSinglePt2Global(this.m_EndPoint, this.m_transform);
                        return  newTransform;
                    }
                }

                return this.m_transform;
            }

            /// <summary>
            /// Clones the axes of the given frame but keeps the origin of the source element's
            /// frame.
            /// </summary>
            private TransformRvt GetTheSameTransform(TransformRvt transform)
            {
                TransformRvt newTransform = new TransformRvt();
                newTransform.BasisX = transform.BasisX.Clone();
                newTransform.BasisY = transform.BasisY.Clone();
                newTransform.BasisZ = transform.BasisZ.Clone();
                newTransform.Origin = this.m_transform.Origin.Clone();

                return newTransform;
            }

            /// <summary>
            /// Tests the dot product against 1 within m_Epsilon: identical unit vectors give 1 and
            /// pass, opposite ones give -1 and fail.
            /// </summary>
            private bool GetTheSameDirectionVector(XYZ Vect1, XYZ Vect2)
            {
                double dot = REXGeomUtility.MultiplyScalar(Vect1, Vect2);
                if (1 - dot < m_Epsilon)
                {
                    return true;
                }
                return false;
            }

            /// <summary>
            /// Source local to global through the source frame, then into the target frame.
            /// </summary>
            private XYZ TransformToNewCoordinate(XYZ pt, TransformRvt transformNew)
            {
                pt = REXGeomUtility.TransformSinglePt2Global(pt, this.m_transform);
                return REXGeomUtility.TransformSinglePt2Local(pt, transformNew);
            }

            /// <summary>
            /// Array form of the same two-step conversion.
            /// </summary>
            private XYZArray TransformToNewCoordinate(XYZArray ptArray, TransformRvt transformNew)
            {
                ptArray = REXGeomUtility.TransformManyPt2Global(ptArray, this.m_transform);
                return REXGeomUtility.TransformManyPt2Local(ptArray, transformNew);
            }

            /// <summary>
            /// Each basis vector is taken to global through the old frame and into the new one as a
            /// direction, so only rotation applies; the origin goes the same way as a point, with
            /// translation included.
            /// </summary>
            private TransformRvt TransformFaceSection(TransformRvt transformFace, TransformRvt transformOld, TransformRvt transformNew)
            {
                TransformRvt transfForm = new TransformRvt();

                XYZ vectX = REXGeomUtility.TransformVector2Global(transformFace.BasisX, transformOld);
                XYZ vectY = REXGeomUtility.TransformVector2Global(transformFace.BasisY, transformOld);
                XYZ vectZ = REXGeomUtility.TransformVector2Global(transformFace.BasisZ, transformOld);

                transfForm.BasisX = REXGeomUtility.TransformVector2Local(vectX, transformNew);
                transfForm.BasisY = REXGeomUtility.TransformVector2Local(vectY, transformNew);
                transfForm.BasisZ = REXGeomUtility.TransformVector2Local(vectZ, transformNew);

                transfForm.Origin = REXGeomUtility.TransformSinglePt2Global(transformFace.Origin, transformOld);
                transfForm.Origin = REXGeomUtility.TransformSinglePt2Local(transfForm.Origin, transformNew);

                return transfForm;
            }
        }
    }
}
