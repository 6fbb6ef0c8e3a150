/*
 * Fills a section-data record and the shared bar tables used to export a reinforced column or
 * beam, reading every value from the column's extension data. SetBaseParameters copies geometry,
 * material and a reordered contour into the record, and each Build method copies spacing, cover or
 * layout values and then registers the bar that group uses. Registration goes through
 * FindOrAddBarEntry or FindOrAddBar, which look the bar up in dv and rinf, append a new entry to
 * both when none matches, and return the entry index that the caller stores in the record. The two
 * list-processing methods do the same for every item of the pattern and state lists. Because dv
 * and rinf are passed by ref through all these calls, one pair must be shared across an export so
 * that the returned indices keep pointing at the right entries.
 */
namespace RebarExport
{
    using System.Collections.Generic;
    using REX.Common.Geometry;
    using REX.Common.Revit.Geometry;

    /// <summary>Работа с классом строительных конструкций</summary>
    internal partial class ColumnRebarExtension : REX.Common.REXExtensionObject, App.Dialogs.IDialogHandler
    {
        /// <summary>Задать основные параметры</summary>
        /// <param name="tPar">Возращаемые основные параметры армирования</param>
        /// <param name="column">Строительная конструкция</param>
        private void SetBaseParameters(ref Sections.SectionData tPar, ColumnReinforcement.Calculation.ColumnReinforcementExtension column)
        {
            // Receives the bounding-box midpoint in x and y and the box's z. The same array is
            // later stored in ThermalExpansion and then changed, so the stored value is affected
            // too.
            double[] center = new double[3];

            // Each Build method reads the extension data again through GetExtensionData, in the
            // same way as here.
            ReinforcedColumn.ColumnReinforcementData str = column.GetExtensionData();

            // Fallback cover built from EdgeDistance, with a name generated from that distance. It
            // is used only when the layout has no explicit cover.
            CoverModel.CoverDistance defMat = new CoverModel.CoverDistance(this.BuildCoverName(str.BarLayout.EdgeDistance), str.BarLayout.EdgeDistance);

            if (str.BarLayout.Cover != null)
            {
                // An explicit cover with an empty name gets one generated from its own distance,
                // so the cover handed to ProcessAll always carries a name.
                if (str.BarLayout.Cover.GetValue() == string.Empty)
                {
                    str.BarLayout.Cover.SetValue(this.BuildCoverName(str.BarLayout.Cover.Distance));
                }

                defMat = str.BarLayout.Cover;
            }

            // The chosen cover is passed for all three cover arguments, and the last two arguments
            // are null.
            this.ColumnModel.ProcessAll(defMat, defMat, defMat, null, null);

            tPar.SectionType = (REXSectionType)str.Geometry.SectType;
            var section = str.Geometry.Section;

            // The arithmetic below treats box[0..2] as one corner of the box and box[3], box[4] as
            // the opposite x and y.
            var box = REX.Common.Geometry.REXGeomUtilityBase.GetBoundaryBox(section);

            // Midpoint of the box in x and in y. For example, box[0] = 0 and box[3] = 400 give x =
            // 0 + 400 / 2 = 200.
            center[0] = box[0] + ((box[3] - box[0]) / 2);
            center[1] = box[1] + ((box[4] - box[1]) / 2);
            center[2] = box[2];

            // The as-cast gives null when TopBarSet is not an ExtendedSection. In that case the
            // six material fields of tPar keep whatever values they already held.
            var extended = (object)str.TopBarSet as ReinforcedColumn.ColumnReinforcementData.ExtendedSection;

            if (extended != null)
            {
                tPar.Density = extended.Density;
                tPar.PoissonRatio = extended.PoissonRatio;
                tPar.Grade = extended.Grade;
                tPar.YieldStrength = extended.YieldStrength;
                tPar.UltimateStrength = extended.UltimateStrength;
                tPar.Standard = extended.Standard;
            }

            // Stores the contour reordered so that it begins at the box corner chosen in
            // RotateContourToStart.
            tPar.StrainValues = this.RotateContourToStart(section, box);

            // Stores a reference to the center array, not a copy of it.
            tPar.ThermalExpansion = center;

            // Because center is the same array already held in ThermalExpansion, this replaces the
            // stored z with the z of the first contour point.
            center[2] = section[2];

            // The following assignments copy raw geometry values into the record fields exactly as
            // they appear.
            tPar.ShearModulus = str.Geometry.Height;

            tPar.ElasticModulus = str.Geometry.Rad;
            tPar.Thickness = str.Geometry.H_beam;
            tPar.Area = str.Geometry.H_slab;

            // Установить ориентацию параметрического сечения
            tPar.IsValid = REX.Common.Geometry.REXGeomUtilityBase.OrientSection(section);

            // Only section types 4 and 3 fill StressPoints. For any other type, the field keeps
            // its previous value.
            switch (str.Geometry.SectType)
            {
                case 4:   // Тавровое сечение с плитой сверху.

                    // Eight values. With H = 600, h1 = 150, B = 400, l1 = 100 and l2 = 120, the
                    // array becomes 450, 120, 150, 180, 150, 100, 450, 400.
                    tPar.StressPoints = new double[8];
                    tPar.StressPoints[0] = str.Geometry.H - str.Geometry.h1;
                    tPar.StressPoints[1] = str.Geometry.l2;
                    tPar.StressPoints[2] = str.Geometry.h1;
                    tPar.StressPoints[3] = str.Geometry.B - str.Geometry.l1 - str.Geometry.l2;
                    tPar.StressPoints[4] = str.Geometry.h1;
                    tPar.StressPoints[5] = str.Geometry.l1;
                    tPar.StressPoints[6] = str.Geometry.H - str.Geometry.h1;
                    tPar.StressPoints[7] = str.Geometry.B;

                    break;
                case 3:   // Тавровое сечение с плитой снизу.

                    // Six values. With H = 600, h1 = 150, B = 400 and l1 = 100, the array becomes
                    // 600, 300, 150, 100, 450, 400.
                    tPar.StressPoints = new double[6];
                    tPar.StressPoints[0] = str.Geometry.H;
                    tPar.StressPoints[1] = str.Geometry.B - str.Geometry.l1;
                    tPar.StressPoints[2] = str.Geometry.h1;
                    tPar.StressPoints[3] = str.Geometry.l1;
                    tPar.StressPoints[4] = str.Geometry.H - str.Geometry.h1;
                    tPar.StressPoints[5] = str.Geometry.B;

                    break;
            }
        }

        /// <summary>Определить положение точки вставки</summary>
        /// <param name="pnSet">Исходное сечение строительной конструкции</param>
        /// <param name="box">Габариты строительной конструкции</param>
        /// <returns>Преобразованное сечение строительной конструкции</returns>
        private double[] RotateContourToStart(double[] pnSet, double[] box)
        {
            // iStart stays 0 when no point matches, and the output is then a plain copy in the
            // original order. newi starts at -1 because every write pre-increments it.
            int iStart = 0, newi = -1;
            // Same length as the input. Every value is copied exactly once, either in the tail
            // pass or in the head pass.
            double[] newSect = new double[pnSet.Length];

            // Target corner: minimum x, box[4] as y, and minimum z.
            double[] start = new double[3] { box[0], box[4], box[2] };

            // pnSet is read as flat x, y, z triples. Each pass consumes three values, so the
            // length must be a multiple of three or the inner reads run past the end.
            for (int i = 0; i < pnSet.Length; i++)
            {
                // The two pre-increments advance i to the z of this point. The loop's own i++ then
                // moves to the next point's x.
                double[] p = new double[3] { pnSet[i], pnSet[++i], pnSet[++i] };

                if (REX.Common.Geometry.REXGeomUtilityBase.CheckTheSamePoint(p, start))
                {
                    // At this point i indexes the z value, so i - 2 is the x index of the first
                    // matching point.
                    iStart = i - 2;
                    break;
                }
            }

            // Copies from the matching point to the end, then wraps around. For points P0, P1, P2,
            // P3 with the match at P2 (iStart = 6), the result is P2, P3, P0, P1.
            for (int i = iStart; i < pnSet.Length; i++)
            {
                newSect[++newi] = pnSet[i];
                newSect[++newi] = pnSet[++i];
                newSect[++newi] = pnSet[++i];
            }

            // Copies the points before the match, which completes the rotation.
            for (int i = 0; i < iStart; i++)
            {
                newSect[++newi] = pnSet[i];
                newSect[++newi] = pnSet[++i];
                newSect[++newi] = pnSet[++i];
            }

            return newSect;
        }

        /// <summary>Задать пользовательские параметры</summary>
        /// <param name="tPar">Возращаемые основные параметры армирования</param>
        /// <param name="dv">Возращаемые параметры продольных стержней</param>
        /// <param name="rinf">Возращаемые параметры армирования</param>
        /// <param name="column">Строительная конструкция</param>
        private void BuildStirrups(ref Sections.SectionData tPar, ref RebarData.BarLayout dv, ref Rcad.Common.RCAD_DB_Bar[] rinf, ColumnReinforcement.Calculation.ColumnReinforcementExtension column)
        {
            ReinforcedColumn.ColumnReinforcementData oef = column.GetExtensionData();

            ReinforcedColumn.ColumnReinforcementData.ColumnBarParams cs = oef.SectionParams;

            Autodesk.Revit.DB.Structure.RebarBarType barType = null;

            Autodesk.Revit.DB.Structure.RebarHookType startHook = null;
            Autodesk.Revit.DB.Structure.RebarHookType endHook = null;
            Autodesk.Revit.DB.Structure.RebarStyle rebEnd = Autodesk.Revit.DB.Structure.RebarStyle.Standard;

            // Catalog lookups happen only for non-extended data. Otherwise the bar type and both
            // hooks stay null, and the style stays Standard.
            if (oef.IsExtended() == false)
            {
                barType = this.BarCatalog.FindBarType(cs.TopDiameter);
                startHook = this.BarCatalog.FindHookType(cs.StirrupPreset, Autodesk.Revit.DB.Structure.RebarStyle.Standard);
                endHook = this.BarCatalog.FindHookType(cs.TopBarPreset, Autodesk.Revit.DB.Structure.RebarStyle.Standard);
                // The style is taken from the end hook, or from the start hook when no end hook
                // was found.
                rebEnd = this.BarCatalog.GetHookStyle(endHook);

                if (endHook == null)
                {
                    rebEnd = this.BarCatalog.GetHookStyle(startHook);
                }
            }

            Materials.MaterialRecord nd = cs.TopBarSelected.GetMaterial();
            if (tPar.SectionType != REXSectionType.REXST_Circle)
            {
                // Four entries for non-circular sections, in the order side, top, side, top.
                int[] mas = new int[4];
                mas[0] = (int)cs.CoverSide;
                mas[1] = (int)cs.CoverTop;

                // Values of 2 or less are raised to 2. For example, CoverSide = 0 gives 2, while 3
                // stays 3.
                if (mas[0] <= 2)
                {
                    mas[0] = 2;
                }

                if (mas[1] <= 2)
                {
                    mas[1] = 2;
                }

                mas[2] = mas[0];
                mas[3] = mas[1];
                tPar.LayerIndices = mas;
            }
            else
            {
                // A circular section gets a single entry from CoverBottom, with no minimum
                // applied.
                int[] mas = new int[1];
                mas[0] = (int)cs.CoverBottom;
                tPar.LayerIndices = mas;
            }

            // The hook found from TopBarPreset is passed as the entry's start hook, and the
            // StirrupPreset one as its end hook. The returned table index becomes RowCount.
            tPar.RowCount = this.FindOrAddBarEntry(ref dv, ref rinf, nd.GetName(), rebEnd, barType, endHook, startHook);
        }

        /// <summary>Задать пользовательские параметры</summary>
        /// <param name="tPar">Возращаемые основные параметры армирования</param>
        /// <param name="dv">Возращаемые параметры продольных стержней</param>
        /// <param name="rinf">Возращаемые параметры армирования</param>
        /// <param name="column">Строительная конструкция</param>
        private void BuildColumnBars(ref Sections.SectionData tPar, ref RebarData.BarLayout dv, ref Rcad.Common.RCAD_DB_Bar[] rinf, ColumnReinforcement.Calculation.ColumnReinforcementExtension column)
        {
            ReinforcedColumn.ColumnReinforcementData oef = column.GetExtensionData();

            ReinforcedColumn.ColumnReinforcementData.ColumnBarParams csgeom = oef.SectionParams;

            RebarModel.BarSet dh = null;

            GroupedUnitModel.RebarBend nd = null;
            PlainUnitModel.RebarHook ncf = null;
            PlainUnitModel.RebarHook ncc = null;

            dh = csgeom.TopDiameter;
            nd = csgeom.TopBarSelected;
            ncc = csgeom.StirrupPreset;
            ncf = csgeom.TopBarPreset;

            // Builds the same layer-index array as BuildStirrups, with the same minimum of 2 for
            // rectangular shapes.
            if (tPar.SectionType != REXSectionType.REXST_Circle)
            {
                int[] mas = new int[4];
                mas[0] = (int)csgeom.CoverSide;
                mas[1] = (int)csgeom.CoverTop;
                if (mas[0] <= 2)
                {
                    mas[0] = 2;
                }

                if (mas[1] <= 2)
                {
                    mas[1] = 2;
                }

                mas[2] = mas[0];
                mas[3] = mas[1];

                tPar.LayerIndices = mas;
            }
            else
            {
                int[] mas = new int[1];
                mas[0] = (int)csgeom.CoverBottom;
                tPar.LayerIndices = mas;
            }

            // Registers the bar through FindOrAddBar with the model objects themselves rather than
            // catalog types. The false flag distinguishes this call from the layout-bar calls,
            // which pass true.
            tPar.RowCount = this.FindOrAddBar(ref dv, ref rinf, false, dh, nd, ncf, ncc);
        }

        /// <summary>Задать пользовательские параметры</summary>
        /// <param name="tPar">Возращаемые основные параметры армирования</param>
        /// <param name="dv">Возращаемые параметры продольных стержней</param>
        /// <param name="rinf">Возращаемые параметры армирования</param>
        /// <param name="column">Строительная конструкция</param>
        private void BuildBeamBars(ref Sections.SectionData tPar, ref RebarData.BarLayout dv, ref Rcad.Common.RCAD_DB_Bar[] rinf, ColumnReinforcement.Calculation.ColumnReinforcementExtension column)
        {
            ReinforcedColumn.ColumnReinforcementData oef = column.GetExtensionData();

            ReinforcedColumn.ColumnReinforcementData.ColumnBarParams csgeom = oef.SectionParams;

            // Copies the shape and the three spacing values of the section parameters.
            tPar.Shape = (App.Roles.RoleKind)csgeom.BarShape;
            tPar.Spacing = csgeom.SpacingStart;

            tPar.Width = csgeom.SpacingEnd;
            tPar.Height = csgeom.SpacingMiddle;

            // These two shapes scale the cover by the top bar diameter; every other shape uses the
            // bottom bar diameter.
            if (tPar.Shape == App.Roles.RoleKind.Familly || tPar.Shape == App.Roles.RoleKind.Language)
            {
                // Cover depth is the CoverEnd factor times a diameter. For example, 2 × 16 gives
                // 32.
                tPar.CoverDepth = csgeom.CoverEnd * csgeom.TopDiameter.Diameter();
            }
            else
            {
                tPar.CoverDepth = csgeom.CoverEnd * csgeom.BottomDiameter.Diameter();
            }

            // The bottom bar set, with the mount and tie presets as hooks, gives the entry index
            // stored in ColumnCount.
            tPar.ColumnCount = this.FindOrAddBar(ref dv, ref rinf, false, csgeom.BottomDiameter, csgeom.BottomBarSelected, csgeom.MountPreset, csgeom.TiePreset);
        }

        /// <summary>Задать пользовательские параметры</summary>
        /// <param name="tPar">Возращаемые основные параметры армирования</param>
        /// <param name="dv">Возращаемые параметры продольных стержней</param>
        /// <param name="rinf">Возращаемые параметры армирования</param>
        /// <param name="column">Строительная конструкция</param>
        private void BuildSpanBars(ref Sections.SectionData tPar, ref RebarData.BarLayout dv, ref Rcad.Common.RCAD_DB_Bar[] rinf, ColumnReinforcement.Calculation.ColumnReinforcementExtension column)
        {
            ReinforcedColumn.ColumnReinforcementData oef = column.GetExtensionData();

            ReinforcedColumn.ColumnReinforcementData.BarLayoutParams csgeom = oef.BarLayout;

            // The layout type, cast to StepKind, picks the index strategy further down.
            tPar.Orientation = (App.Steps.StepKind)csgeom.LayoutType;

            tPar.Inertia = csgeom.EdgeDistance;
            tPar.InertiaY = csgeom.EdgeDistance;
            // Reads the same EdgeDistance again through a fresh GetExtensionData call.
            tPar.TorsionConstant = column.GetExtensionData().BarLayout.EdgeDistance;
            tPar.ShearArea = csgeom.TieOffset;

            // Тип площади сжатия
            tPar.Geometry = (App.SortOrders.SortOrder)csgeom.SurfaceType;

            // Тип контура бетонирования
            tPar.OffsetX = csgeom.RegularSpacing;

            tPar.OffsetY = csgeom.DenseSpacing;

            tPar.OffsetZ = csgeom.DenseZoneLength;

            tPar.IsHollow = column.GetExtensionData().BarLayout.UseBeamDepth;
            tPar.IsLocked = column.GetExtensionData().BarLayout.SecondaryOption;

            int[] indices = null;

            // Every index strategy works on the contour of the first section of this cut kind.
            ParamSection psect = this.ColumnModel.GetFirstSection((REXSectionTypeCut)1);
            // Forward and Backward both use the neighbour indices. Only Sorted and the fallback
            // differ.
            if (tPar.Orientation == App.Steps.StepKind.Forward)
            {
                indices = this.ColumnModel.ComputeNeighbourIndices(psect.rvtContour);
            }
            else if (tPar.Orientation == App.Steps.StepKind.Backward)
            {
                indices = this.ColumnModel.ComputeNeighbourIndices(psect.rvtContour);
            }
            else if (tPar.Orientation == App.Steps.StepKind.Sorted)
            {
                indices = this.ColumnModel.ComputeSortedIndices(psect.rvtContour);
                // For Sorted, the first two indices are swapped here. The swap after the increment
                // reverses this, so Sorted keeps its original order while the other strategies end
                // up swapped.
                int temp = indices[0];
                indices[0] = indices[1];
                indices[1] = temp;
            }
            else
            {
                indices = this.ColumnModel.ComputeAngleIndices(psect.rvtContour);
            }

            // Adds one to each of the first two indices, which requires at least two entries. For
            // example, Sorted [2, 5] becomes [5, 2], then [6, 3], then [3, 6], while a neighbour
            // result [2, 5] ends as [6, 3].
            indices[0]++;
            indices[1]++;

            int changetemp = indices[0];
            indices[0] = indices[1];
            indices[1] = changetemp;

            tPar.Indices = indices;
            // The main bar set and its two hooks are registered with the true flag, and the
            // returned index is stored in Priority.
            tPar.Priority = this.FindOrAddBar(ref dv, ref rinf, true, csgeom.MainBarSet, csgeom.MainBar, csgeom.GetFirstHook(), csgeom.GetSecondHook());
        }

        /// <summary>Рассчитать и показать данные</summary>
        /// <param name="bd">Dиаметры продольных стержней армирования</param>
        /// <param name="rn">Параметры армирования</param>
        /// <param name="cp">Слои арматуры</param>
        /// <param name="dv">Возращаемые параметры продольных стержней</param>
        /// <param name="rinf">Возращаемые параметры армирования</param>
        private void ProcessBarLists(ref List<RebarGeometry.PointPattern> bd, ref List<GeometryModel.GeometryState> rn, ref List<SteelData.SteelMaterial> cp, ref RebarData.BarLayout dv, ref Rcad.Common.RCAD_DB_Bar[] rinf)
        {
            var bdout = new List<RebarGeometry.PointPattern>();

            var rnout = new List<GeometryModel.GeometryState>();

            RebarModel.BarSet nc = null;
            GroupedUnitModel.RebarBend np = null;
            PlainUnitModel.RebarHook nf = null;
            PlainUnitModel.RebarHook t0F = null;

            // Each pattern is copied to a local, has its Variant set, and is collected in bdout.
            // The input list is refilled afterwards, so its count and order stay the same.
            foreach (var item in bd)
            {
                var bt = item;

                // The shape name is resolved from the item's Radius and Label. The matching bend
                // comes back through np.
                nc = this.FindShapeByName(this.FindShapeNameByLength(bt.Radius, bt.Label), bt.Label, out np);

                // Hooks are looked up from the start and end index values of the item.
                nf = this.FindHookByAngle(bt.StartIndex);
                t0F = this.FindHookByAngle(bt.EndIndex);

                // Pattern items are registered with the false flag, and state items below with
                // true.
                bt.Variant = this.FindOrAddBar(ref dv, ref rinf, false, nc, np, nf, t0F);

                bdout.Add(bt);
            }

            // Same procedure for the state items, which use OriginX as the length and store the
            // result in Kind.
            foreach (var item in rn)
            {
                var rt = item;

                nc = this.FindShapeByName(this.FindShapeNameByLength(rt.OriginX, rt.Label), rt.Label, out np);

                nf = this.FindHookByAngle(rt.StartIndex);
                t0F = this.FindHookByAngle(rt.EndIndex);

                rt.Kind = this.FindOrAddBar(ref dv, ref rinf, true, nc, np, nf, t0F);

                rnout.Add(rt);
            }

            // Both lists are emptied and refilled from the collected items, so callers holding
            // these list references see the updated entries.
            rn.Clear();
            bd.Clear();

            foreach (var item in bdout)
            {
                bd.Add(item);
            }

            foreach (var item in rnout)
            {
                rn.Add(item);
            }
        }

        /// <summary>Задать основные параметры и рассчитать ее</summary>
        /// <param name="tPar">Возращаемые основные параметры армирования</param>
        /// <param name="dv">Возращаемые параметры продольных стержней</param>
        /// <param name="rinf">Возращаемые параметры армирования</param>
        /// <param name="column">Строительная конструкция</param>
        private void BuildHookedBars(ref Sections.SectionData tPar, ref RebarData.BarLayout dv, ref Rcad.Common.RCAD_DB_Bar[] rinf, ColumnReinforcement.Calculation.ColumnReinforcementExtension column)
        {
            ReinforcedColumn.ColumnReinforcementData oef = column.GetExtensionData();

            ReinforcedColumn.ColumnReinforcementData.ColumnBarParams cs = oef.SectionParams;

            Autodesk.Revit.DB.Structure.RebarBarType mainBarType = this.BarCatalog.FindBarType(cs.BottomDiameter);
            Autodesk.Revit.DB.Structure.RebarBarType barType = this.BarCatalog.FindBarType(cs.TopDiameter);

            Autodesk.Revit.DB.Structure.RebarHookType startHook = this.BarCatalog.FindHookType(cs.TiePreset, Autodesk.Revit.DB.Structure.RebarStyle.Standard);
            Autodesk.Revit.DB.Structure.RebarHookType endHook = this.BarCatalog.FindHookType(cs.MountPreset, Autodesk.Revit.DB.Structure.RebarStyle.Standard);

            Autodesk.Revit.DB.Structure.RebarStyle rebEnd = this.BarCatalog.GetHookStyle(endHook);

            if (endHook == null)
            {
                rebEnd = this.BarCatalog.GetHookStyle(startHook);
            }

            Materials.MaterialRecord nd = cs.BottomBarSelected.GetMaterial();

            tPar.Shape = (App.Roles.RoleKind)cs.BarShape;
            tPar.Spacing = cs.SpacingStart;

            tPar.Width = cs.SpacingEnd;
            tPar.Height = cs.SpacingMiddle;

            if (tPar.Shape == App.Roles.RoleKind.Familly || tPar.Shape == App.Roles.RoleKind.Language)
            {
                tPar.CoverDepth = cs.CoverEnd * this.BarCatalog.GetBarDiameter(barType);
            }
            else
            {
                tPar.CoverDepth = cs.CoverEnd * this.BarCatalog.GetBarDiameter(mainBarType);
            }

            tPar.ColumnCount = this.FindOrAddBarEntry(ref dv, ref rinf, nd.GetName(), rebEnd, mainBarType, endHook, startHook);
        }

        /// <summary>Задать основные параметры и рассчитать ее</summary>
        /// <param name="tPar">Возращаемые основные параметры армирования</param>
        /// <param name="dv">Возращаемые параметры продольных стержней</param>
        /// <param name="rinf">Возращаемые параметры армирования</param>
        /// <param name="column">Строительная конструкция</param>
        private void BuildCrossBars(ref Sections.SectionData tPar, ref RebarData.BarLayout dv, ref Rcad.Common.RCAD_DB_Bar[] rinf, ColumnReinforcement.Calculation.ColumnReinforcementExtension column)
        {
            ReinforcedColumn.ColumnReinforcementData oef = column.GetExtensionData();

            ReinforcedColumn.ColumnReinforcementData.BarLayoutParams cs = oef.BarLayout;

            Autodesk.Revit.DB.Structure.RebarBarType mainBarType = this.BarCatalog.FindBarType(cs.MainBarSet);

            Autodesk.Revit.DB.Structure.RebarHookType startHook = this.BarCatalog.FindHookType(cs.GetFirstHook(), Autodesk.Revit.DB.Structure.RebarStyle.Standard);
            Autodesk.Revit.DB.Structure.RebarHookType endHook = this.BarCatalog.FindHookType(cs.GetSecondHook(), Autodesk.Revit.DB.Structure.RebarStyle.Standard);

            Autodesk.Revit.DB.Structure.RebarStyle rebEnd = this.BarCatalog.GetHookStyle(startHook);

            if (startHook == null)
            {
                rebEnd = this.BarCatalog.GetHookStyle(endHook);
            }

            Materials.MaterialRecord nd = cs.MainBar.GetMaterial();

            tPar.Orientation = (App.Steps.StepKind)cs.LayoutType;

            tPar.Inertia = cs.EdgeDistance;
            tPar.InertiaY = cs.EdgeDistance;
            tPar.TorsionConstant = column.GetExtensionData().BarLayout.EdgeDistance;
            tPar.ShearArea = cs.TieOffset;

            // Тип площади сжатия
            tPar.Geometry = (App.SortOrders.SortOrder)cs.SurfaceType;

            // Тип контура бетонирования
            tPar.OffsetX = cs.RegularSpacing;

            tPar.OffsetY = cs.DenseSpacing;

            tPar.OffsetZ = cs.DenseZoneLength;

            tPar.IsHollow = column.GetExtensionData().BarLayout.UseBeamDepth;
            tPar.IsLocked = column.GetExtensionData().BarLayout.SecondaryOption;

            int[] indices = null;

            ParamSection psect = this.ColumnModel.GetFirstSection((REXSectionTypeCut)1);
            if (tPar.Orientation == App.Steps.StepKind.Forward)
            {
                indices = this.ColumnModel.ComputeNeighbourIndices(psect.rvtContour);
            }
            else if (tPar.Orientation == App.Steps.StepKind.Backward)
            {
                indices = this.ColumnModel.ComputeNeighbourIndices(psect.rvtContour);
            }
            else if (tPar.Orientation == App.Steps.StepKind.Sorted)
            {
                indices = this.ColumnModel.ComputeSortedIndices(psect.rvtContour);
                int temp = indices[0];
                indices[0] = indices[1];
                indices[1] = temp;
            }
            else
            {
                indices = this.ColumnModel.ComputeAngleIndices(psect.rvtContour);
            }

            indices[0]++;
            indices[1]++;

            int changetemp = indices[0];
            indices[0] = indices[1];
            indices[1] = changetemp;

            tPar.Indices = indices;
            tPar.Priority = this.FindOrAddBarEntry(ref dv, ref rinf, nd.GetName(), rebEnd, mainBarType, startHook, endHook);
        }

        /// <summary>Рассчитать и показать данные</summary>
        /// <param name="bd">Dиаметры продольных стержней армирования</param>
        /// <param name="rn">Параметры армирования</param>
        /// <param name="cp">Слои арматуры</param>
        /// <param name="dv">Возращаемые параметры продольных стержней</param>
        /// <param name="rinf">Возращаемые параметры армирования</param>
        private void ProcessHookedBarLists(ref List<RebarGeometry.PointPattern> bd, ref List<GeometryModel.GeometryState> rn, ref List<SteelData.SteelMaterial> cp, ref RebarData.BarLayout dv, ref Rcad.Common.RCAD_DB_Bar[] rinf)
        {
            Autodesk.Revit.DB.Structure.RebarBarType barType;

            Autodesk.Revit.DB.Structure.RebarHookType startHook = null;
            Autodesk.Revit.DB.Structure.RebarHookType endHook = null;

            var bdout = new List<RebarGeometry.PointPattern>();

            var rnout = new List<GeometryModel.GeometryState>();

            RebarModel.BarSet nc = null;
            PlainUnitModel.RebarHook nf = null;
            PlainUnitModel.RebarHook t0F = null;

            foreach (var item in bd)
            {
                // All four hook variables are reset on each item, so a zero Radius leaves null
                // hooks rather than the previous item's hooks.
                startHook = null;
                endHook = null;
                nf = null;
                t0F = null;

                var bt = item;

                string layer = item.Label;

                // The material style is found in cp by the item's label and cast to a material
                // record for the bend.
                var layerStyle = this.FindItemByName(cp, layer);

                // The item's Width is used for all three bend values.
                GroupedUnitModel.RebarBend parambd = new GroupedUnitModel.RebarBend(item.Width, item.Width, item.Width, (Materials.MaterialRecord)layerStyle);

                string layerName = this.GetLocalizedDescription(item.Radius, layer);

                string layerName1 = this.BuildAngleDescription(item.EndIndex);
                string layerName2 = this.BuildAngleDescription(item.StartIndex);

                nc = new RebarModel.BarSet(layerName, item.Radius, parambd);
                // Hooks are created only for a non-zero Radius, which also keeps the
                // angle-by-radius divisions from dividing by zero.
                if (item.Radius != 0)
                {
                    nf = new PlainUnitModel.RebarHook(layerName1, item.EndIndex, item.EndAngle / item.Radius);
                }

                if (item.Radius != 0)
                {
                    t0F = new PlainUnitModel.RebarHook(layerName2, item.StartIndex, item.StartAngle / item.Radius);
                }

                // New catalog types are created from these items rather than looked up.
                // CreateHookType receives null when no hook was built.
                barType = this.BarCatalog.CreateBarType(nc);

                startHook = this.BarCatalog.CreateHookType(nf, Autodesk.Revit.DB.Structure.RebarStyle.Standard);
                endHook = this.BarCatalog.CreateHookType(t0F, Autodesk.Revit.DB.Structure.RebarStyle.Standard);

                // The hook built from StartIndex reaches the entry's start-hook slot, and the one
                // built from EndIndex reaches the end-hook slot. The item label serves as the
                // material name.
                bt.Variant = this.FindOrAddBarEntry(ref dv, ref rinf, layer, Autodesk.Revit.DB.Structure.RebarStyle.Standard, barType, endHook, startHook);

                bdout.Add(bt);
            }

            // Same procedure for state items, using OriginY for the bend and OriginX for the
            // length and divisor, with MaxParameter and MinParameter as the hook values.
            foreach (var item in rn)
            {
                nf = null;
                t0F = null;

                var rt = item;

                string layer = item.Label;

                var layerStyle = this.FindItemByName(cp, layer);

                GroupedUnitModel.RebarBend param = new GroupedUnitModel.RebarBend(item.OriginY, item.OriginY, item.OriginY, (Materials.MaterialRecord)layerStyle);

                string layerName = this.GetLocalizedDescription(item.OriginX, layer);

                string layerName1 = this.BuildAngleDescription(item.EndIndex);
                string layerName2 = this.BuildAngleDescription(item.StartIndex);

                nc = new RebarModel.BarSet(layerName, item.OriginX, param);
                // As above, a zero OriginX leaves both hooks null and avoids the division.
                if (item.OriginX != 0)
                {
                    nf = new PlainUnitModel.RebarHook(layerName1, item.EndIndex, item.MaxParameter / item.OriginX);
                }

                if (item.OriginX != 0)
                {
                    t0F = new PlainUnitModel.RebarHook(layerName2, item.StartIndex, item.MinParameter / item.OriginX);
                }

                barType = this.BarCatalog.CreateBarType(nc);

                startHook = this.BarCatalog.CreateHookType(nf, Autodesk.Revit.DB.Structure.RebarStyle.Standard);
                endHook = this.BarCatalog.CreateHookType(t0F, Autodesk.Revit.DB.Structure.RebarStyle.Standard);

                rt.Kind = this.FindOrAddBarEntry(ref dv, ref rinf, layer, Autodesk.Revit.DB.Structure.RebarStyle.Standard, barType, endHook, startHook);

                rnout.Add(rt);
            }

            // The input lists are refilled from the updated items, keeping their order.
            rn.Clear();
            bd.Clear();

            foreach (var item in bdout)
            {
                bd.Add(item);
            }

            foreach (var item in rnout)
            {
                rn.Add(item);
            }
        }

        /// <summary>Рассчитать и показать данные</summary>
        /// <param name="material">Параметры материала</param>
        private void ExportAllSections(ref Materials.MaterialData material)
        {
            // The entry count is read on every pass, and the same material is applied to each
            // index from 0 up to that count.
            for (int i = 0; i < this.ColumnModel.GetEntryCount(); i++)
            {
                this.ColumnModel.ApplyConcreteAt(i, material);
            }
        }

        /// <summary>Установка параметров стержней</summary>
        /// <param name="dv">Возращаемые параметры продольных стержней</param>
        /// <param name="rinf">Возращаемые параметры армирования</param>
        /// <param name="layer">Слой арматуры</param>
        /// <param name="rebEnd">Стиль стержней</param>
        /// <param name="barType">Тип стержней армирования</param>
        /// <param name="startHook">Тип верхних крюков стержней</param>
        /// <param name="endHook">Тип нижних крюков стержней</param>
        /// <returns>Индекс стержней</returns>
        private int FindOrAddBarEntry(ref RebarData.BarLayout dv, ref Rcad.Common.RCAD_DB_Bar[] rinf, string layer, Autodesk.Revit.DB.Structure.RebarStyle rebEnd, Autodesk.Revit.DB.Structure.RebarBarType barType, Autodesk.Revit.DB.Structure.RebarHookType startHook, Autodesk.Revit.DB.Structure.RebarHookType endHook)
        {
            // The placeholder text for no material is replaced by the bar type's own material
            // name. If that name is empty, the next check substitutes the empty-material text.
            if (layer == REX.DReinfColumn.Resources.Strings.Texts.FormTypeMaterialNull())
            {
                layer = this.BarCatalog.GetBarMaterialName(barType);
            }

            if (layer == string.Empty)
            {
                layer = REX.DReinfColumn.Resources.Strings.Texts.EmptyMaterial();
            }

            // The bar diameter and the bend diameter for the chosen style are both compared and
            // stored in the table entry.
            double diam = this.BarCatalog.GetBarDiameter(barType);
            double diamContainer = this.BarCatalog.GetBendDiameterByStyle(barType, rebEnd);

            // UpperBound is given the bend diameter, the same value as Tolerance.
            double diamRebar = diamContainer;
            // Hook angles are converted from radians to whole degrees. For example, π/2 gives 90,
            // and 3π/4 gives 135.
            int topHook = (int)System.Math.Round((this.BarCatalog.GetHookAngle(startHook) * 180) / System.Math.PI);
            int botHook = (int)System.Math.Round((this.BarCatalog.GetHookAngle(endHook) * 180) / System.Math.PI);
            int lenStr = -1;

            // An existing entry is reused only when all five numbers agree within Tolerance and
            // the material name matches exactly. The first such entry wins.
            if (dv.Segments != null)
            {
                for (int i = 0; i < dv.Segments.Length; i++)
                {
                    if ((System.Math.Abs(dv.Segments[i].LowerBound - diam) < Tolerance)
                        && (System.Math.Abs(dv.Segments[i].Tolerance - diamContainer) < Tolerance)
                        && (System.Math.Abs(dv.Segments[i].UpperBound - diamRebar) < Tolerance)
                        && (System.Math.Abs(dv.Segments[i].Precision - topHook) < Tolerance)
                        && (System.Math.Abs(dv.Segments[i].Order - botHook) < Tolerance)
                        && (dv.Segments[i].Name == layer))
                    {
                        // Returns the index of the matching entry, without changing dv or rinf.
                        return i;
                    }
                }
            }

            // Reached only when no entry matched, because lenStr is still -1 here.
            if (lenStr == -1)
            {
                // A null rinf counts as empty, so the first entry gets index 0.
                int leng = rinf != null ? rinf.Length : 0;
                lenStr = leng;

                Rcad.Common.RCAD_DB_Bar[] rinfn = new Rcad.Common.RCAD_DB_Bar[leng + 1];
                ParameterValues.ParameterRecord[] rt = new ParameterValues.ParameterRecord[leng + 1];

                // Copies the old entries into arrays one element longer. dv.Segments must have at
                // least as many entries as rinf, which holds while both grow only through this
                // method.
                for (int i = 0; i < leng; i++)
                {
                    rinfn[i] = rinf[i];
                    rt[i] = dv.Segments[i];
                }

                rt[leng].LowerBound = diam;
                rt[leng].Tolerance = diamContainer;
                rt[leng].UpperBound = diamRebar;
                rt[leng].Name = layer;
                rt[leng].CurrentValue = startHook;
                rt[leng].LimitValue = endHook;
                rt[leng].DefaultValue = barType;

                // Hook angles in degrees are stored as Precision and Order, and later calls match
                // against them.
                rt[leng].Precision = topHook;
                rt[leng].Order = botHook;

                if (startHook != null)
                {
                    // Hook lengths are the bar diameter times each hook's multiplier, set only
                    // when that hook exists. For example, 20 × 4 gives 80.
                    rt[leng].Scale = diam * this.BarCatalog.GetHookMultiplier(startHook);
                }

                if (endHook != null)
                {
                    rt[leng].Weight = diam * this.BarCatalog.GetHookMultiplier(endHook);
                }

                // Bar dimensions are taken with the start hook, or with the end hook when there is
                // no start hook.
                if (startHook != null)
                {
                    this.SetBarDimensions(ref rinfn[leng], layer, rebEnd, barType, startHook);
                }
                else
                {
                    this.SetBarDimensions(ref rinfn[leng], layer, rebEnd, barType, endHook);
                }

                // Both arrays are replaced together, and Index is set to the new count.
                rinf = rinfn;
                dv.Segments = rt;
                dv.Index = rt.Length;
            }

            // Returns the old length, which is the index of the appended entry. For example, three
            // existing entries with no match give arrays of four and a return value of 3.
            return lenStr;
        }
    }
}
