/*
 * Moves footing reinforcement between calculation results, a family database file and Revit rebar
 * elements, and records everything in the reinforcement data held by the extension host.
 * ExportRebarSet turns calculated main, stirrup and pedestal bars into new database bars and
 * stores their entries and distributions in the data's bar sets. ExportRebarBars goes the other
 * way: it reads the extra Revit rebars, converts their contours to local coordinates and refills
 * the secondary bar set. ExportLayout writes that secondary set back to the database as updates
 * and saves it. All three rely on the controller for directories, naming, type conversion and bar
 * dimensions.
 */
using System;
using System.Collections.Generic;

using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;

using Rcad.Common;

using REX.Common;
using REX.Common.Geometry;
using REX.Common.Revit.Geometry;

using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Families;
using REX.ContentGenerator.Geometry;

using FootingReinforcement;

using RexExtensions;
namespace FootingSpreadRebar
{
    using BarGeometry = FootingReinforcement.BarGeometry;
    internal partial class FootingReinforcementExtension : REXExtensionObject, IExportCommand
    {
        /// <summary>
        /// Передача рассчитанной арматуры фундамента в базу семейств
        /// </summary>
        /// <param name="result">Результаты расчета арматуры</param>
        /// <param name="pointData">Данные типов стержней и крюков</param>
        /// <param name="familyPath">Путь к базе семейств</param>
        /// <returns>Всегда true</returns>
        private bool ExportRebarSet(CalculationResult result, PointGeometryData pointData, string familyPath)
        {        
            // The reinforcement data object is shared state: the loops below append every created
            // bar and distribution to its bar set lists.
            ExtensionHost thisExtnt = (ExtensionHost)ThisExtension;
            FootingReinforcementData data = thisExtnt.GetReinforcementData();

            // The database is opened on the given path together with the controller's working
            // directory; every Create call below goes through it.
            FamilyDatabase polC = new FamilyDatabase(familyPath, ((IDirectoryProvider)Controller).GetDirectory());

            REXFamilyConverter REXconv = new REXFamilyConverter();
            // The converter reads family types from a local file and must be closed at the end of
            // the method.
            REXconv.Settings.DatabaseAccess = EDBAccess.LocalFile;
            // A single description is reused for every bar type lookup; only Steel and BarSize are
            // overwritten before each GetFamily call.
            REXRebarBarTypeDescription description = new REXRebarBarTypeDescription(((NamingSource)Controller).GetStandardName());
            description.Directory = ((IDirectoryProvider)Controller).GetDirectory();

            // Declared outside the loops so that stirrup and pedestal iterations after the first
            // keep using the type and hooks resolved on their first iteration.
            REXFamilyType_RebarBarType FTbarType = null;
            REXFamilyType_RebarHook FThookBeg = null, FThookEnd = null;

            if(result.MainBars != null)
            {
                // Holds the name of the bar created just before, so each main bar after the first
                // is created with its predecessor's name and the first one with an empty string.
                string bunchPath = "";                
                for (int i = 0; i < result.MainBars.Length; i++)
                {                    
                    BarEntry rng = new BarEntry(result.MainBars[i]);
                    BarGeometry rngr = rng.GetGeometry();

                    // BarIndex from the bar geometry selects the bending shape in the point data
                    // that supplies the bar size.
                    BarBendingShape rbr = pointData.Items[rngr.BarIndex].BarType as BarBendingShape;
                    BarItem brr;
                    // Maps the position in MainBars to the source of the steel grade. With bottom
                    // bars defined, 0 and 1 take the top first and second directions, 2 and 3 the
                    // bottom ones, and anything above 3 falls back to top first. Without bottom
                    // bars only index 1 takes top second; for example, i = 2 then uses top first.
                    if (data.BottomBars.IsDefined)
                    {
                        switch (i)
                        {
                            case 0:
                                brr = data.TopBars.FirstDirection;
                                break;//верхн - 1
                            case 1:
                                brr = data.TopBars.SecondDirection;
                                break;//верхн - 2
                            case 2:
                                brr = data.BottomBars.FirstDirection;
                                break;//нижн - 1
                            case 3:
                                brr = data.BottomBars.SecondDirection;
                                break;//нижн - 2
                            default:
                                brr = data.TopBars.FirstDirection;
                                break;
                        }
                    }
                    else
                    {
                        switch (i)
                        {
                            case 1:
                                brr = data.TopBars.SecondDirection;
                                break;
                            default:
                                brr = data.TopBars.FirstDirection; break;
                        }
                    }

                    description.Steel = brr.GetMaterial().GetName();
                    description.BarSize = rbr.GetBarSize();

                    // The family type is resolved from steel name and bar size, so two bars with
                    // equal grade and size get the same kind of type.
                    REXFamilyType FT = REXconv.GetFamily(description,
                        EElementType.Uknown, EMaterial.Unknown, ECategoryType.RebarBarType);
                    FTbarType = FT as REXFamilyType_RebarBarType;
                    // Fresh hook objects are made for every main bar; CreateRebarHooks fills them
                    // and must run before CreateRebarBar consumes them.
                    FThookBeg = new REXFamilyType_RebarHook();
                    FThookEnd = new REXFamilyType_RebarHook();


                    polC.CreateRebarHooks(rng, FThookBeg, FThookEnd);
                    polC.CreateRebarBar(rng, FTbarType, FThookBeg, FThookEnd, bunchPath);

                    // Entries are appended in the same order as result.MainBars.
                    data.BarSets.MainBarsList().Add(rng);

                    bunchPath = rng.Name;
                }
            }

            string pathAB = "";
            // Builds StirrupCount bars from the same result.Stirrup record, each as a new
            // RebarBar. With a count of zero nothing is created.
            for(int i = 0; i < result.StirrupCount; i++)
            {
                RebarBar oic = new RebarBar(result.Stirrup);
                HookParametersRecord fgh = oic.GetRecord();

                // The bar type and hook objects are resolved only on the first stirrup, using the
                // stirrup steel and the shape at that record's BarIndex; later stirrups reuse
                // them.
                if (i == 0)
                {
                    BarBendingShape rebdf = pointData.Items[fgh.BarIndex].BarType as BarBendingShape;
                    BarItem sdg = data.Stirrups.Bar;

                    FThookBeg = new REXFamilyType_RebarHook();
                    FThookEnd = new REXFamilyType_RebarHook();
                    description.Steel = sdg.GetMaterial().GetName();
                    description.BarSize = rebdf.GetBarSize();

                    REXFamilyType rand = REXconv.GetFamily(description,
                        EElementType.Uknown, EMaterial.Unknown, ECategoryType.RebarBarType);

                    FTbarType = rand as REXFamilyType_RebarBarType;
                }

                // The same hook objects are refilled for each stirrup before the bar is created
                // with them.
                polC.CreateStirrupHooks(oic, FThookBeg, FThookEnd);
                polC.CreateStirrupBar(oic, FTbarType, FThookBeg, FThookEnd, pathAB);

                data.BarSets.BarItemsList().Add(oic);

                // Chains names as with the main bars: each stirrup after the first receives the
                // previous stirrup's name.
                pathAB = oic.Name;
            }

            if(result.PedestalBars != null)
            {
                string babelfish = "";
                for (int i = 0; i < result.PedestalBars.Length; i++)
                {                    
                    BarEntry demo = new BarEntry(result.PedestalBars[i]);
                    BarGeometry refer = demo.GetGeometry();

                    // The type comes from the first pedestal bar's BarIndex and the Spacing bar
                    // steel; later pedestal bars share it even if their own BarIndex differs.
                    if(i == 0)
                    {
                        BarBendingShape rebar = pointData.Items[refer.BarIndex].BarType as BarBendingShape;
                        BarItem bar = data.Spacing.Bar;

                        FThookBeg = new REXFamilyType_RebarHook();
                        FThookEnd = new REXFamilyType_RebarHook();
                        description.Steel = bar.GetMaterial().GetName();
                        description.BarSize = rebar.GetBarSize();

                        REXFamilyType rand = REXconv.GetFamily(description,
                            EElementType.Uknown, EMaterial.Unknown, ECategoryType.RebarBarType);

                        FTbarType = rand as REXFamilyType_RebarBarType;
                    }
                    polC.CreateRebarHooks(demo, FThookBeg, FThookEnd);
                    polC.CreateRebarBar(demo, FTbarType, FThookBeg, FThookEnd, babelfish);

                    data.BarSets.PedestalBarsList().Add(demo);
                    // Same chaining of the previous bar name as in the other loops.
                    babelfish = demo.Name;
                }
            }

            // Distributions are only wrapped and stored in the data lists, with no database calls:
            // main goes to HookItemsList, stirrups to StirrupHooksList, pedestal to LinkHooksList.
            if (result.MainDistribution != null)
            {
                CurveEntry classik = new CurveEntry(result.MainDistribution);
                data.BarSets.HookItemsList().Add(classik);
            }

            if (result.StirrupDistributions != null)
            {
                for (int i = 0; i < result.StirrupDistributions.Length; i++)
                {
                    CurveEntry random = new CurveEntry(result.StirrupDistributions[i]);
                    data.BarSets.StirrupHooksList().Add(random);
                }
            }

            if (result.PedestalDistributions != null)
            {
                for (int i = 0; i < result.PedestalDistributions.Length; i++)
                {
                    CurveEntry differ = new CurveEntry(result.PedestalDistributions[i]);
                    data.BarSets.LinkHooksList().Add(differ);
                }
            }

            // No Save is called on the database here, unlike ExportLayout; the method returns true
            // whatever was created.
            REXconv.Close();
           
            return true;
        }

        /// <summary>
        /// Обновление арматуры в базе семейств по пути, заданному источником данных
        /// </summary>
        /// <param name="pointData">Данные типов стержней и крюков</param>
        /// <returns>Всегда true</returns>
        private bool ExportDefaultLayout(PointGeometryData pointData)
        {
            // Same as ExportLayout but with the family path supplied by the controller.
            return ExportLayout(pointData, Controller.GetFamilyPath());
        }

        /// <summary>
        /// Обновление арматуры в базе семейств
        /// </summary>
        /// <param name="pointData">Данные типов стержней и крюков</param>
        /// <param name="familyPath">Путь к базе семейств</param>
        /// <returns>Всегда true</returns>
        private bool ExportLayout(PointGeometryData pointData, string familyPath)
        {
            ExtensionHost thisExtnt = (ExtensionHost)ThisExtension;
            FootingReinforcementData data = thisExtnt.GetReinforcementData();

            FamilyDatabase gde = new FamilyDatabase(familyPath, ((IDirectoryProvider)Controller).GetDirectory());
            REXFamilyConverter REXconv = new REXFamilyConverter();
            REXconv.Settings.DatabaseAccess = EDBAccess.LocalFile;
            REXRebarBarTypeDescription description = new REXRebarBarTypeDescription(((NamingSource)Controller).GetStandardName());
            description.Directory = ((IDirectoryProvider)Controller).GetDirectory();

            REXFamilyType_RebarBarType FTbarType = null;
            REXFamilyType_RebarHook FThookBeg = null, FThookEnd = null;
            // These Revit types are used only on the fallback path, where the type is not taken
            // from the bar groups.
            RebarBarType rbBarType = null;
            RebarHookType hokBeg = null, hokEnd = null;

            BarBendingShape brr;

            SecondaryBarSet secondary = data.SecondaryBars;
            if(secondary!=null && secondary.LinkItemsList()!=null && secondary.LinkItemsList().Count > 0)
            {
                // Each secondary straight bar is rewritten in the database with a type chosen per
                // bar.
                for (int i = 0; i < secondary.LinkItemsList().Count; i++)
                {
                    BarEntry runnigCommtd = secondary.LinkItemsList()[i];
                    BarGeometry circleOfLife = runnigCommtd.GetGeometry();

                    brr = null;
                    // When the data reports that rebar needs updating, the group is found from
                    // diameter and bar name and then the bar inside it. A hit gives a type from
                    // that bar's material and size with new empty hooks. If the update is not
                    // needed or the lookup returns null, the Revit bar and hook types stored at
                    // BarIndex in the point data are converted by the controller instead.
                    if (data.NeedsRebarUpdate())
                    {
                        brr = FindGroupAndBar(FindGroupNameForBar(circleOfLife.Diameter, circleOfLife.BarName), circleOfLife.BarName, out BarItem brry);
                        if (brr != null)
                        {
                            description.Steel = brry.GetMaterial().GetName();
                            description.BarSize = brr.GetBarSize();

                            REXFamilyType rand = REXconv.GetFamily(description,
                                EElementType.Uknown, EMaterial.Unknown, ECategoryType.RebarBarType);

                            FTbarType = rand as REXFamilyType_RebarBarType;
                            FThookBeg = new REXFamilyType_RebarHook();
                            FThookEnd = new REXFamilyType_RebarHook();
                        }
                    }

                    if (brr == null)
                    {
                        rbBarType = pointData.Items[circleOfLife.BarIndex].BarType as RebarBarType;
                        hokBeg = pointData.Items[circleOfLife.BarIndex].StartHook as RebarHookType;
                        hokEnd = pointData.Items[circleOfLife.BarIndex].EndHook as RebarHookType;
                        Controller.ConvertRebarTypes(rbBarType, hokBeg, hokEnd, out FTbarType, out FThookBeg, out FThookEnd);
                    }

                    // Hooks are filled first, then the existing bar is updated in place rather
                    // than created.
                    gde.CreateRebarHooks(runnigCommtd, FThookBeg, FThookEnd); 
                    gde.UpdateRebarBar(runnigCommtd, FTbarType, FThookBeg, FThookEnd);
                    
                }
            }

            // Same selection logic as above, applied to the stirrup-style secondary bars and their
            // stirrup update calls.
            if(secondary.BarItemsList() != null && secondary.BarItemsList().Count > 0)
            {
                for (int i = 0; i < secondary.BarItemsList().Count; i++)
                {
                    RebarBar overkill = secondary.BarItemsList()[i];
                    HookParametersRecord refof = overkill.GetRecord();

                    brr = null;
                    if (data.NeedsRebarUpdate())
                    {
                        brr = FindGroupAndBar(FindGroupNameForBar(refof.Diameter, refof.BarName), refof.BarName, out BarItem brry);
                        if (brr != null)
                        {
                            description.Steel = brry.GetMaterial().GetName();
                            description.BarSize = brr.GetBarSize();

                            REXFamilyType rand = REXconv.GetFamily(description,
                                EElementType.Uknown, EMaterial.Unknown, ECategoryType.RebarBarType);

                            FTbarType = rand as REXFamilyType_RebarBarType;
                            FThookBeg = new REXFamilyType_RebarHook();
                            FThookEnd = new REXFamilyType_RebarHook();
                        }
                    }

                    if(brr == null)
                    {
                        rbBarType = pointData.Items[refof.BarIndex].BarType as RebarBarType;
                        hokBeg = pointData.Items[refof.BarIndex].StartHook as RebarHookType;
                        hokEnd = pointData.Items[refof.BarIndex].EndHook as RebarHookType;

                        Controller.ConvertRebarTypes(rbBarType, hokBeg, hokEnd, out FTbarType, out FThookBeg, out FThookEnd);
                    }

                    gde.CreateStirrupHooks(overkill, FThookBeg, FThookEnd);
                    gde.UpdateStirrupBar(overkill, FTbarType, FThookBeg, FThookEnd);
                }
            }

            // Writes the updated bars to the family database file before the converter is closed.
            gde.Save();
            REXconv.Close();
            return true;
        }

        /// <summary>
        /// Чтение арматурных стержней Revit в данные дополнительной арматуры фундамента
        /// </summary>
        /// <param name="pointData">Данные типов стержней и крюков</param>
        /// <param name="bars">Массив описаний стержней</param>
        /// <returns>false, если стержней нет</returns>
        private bool ExportRebarBars(ref PointGeometryData pointData, ref RCAD_DB_Bar[] bars)
        {
            ExtensionHost thisExtnt = (ExtensionHost)ThisExtension;
            SecondaryBarSet secondary = thisExtnt.GetReinforcementData().SecondaryBars;
            // The secondary set is cleared and disabled first; it is enabled again only after all
            // extra rebars have been read. With no extra rebars the method returns false and
            // leaves the set empty and disabled.
            secondary.Reset();
            secondary.SetDataEnabled(false);

            if (ExtraRebars.Count == 0)
            { return false; }

            // The element's rvtTransform supplies the local axes used both for classifying bars
            // and for converting contour points.
            REXElement rvtTransform = ElementCounter.GetElement();

            RVTFamilyConverter converter = Controller.GetConverter();

            // A converter is built from the command data when the controller does not provide one.
            if (converter == null) { converter = new RVTFamilyConverter(commandData, true); }
            for (int j = 0; j < ExtraRebars.Count; j++)
            {
                Rebar rbr = ExtraRebars[j];
                REXxyz norm, bNorm;
                double diam;
                int div;
                // Besides the contour, the call returns the plane normal, a binormal, a diameter
                // and a division count used later for the distribution.
                ContourElem conk = converter.GetRebarContour(rbr, out norm, out diam, out div, out bNorm);

                RebarBarType rbarType = REXGeomUtility.GetRebarBarType(rbr, RevitDocument);

                Parameter rbrHook1 = rbr.get_Parameter(BuiltInParameter.REBAR_ELEM_HOOK_START_TYPE);
                Parameter rbrHook2 = rbr.get_Parameter(BuiltInParameter.REBAR_ELEM_HOOK_END_TYPE);

                RebarHookType hook1 = null;
                // A hook parameter holding an id above zero means a hook is assigned; otherwise
                // the hook stays null for the controller helpers below.
                if (rbrHook1.AsElementId().IntegerValue > 0)
                {
                    ElementId elemIdHook = rbrHook1.AsElementId();
                    hook1 = RevitDocument.get_Element(elemIdHook) as RebarHookType;
                }
                RebarHookType hook2 = null;
                if (rbrHook2.AsElementId().IntegerValue > 0)
                {
                    ElementId elemIdHook = rbrHook2.AsElementId();
                    hook2 = RevitDocument.get_Element(elemIdHook) as RebarHookType;
                }

                // Absolute values make the test ignore sign: both vectors are normalized and
                // compared.
                double[] nornAbs = { Math.Abs(norm.x), Math.Abs(norm.y), Math.Abs(norm.z) };
                double[] rvtZOrt = { Math.Abs(rvtTransform.rvtTransform.BasisZ[0]), Math.Abs(rvtTransform.rvtTransform.BasisZ[1]), Math.Abs(rvtTransform.rvtTransform.BasisZ[2]) };

                // A difference shorter than 0.01 means the bar's normal is parallel to the local Z
                // axis, and the bar is read as a stirrup or tie. For example, normal (0,0,-1)
                // against BasisZ (0,0,1) gives a difference of 0, so stirrup; normal (1,0,0) gives
                // about 1.41, so a standard bar.
                if (REXGeomUtilityBase.GetLength(REXGeomUtilityBase.SubXYZ(REXGeomUtilityBase.UnitVector(nornAbs), REXGeomUtilityBase.UnitVector(rvtZOrt))) < 0.01)
                {
                    HookParametersRecord record = new HookParametersRecord();
                    record.Diameter = Controller.GetBarDiameter(rbarType);
                    record.IsClosed = false;
                    record.Offset = 0;
                    record.BendRadiusStart = Controller.GetBendRadius(rbarType);
                    record.BendRadiusEnd = record.BendRadiusStart;
                    // Hook angle goes from radians to whole degrees and is negated, so π/2 becomes
                    // -90. Hook length is the hook's length factor times the bar diameter, e.g. 12
                    // × 0.02 = 0.24.
                    record.StartHookAngle = -(int)System.Math.Round(Controller.GetHookAngle(hook1) * 180 / System.Math.PI);
                    record.StartHookLength = Controller.GetHookLengthFactor(hook1) * record.Diameter;
                    record.EndHookAngle = -(int)System.Math.Round(Controller.GetHookAngle(hook2) * 180 / System.Math.PI);
                    record.EndHookLength = Controller.GetHookLengthFactor(hook2) * record.Diameter;
                    record.BarName = Controller.GetBarName(rbarType);
                    if (norm != null) record.Normal = norm.getDblArray();
                    // Direction prefers the binormal and falls back to the normal; when both are
                    // null it keeps its default.
                    if (bNorm != null) { record.Direction = bNorm.getDblArray(); }
                    else if (norm != null) { record.Direction = norm.getDblArray(); }
                    // Registers the Revit bar and hook types in the point data and bar array,
                    // which are passed by reference, and returns the index stored as BarIndex.
                    record.BarIndex = AddBarFromRevitType(ref pointData, ref bars, record.BarName, RebarStyle.StirrupTie, rbarType, hook1, hook2);

                    // Points are stored flat as x, y, z triples, so point i sits at 3i to 3i+2;
                    // four points take twelve doubles.
                    List<REXxyz> points = conk.GetPointList(true);
                    record.PointCount = points.Count; // число точек контура
                    record.InitialPointCount = record.PointCount;
                    record.Points = new double[record.PointCount * 3];
                    record.InitialPoints = new double[record.PointCount * 3];
                    for (int i = 0; i < points.Count; i++)
                    {
                        REXxyz rx = points[i];
                        if (rvtTransform != null)
                        {
                            XYZ checkPoint = new XYZ(rx.x, rx.y, rx.z);
                            // Each contour point is moved from model coordinates into the local
                            // system of the transform before it is stored.
                            checkPoint = REXGeomUtility.TransformSinglePt2Local(checkPoint, rvtTransform.rvtTransform);
                            rx = new REXxyz(checkPoint.X, checkPoint.Y, checkPoint.Z);
                        }
                        record.Points[i * 3] = rx.x;
                        record.Points[i * 3 + 1] = rx.y;
                        record.Points[i * 3 + 2] = rx.z;
                    }
                    // InitialPoints starts as a copy of the transformed points.
                    record.Points.CopyTo(record.InitialPoints, 0);

                    RebarBar rebarBar = new RebarBar(record);
                    // Stirrup bars are normalized before being stored in BarItemsList.
                    rebarBar.Normalize();
                    secondary.BarItemsList().Add(rebarBar);

                    // One hook entry is added per stirrup, so HookItemsList grows together with
                    // BarItemsList. With more than one division it holds a single segment whose
                    // second argument is diam × div, e.g. 0.2 × 5 = 1.0; otherwise an empty entry
                    // is stored.
                    if (div > 1)
                    {
                        CurveSegment segment = new CurveSegment();
                        segment.Initialize(0, diam * div, diam, div);
                        CurveSegment[] rie = { segment };
                        CurveEntry jie = new CurveEntry(rie);
                        secondary.HookItemsList().Add(jie);
                    }
                    else { secondary.HookItemsList().Add(new CurveEntry()); }
                }
                else
                {
                    // Standard bars get the same fields as stirrups, but are registered with
                    // RebarStyle.Standard, stored in LinkItemsList and not normalized.
                    BarGeometry ppt = new BarGeometry();
                    ppt.Diameter = Controller.GetBarDiameter(rbarType);
                    ppt.BendRadiusStart = Controller.GetBendRadius(rbarType);
                    ppt.BendRadiusEnd = ppt.BendRadiusStart;
                    ppt.Offset = 0.0;
                    ppt.StartHookAngle = -(int)System.Math.Round(Controller.GetHookAngle(hook1) * 180 / System.Math.PI);
                    ppt.StartHookLength = Controller.GetHookLengthFactor(hook1) * ppt.Diameter;
                    ppt.EndHookAngle = -(int)System.Math.Round(Controller.GetHookAngle(hook2) * 180 / System.Math.PI);
                    ppt.EndHookLength = Controller.GetHookLengthFactor(hook2) * ppt.Diameter;

                    if (norm != null) ppt.Normal = norm.getDblArray();
                    if (bNorm != null) { ppt.Direction = bNorm.getDblArray(); }
                    else if (norm != null) { ppt.Direction = norm.getDblArray(); }
                    ppt.BarName = Controller.GetBarName(rbarType);
                    ppt.BarIndex = AddBarFromRevitType(ref pointData, ref bars, ppt.BarName, RebarStyle.Standard, rbarType, hook1, hook2);

                    List<REXxyz> points = conk.GetPointList(true);
                    ppt.PointCount = points.Count; // число точек контура
                    ppt.InitialPointCount = ppt.PointCount;
                    ppt.Points = new double[ppt.PointCount * 3];
                    ppt.InitialPoints = new double[ppt.PointCount * 3];
                    for (int i = 0; i < points.Count; i++)
                    {
                        REXxyz rx = points[i];
                        if (rvtTransform != null)
                        {
                            XYZ checkPoint = new XYZ(rx.x, rx.y, rx.z);
                            checkPoint = REXGeomUtility.TransformSinglePt2Local(checkPoint, rvtTransform.rvtTransform);
                            rx = new REXxyz(checkPoint.X, checkPoint.Y, checkPoint.Z);
                        }
                        ppt.Points[i * 3] = rx.x;
                        ppt.Points[i * 3 + 1] = rx.y;
                        ppt.Points[i * 3 + 2] = rx.z;
                    }
                    ppt.Points.CopyTo(ppt.InitialPoints, 0);

                    BarEntry barEntry = new BarEntry(ppt);
                    secondary.LinkItemsList().Add(barEntry);

                    // As for stirrups, one entry per bar is added to LinkHooksList: a single
                    // segment when div exceeds one, otherwise an empty entry.
                    if (div > 1)
                    {
                        CurveSegment segment = new CurveSegment();
                        segment.Initialize(0, diam * div, diam, div);
                        CurveSegment[] segments = { segment };
                        CurveEntry jie = new CurveEntry(segments);
                        secondary.LinkHooksList().Add(jie);
                    }
                    else { secondary.LinkHooksList().Add(new CurveEntry()); }
                }
            }

            // Re-enabled only after every extra rebar has been read in.
            secondary.SetDataEnabled(true);

            return true;
        }
    }
}
