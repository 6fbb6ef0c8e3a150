/*
 * Turns a Revit element into a REXElement description. It picks an analyser from the element's
 * runtime type and, for family instances, from its built-in category, then may rescale every
 * length in the result. The GetElem overloads, GetElemConcrete, GetElemSteel and GetElemWood
 * differ only in which element kinds they accept and which REXAnalizeType they pass down. Each
 * call builds a fresh analyser and hands it the geometry options created in the constructor. All
 * four finish in RecalcCoordToREXUnit, which scales the result by 0.3048 when the constructor
 * asked for it; TransformElem re-expresses an already analysed element in another frame and does
 * not rescale.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.Revit.UI.Selection;
using Autodesk.Revit.DB.Structure;

using REX.Shared.Common.Geometry;

namespace REX.Shared.Common.Revit.Geometry
{
    public class REXAnalyseElement
    {
        /// <summary>
        /// Kept for the object's lifetime and handed to every analyser; its Application also
        /// creates the geometry options below.
        /// </summary>
        Autodesk.Revit.UI.ExternalCommandData m_CommandData = null;
        /// <summary>
        /// Geometry options shared by every analysis call; the analysers pass them straight to
        /// get_Geometry.
        /// </summary>
        Autodesk.Revit.DB.Options m_options = null;

        /// <summary>
        /// When true, each Get* result is rescaled in place by RecalcCoordToREXUnit before it is
        /// returned.
        /// </summary>
        bool m_calcToREXUnit = false;

        /// <summary>
        /// Constructor with need set ExternalCommandData
        /// </summary>
        public REXAnalyseElement(Autodesk.Revit.UI.ExternalCommandData commandData, bool calcToREXUnit)
        {
            m_calcToREXUnit = calcToREXUnit;
            m_CommandData = commandData;
            m_options = m_CommandData.Application.Application.Create.NewGeometryOptions();
            // Reference computation is switched on once here, so every analyser reads geometry
            // produced with the same settings.
            m_options.ComputeReferences = true;
        }

        /// <summary>
        /// Same as the two-argument constructor with conversion off, so results stay in Revit's
        /// internal units.
        /// </summary>
        public REXAnalyseElement(Autodesk.Revit.UI.ExternalCommandData commandData)
        {
            m_calcToREXUnit = false;
            m_CommandData = commandData;
            m_options = m_CommandData.Application.Application.Create.NewGeometryOptions();
            m_options.ComputeReferences = true;
        }

        #region Main functions

        /// <summary>
        /// Shorthand that analyses with ONLY_LINE and makes no second attempt.
        /// </summary>
        public REXElement GetElem(Autodesk.Revit.DB.Element familyInst)
        {
            return GetElem(familyInst, REXAnalizeType.ONLY_LINE);
        }

        public REXElement GetElem(Autodesk.Revit.DB.Element familyInst, REXAnalizeType AnalizeType)
        {
            return GetElem(familyInst, AnalizeType, false);
        }

        /// <summary>
        /// Dispatch order matters: the FamilyInstance cast is tested first and its category picks
        /// the analyser, then ContFooting, Wall, Opening and Floor follow in that order. An element
        /// matching none of them, or a family instance of any other category, yields null.
        /// tryWithoutAnalModelIfNotRecognized affects only columns and framing.
        /// </summary>
        public REXElement GetElem(Autodesk.Revit.DB.Element familyInst, REXAnalizeType AnalizeType, bool tryWithoutAnalModelIfNotRecognized)
        {
            REXElement res = null;

            Autodesk.Revit.DB.Wall wall = familyInst as Wall;
            Autodesk.Revit.DB.Floor floor = familyInst as Floor;
            Autodesk.Revit.DB.Opening slant = familyInst as Opening;
            Autodesk.Revit.DB.ContFooting cf = familyInst as ContFooting;
            Autodesk.Revit.DB.FamilyInstance fam_instance = familyInst as FamilyInstance;

            if (fam_instance != null)
            {
                // IsAs reads Category.Id, so the family instance must have a category or this call
                // throws.
                if (IsAs(fam_instance.Category, BuiltInCategory.OST_StructuralColumns))
                {
                    REXAnalyseStructColumn anal = new REXAnalyseStructColumn(familyInst, m_CommandData);

                    res = anal.GetElem(m_options, fam_instance, AnalizeType);

                    // A null result or a section type of NULL or OTHER counts as unrecognised.
                    // With the flag set, the same analyser runs again with IgnoreAnalModel true,
                    // which skips the analytical swept profile and works from the instance
                    // geometry alone. Without the flag the unrecognised result, possibly null, is
                    // returned as it is.
                    if (res == null || res.sectionBase.type == REXSectionType.NULL || res.sectionBase.type == REXSectionType.OTHER)
                    {
                        if (tryWithoutAnalModelIfNotRecognized)
                        {
                            res = anal.GetElem(m_options, fam_instance, AnalizeType, true);
                        }
                    }
                }
                else if (IsAs(fam_instance.Category, BuiltInCategory.OST_StructuralFraming))
                {
                    REXAnalyseStructFraming anal = new REXAnalyseStructFraming(familyInst, m_CommandData);
                    res = anal.GetElem(m_options, fam_instance, AnalizeType);
                    if (res == null || res.sectionBase.type == REXSectionType.NULL || res.sectionBase.type == REXSectionType.OTHER)
                    {
                        if (tryWithoutAnalModelIfNotRecognized)
                        {
                            res = anal.GetElem(m_options, fam_instance, AnalizeType, true);
                        }
                    }
                }
                else if (IsAs(fam_instance.Category, BuiltInCategory.OST_StructuralFoundation))
                {
                    // Isolated foundations get no second attempt; the analyser chooses its own
                    // route depending on whether an analytical model exists.
                    REXAnalyseStructFoundation anal = new REXAnalyseStructFoundation(familyInst, m_CommandData);
                    res = anal.GetElem(m_options, fam_instance, AnalizeType);
                }
                else if (IsAs(fam_instance.Category, BuiltInCategory.OST_Walls))
                {
                    // A wall-category family instance goes to the wall analyser's FamilyInstance
                    // overload, which reads geometry only and ignores any analytical model.
                    REXAnalyseSlanWall anal = new REXAnalyseSlanWall(familyInst, m_CommandData);
                    res = anal.GetElem(m_options, fam_instance, AnalizeType);
                }
            }
            else if (cf != null)
            {
                REXAnalyseStructFoundation anal = new REXAnalyseStructFoundation(familyInst, m_CommandData);
                // Continuous footings use a separate entry point that reads the footing's
                // analytical model and returns null without one.
                res = anal.GetElemFoundWall(m_options, cf, AnalizeType);
            }
            else if (wall != null)
            {
                REXAnalyseSlanWall anal = new REXAnalyseSlanWall(familyInst, m_CommandData);
                // System walls are always analysed with the per-instance flag on, so their
                // sections are cut from the solid rather than from its bounding box.
                res = anal.GetElem(m_options, wall, AnalizeType, true);
            }
            else if (slant != null)
            {
                REXAnalyseOpening anal = new REXAnalyseOpening(familyInst, m_CommandData);
                res = anal.GetElem(m_options, slant, AnalizeType);
            }
            else if (floor != null)
            {
                REXAnalyseStructSlab anal = new REXAnalyseStructSlab(familyInst, m_CommandData);
                res = anal.GetElem(m_options, floor, AnalizeType);
            }

            // Also called when res is null; RecalcCoordToREXUnit then does nothing.
            RecalcCoordToREXUnit(res);
            return res;
        }

        public REXElement GetElemConcrete(Autodesk.Revit.DB.Element familyInst)
        {
            // Concrete analysis defaults to cutting wall sections from the wall's solid.
            return GetElemConcrete(familyInst, true);
        }

        /// <summary>
        /// Mirrors GetElem but always passes ONLY_LINE, never makes a second attempt, and forwards
        /// analyzeInstance to walls only; with it false, wall sections come from the bounding box
        /// instead of the solid.
        /// </summary>
        public REXElement GetElemConcrete(Autodesk.Revit.DB.Element familyInst, bool analyzeInstance)
        {
            REXElement res = null;

            Autodesk.Revit.DB.Wall wall = familyInst as Wall;
            Autodesk.Revit.DB.Floor floor = familyInst as Floor;
            Autodesk.Revit.DB.Opening slant = familyInst as Opening;
            Autodesk.Revit.DB.ContFooting cf = familyInst as ContFooting;
            Autodesk.Revit.DB.FamilyInstance fam_instance = familyInst as FamilyInstance;

            if (fam_instance != null)
            {
                if (IsAs(fam_instance.Category, BuiltInCategory.OST_StructuralColumns))
                {
                    REXAnalyseStructColumn anal = new REXAnalyseStructColumn(familyInst, m_CommandData);
                    res = anal.GetElem(m_options, fam_instance, REXAnalizeType.ONLY_LINE);
                }
                else if (IsAs(fam_instance.Category, BuiltInCategory.OST_StructuralFraming))
                {
                    REXAnalyseStructFraming anal = new REXAnalyseStructFraming(familyInst, m_CommandData);
                    res = anal.GetElem(m_options, fam_instance, REXAnalizeType.ONLY_LINE);
                }
                else if (IsAs(fam_instance.Category, BuiltInCategory.OST_StructuralFoundation))
                {
                    REXAnalyseStructFoundation anal = new REXAnalyseStructFoundation(familyInst, m_CommandData);
                    res = anal.GetElem(m_options, fam_instance, REXAnalizeType.ONLY_LINE);
                }
                else if (IsAs(fam_instance.Category, BuiltInCategory.OST_Walls))
                {
                    REXAnalyseSlanWall anal = new REXAnalyseSlanWall(familyInst, m_CommandData);
                    res = anal.GetElem(m_options, fam_instance, REXAnalizeType.ONLY_LINE);
                }
            }
            else if (cf != null)
            {
                REXAnalyseStructFoundation anal = new REXAnalyseStructFoundation(familyInst, m_CommandData);
                res = anal.GetElemFoundWall(m_options, cf, REXAnalizeType.ONLY_LINE);
            }
            else if (wall != null)
            {
                REXAnalyseSlanWall anal = new REXAnalyseSlanWall(familyInst, m_CommandData);
                res = anal.GetElem(m_options, wall, REXAnalizeType.ONLY_LINE, analyzeInstance);
            }
            else if (slant != null)
            {
                REXAnalyseOpening anal = new REXAnalyseOpening(familyInst, m_CommandData);
                res = anal.GetElem(m_options, slant, REXAnalizeType.ONLY_LINE);
            }
            else if (floor != null)
            {
                REXAnalyseStructSlab anal = new REXAnalyseStructSlab(familyInst, m_CommandData);
                res = anal.GetElem(m_options, floor, REXAnalizeType.ONLY_LINE);
            }

            RecalcCoordToREXUnit(res);
            return res;
        }

        /// <summary>
        /// Steel covers only structural columns and framing, analysed with WITH_PROBABLE_ARC; any
        /// other element, including a non-FamilyInstance, returns null.
        /// </summary>
        public REXElement GetElemSteel(Autodesk.Revit.DB.Element familyInst)
        {
            REXElement res = null;

            Autodesk.Revit.DB.FamilyInstance fam_instance = familyInst as FamilyInstance;

            if (fam_instance != null)
            {
                if (IsAs(fam_instance.Category, BuiltInCategory.OST_StructuralColumns))
                {
                    REXAnalyseStructColumn anal = new REXAnalyseStructColumn(familyInst, m_CommandData);
                    res = anal.GetElem(m_options, fam_instance, REXAnalizeType.WITH_PROBABLE_ARC);
                }
                else if (IsAs(fam_instance.Category, BuiltInCategory.OST_StructuralFraming))
                {
                    REXAnalyseStructFraming anal = new REXAnalyseStructFraming(familyInst, m_CommandData);
                    res = anal.GetElem(m_options, fam_instance, REXAnalizeType.WITH_PROBABLE_ARC);
                }
            }

            RecalcCoordToREXUnit(res);
            return res;
        }

        /// <summary>
        /// Wood covers the same two categories as steel but analyses them with ONLY_LINE.
        /// </summary>
        public REXElement GetElemWood(Autodesk.Revit.DB.Element familyInst)
        {
            REXElement res = null;

            Autodesk.Revit.DB.FamilyInstance fam_instance = familyInst as FamilyInstance;

            if (fam_instance != null)
            {
                if (IsAs(fam_instance.Category, BuiltInCategory.OST_StructuralColumns))
                {
                    REXAnalyseStructColumn anal = new REXAnalyseStructColumn(familyInst, m_CommandData);
                    res = anal.GetElem(m_options, fam_instance, REXAnalizeType.ONLY_LINE);
                }
                else if (IsAs(fam_instance.Category, BuiltInCategory.OST_StructuralFraming))
                {
                    REXAnalyseStructFraming anal = new REXAnalyseStructFraming(familyInst, m_CommandData);
                    res = anal.GetElem(m_options, fam_instance, REXAnalizeType.ONLY_LINE);
                }
            }

            RecalcCoordToREXUnit(res);
            return res;
        }

        public REXElement TransformElem(REXElement rexElem, TransformDbl transfDbl)
        {
            // Wraps the plain transform in a TransformRvt and delegates to the overload below.
            TransformRvt transfRvt = new TransformRvt(transfDbl);
            return TransformElem(rexElem, transfRvt);
        }

        /// <summary>
        /// A new REXAnalyseTransformElement builds the transformed element. No unit conversion is
        /// applied here, so the input is used in whatever units it already has.
        /// </summary>
        public REXElement TransformElem(REXElement rexElem, TransformRvt transfRvt)
        {
            REXAnalyseTransformElement anal = new REXAnalyseTransformElement();
            return anal.GetElem(rexElem, transfRvt);
        }

        #endregion

        /// <summary>
        /// Rescales a result in place. Only points, box corners, the transform origin, section
        /// contours, section face and section origins, and section dimensions are touched; basis
        /// vectors are directions and keep their values. Each call multiplies again, so a result
        /// must pass through here once only, which is what each public Get* method does.
        /// </summary>
        void RecalcCoordToREXUnit(REXElement rexEl)
        {
            if (m_calcToREXUnit)
            {
                if (rexEl != null)
                {
                    // Box corners are replaced inside the existing array, while start and end
                    // points are reassigned as new XYZ objects because XYZ values cannot be
                    // changed in place.
                    InvertCoordUnitRvt2REXInPlace(rexEl.rvtBox);
                    rexEl.rvtEndPoint = InvertCoordUnitRvt2REX(rexEl.rvtEndPoint);
                    rexEl.rvtStartPoint = InvertCoordUnitRvt2REX(rexEl.rvtStartPoint);
                    InvertCoordUnitRvt2REX(ref rexEl.rvtTransform.Origin);

                    RecalcSectionCoordRvt2REX(rexEl.sectionBase);
                    RecalcSectionCoordRvt2REX(rexEl.sectionLong);
                    RecalcSectionCoordRvt2REX(rexEl.sectionTop);
                    RecalcSectionCoordRvt2REX(rexEl.sectionWidth);
                }

                // This sits outside the null check, but an as-cast of null gives null, so a null
                // result is still skipped. Arc results also need their radius, length and centre
                // scaled.
                REXElementArc elemArc = rexEl as REXElementArc;
                if (elemArc != null)
                {
                    elemArc.radius = InvertLenghtRvt2REX(elemArc.radius);
                    elemArc.Length = InvertLenghtRvt2REX(elemArc.Length);
                    elemArc.rvtCenterPoint = InvertCoordUnitRvt2REX(elemArc.rvtCenterPoint);
                }
            }
        }

        /// <summary>
        /// Null sections are skipped. All fifteen listed dimensions are lengths and every one is
        /// scaled, including any a section type leaves at zero, since 0 × 0.3048 stays 0.
        /// </summary>
        void RecalcSectionCoordRvt2REX(ParamSection section)
        {
            if (m_calcToREXUnit && section != null)
            {
                section.rvtContour = InvertCoordUnitRvt2REX(section.rvtContour);

                section.transformFace.Origin = InvertCoordUnitRvt2REX(section.transformFace.Origin);
                section.transformSect.Origin = InvertCoordUnitRvt2REX(section.transformSect.Origin);

                section.Dimens.b = InvertLenghtRvt2REX(section.Dimens.b);
                section.Dimens.b2 = InvertLenghtRvt2REX(section.Dimens.b2);
                section.Dimens.bf = InvertLenghtRvt2REX(section.Dimens.bf);
                section.Dimens.bf2 = InvertLenghtRvt2REX(section.Dimens.bf2);
                section.Dimens.h = InvertLenghtRvt2REX(section.Dimens.h);

                section.Dimens.hadd = InvertLenghtRvt2REX(section.Dimens.hadd);
                section.Dimens.hadd2 = InvertLenghtRvt2REX(section.Dimens.hadd2);
                section.Dimens.r = InvertLenghtRvt2REX(section.Dimens.r);
                section.Dimens.r2 = InvertLenghtRvt2REX(section.Dimens.r2);
                section.Dimens.rad = InvertLenghtRvt2REX(section.Dimens.rad);
                section.Dimens.tf = InvertLenghtRvt2REX(section.Dimens.tf);
                section.Dimens.tf2 = InvertLenghtRvt2REX(section.Dimens.tf2);

                section.Dimens.tw = InvertLenghtRvt2REX(section.Dimens.tw);
                section.Dimens.w = InvertLenghtRvt2REX(section.Dimens.w);
                section.Dimens.w2 = InvertLenghtRvt2REX(section.Dimens.w2);
            }
        }

        /// <summary>
        /// Writes each scaled point back into the same array, so every holder of that array sees
        /// the new values afterwards.
        /// </summary>
        void InvertCoordUnitRvt2REXInPlace(Autodesk.Revit.DB.XYZArray array)
        {
            if (array != null)
            {
                for (int i = 0; i < array.Size; i++)
                {
                    Autodesk.Revit.DB.XYZ currPt = array.get_Item(i);
                    InvertCoordUnitRvt2REX(ref currPt);
                    array[i] = currPt;
                }
            }
        }

        /// <summary>
        /// Replaces the referenced point with a scaled copy; a null reference stays null.
        /// </summary>
        void InvertCoordUnitRvt2REX(ref Autodesk.Revit.DB.XYZ pnt)
        {
            if (pnt != null)
            {
                double x = InvertLenghtRvt2REX(pnt.X);
                double y = InvertLenghtRvt2REX(pnt.Y);
                double z = InvertLenghtRvt2REX(pnt.Z);
                pnt = new XYZ(x, y, z);
            }
        }

        /// <summary>
        /// Returns a new scaled array and leaves the input untouched; a null array passes through
        /// as null.
        /// </summary>
        Autodesk.Revit.DB.XYZArray InvertCoordUnitRvt2REX(Autodesk.Revit.DB.XYZArray array)
        {
            if (array != null)
            {
                Autodesk.Revit.DB.XYZArray arrRvtRes = new Autodesk.Revit.DB.XYZArray();
                for (int i = 0; i < array.Size; i++)
                {
                    arrRvtRes.Append(InvertCoordUnitRvt2REX(array.get_Item(i)));
                }
                return arrRvtRes;
            }
            return array;
        }

        Autodesk.Revit.DB.XYZ InvertCoordUnitRvt2REX(Autodesk.Revit.DB.XYZ pnt)
        {
            if (pnt != null)
            {
                XYZ ptRes = new XYZ(InvertLenghtRvt2REX(pnt.X),
                                    InvertLenghtRvt2REX(pnt.Y),
                                    InvertLenghtRvt2REX(pnt.Z));
                return ptRes;
            }
            return pnt;
        }

        /// <summary>
        /// 0.3048 is the foot-to-metre factor: a length of 10.0 in Revit's internal feet becomes
        /// 3.048.
        /// </summary>
        double InvertLenghtRvt2REX(double val)
        {
            return val * 0.3048;
        }

        /// <summary>
        /// Compares the category's integer element id with the built-in category's enum value; a
        /// null category throws on the first line.
        /// </summary>
        bool IsAs(Autodesk.Revit.DB.Category cat, Autodesk.Revit.DB.BuiltInCategory bultInCat)
        {
            Autodesk.Revit.DB.ElementId id = cat.Id;
            if (id.IntegerValue == (int)bultInCat)
            {
                return true;
            }
            return false;
        }
    }
}
