/*
 * Builds a Revit family from a list of REX solid descriptions. A template family file is opened
 * under a transaction whose failure preprocessor is the factory itself. Each leaf solid is routed
 * by its type to an extrusion, blend or sweep factory that draws it into that document. The family
 * is then loaded into the active document and the symbol matching the requested type name is
 * returned. The element factories reach the family document through their parent and report each
 * drawn solid on a step event that the parent re-raises, so callers can track progress against
 * GetStepsCount.
 */
using System;
using System.Collections.Generic;
using REX.Common.Geometry;
using REX.Common.Revit.Geometry;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using System.IO;

namespace REX.Common.Revit.Steel.Connections
{
    /// <summary>
    /// Implements IFailuresPreprocessor so the same object can be registered on the family
    /// transaction and filter the failures raised while solids are drawn.
    /// </summary>
    public class REXFamilyFactory : IFailuresPreprocessor
    {
        #region closures
        protected ExternalCommandData CommandData;
        protected Document ActiveDocument;
        /// <summary>
        /// The document solids are drawn into: the opened template, or the active document after
        /// the parameterless SetDocument. The element factories read it through GetFamilyDocument
        /// on every access.
        /// </summary>
        protected Document FamilyDocument;
        protected REXExtrusionFactory FactoryExtrusion;
        protected REXSweepFactory FactorySweep;
        protected REXBlendFactory FactoryBlend;
        /// <summary>
        /// Non-null only between OpenFamilyDocument and CloseFamilyDocument; while it is null,
        /// CloseFamilyDocument does nothing.
        /// </summary>
        protected Transaction FamilyDocumentTransaction = null;
        #endregion

        /// <summary>
        /// Placement transform handed to every factory's DrawSolid; null leaves contour coordinates
        /// as they are.
        /// </summary>
        private TransformDbl transform = null;
        /// <summary>
        /// The constructor sets it to true, so warnings are dropped unless a caller turns this off.
        /// </summary>
        public bool NotRaiseAnyWarning { get; set; }
        public TransformDbl TransformObj
        {
            get { return transform; }
            set { transform = value; }
        }

        #region revit warning handler
        /// <summary>
        /// Revit calls this for failures posted in the family transaction. DeleteAllWarnings
        /// removes warnings only, so errors still reach Revit's normal handling, and Continue is
        /// returned in both cases.
        /// </summary>
        public FailureProcessingResult PreprocessFailures(FailuresAccessor fa)
        {
            if (NotRaiseAnyWarning)
            {
                fa.DeleteAllWarnings();
            }
            return FailureProcessingResult.Continue;
        }
        #endregion

        #region Constructor
        public REXFamilyFactory(ExternalCommandData cd)
            : this(cd, null)
        {
        }

        /// <summary>
        /// Each factory gets this object as its parent so it can read the family document. Each
        /// factory's step event is wired to Step, so progress from all three arrives on this
        /// class's single EventGenerationStep.
        /// </summary>
        public REXFamilyFactory(ExternalCommandData cd, TransformDbl trans)
        {
            NotRaiseAnyWarning = true;

            CommandData = cd;
            transform = trans;

            FactoryBlend = new REXBlendFactory(CommandData, this);
            FactoryBlend.EventGenerationStep += new REXElementFactory.GenerationStep(Step);

            FactoryExtrusion = new REXExtrusionFactory(CommandData, this);
            FactoryExtrusion.EventGenerationStep += new REXElementFactory.GenerationStep(Step);

            FactorySweep = new REXSweepFactory(CommandData, this);
            FactorySweep.EventGenerationStep += new REXElementFactory.GenerationStep(Step);
        }
        #endregion

        #region management methods
        /// <summary>
        /// Records the active document as the later load target before opening the template. It
        /// then starts a transaction named with a fresh GUID, which keeps the name unique. Drawing
        /// has to happen while this transaction is open.
        /// </summary>
        protected void OpenFamilyDocument(string path)
        {
            ActiveDocument = CommandData.Application.ActiveUIDocument.Document;

            FamilyDocument = CommandData.Application.Application.OpenDocumentFile(path);

            String transactionName = Guid.NewGuid().ToString();
            FamilyDocumentTransaction = new Transaction(FamilyDocument,transactionName);
            FamilyDocumentTransaction.Start();

            // Routes failures posted in this transaction to PreprocessFailures on this object.
            FailureHandlingOptions FHOptions = FamilyDocumentTransaction.GetFailureHandlingOptions();
            FHOptions.SetFailuresPreprocessor(this);
            FamilyDocumentTransaction.SetFailureHandlingOptions(FHOptions);
        }

        /// <summary>
        /// Commits the open transaction and saves under path unless path is empty. It closes the
        /// family document without a further save and clears both fields, so a second call finds
        /// them null and does nothing.
        /// </summary>
        protected void CloseFamilyDocument(string path)
        {
            if (FamilyDocument != null && FamilyDocumentTransaction != null)
            {
                FamilyDocumentTransaction.Commit();
                if (path != "")
                {
                    // The save happens after Commit: a document with a transaction open cannot be saved.
                    FamilyDocument.SaveAs(path);
                }
                FamilyDocument.Close(false);
                FamilyDocument = null;
                FamilyDocumentTransaction = null;
            }
        }

        /// <summary>
        /// Returns the REXConnectionTmp subfolder of getTempDir and creates it only when create is
        /// true; the path is returned whether or not the folder exists. For example, a temp folder
        /// of C:\Temp gives C:\Temp\REXConnectionTmp.
        /// </summary>
        public string getTempFolder(bool create)
        {
            string tempFolder = getTempDir(create);
            tempFolder += "\\REXConnectionTmp";
            if (!Directory.Exists(tempFolder))
            {
                if (create)
                {
                    Directory.CreateDirectory(tempFolder);
                }
            }
            return tempFolder;
        }
        /// <summary>
        /// Uses the temp environment variable when it names an existing folder. Otherwise it falls
        /// back to a Temp folder next to the local application data folder, which it creates only
        /// when create is true and returns even when it is missing.
        /// </summary>
        public static string getTempDir(bool create)
        {
            string temp = System.Environment.GetEnvironmentVariable("temp");
            if (!Directory.Exists(temp))
            {
                temp = Path.GetFullPath(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "..\\Temp"));
                if (!Directory.Exists(temp))
                {
                    if (create)
                    {
                        Directory.CreateDirectory(temp);
                    }
                }
            }
            return temp;
        }
        #endregion

        #region Generation methods

        #region step
        /// <summary>
        /// Raised once for every solid a factory draws, relayed from the factories' own step
        /// events.
        /// </summary>
        public delegate void GenerationStep();
        public event GenerationStep EventGenerationStep;
        #endregion

        /// <summary>
        /// Same as the overload below with saveFile false: the family is loaded into the active
        /// document and closed without being written to disk.
        /// </summary>
        public FamilySymbol GenerateConnectionFamily(List<REXSolid> list, string templatePath, string templateType, string familyName)
        {
            return GenerateConnectionFamily(list, templatePath,templateType, familyName, false);
        }
        /// <summary>
        /// Opens the template, draws every solid in list order, then loads the family and closes
        /// the template. When saveFile is true, templatePath itself is passed as the save target,
        /// so the generated family is written over the template file.
        /// </summary>
        public FamilySymbol GenerateConnectionFamily(List<REXSolid> list, string templatePath, string templateType,string familyName, bool saveFile)
        {
            Autodesk.Revit.DB.FamilySymbol fsym;

            SetDocument(templatePath);

            foreach (REXSolid plate in list)
            {
                GenerateSolid(plate);
            }

            if (saveFile)
            {
                fsym = GetConnectionFamily(templateType,familyName, templatePath);
            }
            else
            {
                fsym = GetConnectionFamily(templateType,familyName);
            }

            return fsym;
        }
        /// <summary>
        /// Opens the file at tmplatePath as the family document and starts its transaction.
        /// </summary>
        public void SetDocument(string tmplatePath)
        {
            OpenFamilyDocument(tmplatePath);
        }
        /// <summary>
        /// Targets the active document directly. Unlike the path overload, it starts no transaction
        /// and does not set ActiveDocument.
        /// </summary>
        public void SetDocument()
        {
            FamilyDocument = CommandData.Application.ActiveUIDocument.Document;
        }
        public Document GetFamilyDocument()
        {
            return FamilyDocument;
        }
        /// <summary>
        /// Recurses depth-first into compound solids so that only leaf solids reach a factory, each
        /// drawn with TransformObj. Order matters: a hole is combined with its parent's Element, so
        /// a hole reached before its parent has been drawn has nothing to combine with and produces
        /// no geometry.
        /// </summary>
        public void GenerateSolid(REXSolid solid)
        {
            if (solid.SolidType == ESolidType.CompoundSolid)
            {
                REXCompoundSolid csolid = solid as REXCompoundSolid;
                foreach (REXSolid plate in csolid.Solids)
                {
                    GenerateSolid(plate);
                }
            }
            else
            {
                REXElementFactory factory = GetFactory(solid.SolidType);
                factory.DrawSolid(solid, TransformObj);
            }
        }

        public FamilySymbol GetConnectionFamily(string templateType,string familyName)
        {
            return GetConnectionFamily(templateType,familyName,"");
        }
        /// <summary>
        /// Makes sure the family has a type named templateType, loads the family into
        /// ActiveDocument, renames it to familyName and returns the loaded symbol whose name equals
        /// templateType. It returns null when no symbol matches. Any exception closes the family
        /// document without saving and also returns null.
        /// </summary>
        public FamilySymbol GetConnectionFamily(string templateType,string familyName,string fileToSave)
        {
            try
            {
                // A family with no types gets a new one named templateType; otherwise the current
                // type is renamed, so the symbol lookup below can find it by that name.
                if (FamilyDocument.FamilyManager.Types.Size == 0)
                {
                    FamilyDocument.FamilyManager.NewType(templateType);
                }
                else
                {
                    if (FamilyDocument.FamilyManager.CurrentType.Name != templateType)
                    {
                        FamilyDocument.FamilyManager.RenameCurrentType(templateType);
                    }
                }
                Autodesk.Revit.DB.Family fam = FamilyDocument.LoadFamily(ActiveDocument);
                // Renames the family loaded into the active document; the template file keeps its
                // own name.
                fam.Name = familyName;
                FamilySymbol targetSymbol = null;
                // The first symbol named templateType wins; if none matches, targetSymbol stays
                // null.
                foreach (FamilySymbol symbol in fam.Symbols)
                {
                    if (symbol.Name == templateType)
                    {
                        targetSymbol = symbol;
                        break;
                    }
                }

                // Closed only after the lookup. The returned symbol belongs to the active
                // document, not to the closed family document.
                CloseFamilyDocument(fileToSave);

                return targetSymbol;
            }
            catch
            {
                CloseFamilyDocument("");
                return null;
            }
        }
        /// <summary>
        /// Counts leaf solids, which is the number of solids GenerateSolid hands to factories and
        /// so the upper bound for step events. For example, one extrusion plus a compound holding
        /// two blends and a compound with one sweep gives 1 + 2 + 1 = 4.
        /// </summary>
        public int GetStepsCount(List<REXSolid> list)
        {
            int count = 0;
            foreach (REXSolid solid in list)
            {
                if (solid.SolidType == ESolidType.CompoundSolid)
                {
                    count += GetCompoundSolidCount(solid as REXCompoundSolid);
                }
                else
                {
                    count++;
                }
            }
            return count;
        }
        /// <summary>
        /// Recursive helper for GetStepsCount; nested compounds add their own leaves, and an empty
        /// compound adds 0.
        /// </summary>
        private int GetCompoundSolidCount(REXCompoundSolid csolid)
        {
            int count = 0;
            foreach (REXSolid plate in csolid.Solids)
            {
                if (plate.SolidType == ESolidType.CompoundSolid)
                {
                    count += GetCompoundSolidCount(plate as REXCompoundSolid);
                }
                else
                {
                    count++;
                }
            }
            return count;
        }

        /// <summary>
        /// Relays a factory's step event to this class's subscribers; the null check covers the
        /// case where nobody has subscribed.
        /// </summary>
        private void Step()
        {
            if (EventGenerationStep != null)
            {
                EventGenerationStep();
            }
        }
        #region factories
        /// <summary>
        /// Maps each drawable solid type to the factory created in the constructor; any other type
        /// yields null.
        /// </summary>
        protected REXElementFactory GetFactory(ESolidType solid)
        {
            switch (solid)
            {
                case ESolidType.Sweep:
                    {
                        return FactorySweep;
                    }

                case ESolidType.Extrusion:
                    {
                        return FactoryExtrusion;
                    }

                case ESolidType.Blend:
                    {
                        return FactoryBlend;
                    }
                default:
                    {
                        return null;
                    }
            }
        }
        #endregion

        #endregion

    }

    #region Factories

    /// <summary>
    /// Shared base for the three drawing factories. It turns REX contours into Revit curves,
    /// applies the placement transform, and binds element materials to family parameters.
    /// Subclasses implement DrawSolid for one solid kind.
    /// </summary>
    public abstract class REXElementFactory
    {
        #region closures
        protected ExternalCommandData CommandData;
        REXFamilyFactory Parent;
        #endregion

        #region methods
        /// <summary>
        /// Read from the parent on every access, so it follows whichever document SetDocument last
        /// chose and is null after CloseFamilyDocument.
        /// </summary>
        protected Document FamilyDocument
        {
            get
            {
                return Parent.GetFamilyDocument();
            }
        }

        #region step
        public delegate void GenerationStep();
        public event GenerationStep EventGenerationStep;

        #endregion

        public REXElementFactory(ExternalCommandData cm, REXFamilyFactory parent)
        {
            CommandData = cm;
            Parent = parent;
        }

        /// <summary>
        /// Takes the element's first material parameter and associates it with a family material
        /// parameter named matType, adding that parameter when it does not exist. Elements without
        /// a material parameter are left unchanged, and a null matType with no matching parameter
        /// skips the association.
        /// </summary>
        protected void SetMaterial2Element(Element el, string matType)
        {
            Parameter parMat = GetMaterialParam(el);
            if (parMat != null)
            {
                FamilyParameter famParam = GetMaterialTypeParam(matType);
                if (famParam == null && matType != null)
                {
                    famParam = AddMaterialTypeParam(matType);
                }
                if (famParam != null)
                {
                    this.FamilyDocument.FamilyManager.CurrentType.AsElementId(famParam);
                    this.FamilyDocument.FamilyManager.AssociateElementParameterToFamilyParameter(parMat, famParam);
                }
            }
        }
        /// <summary>
        /// Returns the first parameter whose definition type is Material; a null element or an
        /// element without one gives null.
        /// </summary>
        protected Parameter GetMaterialParam(Element el)
        {
            if (el != null)
            {
                foreach (Parameter par in el.Parameters)
                {
                    if (par.Definition.ParameterType == ParameterType.Material)
                    {
                        return par;
                    }
                }
            }
            return null;
        }
        /// <summary>
        /// Both the name and the Material type must match; a same-named parameter of another type
        /// is not returned.
        /// </summary>
        protected FamilyParameter GetMaterialTypeParam(string matType)
        {
            foreach (FamilyParameter famParam in this.FamilyDocument.FamilyManager.Parameters)
            {
                if (famParam.Definition.ParameterType == ParameterType.Material && famParam.Definition.Name == matType)
                {
                    return famParam;
                }
            }
            return null;
        }
        /// <summary>
        /// Added in the Materials group, and the final true makes it an instance parameter rather
        /// than a type parameter.
        /// </summary>
        protected FamilyParameter AddMaterialTypeParam(string matType)
        {
            FamilyParameter famParam = null;
            famParam = this.FamilyDocument.FamilyManager.AddParameter(matType, BuiltInParameterGroup.PG_MATERIALS, ParameterType.Material, true);
            return famParam;
        }
        protected void Step()
        {
            if (EventGenerationStep != null)
            {
                EventGenerationStep();
            }
        }

        /// <summary>
        /// Converts each contour element, in order, into a Revit curve. Points go from
        /// contour-local to global through the contour, then through transform. Lines become bound
        /// lines, arcs are built through start, end and a point on the arc, and circles become full
        /// ellipses with equal radii in the contour plane. Other element types are skipped, and a
        /// null contour gives an empty array.
        /// </summary>
        protected CurveArray GetCurveArray(REXContour cont_desc, TransformDbl transform)
        {
            CurveArray ca = new CurveArray();

            if (cont_desc != null)
            {
                foreach (ContourElem ce in cont_desc.ElemList)
                {
                    switch (ce.ElemType)
                    {
                        case EContElemType.Line:
                            {
                                ContourLine cln = ce as ContourLine;
                                if (cln != null)
                                {
                                    REXxyz start = cont_desc.GetGlobalPoint(cln.Start);
                                    REXxyz end = cont_desc.GetGlobalPoint(cln.End);

                                    start = GetGlobalPoint(start, transform, false);
                                    end = GetGlobalPoint(end, transform, false);

                                    XYZ start_xyz = GetXYZ(start);
                                    XYZ end_xyz = GetXYZ(end);

                                    Line line = CommandData.Application.Application.Create.NewLineBound(start_xyz, end_xyz);
                                    ca.Append(line);
                                }
                                break;
                            }
                        case EContElemType.Arc:
                            {
                                ContourArc arc = ce as ContourArc;
                                if (arc != null)
                                {
                                    REXxyz start = cont_desc.GetGlobalPoint(arc.Start);
                                    REXxyz end = cont_desc.GetGlobalPoint(arc.End);
                                    REXxyz p_on = cont_desc.GetGlobalPoint(arc.PointOnArc);

                                    start = GetGlobalPoint(start, transform, false);
                                    end = GetGlobalPoint(end, transform, false);
                                    p_on = GetGlobalPoint(p_on, transform, false);

                                    XYZ start_xyz = GetXYZ(start);
                                    XYZ end_xyz = GetXYZ(end);
                                    XYZ p_on_xyz = GetXYZ(p_on);

                                    Arc arc_gen = CommandData.Application.Application.Create.NewArc(start_xyz, end_xyz, p_on_xyz);
                                    ca.Append(arc_gen);

                                }
                                break;
                            }
                        case EContElemType.Circle:
                            {
                                ContourCircle cir = ce as ContourCircle;
                                if (cir != null)
                                {
                                    REXxyz centre = cont_desc.GetGlobalPoint(cir.Start);
                                    centre = GetGlobalPoint(centre, transform, false);
                                    XYZ centre_xyz = GetXYZ(centre);

                                    // The normal is passed with isVector true, so it goes through
                                    // the vector transform rather than the point transform.
                                    REXxyz normal = cont_desc.Normal;
                                    normal = GetGlobalPoint(normal, transform, true);
                                    XYZ normal_xyz = GetXYZ(normal);
                                    XYZ normal_xyz_unit = REXGeomUtility.UnitVector(normal_xyz);

                                    // Any in-plane basis will do: for a full circle the start
                                    // direction only moves where the closed curve begins.
                                    TransformRvt plane_trans = REXGeomUtility.GetAnyTransformOfPlane(centre_xyz, normal_xyz_unit);

                                    // Equal radii make the ellipse a circle, and the parameter
                                    // range 0 to 2π closes it into a single loop.
                                    Ellipse ell = CommandData.Application.Application.Create.NewEllipse(centre_xyz, cir.R, cir.R, plane_trans.BasisX, plane_trans.BasisY, 0, 2 * System.Math.PI);

                                    ca.Append(ell);
                                }
                                break;
                            }

                        default:
                            break;
                    }
                }
            }
            return ca;
        }

        protected XYZ GetXYZ(REXxyz pt)
        {
            double x, y, z;
            x = pt.x;
            y = pt.y;
            z = pt.z;
            return new XYZ(x, y, z);
        }

        /// <summary>
        /// A null transform returns pt itself. Otherwise isVector picks TransformVector2Global,
        /// used for normals, over TransformSinglePt2Global, used for positions, and the result is
        /// wrapped in a new REXxyz.
        /// </summary>
        protected REXxyz GetGlobalPoint(REXxyz pt, TransformDbl transform, bool isVector)
        {
            if (transform == null)
            {
                return pt;
            }
            double[] d_pt;
            if (isVector)
            {
                d_pt = REXGeomUtilityBase.TransformVector2Global(pt.getDblArray(), transform);
            }
            else
            {
                d_pt = REXGeomUtilityBase.TransformSinglePt2Global(pt.getDblArray(), transform);
            }

            return new REXxyz(d_pt);
        }

        #endregion

        /// <summary>
        /// Draws one leaf solid into the family document; each subclass ignores solids that do not
        /// cast to its own kind.
        /// </summary>
        public abstract void DrawSolid(REXSolid solid, TransformDbl transform);
    }

    public class REXExtrusionFactory : REXElementFactory
    {
        public REXExtrusionFactory(ExternalCommandData cm, REXFamilyFactory parent) : base(cm, parent) { }

        /// <summary>
        /// Step is raised after any extrusion is passed to DrawExtrusionFromContour, even when that
        /// returns null.
        /// </summary>
        public override void DrawSolid(REXSolid solid, TransformDbl transform)
        {
            REXExtrusion extr = solid as REXExtrusion;
            if (extr != null)
            {
                CurveArray ca1 = GetCurveArray(extr.GetContour(), transform);
                DrawExtrusionFromContour(extr, ca1, transform);
                Step();
            }
        }

        /// <summary>
        /// Overload taking a Revit-side transform; a null transform stays null, and otherwise it is
        /// converted to TransformDbl.
        /// </summary>
        public void DrawSolid(REXSolid solid, TransformRvt transform)
        {
            TransformDbl real_trans = null;
            if (transform != null)
            {
                real_trans = transform.GetTransformDbl();
            }
            DrawSolid(solid, real_trans);
        }

        /// <summary>
        /// Builds the sketch plane from the contour normal and location, transformed like the
        /// curves, and extrudes the single-loop profile by Thickness. A solid extrusion is stored
        /// on ext.Element so later holes can cut it. Exceptions are caught and give null, as does a
        /// hole whose parent has no combinable element.
        /// </summary>
        protected Extrusion DrawExtrusionFromContour(REXExtrusion ext, CurveArray ca1, TransformDbl transform)
        {
            REXContour cont = ext.GetContour();
            if (cont != null)
            {
                REXxyz pt_for_normal = cont.Normal;
                pt_for_normal = GetGlobalPoint(pt_for_normal, transform, true);
                XYZ normal = GetXYZ(pt_for_normal);

                REXxyz p_plane = new REXxyz(cont.Location.getDblArray());
                p_plane = GetGlobalPoint(p_plane, transform, false);

                XYZ pt = GetXYZ(p_plane);
                if (pt != null)
                {
                    Plane plane = CommandData.Application.Application.Create.NewPlane(normal, pt);
                    SketchPlane skplane = FamilyDocument.FamilyCreate.NewSketchPlane(plane);
                    if (ca1 != null)
                    {
                        try
                        {
                            CurveArrArray ProfilePlate = new CurveArrArray();
                            ProfilePlate.Append(ca1);

                            if (ext.Hole)
                            {
                                if (ext.Parent != null)
                                {
                                    CombinableElement celem1 = ext.Parent.Element as CombinableElement;
                                    if (celem1 != null)
                                    {
                                        // The first argument false makes the extrusion a void,
                                        // which cuts its parent once the two are combined.
                                        Extrusion openblend = FamilyDocument.FamilyCreate.NewExtrusion(false, ProfilePlate, skplane, ext.Thickness);
                                        if ((ext.Material != "") && (!ext.Hole))
                                        {
                                            SetMaterial2Element(openblend, ext.Material);
                                        }
                                        CombinableElementArray ceArray = new CombinableElementArray();
                                        ceArray.Append(celem1);
                                        ceArray.Append(openblend);
                                        GeomCombination gcomb = FamilyDocument.CombineElements(ceArray);
                                        // The combination replaces the parent's Element, so a
                                        // further hole under the same parent is combined with the
                                        // already-cut result.
                                        ext.Parent.Element = gcomb;
                                        return openblend;
                                    }
                                }
                            }
                            else
                            {
                                Extrusion blend = FamilyDocument.FamilyCreate.NewExtrusion(true, ProfilePlate, skplane, ext.Thickness);
                                if ((ext.Material != "") && (!ext.Hole))
                                {
                                    SetMaterial2Element(blend, ext.Material);
                                }
                                ext.Element = blend;
                                return blend;
                            }
                        }
                        catch (Exception e)
                        {
                        }
                    }
                }
            }
            return null;
        }
    }

    /// <summary>
    /// Draws blends between a solid's first and second section contours.
    /// </summary>
    public class REXBlendFactory : REXElementFactory
    {
        public REXBlendFactory(ExternalCommandData cm, REXFamilyFactory parent) : base(cm, parent) { }

        /// <summary>
        /// Both sections are converted with the same transform, and Step is raised whatever
        /// DrawBlendFromContour returns.
        /// </summary>
        public override void DrawSolid(REXSolid solid, TransformDbl transform)
        {
            REXBlend blend = solid as REXBlend;

            if (blend != null)
            {
                CurveArray ca1 = GetCurveArray(blend.GetContour(ESectionPosition.FirstSection), transform);
                CurveArray ca2 = GetCurveArray(blend.GetContour(ESectionPosition.SecondSection), transform);

                DrawBlendFromContour(blend, ca1, ca2, transform);
                Step();
            }
        }

        public void DrawSolid(REXSolid solid, TransformRvt transform)
        {
            TransformDbl real_trans = null;
            if (transform != null)
            {
                real_trans = transform.GetTransformDbl();
            }
            DrawSolid(solid, real_trans);
        }

        /// <summary>
        /// The sketch plane comes from the first section's normal and location. NewBlend takes the
        /// top profile before the base, so ca2 (second section) is the top and ca1 (first section)
        /// lies on the sketch plane. Holes become voids combined with the parent's element, as in
        /// the extrusion factory, and exceptions yield null.
        /// </summary>
        protected Blend DrawBlendFromContour(REXBlend bl, CurveArray ca1, CurveArray ca2, TransformDbl transform)
        {
            REXContour cont = bl.GetContour(ESectionPosition.FirstSection);
            if (cont != null)
            {
                REXxyz pt_for_normal = cont.Normal;
                pt_for_normal = GetGlobalPoint(pt_for_normal, transform, true);
                XYZ normal = GetXYZ(pt_for_normal);

                REXxyz p_plane = new REXxyz(cont.Location.getDblArray());
                p_plane = GetGlobalPoint(p_plane, transform, false);

                XYZ pt = GetXYZ(p_plane);
                if (pt != null)
                {
                    Plane plane = CommandData.Application.Application.Create.NewPlane(normal, pt);
                    SketchPlane skplane = FamilyDocument.FamilyCreate.NewSketchPlane(plane);
                    if (ca1 != null)
                    {
                        try
                        {
                            CurveArrArray ProfilePlate = new CurveArrArray();
                            ProfilePlate.Append(ca1);

                            if (bl.Hole)
                            {
                                if (bl.Parent != null)
                                {
                                    CombinableElement celem = bl.Parent.Element as CombinableElement;
                                    if (celem != null)
                                    {
                                        Blend openblend = FamilyDocument.FamilyCreate.NewBlend(false, ca2, ca1, skplane);
                                        if ((bl.Material != "") && (!bl.Hole))
                                        {
                                            SetMaterial2Element(openblend, bl.Material);
                                        }
                                        CombinableElementArray ceArray = new CombinableElementArray();
                                        ceArray.Append(celem);
                                        ceArray.Append(openblend);
                                        GeomCombination gcomb = FamilyDocument.CombineElements(ceArray);
                                        // The parent's Element now points to the combination, so
                                        // later holes in the same parent are combined with it.
                                        bl.Parent.Element = gcomb;
                                        return openblend;
                                    }
                                }
                            }
                            else
                            {
                                Blend blend = FamilyDocument.FamilyCreate.NewBlend(true, ca2, ca1, skplane);
                                if ((bl.Material != "") && (!bl.Hole))
                                {
                                    SetMaterial2Element(blend, bl.Material);
                                }
                                bl.Element = blend;
                                return blend;
                            }
                        }
                        catch (Exception e)
                        {
                        }
                    }
                }
            }
            return null;
        }

    }
    /// <summary>
    /// Draws sweeps of a profile contour along a path contour.
    /// </summary>
    public class REXSweepFactory : REXElementFactory
    {
        public REXSweepFactory(ExternalCommandData cm, REXFamilyFactory parent) : base(cm, parent) { }

        /// <summary>
        /// The profile and the path each go through GetCurveArray with the same transform, and Step
        /// is raised whatever DrawSweepFromContour returns.
        /// </summary>
        public override void DrawSolid(REXSolid solid, TransformDbl transform)
        {
            REXSweep sweep = solid as REXSweep;
            if (sweep != null)
            {
                CurveArray ca1 = GetCurveArray(sweep.GetContour(ESweepElem.Profile), transform);
                CurveArray ca2 = GetCurveArray(sweep.GetContour(ESweepElem.Path), transform);

                DrawSweepFromContour(sweep, ca1, ca2, transform);
                Step();
            }
        }

        public void DrawSolid(REXSolid solid, TransformRvt transform)
        {
            TransformDbl real_trans = null;
            if (transform != null)
            {
                real_trans = transform.GetTransformDbl();
            }
            DrawSolid(solid, real_trans);
        }

        /// <summary>
        /// The sketch plane comes from the path contour's normal and location, and the profile is
        /// wrapped as a single-loop CurveLoopsProfile. Revit's Create.NewCurveLoopsProfile is
        /// called outside the try, so an exception there leaves this method. Holes become voids
        /// combined with the parent's element, and solid sweeps are stored on bl.Element.
        /// </summary>
        protected Sweep DrawSweepFromContour(REXSweep bl, CurveArray profile, CurveArray path, TransformDbl transform)
        {
            REXContour cont = bl.GetContour(ESweepElem.Path);
            if (cont != null)
            {
                REXxyz pt_for_normal = cont.Normal;
                pt_for_normal = GetGlobalPoint(pt_for_normal, transform, true);
                XYZ normal = GetXYZ(pt_for_normal);

                REXxyz p_plane = new REXxyz(cont.Location.getDblArray());
                p_plane = GetGlobalPoint(p_plane, transform, false);

                XYZ pt = GetXYZ(p_plane);
                if (pt != null)
                {
                    Plane plane = CommandData.Application.Application.Create.NewPlane(normal, pt);
                    SketchPlane skplane = FamilyDocument.FamilyCreate.NewSketchPlane(plane);

                    CurveArrArray CurveArrSweep = new CurveArrArray();
                    CurveArrSweep.Append(profile);

                    CurveLoopsProfile sweep_profile = CommandData.Application.Application.Create.NewCurveLoopsProfile(CurveArrSweep);


                    if (sweep_profile != null)
                    {
                        try
                        {
                            if (bl.Hole)
                            {
                                if (bl.Parent != null)
                                {
                                    CombinableElement celem = bl.Parent.Element as CombinableElement;
                                    if (celem != null)
                                    {
                                        // The index 0 and ProfilePlaneLocation.Start place the
                                        // profile at the start of the first path curve.
                                        Sweep openblend = FamilyDocument.FamilyCreate.NewSweep(false, path, skplane, sweep_profile, 0, ProfilePlaneLocation.Start);
                                        if ((bl.Material != "") && (!bl.Hole))
                                        {
                                            SetMaterial2Element(openblend, bl.Material);
                                        }
                                        CombinableElementArray ceArray = new CombinableElementArray();
                                        ceArray.Append(celem);
                                        ceArray.Append(openblend);
                                        GeomCombination gcomb = FamilyDocument.CombineElements(ceArray);
                                        bl.Parent.Element = gcomb;
                                        return openblend;
                                    }
                                }
                            }
                            else
                            {
                                Sweep blend = FamilyDocument.FamilyCreate.NewSweep(true, path, skplane, sweep_profile, 0, ProfilePlaneLocation.Start);
                                if ((bl.Material != "") && (!bl.Hole))
                                {
                                    SetMaterial2Element(blend, bl.Material);
                                }
                                bl.Element = blend;
                                return blend;
                            }
                        }
                        catch
                        {
                        }
                    }
                }
            }
            return null;
        }

    }
    #endregion
}
