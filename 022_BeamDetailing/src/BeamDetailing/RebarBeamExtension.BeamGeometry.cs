/*
 * Builds the beam's working geometry, fills the reinforcement dialog's lookup lists, then drives a
 * full refresh of the design data. RunBeamUpdate first calls UpdateGeometryOffsets. That runs
 * BuildDataGeometry, which reads section size, length and outline, collects span and support
 * widths, merges spans with a clear length under 1e-3, and picks a rectangular or T-shaped section
 * from the thickest floor the provider reports. RunBeamUpdate then refills the bar, hook and cover
 * lists from the Revit types or from stored lists, and wraps them in a results snapshot. Finally
 * it resets the dependent data blocks and loads reinforcement areas stored on the span hosts.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Autodesk.Revit.DB.Structure;
using REX.DReinfBeam;
using REX.DReinfBeam.Resources.Strings;
using REX.Reinforcement.ReinfAreas;
using BeamDesign;
using BeamReinforcement;
using SourceAdapters;
using BarItems;
using BarTypes;
using CoverTypes;
using RebarHooks;
using RebarMaterials;
using SupportTypes;
using RXG = REX.Common.Geometry;

namespace BeamDetailing
{
    using Geometry = REX.Common.Revit.Geometry;

    /// <summary>
    /// Класс для управления процессом армирования
    /// </summary>
    internal partial class RebarBeamExtension
    {
        /// <summary>
        /// Метод заполнения внутренней геометрии элмента для рассчета армирования
        /// </summary>
        /// <returns>Возвращает экземпляр класса, хранящий геометрию</returns>
        protected DataGeometry BuildDataGeometry()
        {
            // Width and height come from the section cut and the length from the collection;
            // GeomLength may shrink later when near-zero spans are merged.
            DataGeometry geom = new DataGeometry();
            BeamDataProvider rcbSpan = BarCollection.GetRcBeam() as BeamDataProvider;

            Geometry.ParamSection section = BarCollection.GetSection(Geometry.REXSectionTypeCut.MatrixSurf);
            geom.GeomBBeam = section.Dimens.b;
            geom.GeomHBeam = section.Dimens.h;
            geom.GeomLength = BarCollection.GetLength();

            // The bounding box is kept because the X and Y offsets at the end are the midpoints of
            // its entries 0 and 3 and of its entries 1 and 4.
            double[] box = RXG.REXGeomUtilityBase.GetBoundaryBox(section.dblContour);
            RotateContourToStart(section.dblContour, box);

            #region Переносим плоскость сечения из вертикальной в горизонтальную
            // The face transform is copied and its origin set to zero, so the contour points below
            // are only rotated into the local frame, not translated.
            RXG.TransformDbl transform = new RXG.TransformDbl(section.transformFace.GetTransformDbl());
            transform.Origin[0] = 0;
            transform.Origin[1] = 0;
            transform.Origin[2] = 0;
            double[] points = section.dblContourFaceCoord;
            points = RXG.REXGeomUtilityBase.TransformManyPt2Local(points,transform);
            geom.OutlineContur = points;
            #endregion         

            // When the provider is not a BeamDataProvider the cast yields null, and the span,
            // support and connection arrays stay as DataGeometry creates them.
            if (rcbSpan != null)
            {
                geom.GeomNumberSpan = rcbSpan.GetSpanNumber();
                geom.GeomNumberSupp = rcbSpan.GetSupportNumber();
                // Span arrays get one entry per span and support arrays one per support, as
                // reported by the provider.
                geom.GeomSpan = new double[geom.GeomNumberSpan];
                geom.GeomSpanSupp = new double[geom.GeomNumberSpan];
                geom.GeomSupp = new double[geom.GeomNumberSupp];
                geom.GeomSuppConnect = new TypeSupportConnect[geom.GeomNumberSupp];
                for (int i = 0; i < geom.GeomNumberSpan; i++)
                {
                    // GeomSpan takes the provider's span length and GeomSpanSupp the space between
                    // the supports of that span; the merge step below rebuilds GeomSpan from the
                    // latter.
                    geom.GeomSpan[i] = rcbSpan.GetSpan(i);
                    geom.GeomSpanSupp[i] = rcbSpan.GetSpaceSupport(i);
                }
                for (int i = 0; i < geom.GeomNumberSupp; i++)
                {
                    // The connection flags are stored by their numeric value as
                    // TypeSupportConnect, and the support width is the beam width the provider
                    // returns for that support index.
                    SupportConnectFlags value = ((ISupportConnectReader)rcbSpan).GetSupportConnect(i);
                    geom.GeomSuppConnect[i] = (TypeSupportConnect)value;
                    geom.GeomSupp[i] = rcbSpan.GetBeamWidth(i);

                    // Only a SpanSupport at index 0 or at index GeomNumberSpan is halved; with one
                    // more support than spans these are the two ends. A 0.4 wide end support
                    // counts as 0.2, while an inner one keeps 0.4.
                    if ((value & SupportConnectFlags.SpanSupport) != 0)
                    {
                        if (i == 0 || i == geom.GeomNumberSpan)
                        {
                            geom.GeomSupp[i] = geom.GeomSupp[i] / 2;
                        }
                    }
                }
                // Removes spans whose clear length is under eps by folding them into their
                // neighbours; i is not advanced after a removal, so the span shifted into slot i
                // is checked too. Example: clear lengths 5.0, 0.0005, 4.0 with support widths 0.2,
                // 0.3, 0.3, 0.2 remove span 1. This gives support widths 0.2, 0.6, 0.2 and span 1
                // = 4.0 + 0.5 * (0.6 + 0.2) = 4.4.
                double eps = 1e-3;
                for (int i = 0; i < geom.GeomNumberSpan; )
                {
                    if (geom.GeomSpanSupp[i] < eps)
                    {
                        geom.GeomLength -= geom.GeomSpanSupp[i];
                        // Support i takes over the width of support i + 1, so the two supports
                        // around the removed span become one.
                        geom.GeomSupp[i] += geom.GeomSupp[i + 1];
                        for (int j = i + 1; j < geom.GeomNumberSpan; j++)
                        {
                            geom.GeomSpanSupp[j - 1] = geom.GeomSpanSupp[j];
                            geom.GeomSupp[j] = geom.GeomSupp[j + 1];
                            // A shifted support keeps its own connection type unless that type is
                            // zero, in which case it takes the next support's type.
                            geom.GeomSuppConnect[j] = (int)geom.GeomSuppConnect[j] == 0 ? geom.GeomSuppConnect[j + 1] : geom.GeomSuppConnect[j];
                            // Each shifted span's length is rebuilt as its clear length plus half
                            // of each support beside it.
                            geom.GeomSpan[j - 1] = geom.GeomSpanSupp[j - 1] + 0.5 * (geom.GeomSupp[j - 1] + geom.GeomSupp[j]);
                        }
                        geom.GeomNumberSpan--;
                        geom.GeomNumberSupp--;
                    }
                    else
                    {
                        i++;
                    }
                }
                // After a merge the counts are smaller than the arrays, so each array is cut to
                // its leading GeomNumberSpan or GeomNumberSupp entries through a temporary copy.
                if (geom.GeomNumberSpan != geom.GeomSpan.Length)
                {
                    double[] pole = new double[geom.GeomNumberSpan];
                    for (int i = 0; i < pole.Length; i++)
                    {
                        pole[i] = geom.GeomSpan[i];
                    }
                    geom.GeomSpan = new double[geom.GeomNumberSpan];
                    pole.CopyTo(geom.GeomSpan, 0);
                    for (int i = 0; i < pole.Length; i++)
                    {
                        pole[i] = geom.GeomSpanSupp[i];
                    }
                    geom.GeomSpanSupp = new double[geom.GeomNumberSpan];
                    pole.CopyTo(geom.GeomSpanSupp, 0);
                    pole = new double[geom.GeomNumberSupp];
                    for (int i = 0; i < pole.Length; i++)
                    {
                        pole[i] = geom.GeomSupp[i];
                    }
                    geom.GeomSupp = new double[geom.GeomNumberSupp];
                    pole.CopyTo(geom.GeomSupp, 0);
                    TypeSupportConnect[] fcc = new TypeSupportConnect[geom.GeomNumberSupp];
                    for (int i = 0; i < fcc.Length; i++)
                    {
                        fcc[i] = geom.GeomSuppConnect[i];
                    }
                    geom.GeomSuppConnect = new TypeSupportConnect[geom.GeomNumberSupp];
                    fcc.CopyTo(geom.GeomSuppConnect, 0);
                }
            }

            // Расчет полки
            double h1 = 0;
            // The slab thickness is only measured when IsRobotSelection is false and no current
            // beam is set; otherwise h1 stays 0 and the section is rectangular.
            if (!IsRobotSelection && currentBeam == null)
            {
                MeasureTallestElement(out h1);
            }
            geom.GeomH1 = h1;

            // A slab thicker than 1e-3 makes a T-section, and GeomH1 becomes the web height under
            // it: h = 0.6 and h1 = 0.2 give GeomH1 = 0.4. Otherwise GeomH1 keeps the measured h1.
            if (h1 > 1e-3)
            {
                geom.Section = eBeamSection.Tshape;
                geom.GeomH1 = (geom.GeomHBeam - h1);
            }
            else
            {
                geom.Section = eBeamSection.Rectangular;
            }

            // The offsets are the centre of the contour's bounding box in its first two
            // coordinates.
            geom.Xoffset = 0.5 * (box[0] + box[3]);
            geom.Yoffset = 0.5 * (box[1] + box[4]);
            return geom;
        }
        
        /// <summary>
        /// Метод вычисления высоты плиты по ближайшим сущностям в проекте к рёбрам
        /// </summary>
        /// <param name="h1">Наибольшая найденная высота плиты</param>
        private void MeasureTallestElement(out double h1)
        {
            // Returns 0 without looking at any element when there are no pending changes or the
            // provider returns no element list.
            h1 = 0.0;
            double height = 0.0;
            if (!HasPendingChanges)
            {
                return;
            }
            BeamDataProvider rcbSpan = ElementSource.GetRcBeam() as BeamDataProvider;
            List<Geometry.REXElement> el = rcbSpan.GetElementsFromCollision(1);
            if (el == null)
                return;
            foreach (Geometry.REXElement element in el)
            {
                // Each element's height is the Z extent of its Revit bounding box; only Floor
                // elements are compared, and the largest height wins.
                height = (element.rvtBox[1].Z - element.rvtBox[0].Z);
                if (element.typeElement == Geometry.REXElementType.Floor && h1 < height)
                {
                    h1 = height;
                }
            }
        }

        /// <summary>
        /// Метод корректировка сзамкнутого контура так как расчетной модель необходим не замкнутый
        /// контур
        /// </summary>
        /// <param name="points">Массив для корректировки</param>
        /// <param name="box">Габаритный массив точек</param>
        private double[] RotateContourToStart(double[] points, double[] box)
        {
            // Searches the flat x, y, z triplet array for the point built from box entries 0, 4
            // and 2. It then writes a copy that starts at that point and wraps round to the points
            // before it, keeping their order. If no point matches, startPoint stays 0 and the copy
            // is unchanged. Example: four points with the match at the second give the order P1,
            // P2, P3, P0.
            int startPoint = 0;
            double[] pole = new double[points.Length];
            double[] point = new double[] { box[0], box[4], box[2] };
            for (int j = 0; j < points.Length; j++)
            {
                // The two j++ inside the indexer plus the loop's own increment step j by three,
                // one point per pass. After reading z, j sits on the z index, so the point's x
                // index is j - 2.
                double[] cor = new double[] { points[j++], points[j++], points[j] };
                if (RXG.REXGeomUtilityBase.CheckTheSamePoint(cor, point))
                {
                    startPoint = j - 2;
                    break;
                }
            }
            int nm = -1;
            // Copies the triplets from the matching point to the end, then the next loop appends
            // the points before it, filling pole in the new order.
            for (int j = startPoint; j < points.Length; j++)
            {
                nm++;
                pole[nm] = points[j++];
                nm++;
                pole[nm] = points[j++];
                nm++;
                pole[nm] = points[j];
            }
            for (int j = 0; j < startPoint; j++)
            {
                nm++;
                pole[nm] = points[j++];
                nm++;
                pole[nm] = points[j++];
                nm++;
                pole[nm] = points[j];
            }
            return pole;
        }

        /// <summary>
        /// Метод загрузки начальных данных меню армирования при старте диалога
        /// </summary>
        protected void PopulateRebarLibrary()
        {
            BeamReinforcementExtension set3 = (BeamReinforcementExtension)ThisExtension;
            
            ReadOnlyCollection<RebarBarType> rebarBarType = BarLookup.GetRebarBarTypes();
            ReadOnlyCollection<RebarHookType> rebarHookType = BarLookup.GetRebarHookTypes();
            ReadOnlyCollection<RebarCoverType> concCoverTypes = BarCollection.GetAllConcreteCoverTypes();

            // All three lists are cleared before refilling, so calling this again replaces earlier
            // entries instead of appending to them.
            set3.GetBeamData().Results.ClearSections();
            set3.GetBeamData().Results.ClearConnections();
            set3.GetBeamData().Results.ClearJoints();
            #region Заполняем данные арматуры
            for (int i = 0; i < rebarBarType.Count; i++)
            {
                // A bar type with no norm, or a norm with an empty name, gets a placeholder norm
                // named by the null-material text, so every bar item carries a norm.
                BarTypeEntry ABarNorm = ((IOperationGuard)BarLookup).GetBarNorm(rebarBarType[i]);
                if (null == ABarNorm || ABarNorm.GetName() == "")
                {
                    ABarNorm = new BarTypeEntry();
                    ABarNorm.SetName(Texts.FormTypeMaterialNull());
                }
                // The bar's diameter is passed for all three diameter arguments of MaterialItem.
                MaterialItem DSet = new MaterialItem(
                    BarLookup.GetBarDiameter(rebarBarType[i]), BarLookup.GetBarDiameter(rebarBarType[i]),
                        BarLookup.GetBarDiameter(rebarBarType[i]), ABarNorm);
                BarItem DTree = new BarItem(rebarBarType[i].Name, BarLookup.GetBarKey(rebarBarType[i]), DSet);
                set3.GetBeamData().Results.AddSection(DTree);
            }
            #endregion            

            #region Заполняем данные по заборной арматуре
            // An empty hook with angle 0 and length 0 is added first, so Revit hook type k lands
            // at index k + 1; the loop runs from 1 to Count to match.
            HookItem DatReinAll = new HookItem(Texts.ComboNull(), 0, 0d);
            set3.GetBeamData().Results.AddConnection(DatReinAll);
            for (int i = 1; i <= rebarHookType.Count; i++)
            {
                DatReinAll = new HookItem((rebarHookType[i - 1].Name),
                    BarLookup.GetHookAngle(rebarHookType[i - 1]), BarLookup.GetHookLength(rebarHookType[i - 1]));
                set3.GetBeamData().Results.AddConnection(DatReinAll);
            }
            #endregion            

            #region Защитный слой Бетона
            // The cover type whose name equals the host's cover name becomes the linked cover, but
            // only outside an API context; if none matches, LinkSet keeps its earlier value.
            string mat = BarCollection.GetCoverTypeName(BarCollection.GetHostElement());
            for (int i = 0; i < concCoverTypes.Count; i++)
            {
                CoverTypeInfo DstrB = new CoverTypeInfo((concCoverTypes[i].Name),
                    Helpers.RebarMaterialHelper.BaseSectionChar(ThisContext, concCoverTypes[i].CoverDistance));
                set3.GetBeamData().Results.AddJoint(DstrB);
                if (DstrB.GetTypeName() == mat && !this.ThisExtension.ExtensionContext.Control.APIContext)
                {
                    set3.GetBeamData().Concrete.LinkSet = DstrB;
                }
            }
            #endregion
        }

        /// <summary>
        /// Метод загрузки начальных данных меню армирования при старте комманды
        /// </summary>
        protected void PopulateFromStoredLists()
        {
            BeamReinforcementExtension set3 = (BeamReinforcementExtension)ThisExtension;

            // Bars and hooks come from stored lists instead of the Revit types, while cover types
            // are still read from the project.
            ReadOnlyCollection<BarItem> skeletSet = BarLookup.GetStoredBars();
            ReadOnlyCollection<HookItem> tagHook = BarLookup.GetStoredHooks();
            ReadOnlyCollection<RebarCoverType> concCoverTypes = BarCollection.GetAllConcreteCoverTypes();

            set3.GetBeamData().Results.ClearSections();
            set3.GetBeamData().Results.ClearConnections();
            set3.GetBeamData().Results.ClearJoints();
            int i;
            #region Заполняем данные арматуры
            for (i = 0; i < skeletSet.Count; i++)
            {
                set3.GetBeamData().Results.AddSection(skeletSet[i]);
            }
            #endregion            

            #region Заполняем данные по заборной арматуре
            HookItem DatReinAll = new HookItem(Texts.ComboNull(), 0, 0d);
            set3.GetBeamData().Results.AddConnection(DatReinAll);
            // The stored hook at index 0 is not added; the freshly built empty hook takes index 0,
            // and stored hooks from index 1 on keep their positions.
            for (i = 1; i < tagHook.Count; i++)
            {
                set3.GetBeamData().Results.AddConnection(tagHook[i]);
            }
            #endregion            

            #region Защитный слой Бетона
            string mat = BarCollection.GetCoverTypeName(BarCollection.GetHostElement());
            for (i = 0; i < concCoverTypes.Count; i++)
            {
                CoverTypeInfo DstrB = new CoverTypeInfo((concCoverTypes[i].Name),
                    Helpers.RebarMaterialHelper.BaseSectionChar(ThisContext, concCoverTypes[i].CoverDistance));
                set3.GetBeamData().Results.AddJoint(DstrB);
                // Unlike PopulateRebarLibrary, the matching cover is linked here whatever the API
                // context.
                if (DstrB.GetTypeName() == mat)
                {
                    set3.GetBeamData().Concrete.LinkSet = DstrB;
                }
            }
            #endregion
        }

        /// <summary>
        /// Метод передачи данных из диалогового окна в класс армирования
        /// </summary>
        private void RunBeamUpdate(BeamDesignData beamData)
        {
            int iii = 0;
            BeamDataProvider rcbSpan = BarCollection.GetRcBeam() as BeamDataProvider;
            iii = rcbSpan.GetSpanNumber();

            // UpdateGeometryOffsets runs first and rebuilds SpanGeometry on every call.
            // DefaultsApplied is checked only when the geometry compared equal, and either failure
            // deletes spans using the provider's span count.
            if (!UpdateGeometryOffsets(beamData) || !(beamData.DefaultsApplied))
            {
                beamData.DeleteSpan(iii);
            }

            // A locked beam data restores its lists from the stored copies; otherwise they are
            // rebuilt from the Revit bar, hook and cover types.
            if (beamData.GetLocked())
            {
                PopulateFromStoredLists();
            }
            else
            {
                PopulateRebarLibrary();
            }

            #region Передача данных в класс настроек
            // The snapshot copies the lists just filled, overrides material, quantity, grade,
            // arrangement, spacing, angle and the other settings from the collection, and then
            // replaces beamData.Results as a whole.
            BeamDesignData.SectionSnapshot DataM = new BeamDesignData.SectionSnapshot();
            DataM.CopyFrom(beamData.Results);
            DataM.Material = BarCollection.GetMaterial();
            DataM.Quantity = BarCollection.GetQuantity();
            DataM.Grade = BarCollection.GetGrade();
            DataM.IsEnabled = BarCollection.IsEnabled();
            DataM.Arrangement = BarCollection.GetArrangement();
            DataM.Number = BarCollection.GetSpanNumber();
            DataM.Spacing = BarCollection.GetSpacing();
            DataM.Angle = BarCollection.GetAngle();
            DataM.SetSettings(GeometryBuilder.GetSymbolCache());
            beamData.Results = DataM;
            #endregion
            // The dependent blocks are reset only after the new Results are in place.
            beamData.Geometry.Reset();
            beamData.Concrete.Reset();
            // The cover is the cover type's (the host's), as the stirrup page takes it, before the
            // bars' end legs are measured inside it.
            if (beamData.Concrete.LinkSet != null)
                beamData.Concrete.MiddleSpacing = beamData.Concrete.LinkSet.Value;
            beamData.ResultSet.Reset();
            beamData.Shear.Reset();
            beamData.SpanData.Reset();
            beamData.AuxSpanData.Reset();
            beamData.ExtraSpans.Reset();
            beamData.Supports.Reset();
            // Standard bar and stirrup results are built only when the source program is not RST
            // and anchorage is enabled.
            if (beamData.SourceProgram != eSourceProgram.RST && beamData.Anchorage.IsEnabled())
            {
                beamData.BuildResults(Texts.StandardBar(), Texts.StirrupTie());
            }
            // The busy flag is set only when at least one span host had stored reinforcement
            // areas; the torsion layout is switched on in both cases.
            if (LoadReinforcementAreas(beamData))
            {
                ((BeamReinforcementExtension)ThisExtension).SetBusy(true);
            }
            ((BeamReinforcementExtension)ThisExtension).ToggleTorsionLayout(true);
        }

        /// <summary>
        /// Метод получения данных из класса расчета армирования
        /// </summary>
        /// <returns>true - геометрия не изменилась, false - геометрия обновлена</returns>
        private bool UpdateGeometryOffsets(BeamDesignData beamData)
        {
            // Builds fresh geometry and writes its offsets into the stored geometry before
            // comparing, so both sides carry the same offsets. In either case the stored geometry
            // is replaced by the new one, and the result reports whether they compared equal.
            DataGeometry geom = BuildDataGeometry();
            beamData.SpanGeometry.Xoffset = geom.Xoffset;
            beamData.SpanGeometry.Yoffset = geom.Yoffset;
            if (geom == beamData.SpanGeometry)
            {
                beamData.SpanGeometry = geom;
                return true;
            }
            beamData.SpanGeometry = geom;
            return false;
        }

        /// <summary>
        /// Чтение свойств расчетной области из XML и установка их в окно диалога
        /// </summary>
        /// <param name="beamData">экземпляр для передачи данных</param>
        /// <returns>true - получены данные полей, false - нет данных в XML</returns>
        private bool LoadReinforcementAreas(BeamDesignData beamData)
        {
            bool resultRead = false;			// результат чтения XML
            REXReinfAreasBeam reinfAreasBeam = new REXReinfAreasBeam(CommandData.Application.Application);
            // Reads each span host in turn, and every successful load clears the list before
            // adding. The list therefore ends with the areas of the last span whose host loaded,
            // and the result is true if any span loaded.
            for (int curSpan = 0; curSpan < BarCollection.GetSpanNumber(); curSpan++)
            {
                if (reinfAreasBeam.LoadFromHost(BarCollection.GetSpanHost(curSpan)) == true)
                {
                    beamData.ExtraSpans.ReinfAreas.Clear();
                    for (int i = 0; i < reinfAreasBeam.ReinfAreasList.Count; i++)
                    {
                        beamData.ExtraSpans.ReinfAreas.Add(reinfAreasBeam.ReinfAreasList[i]);
                    }
                    resultRead = true;
                }
            }
            return resultRead;
        }
    }

}
