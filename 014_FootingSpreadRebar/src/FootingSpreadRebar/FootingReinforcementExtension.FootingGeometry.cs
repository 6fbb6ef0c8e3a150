/*
 * Turns a footing selection into reinforcement design data: the elements are filtered and
 * validated, their cut sections become a DataGeometry, and the project's bar, hook and cover types
 * fill the configuration option lists. ProcessFootingInstances fills ElementCounter, which
 * BuildFootingGeometry and both option builders then read, so selection processing has to run
 * first. BuildFootingGeometry works out heights from the frame and column section dimensions, then
 * rotates the bottom, top and column contours into the bottom section's local axes and measures
 * offsets between their bounding boxes. PopulateRebarOptions builds options from Revit element
 * types through Controller, while PopulateRebarOptionsFromLists copies ready-made lists from
 * Controller.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;

using Autodesk.REX.Common;

using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.DB;

using REX.Common;
using REX.Common.Geometry;
using REX.Common.Revit.Geometry;
using REX.DReinfFootingSpread;

using Geometry;
using Measurement;

using Texts = REX.DReinfFootingSpread.Resources.Strings.Texts;

using FootingReinforcement;
using RexExtensions;
namespace FootingSpreadRebar
{
    internal partial class FootingReinforcementExtension : REXExtensionObject, IExportCommand
    {
        #region Методы

        /// <summary>
        /// Returns true only when at least one selected instance has a concrete material and both
        /// the controller check and the counter check pass; otherwise it returns false after
        /// sending a report to the host.
        /// </summary>
        protected bool ProcessFootingInstances(List<FamilyInstance> lstSelInst)
        {
            if (lstSelInst.Count > 0)
            {
                for (int i = 0; i < lstSelInst.Count; i++)
                {
                    // Instances without a concrete material are skipped silently; only the
                    // counter's later emptiness triggers a message.
                    if (HasConcreteMaterial(lstSelInst[i]))
                    {
                        ElementCounter.AddComponent(lstSelInst[i]);
                    }
                }

                // Reached as soon as the counter is not empty, whatever was filtered out above.
                if (ElementCounter.Count() != 0)
                {
                    bool RetVal = false;
                    // The configuration's scale flag decides which controller check runs: the
                    // scaled variant is called with false, otherwise the plain check goes through
                    // the IDirectoryProvider interface.
                    if (((ExtensionHost)this.ThisExtension).GetDataConfiguration().GetScaleFlag())
                    {
                        RetVal = Controller.CheckSelectionWithScale(false);
                    }
                    else
                    {
                        RetVal = ((IDirectoryProvider)Controller).CheckSelection();
                    }

                    //флаг отметок и габаритного сечения
                    bool RetVal2 = (ElementCounter.CheckSelection(true, CheckLevel.HostAlert) && RetVal);
                    ((ExtensionHost)this.ThisExtension).RebarReport(ElementCounter.ErrorReport());
                    ((ExtensionHost)this.ThisExtension).RebarReport(Controller.ErrorReport());

                    // ElementCounter.CheckSelection is evaluated before RetVal is combined, so its
                    // host alerts are raised even when the controller check already failed, and
                    // both error reports are sent before returning.
                    return RetVal2;
                }
                else
                {
                    ((ExtensionHost)this.ThisExtension).RebarReport(Texts.ErrorElementText(), REXErrorLevel.REXInformation);

                    // The selection was not empty, but the counter still holds nothing after the
                    // concrete filter.
                    return false;
                }
            }
            else
            {
                ((ExtensionHost)this.ThisExtension).RebarReport(Texts.ErrorSelectTypeText(), REXErrorLevel.REXInformation);

                return false;
            }
        }

        /// <summary>
        /// Формирование данных геометрии
        /// </summary>
        /// <returns></returns>
        protected DataGeometry BuildFootingGeometry()
        {

            // Reads the cut sections from ElementCounter, so ProcessFootingInstances must have
            // filled the counter first; RetObj fields left unset below keep DataGeometry's own
            // defaults.
            DataGeometry RetObj = new DataGeometry();
            ParamSection SectionBot = ElementCounter.GetParamSection(REXSectionTypeCut.sBot);
            ParamSection SectionFrame = ElementCounter.GetParamSection(REXSectionTypeCut.sFrame);
            ParamSection SectionTop = ElementCounter.GetParamSection(REXSectionTypeCut.sTop);
            ParamSection SectionColumn = ElementCounter.GetParamSection(REXSectionTypeCut.sColumn);

            ColumnSectionProvider ColumPar = ElementCounter.First();

            // Angle and radius come from the bottom cut of the first column provider at index 0,
            // not from the footing sections.
            ParamSection SectionCol = ColumPar.GetParamSection(0, REXSectionTypeCut.sBot);

            RetObj.B_Bottom = SectionBot.Dimens.b;
            RetObj.L_Bottom = SectionBot.Dimens.h;
            RetObj.B_Top = SectionTop.Dimens.b;
            RetObj.L_Top = SectionTop.Dimens.h;
            RetObj.Ang = SectionCol.angle;
            RetObj.Rad = SectionCol.Dimens.rad;
            RetObj.typeColumn = OnTypeColumn;
            RetObj.typeFooting = OnTypeFooting;

            // Height search order: frame tf; for a non-rectangular frame, h minus tf2; for a
            // rectangular frame with a non-rectangular column, column tf and then column h minus
            // tf2; last, the full column h whenever the value is still zero.
            double dbH = SectionFrame.Dimens.tf;
            if (SectionFrame.type != REXSectionType.sectionRectangle)
            {
                if (dbH == 0) dbH = SectionFrame.Dimens.h - SectionFrame.Dimens.tf2;
            }
            else if (SectionColumn.type != REXSectionType.sectionRectangle)
            {
                if (dbH == 0) dbH = SectionColumn.Dimens.tf;
                if (dbH == 0) dbH = SectionColumn.Dimens.h - SectionColumn.Dimens.tf2;
            }
            if (dbH == 0) dbH = SectionColumn.Dimens.h;

            RetObj.H = dbH;
            // Hadd is the part of the column height above H, falling back to the column's own hadd
            // when that difference is zero. Example: column h 1.0 and frame tf 0.4 give H 0.4 and
            // Hadd 0.6.
            RetObj.Hadd = (SectionColumn.Dimens.h - dbH);
            if (REXGeomUtilityBase.IsZero(RetObj.Hadd)) RetObj.Hadd = SectionColumn.Dimens.hadd;

            double dbT;
            // For a rectangle both heights become H, so with the example above Hadd becomes 0.4.
            if (RetObj.typeFooting == TypeFooting.RECTANGLE)
            {
                RetObj.Hadd = RetObj.H;
            }
            else if (RetObj.typeFooting == TypeFooting.T_SECTION)
            {
                // For a T-section the values trade places and H becomes the total: H 0.4 and Hadd
                // 0.6 become Hadd 0.4 and H 1.0.
                dbT = RetObj.Hadd;
                RetObj.Hadd = RetObj.H;
                RetObj.H += dbT;
            }
            else if (RetObj.typeFooting == TypeFooting.TRAPEZOID)
            {
                // Trapezoid footings also keep copies of the two heights in the dedicated
                // trapezoid fields.
                RetObj.HTrap = RetObj.H;
                RetObj.HaddTrap = RetObj.Hadd;
            }

            //формируем контуры из геометрии
            XYZArray secionBotRvt = SectionBot.rvtContourFaceCoord;
            XYZArray secionTopRvt = SectionTop.rvtContourFaceCoord;
            XYZArray secionColRvt = SectionCol.rvtContourFaceCoord;

            // These double contours are stored as read, without the rotation applied to the Revit
            // arrays below.
            RetObj.secionBot = SectionBot.dblContourFaceCoord;
            RetObj.secionTop = SectionTop.dblContourFaceCoord;
            RetObj.secionColumn = SectionCol.dblContourFaceCoord;

            // The bottom section's angle defines the common local frame; top and column contours
            // are turned by their angle difference from it so all three bounding boxes share axes.
            double ang = SectionBot.angle;

            double[] ArrBotTempl = null;
            double[] ArrTopTempl = null;
            double[] ArrColTempl = null;

            //внешний
            if (secionBotRvt != null && secionBotRvt.Size != 0)
            {
                // Each bounding-box array stays null when its contour is missing or empty, and the
                // checks below only index arrays whose contours passed this test.
                secionBotRvt = REXGeomUtility.TransofrmManyPtFlat2Local(secionBotRvt, ang);
                ArrBotTempl = REXGeomUtility.XYZArrayConvert(REXGeomUtility.GetBoundaryBox(secionBotRvt));
            }
            //внутренний
            if (secionTopRvt != null && secionTopRvt.Size != 0)
            {
                secionTopRvt = REXGeomUtility.TransofrmManyPtFlat2Local(secionTopRvt, ang - SectionTop.angle);
                ArrTopTempl = REXGeomUtility.XYZArrayConvert(REXGeomUtility.GetBoundaryBox(secionTopRvt));
            }
            if (secionColRvt != null && secionColRvt.Size != 0)
            {
                secionColRvt = REXGeomUtility.TransofrmManyPtFlat2Local(secionColRvt, ang - SectionCol.angle);
                ArrColTempl = REXGeomUtility.XYZArrayConvert(REXGeomUtility.GetBoundaryBox(secionColRvt));
            }

            //внешний-внутренний
            if ((secionBotRvt != null && secionColRvt != null) && secionBotRvt.Size != 0 && secionColRvt.Size != 0)
            {
                // Offsets between the far corners (indices 3 and 4) of the bottom box and the
                // column box; the top box is used below only when no column contour exists.
                // Example: bottom box corner 2,3 and column box corner 1.2,1.8 give Yt 0.8 and Xt
                // 1.2.
                RetObj.Yt = ArrBotTempl[3] - ArrColTempl[3];
                RetObj.Xt = ArrBotTempl[4] - ArrColTempl[4];
            }
            else if ((secionBotRvt != null && secionTopRvt != null) && secionBotRvt.Size != 0 && secionTopRvt.Size != 0)
            {
                RetObj.Yt = ArrBotTempl[3] - ArrTopTempl[3];
                RetObj.Xt = ArrBotTempl[4] - ArrTopTempl[4];
            }
            //внутренний-колонны
            if ((secionTopRvt != null && secionColRvt != null) && secionTopRvt.Size != 0 && secionColRvt.Size != 0)
            {
                // Offsets between the near corners (indices 0 and 1) of the column and top boxes.
                RetObj.Yc = ArrColTempl[0] - ArrTopTempl[0];
                RetObj.Xc = ArrColTempl[1] - ArrTopTempl[1];
            }
            //колонны
            if (secionColRvt != null && secionColRvt.Size != 0)
            {
                // Column plan sizes are the box extents: corners 0.8,1.2 and 1.2,1.8 give B_Column
                // 0.4 and L_Column 0.6.
                RetObj.B_Column = ArrColTempl[3] - ArrColTempl[0];
                RetObj.L_Column = ArrColTempl[4] - ArrColTempl[1];
            }

            return RetObj;
        }

        /// <summary>
        /// формируем дефолтовые данные диаметров и классов арматурных стержней,
        /// толщин защитного слоя бетона
        /// </summary>
        protected void PopulateRebarOptions()
        {
            // Rebuilds the strength, hook and cover option lists from the project's Revit element
            // types, so earlier entries are cleared first and repeated calls do not duplicate
            // them.
            ExtensionHost VfView = (ExtensionHost)this.ThisExtension;

            ReadOnlyCollection<RebarBarType>
                _lstTypeRebar = Controller.GetListRebarBarType();

            ReadOnlyCollection<RebarHookType>
                _lstHookType = Controller.GetListRebarHookType();

            ReadOnlyCollection<RebarCoverType>
                _lstCoverType = ElementCounter.GetListCoverType();

            VfView.GetDataConfiguration().Options.ClearRebarStrength();
            VfView.GetDataConfiguration().Options.ClearRebarDiam();
            VfView.GetDataConfiguration().Options.ClearCoverTypes();

            for (int i = 0; i < _lstTypeRebar.Count; i++)
            {
                //находим тип класса прочности
                RebarBarData _classRebar = Controller.GetClassRebarByKeyNote(_lstTypeRebar[i]);
                // A bar type whose keynote gives no strength class, or one with an empty name,
                // gets a default class labelled with the placeholder text, so every bar option
                // carries a class.
                if (null == _classRebar || _classRebar.GetName() == "")
                {
                    _classRebar = new RebarBarData();
                    _classRebar.SetDefault(Texts.FormTypeMaterialNullText());
                }

                // Length, force and mass are read through Controller for each bar type and
                // combined with the strength class into the option stored under the type name.
                BarItem barProp = new BarItem(Controller.GetBarLenE(_lstTypeRebar[i]),
                                                            Controller.GetBarForce(_lstTypeRebar[i]),
                                                            Controller.GetBarMass(_lstTypeRebar[i]),
                                                            _classRebar);

                BarBendingShape rsItem = new BarBendingShape(((Element)_lstTypeRebar[i]).Name,
                                                                    Controller.GetTypeRebarBar(_lstTypeRebar[i]),
                                                                    barProp);
                VfView.GetDataConfiguration().Options.AddRebarStrengthItem(rsItem);
            }

            // An empty hook entry with zero length and angle is always added first, ahead of the
            // project's hook types.
            PolarSegment NoneRHItem = new PolarSegment(Texts.ComboNullText(), 0, 0d);

            VfView.GetDataConfiguration().Options.AddRebarHoopItem(NoneRHItem);

            // The loop counts from 1 and reads index i - 1, so every hook type is added after the
            // empty entry.
            for (int i = 1; i <= _lstHookType.Count; i++)
            {
                PolarSegment rhItem = new PolarSegment(((Element)_lstHookType[i - 1]).Name,
                                                            Controller.GetForwardLengthFree(_lstHookType[i - 1]),
                                                            Controller.GetForwardLengthMinAngle(_lstHookType[i - 1]));

                VfView.GetDataConfiguration().Options.AddRebarHoopItem(rhItem);

            }

            // Names of the lateral and bottom cover types stored in the counter's settings;
            // matching option items are preselected below.
            string lateralCoverName = ElementCounter.GetSettingValue(ElementCounter.GetSettings(), RebarSettingKey.LateralCover);
            string bottomCoverName = ElementCounter.GetSettingValue(ElementCounter.GetSettings(), RebarSettingKey.BottomCover);

            for (int i = 1; i <= _lstCoverType.Count; i++)
            {
                // Cover distances go through CoverDistanceConverter with the current context
                // before they are stored in the options.
                NamedDistance ctItem = new NamedDistance(((Element)_lstCoverType[i - 1]).Name,
                                                        CoverDistanceConverter.ConvertLenExtEss2Ss(ThisContext, _lstCoverType[i - 1].CoverDistance));

                VfView.GetDataConfiguration().Options.AddCoverType(ctItem);

                // Preselection is skipped in API context; when several cover types share the saved
                // name, the last match is kept.
                if (ctItem.GetName() == lateralCoverName && (!ThisExtension.ExtensionContext.Control.APIContext))
                {
                    VfView.GetDataConfiguration().lateralCoverType.CoverTypeItem = ctItem;
                }

                if (ctItem.GetName() == bottomCoverName && (!ThisExtension.ExtensionContext.Control.APIContext))
                {
                    VfView.GetDataConfiguration().bottomCoverType.CoverTypeItem = ctItem;
                }
            }
        }

        /// <summary>
        /// Same rebuild as PopulateRebarOptions, but bar and hook options are copied ready-made
        /// from Controller's API lists instead of being built from element types.
        /// </summary>
        protected void PopulateRebarOptionsFromLists()
        {
            ExtensionHost VfView = (ExtensionHost)this.ThisExtension;

            ReadOnlyCollection<BarBendingShape>
                _lstTypeRebar = Controller.GetListRebarBarTypeAPI();
            ReadOnlyCollection<PolarSegment>
                _lstHookType = Controller.GetListRebarHoopItemAPI();

            ReadOnlyCollection<RebarCoverType>
                _lstCoverType = ElementCounter.GetListCoverType();

            VfView.GetDataConfiguration().Options.ClearRebarStrength();
            VfView.GetDataConfiguration().Options.ClearRebarDiam();
            VfView.GetDataConfiguration().Options.ClearCoverTypes();

            for (int i = 0; i < _lstTypeRebar.Count; i++)
                VfView.GetDataConfiguration().Options.AddRebarStrengthItem(_lstTypeRebar[i]);

            PolarSegment NoneRHItem = new PolarSegment(Texts.ComboNullText(), 0, 0d);
            VfView.GetDataConfiguration().Options.AddRebarHoopItem(NoneRHItem);

            // Copying starts at index 1, so entry 0 of the API hook list is not added; the empty
            // entry above takes first place.
            for (int i = 1; i < _lstHookType.Count; i++)
                VfView.GetDataConfiguration().Options.AddRebarHoopItem(_lstHookType[i]);

            string lateralCoverName = ElementCounter.GetSettingValue(ElementCounter.GetSettings(), RebarSettingKey.LateralCover);
            string bottomCoverName = ElementCounter.GetSettingValue(ElementCounter.GetSettings(), RebarSettingKey.BottomCover);

            for (int i = 1; i <= _lstCoverType.Count; i++)
            {
                NamedDistance ctItem = new NamedDistance(((Element)_lstCoverType[i - 1]).Name,
                                                        CoverDistanceConverter.ConvertLenExtEss2Ss(ThisContext, _lstCoverType[i - 1].CoverDistance));

                VfView.GetDataConfiguration().Options.AddCoverType(ctItem);

                // Unlike PopulateRebarOptions, these cover selections are applied without checking
                // for API context.
                if (ctItem.GetName() == lateralCoverName)
                {
                    VfView.GetDataConfiguration().lateralCoverType.CoverTypeItem = ctItem;
                }

                if (ctItem.GetName() == bottomCoverName)
                {
                    VfView.GetDataConfiguration().bottomCoverType.CoverTypeItem = ctItem;
                }
            }
        }

        #endregion

    }
}
