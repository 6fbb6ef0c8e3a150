/*
 * Keeps the footing reinforcement data and the Revit rebars in step with each other. Selected
 * elements are resolved to footing instances, and geometry and catalog data are refreshed from
 * ElementCounter. Rebars are deleted either from the extension's own lists or by matching their
 * hosts in the document, then reloaded into bar entries, and their parameters are saved back to
 * the hosts. Shared state lives in PrimaryRebars, CollectedRebars, ExtraRebars, ElementCounter and
 * rebarEnumerator. ApplyRebarUpdates and LoadRebarShapes walk rebarEnumerator, which in this part
 * is assigned only by DeleteHostedRebars, so it must be set before they run.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows.Forms;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.REX.Common;
using REX.Common;
using REX.Common.Revit.Geometry;
using REX.Common.Robot;
using REX.DReinfFootingSpread;
using REX.DReinfFootingSpread.Resources.Strings;
using bsf;
using FootingReinforcement;
using Geometry;
using RexExtensions;

namespace FootingSpreadRebar
{
    using BarGeometry = FootingReinforcement.BarGeometry;
    /// <summary>
    /// Class that represent reinforcement of footing of type spread in Revit.
    /// </summary>
    internal partial class FootingReinforcementExtension : REXExtensionObject, IExportCommand
    {
        /// <summary>
        /// Copies the diameters and both hooks' length and angle from the segment chosen by
        /// bar.SegmentIndex into the bar. Each hook length is the segment's length factor times the
        /// bar diameter, so a factor of 12 with a diameter of 0.016 gives 0.192. Angles are
        /// converted to degrees. Both hooks are read as PolarSegment.
        /// </summary>
        private bool FillPrimaryPoint(ref BarGeometry bar, PointGeometryData data)
        {
            // Valid indexes run from 0 to Length-1; with 3 segments, index 3 or -1 returns false
            // and leaves the bar untouched.
            if ((bar.SegmentIndex < 0) || (bar.SegmentIndex > (data.Segments.Length - 1)))
                return false;

            GeometrySegment definition = data.Segments[bar.SegmentIndex];

            bar.BendDiameter = definition.BendDiameter;
            bar.Diameter = definition.Diameter;
            bar.HookBendDiameter = definition.HookBendDiameter;

            PolarSegment slopeDefinition = definition.FirstHook as PolarSegment;
            bar.StartHookLength = slopeDefinition.GetLengthFactor() * definition.Diameter;
            bar.StartHookAngle = PointConverter.ToDegrees(slopeDefinition.GetAngle());

            slopeDefinition = definition.SecondHook as PolarSegment;
            bar.EndHookLength = slopeDefinition.GetLengthFactor() * definition.Diameter;
            bar.EndHookAngle = PointConverter.ToDegrees(slopeDefinition.GetAngle());

            return true;
        }

        /// <summary>
        /// Same copy as FillPrimaryPoint, applied to a HookParametersRecord: diameters, hook
        /// lengths of length factor times diameter, and hook angles in degrees.
        /// </summary>
        private bool FillHookPoint(ref HookParametersRecord hook, PointGeometryData data)
        {
            // An index outside 0..Length-1 returns false before any field of the hook is written.
            if ((hook.SegmentIndex < 0) || (hook.SegmentIndex > (data.Segments.Length - 1)))
                return false;

            GeometrySegment definition = data.Segments[hook.SegmentIndex];

            hook.BendDiameter = definition.BendDiameter;
            hook.Diameter = definition.Diameter;
            hook.HookBendDiameter = definition.HookBendDiameter;

            PolarSegment slopeDefinition = definition.FirstHook as PolarSegment;
            hook.StartHookLength = slopeDefinition.GetLengthFactor() * definition.Diameter;
            hook.StartHookAngle = PointConverter.ToDegrees(slopeDefinition.GetAngle());

            slopeDefinition = definition.SecondHook as PolarSegment;
            hook.EndHookLength = slopeDefinition.GetLengthFactor() * definition.Diameter;
            hook.EndHookAngle = PointConverter.ToDegrees(slopeDefinition.GetAngle());

            return true;
        }

        private void RefreshFootingContext(FootingReinforcementData data)
        {
            #region <Threat geometry data>

            // SyncGeometryData always runs first and replaces data.Geometry. Loaded state is
            // cleared when the geometry changed (false) or the data was never loaded.
            if (!SyncGeometryData(data) || (!data.IsLoaded))
                data.ClearLoaded();

            #endregion </Threat geometry data>

            #region <Threat reinforcement data>

            // Picks which of the two option-filling routines builds the rebar options, depending
            // on whether the data reports that a rebar update is needed.
            if (data.NeedsRebarUpdate())
            {
                PopulateRebarOptionsFromLists();
            }
            else
            {
                PopulateRebarOptions();
            }

            // Builds a fresh catalog entry from the current one, then overwrites the identity and
            // shape fields with the values ElementCounter holds. Index becomes the number of
            // counted elements.
            FootingReinforcementData.CatalogEntry units = new FootingReinforcementData.CatalogEntry();
            units.CopyFrom(data.Catalog);
            units.Index = ElementCounter.Count();
            units.LayoutName = ElementCounter.LayoutName;
            units.BarName = ElementCounter.BarName;
            units.BarLabel = ElementCounter.BarLabel;
            units.Diameter = ElementCounter.Diameter;
            units.IsCurved = ElementCounter.IsCurved;
            units.IsHooked = ElementCounter.IsHooked;
            data.Catalog = units;

            // The sub-collections are refreshed only after the new catalog has been assigned, so
            // they see the updated entry.
            data.GeometryLink.Refresh();
            data.TopBars.Refresh();
            data.Spacing.Refresh();
            data.Stirrups.Refresh();
            data.BottomBars.Refresh();

            #endregion </Threat reinforcement data>

            #region <Reinforcement usage>

            // Bar and stirrup entries are filled only when the source program is not RST and
            // secondary bars are enabled.
            if ((data.SourceProgram != eSourceProgram.RST) && (data.SecondaryBars.DataEnabled()))
                data.PopulateBarEntries(Texts.StandardBarText(), Texts.StirrupTieText());

            #endregion </Reinforcement usage>
        }

        /// <summary>
        /// Returns true when the newly built geometry compares equal (==) to the stored one, and
        /// false otherwise. Either way data.Geometry ends up as the new object.
        /// </summary>
        private bool SyncGeometryData(FootingReinforcementData data)
        {
            DataGeometry dataGeometry = BuildFootingGeometry();

            if (dataGeometry == data.Geometry)
            {
                // On equality, the stored BottomRefPt values are copied out, then into a new array
                // on the new geometry, so they survive the swap without sharing the old array.
                double[] length = new double[data.Geometry.BottomRefPt.GetLength(0)];

                data.Geometry.BottomRefPt.CopyTo(length, 0);

                data.Geometry = dataGeometry;
                data.Geometry.BottomRefPt = new double[length.GetLength(0)];
                length.CopyTo(data.Geometry.BottomRefPt, 0);

                return true;
            }

            data.Geometry = dataGeometry;
            return false;
        }

        private bool ValidateSelectedElements()
        {
            // An empty selection is reported as an error and stops validation before any footing
            // is collected.
            if (SelectedElements.Size == 0)
            {
                ((ExtensionHost)ThisExtension).ReportError(Texts.ErrorSelectText(), REXErrorLevel.Error);
                return false;
            }

            List<FamilyInstance> elements = CollectFootingInstances();

            return ProcessFootingInstances(elements);
        }

        private void DeleteCreatedRebars(ExtensionHost host)
        {
            // The progress bar gets one step per rebar in both lists, and each deletion below
            // advances it by one. With zero rebars it is never shown, and the loops do not run.
            int num = this.TotalRebarCount();

            if (num != 0 && ShowProgress == true)
            {
                host.System.SystemBase.Tools.Prograss.Show(num);
                host.System.SystemBase.Tools.Prograss.Header = Texts.ProgressHeaderText();
                host.System.SystemBase.Tools.Prograss.Text = Texts.ProgressDeleteText();
                host.System.SystemBase.Tools.Prograss.Steps = num;
            }

            for (int i = 0; i < this.PrimaryRebars.Count; i++)
            {
                if (this.ShowProgress == true)
                {
                    this.ThisExtension.System.SystemBase.Tools.Prograss.Step();
                }

                // Primary rebars are deleted first, then collected ones. Both lists are cleared
                // afterwards, so the lists never point at deleted elements.
                this.RevitDocument.Delete(this.PrimaryRebars[i]);
            }

            for (int i = 0; i < this.CollectedRebars.Count; i++)
            {
                if (this.ShowProgress == true)
                {
                    this.ThisExtension.System.SystemBase.Tools.Prograss.Step();
                }

                this.RevitDocument.Delete(this.CollectedRebars[i]);
            }

            this.PrimaryRebars.Clear();
            this.CollectedRebars.Clear();
        }

        /// <summary>
        /// Finds every rebar in the document whose host id equals the id of a counted element, then
        /// deletes them under a progress bar. The cost is counted elements times document rebars,
        /// because the whole rebar set is walked once per element.
        /// </summary>
        private void DeleteHostedRebars(ExtensionHost host)
        {
            //remove rebar's created by ext at revit
            List<Rebar> extRebars = new List<Rebar>();

            //get all rebars from document
            FilteredElements = REXGeomUtility.FilterElements(commandData.Application.ActiveUIDocument.Document, typeof(Rebar));
            // FilteredElements and rebarEnumerator stay in fields after this method, and
            // ApplyRebarUpdates and LoadRebarShapes enumerate them later.
            rebarEnumerator = FilteredElements.GetEnumerator();
            rebarEnumerator.Reset();
            for (int i = 0; i < ElementCounter.Count(); i++)
            {
                Element ele = ElementCounter.GetElement(i);
                // Resetting before each element lets every element be matched against the full
                // rebar set rather than only what an earlier pass left.
                rebarEnumerator.Reset();
                while (rebarEnumerator.MoveNext())
                {
                    Rebar re = rebarEnumerator.Current as Rebar;
                    if (re != null)
                    {
                        if (re.Host.Id.IntegerValue == ele.Id.IntegerValue)
                            extRebars.Add(re);
                    }
                }
            }

            // The list is complete before any deletion starts, so deleting does not disturb the
            // enumeration.
            int num = extRebars.Count;

            if (num != 0 && ShowProgress == true)
            {
                host.System.SystemBase.Tools.Prograss.Show(num);
                host.System.SystemBase.Tools.Prograss.Header = Texts.ProgressHeaderText();
                host.System.SystemBase.Tools.Prograss.Text = Texts.ProgressDeleteText();
                host.System.SystemBase.Tools.Prograss.Steps = num;
            }

            foreach (Rebar re in extRebars)
            {
                if (this.ShowProgress == true)
                {
                    host.System.SystemBase.Tools.Prograss.Step();
                }

                this.RevitDocument.Delete(re);
            }
        }

        private int TotalRebarCount()
        {
            return this.PrimaryRebars.Count + this.CollectedRebars.Count;
        }

        private void SaveRebarParameters(ExtensionHost host)
        {
            // Nothing is saved when the data has no catalog.
            FootingReinforcementData.ReinforcementCatalog catalog = host.GetData().Catalog;

            if (catalog != null)
            {
                ReadOnlyCollection<Rebar> source = Controller.GetRebars();

                for (int i = 0; i < ElementCounter.Count(); i++)
                {
                    Element ele = ElementCounter.GetElement(i);
                    // Catalog indexes are rebuilt for each element from the ids of the rebars it
                    // hosts, just before those rebars and then the element itself are saved to
                    // their hosts.
                    catalog.ClearIndexes();
                    foreach (var rebar in source)
                    {
                        if (ele.Id.IntegerValue == rebar.Host.Id.IntegerValue)
                        {
                            catalog.AddIndex(rebar.Id.IntegerValue);
                            host.Revit.Parameters.SaveToHost(rebar, REXSystem.DataOperationType.Data, false);
                        }
                    }

                    host.Revit.Parameters.SaveToHost(ele);
                }
            }
        }

        /// <summary>
        /// Clears both rebar lists, then takes one of two paths chosen by VersionData. Only the
        /// values 1 and 2 take the legacy path: each document rebar is passed to SortRebarByState
        /// and automatic bars are turned off. Values of 0 or 3 and above load rebars and shapes
        /// from the document instead. The result is always true.
        /// </summary>
        private bool ApplyRebarUpdates(REXParameter.ParameterState[] states, ExtensionHost host)
        {
            // Moves the shared enumerator back to the start. LoadRebarShapes calls MoveNext
            // without resetting it, so it continues from wherever the enumerator is left.
            rebarEnumerator.Reset();

            //reset
            this.PrimaryRebars.Clear();
            this.CollectedRebars.Clear();

            if (host.GetData().VersionData < 3 && host.GetData().VersionData > 0)
            {
                //parse all rebar's for category foundation
                while (rebarEnumerator.MoveNext())
                {
                    Rebar re = rebarEnumerator.Current as Rebar;
                    if (re != null)
                    {
                        //copy old rebar settings
                        this.SortRebarByState(re, states);
                    }
                }

                //so remove old rebars, but in neasted function
                host.SetBarsAuto(false);
            }
            else
            {
                this.LoadRebarsFromDocument();
                this.LoadRebarShapes();

                // On this path LoadRebarShapes may already have turned automatic bars off. This
                // line can turn them back on for non-RST data with secondary bars enabled.
                if ((host.GetData().SourceProgram != eSourceProgram.RST) && (host.GetData().SecondaryBars.DataEnabled()))
                {
                    //collect all rebar objects
                    host.SetBarsAuto(true);
                }
            }

            return true;
        }

        /// <summary>
        /// Offers every enumerated rebar to TryAddHostRebar, prunes the result, then turns each
        /// rebar in ExtraRebars into a BarEntry appended to the data's entries. Returns true only
        /// when such extra rebars exist, exactly one element is counted and a UI is present.
        /// Otherwise it turns automatic bars off and returns false.
        /// </summary>
        public bool LoadRebarShapes()
        {
            ExtensionHost host = (ExtensionHost)ThisExtension;

            // When an update is needed, the controller databases are reset before rebars are
            // gathered, and the controller data is reset after the entries are built.
            if (host.GetData().NeedsRebarUpdate())
                ((IDirectoryProvider)this.Controller).ResetDatabases();

            while (rebarEnumerator.MoveNext())
            {
                Rebar re = rebarEnumerator.Current as Rebar;
                if (re != null)
                {
                    this.TryAddHostRebar(re);
                }
            }

            this.PruneHostRebars();

            for (int i = 0; i < ExtraRebars.Count; i++)
            {
                FootingReinforcementData.BarEntry bar = new FootingReinforcementData.BarEntry();
                bar.GroupName = ExtraRebars[i].RebarShape.RebarStyle.ToString();
                bar.HookName = ExtraRebars[i].RebarShape.Name;
                // Diameter, its text and the bar name are filled only when a bar type is found.
                // Otherwise those fields keep the BarEntry defaults.
                RebarBarType barType = REXGeomUtility.GetRebarBarType(ExtraRebars[i], this.RevitDocument);
                if (barType != null)
                {
                    bar.DiameterText = barType.Name;
                    bar.Diameter = Controller.GetBarDiameter(barType);
                    bar.BarName = Controller.GetBarName(barType);
                }

                // Count and length are read only when the rebar exposes the parameter. Length is
                // converted from interface units to base length units.
                Parameter parameter = ExtraRebars[i].get_Parameter(BuiltInParameter.REBAR_ELEM_QUANTITY_OF_BARS);

                if (parameter != null)
                {
                    bar.Count = parameter.AsInteger();
                }

                parameter = ExtraRebars[i].get_Parameter(BuiltInParameter.REBAR_ELEM_LENGTH);
                if (parameter != null)
                {
                    bar.Length = host.Units.BaseFromInterface(parameter.AsDouble(), REXUnits.EnumUnits.Dimensions_Length);
                }

                //add created unique bar at the new list of unique bars.
                host.GetData().Entries.Items.Add(bar);
            }

            if (host.GetData().NeedsRebarUpdate())
                this.Controller.ResetData(false);

            if (ExtraRebars.Count > 0 && this.ElementCounter.Count() == 1 && !host.ExtensionContext.Control.NoUI)
            {
                return true;
            }

            host.SetBarsAuto(false);
            return false;
        }

        /// <summary>
        /// Collects the footing instances from the selected elements.
        /// </summary>
        private List<FamilyInstance> CollectFootingInstances()
        {
            // Footings are gathered from three sources: footing family instances selected
            // directly, footing members of selected groups, and footing hosts of selected rebars.
            // AddUniqueFamilyInstance is used for each one.
            List<FamilyInstance> elementList = new List<FamilyInstance>();

            // An empty selection returns before ElementCounter is cleared, so its earlier contents
            // remain.
            if (SelectedElements.Size == 0)
                return elementList;

            //remove possible object
            this.ElementCounter.Clear();

            // Each selected object goes through all three checks in turn, and an object that is
            // none of the three types adds nothing.
            foreach (object o in SelectedElements)
            {
                FamilyInstance foundation = o as FamilyInstance;
                if ((foundation != null) &&
                    (foundation.StructuralType.Equals(StructuralType.Footing)))
                {
                    AddUniqueFamilyInstance(elementList, foundation);
                }

                Group group = o as Group;
                if (group != null)
                {
                    foreach (Element ele in group.Members)
                    {
                        FamilyInstance tmpFoSp = ele as FamilyInstance;
                        if ((tmpFoSp != null) && (tmpFoSp.StructuralType.Equals(StructuralType.Footing)))
                        {
                            AddUniqueFamilyInstance(elementList, tmpFoSp);
                        }
                    }
                }

                // if user's select only rebar
                Autodesk.Revit.DB.Structure.Rebar rebar = o as Autodesk.Revit.DB.Structure.Rebar;
                if (rebar != null)
                {

                    Autodesk.Revit.DB.ElementId hostRebarFoundation = rebar.Host.Id;

                    foundation = RevitDocument.get_Element(hostRebarFoundation) as FamilyInstance;
                    if ((foundation != null) &&
                    (foundation.StructuralType.Equals(StructuralType.Footing)))
                    {
                        AddUniqueFamilyInstance(elementList, foundation);
                    }
                }
            }

            return elementList;
        }

        private void ConfirmMissingRebars(REXParameter.ParameterState[] states)
        {
            // The answer defaults to Yes, so no question and no error result when the dialog is
            // not shown.
            DialogResult result = DialogResult.Yes;

            REXParameter.ParameterState defaultState = REXParameter.ParameterState.Ok;

            // The dialog is possible only if no counted element has state Ok or Other. The loop
            // stops at the first such element. states must hold at least as many entries as
            // ElementCounter counts.
            for (int i = 0; i < ElementCounter.Count(); i++)
            {
                if ((states[i] == REXParameter.ParameterState.Ok) ||
                    (states[i] == REXParameter.ParameterState.Other))
                {
                    defaultState = REXParameter.ParameterState.Missing;
                    break;
                }
            }

            if ((this.CollectedRebars.Count != 0) && (defaultState == REXParameter.ParameterState.Ok))
            {
                result = System.Windows.Forms.MessageBox.Show(
                    ThisExtension.ThisApplication.Context2.Control.Parent,
                    Texts.ErrorReinforcementInfoText(),
                    Texts.ModuleDescriptionText(),
                    System.Windows.Forms.MessageBoxButtons.YesNo);
            }

            // Answering No reports a fatal error with an empty message.
            if (result == DialogResult.No)
            {
                ((ExtensionHost)ThisExtension).ReportError("", REXErrorLevel.Fatal);
            }
        }

        /// <summary>
        /// Maps the four cut types to 0 to 3. Any other value maps to 0, which FromSectionIndex
        /// turns back into Horizontal.
        /// </summary>
        private int ToSectionIndex(REXSectionTypeCut section)
        {
            switch (section)
            {
                case REXSectionTypeCut.Horizontal:
                    return 0;

                case REXSectionTypeCut.Vertical:
                    return 1;

                case REXSectionTypeCut.Inclined:
                    return 2;

                case REXSectionTypeCut.Both:
                    return 3;
            }

            return 0;
        }

        /// <summary>
        /// Inverse of ToSectionIndex. Any index outside 0 to 3 falls back to Horizontal, so 7 and 0
        /// both give Horizontal.
        /// </summary>
        private REXSectionTypeCut FromSectionIndex(int index)
        {
            switch (index)
            {
                case 0:
                    return REXSectionTypeCut.Horizontal;

                case 1:
                    return REXSectionTypeCut.Vertical;

                case 2:
                    return REXSectionTypeCut.Inclined;

                case 3:
                    return REXSectionTypeCut.Both;
            }

            return REXSectionTypeCut.Horizontal;
        }

        /// <summary>
        /// Every out value starts as false or null, so callers get defined values on either path.
        /// Only in the "Robot" run context are the settings read from the context, which replaces
        /// reinfSettings and RobotFoot, and only then is the result true. In any other context the
        /// method returns false and leaves both fields as they were.
        /// </summary>
        private bool ReadRobotSettings(out bool fromRobot, out bool isFreezed, out bool isReinfObject, out bool dontUseSelection, out System.Collections.Generic.List<int> ids)
        {
            ExtensionHost ext = (ExtensionHost)ThisExtension;

            fromRobot = false;
            isFreezed = false;
            isReinfObject = false;
            dontUseSelection = false;
            ids = null;

            if (ext.ExtensionContext.Control.RunContext == "Robot")
            {
                reinfSettings = new RobotReinfSettings();

                Autodesk.REX.Common.REXContext context = ThisExtension.ThisApplication.Context2;
                reinfSettings.Read(ref context);

                fromRobot = reinfSettings.FromRobot;
                isFreezed = reinfSettings.IsFreezed;
                isReinfObject = reinfSettings.IsReinfObject;
                dontUseSelection = reinfSettings.DontUseSelecton;
                ids = reinfSettings.ElementIDs;

                object o;
                // RobotFoot is taken from the product context objects when the
                // "RobotRnfProjectObject" key exists, and otherwise set to null, so a previous
                // value never persists.
                if (ext.ThisApplication.ContextProduct2.Objects.TryGetValue("RobotRnfProjectObject", out o))
                {
                    RobotFoot = (RCFoot)o;
                }
                else
                {
                    RobotFoot = null;
                }

                return true;
            }
            else
            {
                return false;
            }
        }

    }
}
