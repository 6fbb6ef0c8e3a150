/*
 * Reads the Robot run-context settings and turns the beam design data into reinforcement on a
 * Robot concrete beam. ReadRobotSettings fills the shared ReinfSettings and currentBeam fields.
 * BuildReinforcement reads those fields: a null currentBeam makes it create and shape a new beam
 * through an ImportSession, and ReinfSettings is passed to that session. It then places supports,
 * sets covers, and turns load-case groups, rows, columns, singles, stirrups and links, plus
 * anchorage nodes and curved loads, into RebarShape2 bars. It adds them with progress reporting,
 * locks the design data and saves parameters to the host.
 */
using System;
using System.Collections.Generic;

using RobotOM;

using Rcad.Common;
using bbm;
using butl;
using REX.Common;
using REX.Common.Geometry;
using REX.Common.Robot;
using REX.DReinfBeam;

using BarModels;
using BarLists;
using BeamDesign;
using BeamGeometry;
using BeamReinforcement;
using CoordinateArrays;
using DetailModels;
using ExportModels;
using GeometryModels;
using ImportSessions;
using ProgressTracking;
using RebarShapes;
using ShrinkageModels;
using StirrupModels;
using CurvedShapes;

namespace BeamDetailing
{
    internal partial class RebarBeamExtension : REXExtensionObject, ExtensionCommands.IRebarExtension
    {
        /// <summary>
        /// Returns false when the run context is not Robot, leaving every out parameter at false or
        /// null and not touching ReinfSettings or currentBeam. Otherwise it replaces ReinfSettings
        /// with freshly read settings, copies five of its values into the outs and returns true.
        /// </summary>
        private bool ReadRobotSettings(out bool fromRobot, out bool isFreezed, out bool isReinfObject, out bool dontUseSelection, out List<int> elementIds)
        {
            BeamReinforcementExtension extension = (BeamReinforcementExtension)ThisExtension;
            
            // Defaults are assigned first so the outs hold defined values on the non-Robot path,
            // which returns without reading anything.
            fromRobot = false;
            isFreezed = false;
            isReinfObject = false;
            dontUseSelection = false;
            elementIds = null;
            if (extension.ExtensionContext.Control.RunContext == "Robot")
            {
                // A new settings object is created on each call, so values from an earlier read
                // are discarded before Read fills it from the application context.
                ReinfSettings = new RobotReinfSettings();
                Autodesk.REX.Common.REXContext context = ThisExtension.ThisApplication.Context2;
                ReinfSettings.Read(ref context);

                fromRobot = ReinfSettings.FromRobot;
                isFreezed = ReinfSettings.IsFreezed;
                isReinfObject = ReinfSettings.IsReinfObject;
                dontUseSelection = ReinfSettings.DontUseSelecton;
                elementIds = ReinfSettings.ElementIDs;
                object obj;
                // The as cast yields null when the stored object is not an RCBeam, so currentBeam
                // is null both when the key is absent and when the object has another type.
                // BuildReinforcement treats a null currentBeam as the signal to create a new beam.
                if (extension.ThisApplication.ContextProduct2.Objects.TryGetValue("RobotRnfProjectObject", out obj))
                {
                    currentBeam = obj as RCBeam;
                }
                else
                {
                    currentBeam = null;
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Returns false only when the Robot application is unavailable or no beam can be obtained.
        /// In every other case it returns true, including when bResizeBefore is false and no bars
        /// are built. iNewReinfStrategy is always set to 0.
        /// </summary>
        private bool BuildReinforcement(GeometryParams geometryParams, StirrupParameters stirrupParameters, 
            BarParameters barParameters, ShrinkageParams shrinkageParams, 
            SteelParameters steelParameters, ReinforcementObject reinforcementObject, 
            RCAD_DB_Bar[] dbBars, BeamReinforcementExtension extension, 
            bool bResizeBefore, bool bResizeAfter, ProgressTracker progressTracker, out int iNewReinfStrategy)
        {
            iNewReinfStrategy = 0;
            // Reading RobotApplication can throw, so both a null value and an exception are
            // treated as Robot not being available.
            try
            {
                if (ThisExtension.Robot.RobotApplication == null)
                    return false;
            }
            catch (Exception)
            {
                return false;
            }
            // hasProjectBeam later decides whether geometry is rebuilt, whether a beam name is set
            // and whether progress is reported. An existing beam keeps its geometry and AddBars
            // gets no progress object for it.
            bool hasProjectBeam = currentBeam != null;
            ImportSession session = new ImportSession(
                (RobotApplication)ThisExtension.Robot.RobotApplication, ReinfSettings);
            #region SetReinforcementObject
            BeamDesignData.DataStore loadCases = extension.GetBeamData().LoadCases;
            BeamDesignData.AnchorageData anchorage = extension.GetBeamData().Anchorage;

            // With per-span bars the load-case groups are indexed by span, so the group loops run
            // SpanCount times; otherwise they read only the first group set.
            int iSpanCount = barParameters.IsPerSpan ? geometryParams.SpanCount : 1;

            // Both exports write into the session's export folder before any beam is touched, and
            // the load-case lists are initialised before the schedule export.
            if (loadCases.GetEnabled())
            {
                extension.GetBeamData().LoadCases.InitializeLists();
                ExportRebarSchedule(reinforcementObject, steelParameters, session.GetExportFolder());
            }
            if (anchorage.IsEnabled())
            {
                ExportRebarFamiliesTo(steelParameters, session.GetExportFolder());
            }

            if (!hasProjectBeam)
                session.SetBeamName(REX.DReinfBeam.Resources.Strings.Texts.NameBeam());

            #endregion
            // A beam is created through the session only when no project beam was found. A failed
            // creation returns false before any reinforcement change; otherwise the beam's
            // reinforcement is unfrozen so it can be modified.
            RCBeam rCBeam = null;
            if (currentBeam == null)
            {
                rCBeam = session.CreateBeam();
            }
            else
                rCBeam = currentBeam;

            if (rCBeam == null)
                return false;

            ((RCReinforcement)((IRCBeam)rCBeam).Reinforcement).Freeze(false);

            List<double> listOfXcoord = new List<double>();
            List<double> listOfZcoord = new List<double>();
            double[] origin = new double[3] { 0, 0, 0 };
            BeamGeometryCalculator calculator = new BeamGeometryCalculator(session.GetShapeCode(), origin, 0, 0);
            BeamDesignData beamData = extension.GetBeamData();
            DataGeometry geometry = beamData.SpanGeometry;
            // supportPositions holds each support's position along the beam, and supportOffset
            // carries a half-width correction from one support into the next position.
            double[] supportPositions = new double[geometry.GeomNumberSupp];
            double supportOffset = 0;

            List<ImportSession.FreeEnd> listOfFreeLeftRight = new List<ImportSession.FreeEnd>();
            // Trace: the first support value is 0.4 with DOWN_SEPERATE set, and the first span is
            // 5.0. At i = 0 the offset becomes 0.2 and position 0 is 0.2. The offset survives to i
            // = 1, giving position 1 = 0.2 + 5.0 - 0.2 = 5.0. Without the flag, position 1 would
            // be 5.2. On the last support the flag subtracts half of its own value. The offset is
            // cleared after every support except the first.
            for (int i = 0; i < geometry.GeomNumberSupp; i++)
            {
                // The value from GetSupportPosition is used as the support width: it is halved
                // both for the first position and for the offset.
                double supportWidth = beamData.GetSupportPosition(i);
                if (i == 0 && ((geometry.GeomSuppConnect[i] & TypeSupportConnect.DOWN_SEPERATE) != 0))
                    supportOffset += supportWidth / 2.0;
                else
                    if (i == (geometry.GeomNumberSupp - 1) && ((geometry.GeomSuppConnect[i] & TypeSupportConnect.DOWN_SEPERATE) != 0))
                        supportOffset += supportWidth / 2.0;

                if (i == 0)
                    supportPositions[i] = supportWidth / 2.0;
                else
                    supportPositions[i] = supportPositions[i - 1] + geometry.GeomSpan[i - 1] - supportOffset;

                if (i != 0)
                    supportOffset = 0;

                // Every support is marked free on both left and right, giving one entry per
                // support.
                listOfFreeLeftRight.Add(ImportSession.FreeEnd.L_and_R);

            }

            double startLongCoord;
            double endLongCoord;
            // ComputeContour returns the outline as parallel X and Z coordinate lists, plus the
            // start and end longitudinal coordinates. All of these are used only when building
            // geometry for a new beam.
            calculator.ComputeContour(geometry.GeomNumberSpan, geometry.OutlineContur,
                supportPositions, geometry.GeomSupp,
                geometryParams.Outline,
                geometryParams.StartIndex, out startLongCoord, out endLongCoord, out listOfXcoord, out listOfZcoord);

            #region ReinforcementModification
            // An existing project beam keeps its own geometry; only a freshly created beam
            // receives the computed contour and free ends.
            if (!hasProjectBeam)
                session.BuildBeamGeometry(ref rCBeam, listOfXcoord, listOfZcoord, listOfFreeLeftRight, startLongCoord, endLongCoord, progressTracker);

            // Bottom, top and side covers all take the same link-set thickness.
            IRCBeamCalcOptions beamCalcOptions = rCBeam.CalculationOptions;
            beamCalcOptions.CoverBottom = extension.GetBeamData().Concrete.LinkSet.Thickness;
            beamCalcOptions.CoverTop = extension.GetBeamData().Concrete.LinkSet.Thickness;
            beamCalcOptions.CoverSide = extension.GetBeamData().Concrete.LinkSet.Thickness;

            // Bars are built only when bResizeBefore is set and either bResizeAfter is set or a
            // project beam exists. Otherwise everything below is skipped and the method still
            // returns true.
            if (bResizeBefore)
            {
                if (bResizeAfter || hasProjectBeam)
                {
                    // barCages collects the longitudinal bars and studs from the load cases, and
                    // barCagesExt collects their stirrups and links. The two lists are passed
                    // together to one AddBars call.
                    List<RebarShapeLoad.RebarShape2> barCages = new List<RebarShapeLoad.RebarShape2>();
                    List<RebarShapeLoad.RebarShape2> barCagesExt = new List<RebarShapeLoad.RebarShape2>();

                    double[] basePoint = new double[3] { 0, 0, 0 };
                    CoordinateArrayHelper coordinateHelper = new CoordinateArrayHelper();

                    // The base point comes from the outline point at StartIndex, or from the next
                    // point when the geometry is shifted.
                    int spanNumber = 0;
                    if (geometryParams.IsShifted)
                        spanNumber = geometryParams.StartIndex + 1;
                    else
                        spanNumber = geometryParams.StartIndex;

                    coordinateHelper.CopyPoint(basePoint, 1,
                        geometryParams.Points, spanNumber);
                    // The basis maps local X to global Z, local Y to global X and local Z to
                    // global Y, with the origin at the base point. Every bar and stirrup below is
                    // created through this transform.
                    TransformDbl transformDbl = new TransformDbl();
                    transformDbl.BasisX = new double[3] { 0, 0, 1 };
                    transformDbl.BasisY = new double[3] { 1, 0, 0 };
                    transformDbl.BasisZ = new double[3] { 0, 1, 0 };

                    transformDbl.Origin = basePoint;

                    BeamGeometryCalculator barCalculator = new BeamGeometryCalculator(session.GetShapeCode(), transformDbl);
                    // Each group category gets a fixed subtype: secondary groups and columns
                    // become bottom-all bars, while groups and rows become bottom-left bars. The
                    // bar number is the story index that FindStoryIndex returns for the source
                    // shape, cast to ushort.
                    if (loadCases.GetEnabled())
                    {
                        if (reinforcementObject.SecondaryGroupCount > 0)
                        {
                            // Groups are read as [span][index], so GetSecondaryGroups must provide
                            // iSpanCount rows of at least SecondaryGroupCount entries each;
                            // GetGroups follows the same pattern with GroupCount.
                            for (int j = 0; j < iSpanCount; j++)
                            {
                                for (int k = 0; k < reinforcementObject.SecondaryGroupCount; k++)
                                {
                                    RebarShapeLoad.RebarShape2 bar = barCalculator.CreateBar(loadCases.GetSecondaryGroups()[j][k]);
                                    bar.SetType(IRCBarType.irbtBar);
                                    bar.SetSubType(IRCBarSubType.irstBottomAllBeam);
                                    bar.SetNumber((ushort)FindStoryIndex(geometryParams, loadCases.GetSecondaryGroups()[j][k]));
                                    barCages.Add(bar);
                                }
                            }
                        }
                        if (reinforcementObject.GroupCount > 0)
                        {
                            for (int l = 0; l < iSpanCount; l++)
                            {
                                for (int m = 0; m < reinforcementObject.GroupCount; m++)
                                {
                                    RebarShapeLoad.RebarShape2 bar = barCalculator.CreateBar(loadCases.GetGroups()[l][m]);
                                    bar.SetType(IRCBarType.irbtBar);
                                    bar.SetSubType(IRCBarSubType.irstBottomLeftBeam);
                                    bar.SetNumber((ushort)FindStoryIndex(geometryParams, loadCases.GetGroups()[l][m]));
                                    barCages.Add(bar);
                                }
                            }
                        }
                        // ColumnBarCounts and RowBarCounts give the number of bars per column or
                        // row, read as [column][bar] and [row][bar]; entries of zero are skipped.
                        for (int n = 0; n < reinforcementObject.ColumnBarCounts.GetLength(0); n++)
                        {
                            if (reinforcementObject.ColumnBarCounts[n] > 0)
                            {
                                for (int i5 = 0; i5 < reinforcementObject.ColumnBarCounts[n]; i5++)
                                {
                                    RebarShapeLoad.RebarShape2 bar = barCalculator.CreateBar(loadCases.GetColumns()[n][i5]);
                                    bar.SetType(IRCBarType.irbtBar);
                                    bar.SetSubType(IRCBarSubType.irstBottomAllBeam);
                                    bar.SetNumber((ushort)FindStoryIndex(geometryParams, loadCases.GetColumns()[n][i5]));
                                    barCages.Add(bar);
                                }
                            }
                        }
                        for (int i8 = 0; i8 < reinforcementObject.RowBarCounts.GetLength(0); i8++)
                        {
                            if (reinforcementObject.RowBarCounts[i8] > 0)
                            {
                                for (int i9 = 0; i9 < reinforcementObject.RowBarCounts[i8]; i9++)
                                {
                                    RebarShapeLoad.RebarShape2 bar = barCalculator.CreateBar(loadCases.GetRows()[i8][i9]);
                                    bar.SetType(IRCBarType.irbtBar);
                                    bar.SetSubType(IRCBarSubType.irstBottomLeftBeam);
                                    bar.SetNumber((ushort)FindStoryIndex(geometryParams, loadCases.GetRows()[i8][i9]));
                                    barCages.Add(bar);
                                }
                            }
                        }

                        // Single bars are added as studs with an undefined subtype and a
                        // story-index number; a null SingleBars simply adds none.
                        if (reinforcementObject.SingleBars != null && reinforcementObject.SingleBars.GetLength(0) > 0)
                        {
                            for (int j = 0; j < reinforcementObject.SingleBars.GetLength(0); j++)
                            {
                                RebarShapeLoad.RebarShape2 bar = barCalculator.CreateBar(loadCases.GetSingles()[j]);
                                bar.SetType(IRCBarType.irbtStud);
                                bar.SetSubType(IRCBarSubType.irstUndefined);
                                bar.SetNumber((ushort)FindStoryIndex(geometryParams, loadCases.GetSingles()[j]));
                                barCages.Add(bar);
                            }
                        }

                        if (reinforcementObject.Stirrups.GetLength(0) > 0)
                        {
                            // Stirrup j uses record j and spacing j, so StirrupSpacings must line
                            // up with Stirrups by index.
                            for (int j = 0; j < reinforcementObject.Stirrups.GetLength(0); j++)
                            {
                                RebarShapeLoad.RebarShape2 bar = barCalculator.CreateStirrup(loadCases.GetRecords()[j]);
                                bar.SetType(IRCBarType.irbtStirrup);
                                bar.SetSubType(IRCBarSubType.irstUndefined);
                                barCalculator.UpdateBar(bar, reinforcementObject.StirrupSpacings[j], false);
                                barCagesExt.Add(bar);
                            }
                        }

                        if (reinforcementObject.Links != null && reinforcementObject.Links.GetLength(0) > 0)
                        {
                            for (int j = 0; j < reinforcementObject.Links.GetLength(0); j++)
                            {
                                // Links always get number 1 and take their spacing from
                                // LinkSpacings at the same index.
                                RebarShapeLoad.RebarShape2 bar = barCalculator.CreateStirrup(loadCases.GetExtraRecords()[j]);
                                bar.SetNumber(1);
                                bar.SetType(IRCBarType.irbtLink);
                                bar.SetSubType(IRCBarSubType.irstUndefined);
                                barCalculator.UpdateBar(bar, reinforcementObject.LinkSpacings[j], false);
                                barCagesExt.Add(bar);
                            }
                        }

                        // Distributed stirrups and links carry a list of story indices from their
                        // points rather than a single number, computed in the same transform used
                        // to create them.
                        foreach (RebarShapeLoad.RebarShape2 bar in barCagesExt)
                        {
                            List<short> dims = GetPointStoryIndices(geometryParams, bar, transformDbl);
                            bar.Spans = dims;
                        }

                    }


                    List<RebarShapeLoad.RebarShape2> barCagesAd = new List<RebarShapeLoad.RebarShape2>();
                    List<RebarShapeLoad.RebarShape2> barCagesSt = new List<RebarShapeLoad.RebarShape2>();

                    // Anchorage shapes go into separate lists: nodes become stirrups in
                    // barCagesSt, and loads become curved bars in barCagesAd.
                    if (anchorage.IsEnabled())
                    {

                        if (anchorage.GetNodes().Count > 0)
                        {
                            int nodeIndex = 0;
                            foreach (DetailInfo destBar in anchorage.GetNodes())
                            {
                                RebarShapeLoad.RebarShape2 bar = barCalculator.CreateStirrup(destBar);
                                bar.SetType(IRCBarType.irbtStirrup);
                                bar.SetSubType(IRCBarSubType.irstUndefined);

                                // A distribution is applied only when an element exists at the
                                // same index with a non-zero count; otherwise the stirrup stays
                                // unspaced. A placement Z coordinate below 0.001 uses
                                // ApplySpacing, and larger values use spatial spacing.
                                if (anchorage.GetElements().Count > nodeIndex && anchorage.GetElements()[nodeIndex].GetCount() > 0)
                                {
                                    if (destBar.GetPlacement().Coordinates[2] < 0.001)
                                    {
                                        barCalculator.ApplySpacing(bar, anchorage.GetElements()[nodeIndex].GetDistribution(), false);
                                    }
                                    else
                                    {
                                        barCalculator.ApplySpatialSpacing(destBar.GetPlacement(), bar, anchorage.GetElements()[nodeIndex].GetDistribution());
                                    }
                                }
                                barCagesSt.Add(bar);
                                nodeIndex++;
                            }

                            foreach (RebarShapeLoad.RebarShape2 barCageSt in barCagesSt)
                            {
                                List<short> siDims = GetPointStoryIndices(geometryParams, barCageSt, transformDbl);
                                barCageSt.Spans = siDims;
                            }
                        }

                        if (anchorage.GetLoads().Count > 0)
                        {
                            double[] boundaryBox = REXGeomUtilityBase.GetBoundaryBox(geometryParams.Points);

                            // midHeight is the average of entries 1 and 4 of the outline's
                            // boundary box. A curved bar whose placement entry 4 lies below it is
                            // classed bottom-all; otherwise it is bottom-left.
                            double midHeight = (boundaryBox[1] + boundaryBox[4]) / 2.0;

                            int shapeIndex = 0;
                            foreach (CurvedRebarShape sourceReinforcementBar in anchorage.GetLoads())
                            {
                                RebarShapeLoad.RebarShape2 bar = barCalculator.CreateBar(sourceReinforcementBar);
                                bar.SetType(IRCBarType.irbtBar);
                                bar.SetNumber((ushort)FindStoryIndex(geometryParams, sourceReinforcementBar));
                                if (sourceReinforcementBar.GetPlacement().Points[4] < midHeight)
                                {
                                    bar.SetSubType(IRCBarSubType.irstBottomAllBeam);
                                }
                                else
                                {
                                    bar.SetSubType(IRCBarSubType.irstBottomLeftBeam);
                                }

                                // Curved spacing is applied only when a support with the same
                                // index exists and has a non-zero count.
                                if (anchorage.GetSupports().Count > shapeIndex && anchorage.GetSupports()[shapeIndex].GetCount() > 0)
                                {
                                    barCalculator.ApplyCurvedSpacing(sourceReinforcementBar.GetPlacement(), bar, anchorage.GetSupports()[shapeIndex].GetDistribution());
                                }
                                barCagesAd.Add(bar);
                                shapeIndex++;
                            }
                        }

                    }


                    // The progress total is the sum of positions over every bar in each enabled
                    // list, plus four fixed steps. For example, three bars with 10, 10 and 5
                    // positions give 25 + 4 = 29 steps.
                    int steps = 0;
                    if (loadCases.GetEnabled())
                    {
                        for (int f = 0; f < barCages.Count; f++)
                            steps = steps + barCages[f].AsReadOnlyPositions().Count;

                        for (int g = 0; g < barCagesExt.Count; g++)
                            steps = steps + barCagesExt[g].AsReadOnlyPositions().Count;

                    }

                    if (anchorage.IsEnabled())
                    {
                        for (int h = 0; h < barCagesAd.Count; h++)
                            steps = steps + barCagesAd[h].AsReadOnlyPositions().Count;

                        for (int i = 0; i < barCagesSt.Count; i++)
                            steps = steps + barCagesSt[i].AsReadOnlyPositions().Count;
                    }

                    steps = steps + 4;

                    extension.System.SystemBase.Tools.Prograss.Steps = steps;
                    // For an existing project beam these steps are not taken, and AddBars below
                    // gets a null progress object.
                    if (!hasProjectBeam)
                        extension.System.SystemBase.Tools.Prograss.Step();


                    RCReinforcement rCReinforcement = (RCReinforcement)((IRCBeam)rCBeam).Reinforcement;
                    RCSteel rCSteel = (RCSteel)((IRCBeam)rCBeam).Steel;
                    if (!hasProjectBeam)
                        extension.System.SystemBase.Tools.Prograss.Step();

                    // Anchorage bars are added before the main load-case bars. Each AddBars call
                    // takes one list of bars, one list of distributed shapes and a BarOrigin tag
                    // naming their source.
                    if (anchorage.IsEnabled())
                    {
                        session.AddBars(ref rCReinforcement, ref rCSteel, ref barCagesAd, ref barCagesSt, hasProjectBeam ? null : extension.System.SystemBase.Tools.Prograss, ImportSession.BarOrigin.Additional);
                    }


                    if (loadCases.GetEnabled())
                    {
                        session.AddBars(ref rCReinforcement, ref rCSteel, ref barCages, ref barCagesExt, hasProjectBeam ? null : extension.System.SystemBase.Tools.Prograss, ImportSession.BarOrigin.Main);
                    }

                    // After the bars are added, the design data is locked, its design note is set
                    // to the session's bar database name, and its result collections are
                    // reinitialised. Parameters are then saved to the host under the concrete
                    // beam's unique id.
                    extension.GetBeamData().SetLocked(true);
                    extension.GetBeamData().DesignNote = session.GetBarDatabaseName();
                    extension.GetBeamData().Results.InitializeCollections();

                    IRConcrBeam concreteBeam = (IRConcrBeam)rCBeam;
                    extension.Robot.Parameters.SaveToHost(concreteBeam.UniqueId,
                          REX.Common.REXSystem.DataOperationType.Data);
                    if (ShowProgress)
                        extension.System.SystemBase.Tools.Prograss.Step();
                }
            }
            #endregion
            // Only the local beam reference is dropped; currentBeam itself is left unchanged.
            rCBeam = null;
            return true;
        }
    }
}
