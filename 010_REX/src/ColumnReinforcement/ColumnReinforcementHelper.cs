/*
 * Moves reinforced-column data between a Robot concrete column and REX structures. Reading from
 * the column, section dimensions become a flat list of centred outline vertices, and the steel
 * database becomes lists of bar sizes and hook angles. Writing back, the active column's bars are
 * grouped, converted through a placement transform, and loaded into a reinforcement set with
 * matching zones. All methods are static and share no state, so they can be called in any order,
 * each taking its Robot object and target explicitly.
 */
namespace ColumnReinforcement
{
    using System;
    using System.Collections.Generic;

    /// <summary>
    /// Stateless static helpers; nothing here is cached between calls, so every call reads the
    /// Robot column afresh.
    /// </summary>
    internal class ColumnReinforcementHelper
    {
        #region Helper methods
        /// <summary>
        /// Rectangular and any value not listed both fall to the default and map to Rectangular, so
        /// an unknown section is never rejected here; CROSS maps to ShapeLL.
        /// </summary>
        public static REX.Common.Geometry.REXSectionType ToSectionType(RobotOM.IRConcrColumnSectionType sectionType)
        {
            switch (sectionType)
            {
                case RobotOM.IRConcrColumnSectionType.I_RC_CCST_L: return REX.Common.Geometry.REXSectionType.ShapeL;
                case RobotOM.IRConcrColumnSectionType.I_RC_CCST_T: return REX.Common.Geometry.REXSectionType.ShapeT;
                case RobotOM.IRConcrColumnSectionType.I_RC_CCST_CROSS: return REX.Common.Geometry.REXSectionType.ShapeLL;
                case RobotOM.IRConcrColumnSectionType.I_RC_CCST_POLYGON: return REX.Common.Geometry.REXSectionType.Polygon;
                case RobotOM.IRConcrColumnSectionType.I_RC_CCST_CIRCULAR: return REX.Common.Geometry.REXSectionType.Circular;
                case RobotOM.IRConcrColumnSectionType.I_RC_CCST_BELLA: return REX.Common.Geometry.REXSectionType.Bella;
                case RobotOM.IRConcrColumnSectionType.I_RC_CCST_BELLA_VER: return REX.Common.Geometry.REXSectionType.BellaVertical;
                case RobotOM.IRConcrColumnSectionType.I_RC_CCST_RECTANGULAR:
                default: return REX.Common.Geometry.REXSectionType.Rectangular;
            }
        }
        #endregion

        #region REX -> DB
        /// <summary>
        /// Clears the set, then enables and fills it from the active column's grouped bars, or
        /// disables it when there are none; the result is true on both paths.
        /// </summary>
        public static bool ApplyReinforcement(RobotRebarExport.RobotRebarExporter exporter, ReinforcedColumn.ColumnReinforcementData.ReinforcementSet reinforcement)
        {
            RobotOM.IRConcrColumn doc = (RobotOM.IRConcrColumn)exporter.FindActiveColumn();
            RobotOM.IRConcrSteel settings = doc.Steel;

            RebarGrouping.RebarGroupBuilder longAndTrans = new RebarGrouping.RebarGroupBuilder();
            // A null or empty result from the grouping sends control to the branch that disables
            // the set instead of converting.
            List<RebarShapeLoad.RebarShape2> bars = longAndTrans.BuildGroups((butl.IRCReinforcement)doc.Reinforcement, doc.Reinforcement.Bars);

            // Resetting before the null check means a column with no bars also leaves the set
            // emptied, not holding a previous call's data.
            reinforcement.Reset();

            if ((bars != null) && (bars.Count > 0))
            {
                reinforcement.SetEnabled(true);

                REX.Common.Geometry.TransformDbl placement = new REX.Common.Geometry.TransformDbl();

                // Permuted axes: local X lies along global Y, local Y along global Z and local Z
                // along global X.
                placement.BasisX = new Double[] { 0, 1, 0 };
                placement.BasisY = new Double[] { 0, 0, 1 };
                placement.BasisZ = new Double[] { 1, 0, 0 };

                switch (doc.Geometry.Section)
                {
                    case RobotOM.IRConcrColumnSectionType.I_RC_CCST_CIRCULAR:
                        // Origin sits at half the diameter on both section coordinates, e.g. a 0.4
                        // diameter gives (0, 0.2, 0.2).
                        placement.Origin = new Double[] { 0, 0.5 * doc.Geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_DIAMETER), 0.5 * doc.Geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_DIAMETER) };
                        break;
                    case RobotOM.IRConcrColumnSectionType.I_RC_CCST_T:
                        // The T origin is the same as the rectangular one, but local X and Y are
                        // negated, turning the section half a turn about the unchanged Z axis.
                        placement.Origin = new Double[] { 0, 0.5 * doc.Geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_WIDTH), 0.5 * doc.Geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_DEPTH) };
                        placement.BasisX = new Double[] { 0, -1, 0 };
                        placement.BasisY = new Double[] { 0, 0, -1 };
                        placement.BasisZ = new Double[] { 1, 0, 0 };
                        break;
                    case RobotOM.IRConcrColumnSectionType.I_RC_CCST_RECTANGULAR:
                    case RobotOM.IRConcrColumnSectionType.I_RC_CCST_L:
                    case RobotOM.IRConcrColumnSectionType.I_RC_CCST_CROSS:
                    case RobotOM.IRConcrColumnSectionType.I_RC_CCST_POLYGON:
                    default:
                        // Half width and half depth, e.g. 0.3 by 0.5 gives (0, 0.15, 0.25); Bella
                        // sections also land here.
                        placement.Origin = new Double[] { 0, 0.5 * doc.Geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_WIDTH), 0.5 * doc.Geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_DEPTH) };
                        break;
                }

                REX.Common.Robot.RobotReinfSettings reinfSettings = new REX.Common.Robot.RobotReinfSettings();
                // The selected long and transverse steel names go to the converter with the shape
                // code and placement.
                reinfSettings.LongSteelName = settings.get_SelectedName(RobotOM.IRConcrSteelType.I_RC_CST_LONG);
                reinfSettings.TranSteelName = settings.get_SelectedName(RobotOM.IRConcrSteelType.I_RC_CST_TRAN);

                RebarConversion.RebarConverter tmpParams = new RebarConversion.RebarConverter(exporter.GetShapeCode(), reinfSettings, placement);

                List<RebarGeometry.PointPattern> uuid;
                List<GeometryModel.GeometryState> eccentricity;
                List<List<Primitives.ProfilePoint>> origEndsAndSlaves;
                List<RebarBars.RebarBar> slave;
                List<Stirrups.StirrupShape> eccentricitySlave;

                // From its out lists, slave supplies bars, eccentricitySlave stirrups,
                // origEndsAndSlaves one point list per zone, uuid shape data per bar and
                // eccentricity a geometry state per stirrup.
                tmpParams.ConvertBarList(ref bars, out uuid, out eccentricity, out origEndsAndSlaves, out slave, out eccentricitySlave);

                foreach (RebarBars.RebarBar rexBar in slave)
                {
                    reinforcement.Bars().Add(rexBar);
                    // An empty zone is added with each bar so BarZones stays index-aligned with
                    // Bars.
                    reinforcement.BarZones().Add(new App.Zoning.ZoneLayout());
                }

                foreach (Stirrups.StirrupShape rexEccentricitySlave in eccentricitySlave)
                {
                    reinforcement.Stirrups().Add(rexEccentricitySlave);
                }

                foreach (List<Primitives.ProfilePoint> tmp in origEndsAndSlaves)
                {
                    App.Zoning.ZoneLayout tmpParam = new App.Zoning.ZoneLayout(tmp.ToArray());

                    reinforcement.Zones().Add(tmpParam);
                }

                // Shape data is applied by index only when the two counts agree; on a mismatch
                // every bar is left without it and nothing is reported.
                if (reinforcement.Bars().Count == uuid.Count)
                {
                    for (int counter = 0; counter < uuid.Count; counter++)
                    {
                        RebarGeometry.PointPattern uu = uuid[counter];

                        reinforcement.Bars()[counter].SetShapeData(uu);
                    }
                }

                if (reinforcement.Stirrups().Count == eccentricity.Count)
                {
                    for (int counter = 0; counter < eccentricity.Count; counter++)
                    {
                        GeometryModel.GeometryState eccentricityData = eccentricity[counter];
                        // Every stirrup's ControlPolygon is overwritten with (0, 0, 1) before its
                        // state is applied.
                        eccentricityData.ControlPolygon = new double[3] { 0, 0, 1 };

                        reinforcement.Stirrups()[counter].SetGeometryState(eccentricityData);
                    }
                }
            }
            else
            {
                reinforcement.SetEnabled(false);
            }

            return true;
        }
        #endregion

        #region DB -> REX
        /// <summary>
        /// Writes section type, dimensions and an outline as x, y, z triples centred on the origin,
        /// then the height values for all sections.
        /// </summary>
        public static void FillGeometry(RobotOM.IRConcrColumnGeometry geometry, REX.DReinfColumn.DataGeometry data)
        {
            // Section type
            data.SectType = (int)ToSectionType(geometry.Section);

            // Section definition
            switch (geometry.Section)
            {
                case RobotOM.IRConcrColumnSectionType.I_RC_CCST_RECTANGULAR:
                default:
                    data.B = geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_WIDTH);
                    data.H = geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_DEPTH);
                    data.B_fixed = geometry.get_DimIsFixed(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_WIDTH);
                    data.H_fixed = geometry.get_DimIsFixed(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_DEPTH);

                    // Four corners clockwise from top-left, e.g. B 0.4 and H 0.6 give (-0.2, 0.3),
                    // (0.2, 0.3), (0.2, -0.3), (-0.2, -0.3); unknown types also take this outline.
                    data.Section = new Double[12] {
                            -0.5 * data.B, +0.5 * data.H, 0,
                            +0.5 * data.B, +0.5 * data.H, 0,
                            +0.5 * data.B, -0.5 * data.H, 0,
                            -0.5 * data.B, -0.5 * data.H, 0
                        };

                    break;

                case RobotOM.IRConcrColumnSectionType.I_RC_CCST_CIRCULAR:
                    data.Rad = 0.5 * geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_DIAMETER);

                    // Always 36 segments
                    data.Section = new Double[3 * 36];

                    // 36 vertices at 10-degree steps, starting at (Rad, 0) and running
                    // counter-clockwise.
                    for (int i = 0; i < 36; i++)
                    {
                        data.Section[i * 3 + 0] = data.Rad * Math.Cos(i * 2 * Math.PI / 36);
                        data.Section[i * 3 + 1] = data.Rad * Math.Sin(i * 2 * Math.PI / 36);
                        data.Section[i * 3 + 2] = 0;
                    }

                    break;

                case RobotOM.IRConcrColumnSectionType.I_RC_CCST_L:
                    data.B = geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_WIDTH);
                    data.H = geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_DEPTH);
                    data.h1 = geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_HEIGHT_1);
                    data.l1 = geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_LENGTH_1);

                    // Six vertices: the rectangle with an l1 by h1 notch cut from its top-right
                    // corner, e.g. B = H = 0.5 and l1 = h1 = 0.2 put the inner corner at (0.05,
                    // 0.05).
                    data.Section = new Double[18] {
                            -0.5 * data.B, -0.5 * data.H, 0, // [0]
                            -0.5 * data.B, +0.5 * data.H, 0,
                            +0.5 * data.B - data.l1, +0.5 * data.H, 0,
                            +0.5 * data.B - data.l1, +0.5 * data.H - data.h1, 0,
                            +0.5 * data.B, +0.5 * data.H - data.h1, 0,
                            +0.5 * data.B, -0.5 * data.H, 0
                        };

                    break;

                case RobotOM.IRConcrColumnSectionType.I_RC_CCST_T:
                    data.B = geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_WIDTH);
                    data.H = geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_DEPTH);
                    data.h1 = geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_HEIGHT_1);
                    data.l1 = geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_LENGTH_1);
                    data.l2 = geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_LENGTH_2);
                    data.h2 = geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_HEIGHT_2);

                    // Eight vertices: a full-width top flange from y = h1 - H/2 up to H/2 over a
                    // web from x = -B/2 + l2 to B/2 - l1; e.g. B 0.6, H 0.5, h1 0.3, l1 = l2 = 0.2
                    // give a web from -0.1 to 0.1 and a flange from y 0.05 to 0.25. h2 is read but
                    // not used in the outline.
                    data.Section = new Double[24] {
                            -0.5 * data.B, data.h1 - 0.5 * data.H, 0, // [0]
                            -0.5 * data.B, 0.5 * data.H, 0, // [1]
                            0.5 * data.B, 0.5 * data.H, 0, // [2]
                            0.5 * data.B, data.h1 - 0.5 * data.H, 0, // [3]
                            0.5 * data.B - data.l1, data.h1 - 0.5 * data.H, 0, // [4]
                            0.5 * data.B - data.l1, -0.5 * data.H, 0, // [5]
                            -0.5 * data.B + data.l2, -0.5 * data.H, 0, // [6]
                            -0.5 * data.B + data.l2, data.h1 - 0.5 * data.H, 0 // [7]
                        };

                    break;

                // Only dimensions are stored for a cross; no outline is written to Section.
                case RobotOM.IRConcrColumnSectionType.I_RC_CCST_CROSS:
                    data.B = geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_WIDTH);
                    data.H = geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_DEPTH);
                    data.h1 = geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_HEIGHT_1);
                    data.l1 = geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_LENGTH_1);
                    data.l2 = geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_LENGTH_2);
                    data.h2 = geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_HEIGHT_2);
                    break;

                case RobotOM.IRConcrColumnSectionType.I_RC_CCST_POLYGON:
                    data.Rad = 0.5 * geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_DIAMETER);
                    // The polygon's vertex count is read as a double and truncated into BarCount.
                    data.BarCount = (Int32)geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_N_POLYGON);
                    break;

                case RobotOM.IRConcrColumnSectionType.I_RC_CCST_BELLA:
                    // Only the radius is stored; no outline is written.
                    data.Rad = 0.5 * geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_DIAMETER);
                    break;

                case RobotOM.IRConcrColumnSectionType.I_RC_CCST_BELLA_VER:
                    data.Rad = 0.5 * geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_DIAMETER);
                    break;
            }

            // Height geometry
            data.H_slab = geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_HEIGHTSST);
            // Height is HEIGHTSST plus HEIGHT1 and H_beam is Height minus HEIGHT, e.g. 0.2 + 3.0 =
            // 3.2 and 3.2 - 3.0 = 0.2.
            data.Height = data.H_slab + geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_HEIGHT1);
            data.H_beam = data.Height - geometry.get_Dim(RobotOM.IRConcrColumnDimensionType.I_RC_CCDT_HEIGHT);
        }
        #endregion

        #region Document data
        /// <summary>
        /// Builds bar-size and hook lists from the column's steel database, then replaces the
        /// caller's lists through ref with an extended copy carrying the column's identity.
        /// </summary>
        public static void BuildReinforcementData(RobotOM.IRConcrColumn column, ref ReinforcedColumn.ColumnReinforcementData.ElementLists lists, REX.Common.REXUnits units)
        {
            // Document barsize names

            RebarBendCalc.BendDiameterCalculator barAccess = new RebarBendCalc.BendDiameterCalculator();
            // The bar database is loaded from the path stored on the column's steel settings, and
            // its SteelDb is used through the norm access interface.
            barAccess.LoadSteel(column.Steel.BarsDatabasePath);
            ROBarNormDbLib.IBarNormDbAccess barNorm = (ROBarNormDbLib.IBarNormDbAccess)barAccess.SteelDb;

            // Get all unique names
            List<string> uniqueNames = new List<string>();
            // The flag selects the diameter scale below: millimetres to metres (0.001) or inches
            // to metres (0.0254).
            Boolean metric = (barNorm.IsMetric() != 0);

            Int32 steelNumber = barNorm.SteelSize();
            // First pass gathers each bar name once, in first-seen order across all steel grades;
            // Contains is a linear scan.
            for (int i = 0; i < steelNumber; i++)
            {
                Int32 barSize = barNorm.Steel_DiamSize(i);

                for (int j = 0; j < barSize; j++)
                {
                    String barName = barNorm.GetSteelDiam_Name(i, j);

                    if (uniqueNames.Contains(barName) == false)
                    {
                        uniqueNames.Add(barName);
                    }
                }
            }

            foreach (String name in uniqueNames)
            {
                // Second pass: one BarSet per name, with an entry for each grade offering it;
                // Diameter is set again on each match, so the last match wins, e.g. 20 mm becomes
                // 0.020.
                RebarModel.BarSet bar = new RebarModel.BarSet(name, 0);

                for (int i = 0; i < steelNumber; i++)
                {
                    Int32 barSize = barNorm.Steel_DiamSize(i);

                    for (int j = 0; j < barSize; j++)
                    {
                        String barName = barNorm.GetSteelDiam_Name(i, j);

                        if (barName == name)
                        {
                            bar.Diameter(barNorm.GetSteelDiam(i, j) * (metric ? 0.001 : 0.0254));

                            Materials.MaterialRecord type = new Materials.MaterialRecord();
                            type.SetName(barNorm.GetSteel(i));

                            GroupedUnitModel.RebarBend steel = new GroupedUnitModel.RebarBend(0, 0, 0, type);
                            bar.AddBar(steel);
                        }
                    }
                }

                // A set is added only if some grade matched its name.
                if (bar.Count() > 0)
                {
                    lists.AddSection(bar);
                }
            }

            // Document rebar angles (hooks)
            lists.AddPoint(new PlainUnitModel.RebarHook(REX.DReinfColumn.Resources.Strings.Texts.ComboNull(), 0, 0));

            // Angles are truncated to whole degrees, those of zero or less are skipped, and the
            // rest follow the null choice added above, labelled in display units but stored in
            // radians.
            Int32 hookAngleSize = barNorm.HookAngleSize();
            for (int i = 0; i < hookAngleSize; i++)
            {
                Int32 hookAngle = (Int32)barNorm.GetHookAngle(i);

                if (hookAngle > 0)
                {
                    String s;
                    s = units.DisplayTextFromBase(BarAngles.MathConstants.ToRadians(hookAngle), REX.Common.REXUnits.EnumUnits.Dimensions_Angle, true);
                    lists.AddPoint(new PlainUnitModel.RebarHook(s, BarAngles.MathConstants.ToRadians(hookAngle), 0));
                }
            }

            {
                // Copying into an ExtendedSection keeps the lists just built and adds the column
                // name, section name and element count.
                ReinforcedColumn.ColumnReinforcementData.ExtendedSection tmp = new ReinforcedColumn.ColumnReinforcementData.ExtendedSection();

                tmp.CopyFrom(lists);
                tmp.ColumnName = column.Name;
                tmp.SectionName = column.Geometry.SectionName;
                tmp.Number = column.NumberOfElements;
                lists = tmp;
            }
        }
        #endregion

        #region Object data
        /// <summary>
        /// Copies the column's name and element count into the identity data and marks the data as
        /// extended.
        /// </summary>
        public static void CopyColumnInfo(RobotOM.IRConcrColumn column, ReinforcedColumn.ColumnReinforcementData data)
        {
            data.IdentData.Name = column.Name;
            data.IdentData.Count = column.NumberOfElements;

            data.SetExtended(true);
        }
        #endregion
    }
}
