/*
 * Connects a beam reinforcement extension to Revit elements. It accepts reinforced-concrete beams
 * that have an analytical model, loads any data this extension stored on them, validates a
 * template, and then lets the base class generate the rebars while progress is counted. OnCreate
 * copies the stored beam data into the API dialog objects (geometry, main bars, stirrups,
 * distributions, additional bars, required areas), and OnRun copies the edited values back before
 * generation. BarCollection, BarLookup and GeometryBuilder are shared state: IsOwner fills them,
 * Execute relies on them, and SolveDelete empties them when a run ends. The RebarProcessed handler
 * is attached only for the duration of a run.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using REX;
using System.Windows.Forms;
using REX.API;
using Autodesk.Revit.DB;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit;
using Autodesk.Revit.DB.Structure;
using BarItems;
using BarTypes;
using REX.Reinforcement;
using NamedItems;
using REX.DReinfBeam.Resources.Strings;
using REX.Reinforcement.ReinfAreas;
using REX.Reinforcement.ReinfAreas.CalculationPoints;
using CoverTypes;
using REX.API.Reinforcement.Beam;
using BeamDetailing;
using BeamReinforcement;

namespace BeamRebarExtensions
{
    /// <summary>
    /// Acts as the automation engine and as a beam extension at once. Every member reads and writes
    /// the single beam data object reached through ThisExtension, cast to
    /// BeamReinforcementExtension.
    /// </summary>
    class BeamRebarExtension : BeamDetailing.RebarBeamExtension, REX.API.Common.AutomationEngine
    {
        /// <summary>
        /// Counts rebars reported since the last progress step. OnRebarProcessed sets it back to
        /// zero after every ReinforcementCount rebars, and Execute clears it before each run.
        /// </summary>
        int rebarCounter;
        /// <summary>
        /// Counts the progress steps taken in the current run. SolveProgressEnd compares it with
        /// the analytical beam count to add any missing steps, then resets it to zero.
        /// </summary>
        int stepCounter;

        /// <summary>
        /// Starts both counters at zero and hides progress. OnRun turns ShowProgress on only while
        /// the base generation runs.
        /// </summary>
        public BeamRebarExtension(REX.Common.REXExtension Extension) : base(Extension)
        {
            this.rebarCounter = 0;
            this.stepCounter = 0;
            ShowProgress     = false;
        }

        #region IREXElementAccess Members

        /// <summary>
        /// Returns true when the two geometries compare equal after the first one's X and Y offsets
        /// are copied onto the second, so differences in offset alone never make them unequal. The
        /// second argument is changed as a side effect, and the test uses whatever != means for
        /// DataGeometry.
        /// </summary>
        public bool Compare(REXElementData first, REXElementData second)
        {
            REX.DReinfBeam.DataGeometry dataGeom = first as REX.DReinfBeam.DataGeometry;
            REX.DReinfBeam.DataGeometry dataNew  = second as REX.DReinfBeam.DataGeometry;
            dataNew.Xoffset = dataGeom.Xoffset;
            dataNew.Yoffset = dataGeom.Yoffset;
            if( dataGeom != dataNew)
                    return false;
            return true;
        }

        /// <summary>
        /// Returns null for any element that IsOwner rejects. For an accepted element it returns
        /// the geometry built from the BarCollection state that IsOwner has just filled, with a
        /// short text description attached.
        /// </summary>
        public REXElementData GetElementData(Element element)
        {
            if( IsOwner( element ) == true )
            {
                REX.DReinfBeam.DataGeometry result = BuildDataGeometry();
                // The description is four lines, each in the form "h = value unit", for height,
                // width, length and slab height. Every value is converted to the section-dimension
                // display unit. The last line has no trailing newline.
                string text = "";
                double h = ThisExtension.Units.Display(result.GeomHBeam, "UC_SectionDim", 1);
                double b = ThisExtension.Units.Display(result.GeomBBeam, "UC_SectionDim", 1);
                double l = ThisExtension.Units.Display(result.GeomLength, "UC_SectionDim", 1);
                double s = ThisExtension.Units.Display(result.GeomH1, "UC_SectionDim", 1);
                string name = ThisExtension.Units.DisplayName(REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim);
                text = text + "h = " + ThisExtension.Units.FormatDisplayValue("UC_SectionDim", h) + " " + name + "\n";
                text = text + "b = " + ThisExtension.Units.FormatDisplayValue("UC_SectionDim", b) + " " + name + "\n";
                text = text + "l = " + ThisExtension.Units.FormatDisplayValue("UC_SectionDim", l) + " " + name + "\n";
                text = text + "Hs = " + ThisExtension.Units.FormatDisplayValue("UC_SectionDim", s) + " " + name;
                result.SetShortDescription = text;
                // BarCollection is emptied once the description is built, so a later Execute must
                // call IsOwner again to refill it.
                BarCollection.Clear();
                return result;
            }
            else
                return null;
        }

        //----------------------------------------------------------
        #region IREXElementAccess Members


        public bool IsOwner(Element element)
        {
            // Clearing first stops beams from an earlier query from counting toward this element.
            BarCollection.Clear();
            // Both checks must pass. The element must be recognised as an RC beam, and its
            // analytical data must be available from the Rst source. On success the collected
            // state is left in BarCollection for the caller.
            if ( BarCollection.IsRCBeam(element) == true &&
                 BarCollection.Analytical( true, SourceModes.AnalysisSource.Rst) == true)
                return true;
            // On failure the collection is cleared again, so nothing half-collected remains.
            BarCollection.Clear();
            return false;
        }
        //----------------------------------------------------------
        public bool IsOwner(List<object> elements)
        {
            // Feeds each element to IsRCBeam and ignores each result. Acceptance depends only on
            // the total gathered afterwards.
            BarCollection.Clear(); 
            for (int i = 0; i < elements.Count; i++)
            {
                Element element = elements[i] as Element;
                BarCollection.IsRCBeam(element);
            }
            // The selection is accepted when at least one analytical beam was collected and the
            // analytical data can be read from the Rst source. For example, three selected objects
            // that yield one analytical beam are enough.
            if (BarCollection.CountAnalytical() > 0 && BarCollection.Analytical(true, SourceModes.AnalysisSource.Rst))
                return true;
            BarCollection.Clear();
            return false;
        }
        #endregion

        //------------------------------------------------------
        #region IREXElementManager Members

        public List<string> Execute(Element element, string templateFile)
        {
            // Returns an empty list on success. On any failure (not owned, guard refused, or
            // template rejected) it returns error texts from SolveSendMessageToSoft. The cleanup
            // in SolveDelete runs on both paths.
            BeamReinforcementExtension ext = (BeamReinforcementExtension)ThisExtension;
            // IsOwner must come first, because it fills the BarCollection that the rest of this
            // method reads. CanRun is reached only when ownership holds.
            if (IsOwner(element) == true && ((SourceAdapters.IOperationGuard)BarLookup).CanRun() == true)
            {
                // Builder state and the load counter are reset before loading, so a result from an
                // earlier element cannot leak into this run.
                GeometryBuilder.ResetCache();
                ext.GetBeamData().LoadCount = 0;
                // Zjišťuji, jestli element obsahuje data této extenze
                List<Element> categorys = new List<Element>();
                // Lists which extension ids have data stored on the element. Previously saved
                // settings are loaded only when this extension's own name is among them.
                List<string> extensionsIds = ThisExtension.Revit.Parameters.GetExtensionsIdFromElement(element, ref categorys);
                if (extensionsIds.Contains(ThisApplication.Context2.Extension.Name))
                {
                    // Rebars and elements are collected only when loading from the host succeeds
                    // and the status is Ok. Otherwise the run continues with the template alone.
                    if (ext.Revit.Parameters.LoadFromHost(element) && ext.GetBeamData().Status == REX.Common.REXExtensionData.OperationStatus.OperationStatusOk)
                    {
                        AddRebarsOfElement(element, ext);
                        CollectElements(element, ext);
                    }
                }
                // Zjišťuji jestli je vybraná šablona platná
                ext.GetBeamData().LoadCount = 0;
                // && binds tighter than ||. The test therefore reads (template loaded and status
                // neither new nor error data) or an empty template path. LoadFromFile is still
                // called first, but an empty path passes whatever it returns.
                if (ext.System.LoadFromFile(templateFile) &&
                    (ext.GetBeamData().Status != REX.Common.REXExtensionData.OperationStatus.OperationStatusNewExtension && ext.GetBeamData().Status != REX.Common.REXExtensionData.OperationStatus.OperationStatusErrorData) || templateFile == "")
                {
                    // The rebar counter restarts so that progress steps line up from the first
                    // rebar of this run.
                    rebarCounter = 0;
                    // The handler is attached only around the base run. Each rebar the lookup
                    // reports then advances the counter, and detaching afterwards keeps later runs
                    // from counting twice.
                    BarLookup.RebarProcessed += new ReinforcementSources.BarTypeLookup.RebarProcessedHandler(OnRebarProcessed);
                    base.OnSetDialogs();
                    // Calls the base implementation directly. The override OnRun in this class,
                    // which copies the dialog values back into beam data, is not part of this
                    // path.
                    base.OnRun();
                    // A newly created delegate for the same instance and method compares equal to
                    // the attached one, so this removes the handler added above.
                    BarLookup.RebarProcessed -= new ReinforcementSources.BarTypeLookup.RebarProcessedHandler(OnRebarProcessed);
                    // Cleanup runs before returning success. It tops up the progress bar and
                    // empties the lookup, collection, geometry cache and rebar lists.
                    SolveDelete();
                    return new List<string>();
                }
            }
            // Reached on every failure. The messages are gathered before SolveDelete empties the
            // collections they are read from.
            List<string> Texts = SolveSendMessageToSoft(ext);
            SolveDelete(); 
            return Texts;
        }
        //----------------------------------------------------------
        public List<string> Execute( List<object> elements, string templateFile, bool SubElements )
        {
            // Multi-element version of Execute. It differs only in looping the ownership-data load
            // over the selection before a single template check and a single run.
            BeamReinforcementExtension ext = (BeamReinforcementExtension)ThisExtension;
            // The list overload of IsOwner must succeed and fill BarCollection before anything
            // else here runs.
            if (IsOwner(elements) == true && ((SourceAdapters.IOperationGuard)BarLookup).CanRun() == true)
            {
                GeometryBuilder.ResetCache();
                ext.GetBeamData().LoadCount = 0;
                // Each element is checked for this extension's stored data on its own. Elements
                // without it add nothing, but the loop goes on.
                for (int i = 0; i < elements.Count; i++)
                {
                    // An entry that is not an Element becomes null here and is still passed on to
                    // the parameter lookup.
                    Element element = elements[i] as Element;
                    // Zjišťuji, jestli element obsahuje data této extenze
                    List<Element> categorys = new List<Element>();
                    List<string> extensionsIds = ThisExtension.Revit.Parameters.GetExtensionsIdFromElement(element, ref categorys);
                    if (extensionsIds.Contains(ThisApplication.Context2.Extension.Name))
                    {
                        if (ext.Revit.Parameters.LoadFromHost(element) && ext.GetBeamData().Status == REX.Common.REXExtensionData.OperationStatus.OperationStatusOk)
                        {
                            AddRebarsOfElement(element, ext);
                            CollectElements(element, ext);
                        }
                    }
                    // This reset also leaves the load counter at zero before the template check
                    // below, just as the single-element version does.
                    ext.GetBeamData().LoadCount = 0;
                }
                // Zjišťuji jestli je vybraná šablona platná
                if (ext.System.LoadFromFile(templateFile) &&
                    (ext.GetBeamData().Status != REX.Common.REXExtensionData.OperationStatus.OperationStatusNewExtension && ext.GetBeamData().Status != REX.Common.REXExtensionData.OperationStatus.OperationStatusErrorData) || templateFile == "")
                {
                    // Same run sequence as the single-element Execute: reset the counter, attach
                    // the progress handler, set up dialogs, run the base generation, detach, clean
                    // up.
                    rebarCounter = 0;
                    BarLookup.RebarProcessed += new ReinforcementSources.BarTypeLookup.RebarProcessedHandler(OnRebarProcessed);
                    base.OnSetDialogs();
                    // As in the other overload, this calls the base OnRun, so the override in this
                    // class does not run here.
                    base.OnRun();
                    BarLookup.RebarProcessed -= new ReinforcementSources.BarTypeLookup.RebarProcessedHandler(OnRebarProcessed);
                    SolveDelete();
                    return new List<string>();
                }
            }
            // Failure texts are collected before SolveDelete clears the error sources.
            List<string> Texts = SolveSendMessageToSoft(ext);
            SolveDelete(); 
            return Texts;
        }

        /// <summary>
        /// Valid only if the template loads with status Ok and its span geometry equals the given
        /// data once the given offsets are copied onto it. Offsets therefore never decide the
        /// result. Any other status returns false.
        /// </summary>
        public bool IsValidTemplate(REXElementData data, string templateFile)
        {
            BeamReinforcementExtension ext = (BeamReinforcementExtension)ThisExtension;
            // Zjišťuji jestli je vybraná šablona platná
            ext.GetBeamData().LoadCount = 0;
            // LoadCount is cleared just before this load, as in Execute, so each template load
            // starts from the same counter state.
            if (ext.System.LoadFromFile(templateFile) && ext.GetBeamData().Status == REX.Common.REXExtensionData.OperationStatus.OperationStatusOk)
            {
                REX.DReinfBeam.DataGeometry DataGeom = data as REX.DReinfBeam.DataGeometry;
                // Copying the data's offsets onto the loaded geometry writes into the extension's
                // live span geometry, not into a copy.
                ext.GetBeamData().SpanGeometry.Xoffset = DataGeom.Xoffset;
                ext.GetBeamData().SpanGeometry.Yoffset = DataGeom.Yoffset;
                if (ext.GetBeamData().SpanGeometry != DataGeom)
                        return false;
                return true;
            }
            return false;
        }

        #endregion

        //----------------------------------------------------------
        public override bool OnClear()
        {
            // Passes straight to the base class.
            return base.OnClear();
        }
        //----------------------------------------------------------
        public override bool OnDataLoaded(bool loaded)
        {
            // Always reports false, whatever the loaded flag is.
            return false;
        }
        //----------------------------------------------------------
        public override void OnCreate()
        {
            // Moves stored beam data into the API dialog objects. Nothing is filled unless extra
            // objects were supplied and, after conversion, at least one analytical beam exists.
            BeamReinforcementExtension ext = (BeamReinforcementExtension)ThisExtension;

            // A beam data object with no source program set is assigned RST, which matches the Rst
            // analysis source used by IsOwner.
            if(ext.GetBeamData().SourceProgram == REX.DReinfBeam.eSourceProgram.NotSet)
                    ext.GetBeamData().SourceProgram = REX.DReinfBeam.eSourceProgram.RST;

            if (ext.GetExtraObjects().Count != 0)
            {
                // Converts the supplied objects into analytical beams and applies their parameter
                // states. The count checked next depends on this call.
                ConvertDataToRST(ext.GetExtraObjects());
                if (BarCollection.CountAnalytical() == 0)
                {
                    // With no analytical beam there is nothing to detail. Creation is marked as
                    // failed and every dialog object is left unfilled.
                    ext.SetCreateFail();
                    return;
                }
                OnSetDialogs();
                // The section is always set to rectangular. Width, height, length and slab height
                // come straight from the span geometry.
                ext.GetGeometry().Type = REX.API.Reinforcement.Beam.SectionType.Rectangular;
                ext.GetGeometry().WidthBeam  = ext.GetBeamData().SpanGeometry.GeomBBeam;
                ext.GetGeometry().HeightBeam = ext.GetBeamData().SpanGeometry.GeomHBeam;
                ext.GetGeometry().LengthBeam = ext.GetBeamData().SpanGeometry.GeomLength;
                ext.GetGeometry().HeightSlab = ext.GetBeamData().SpanGeometry.GeomH1;
                // Prevzani vsech nastavitelnych dat
                //Pole
                for (int i = 0; i < ext.GetBeamData().SpanGeometry.GeomNumberSpan; i++)
                {
                    // Spans are added in stored order, so span i here matches index i in every
                    // per-span array read below.
                    ext.GetGeometry().AddSpan(ext.GetBeamData().SpanGeometry.GeomSpan[i]);
                }
                //Podpora
                for (int i = 0; i < ext.GetBeamData().SpanGeometry.GeomNumberSupp; i++)
                {
                    // Builds one Support for each stored support width.
                    REX.API.Reinforcement.Beam.Support support = new REX.API.Reinforcement.Beam.Support();
                    
                    // A support whose connect flags include DOWN_SEPERATE becomes a span end.
                    // Otherwise it is continuous.
                    if( (ext.GetBeamData().SpanGeometry.GeomSuppConnect[i] & REX.DReinfBeam.TypeSupportConnect.DOWN_SEPERATE ) != 0)
                        support.Type = REX.API.Reinforcement.Beam.SupportType.SpanEnd;
                    else
                        support.Type = REX.API.Reinforcement.Beam.SupportType.ContinuousSpan;

                    // The same connect value is reread as SupportConnectFlags. An upper connection
                    // on either side sets the place to the right side.
                    SupportTypes.SupportConnectFlags place = (SupportTypes.SupportConnectFlags)ext.GetBeamData().SpanGeometry.GeomSuppConnect[i];
                    if (  ( place & SupportTypes.SupportConnectFlags.UpLeftExist ) != 0 || (place & SupportTypes.SupportConnectFlags.UpRightExist) != 0)
                        support.Place = SupportPlace.RightSide;

                    // If the place is still Undefined after that, the type is set to End,
                    // replacing the span-end or continuous type chosen above.
                    if (support.Place == SupportPlace.Undefined)
                        support.Type = SupportType.End;
                    support.Width = ext.GetBeamData().SpanGeometry.GeomSupp[i];

                    ext.GetGeometry().AddSupport(support);
                }
                // Pruty v poli + specialni vyztuz
                ext.GetBarsMain().BarBottom            = ToRebar(ext.GetBeamData().Shear.BottomBarItem, ext.GetBeamData().Shear.BottomBarInfo);
                // Main bars are paired field by field with the shear section of the beam data.
                // OnRun writes each field back to the same partner, so the pairs below must stay
                // in step with that method.
                ext.GetBarsMain().BarTop               = ToRebar(ext.GetBeamData().Shear.TopBarItem, ext.GetBeamData().Shear.TopBarInfo);
                ext.GetBarsMain().HookBottom           = ToHook(ext.GetBeamData().Shear.StirrupSection);
                ext.GetBarsMain().HookTop              = ToHook(ext.GetBeamData().Shear.TopSection);
                // For example, BendingLengthTopStartBar takes BottomStartOffset, and OnRun stores
                // BendingLengthTopStartBar back into BottomStartOffset.
                ext.GetBarsMain().BendingLengthTopStartBar    = ext.GetBeamData().Shear.BottomStartOffset;
                ext.GetBarsMain().BendingLengthTopEndBar      = ext.GetBeamData().Shear.BottomEndOffset;
                ext.GetBarsMain().NumberBarBottom      = ext.GetBeamData().Shear.Order;
                ext.GetBarsMain().NumberBarTop         = ext.GetBeamData().Shear.Index;
                ext.GetBarsMain().BendingLengthBottomStartBar = ext.GetBeamData().Shear.TopStartOffset;
                ext.GetBarsMain().BendingLengthBottomEndBar   = ext.GetBeamData().Shear.Depth;
                ext.GetBarsMain().DivideOverSupport           = ext.GetBeamData().Shear.HasStirrups;
                ext.GetBarsMain().LengthSupport               = ext.GetBeamData().Shear.SpacingOffset;
                // Staticka vyztuz
                ext.GetStirrups().BarStirrup           = ToRebar(ext.GetBeamData().Concrete.SpanBarSet, ext.GetBeamData().Concrete.SpanStirrups);
                ext.GetStirrups().BarAdditionalLongitudinal = ToRebar(ext.GetBeamData().Concrete.MiddleBarSet, ext.GetBeamData().Concrete.MiddleStirrups);
                ext.GetStirrups().BarAdditionalStirrup = ToRebar(ext.GetBeamData().Concrete.EndBarSet, ext.GetBeamData().Concrete.EndStirrups);
                ext.GetStirrups().HookStirrup          = ToHook(ext.GetBeamData().Concrete.GetStirrupHook());
                ext.GetStirrups().HookAdditionalStirrup= ToHook(ext.GetBeamData().Concrete.SideGroup);
                ext.GetStirrups().Checked              = ext.GetBeamData().Concrete.IsLocked;
                ext.GetStirrups().Cover                = ToCover(ext.GetBeamData().Concrete.LinkSet);
                ext.GetStirrups().Space                = ext.GetBeamData().Concrete.EndSpacing;
                // Maps the stored layout kind to a stirrup shape: Default0 to First, Default1 to
                // Second, Default3 to Special, Default2 to Free. Any other kind leaves TypeShape
                // unchanged. OnRun applies the reverse mapping.
                switch (ext.GetBeamData().Concrete.LayoutKind)
                {
                    case DesignModes.DesignMode.Default0: ext.GetStirrups().TypeShape = StirrupShape.First_Shape; break;
                    case DesignModes.DesignMode.Default1: ext.GetStirrups().TypeShape = StirrupShape.Second_Shape; break;
                    case DesignModes.DesignMode.Default3: ext.GetStirrups().TypeShape = StirrupShape.Special_Shape; break;
                    case DesignModes.DesignMode.Default2: ext.GetStirrups().TypeShape = StirrupShape.Free_Shape; break;
                }
                // The left and right support check boxes read IsContinuous and IsCantilever, and
                // OnRun writes them back to the same two fields.
                ext.GetStirrupsDistribution().CheckedLeftSupport         = ext.GetBeamData().ResultSet.IsContinuous;
                ext.GetStirrupsDistribution().CheckedRightSupport        = ext.GetBeamData().ResultSet.IsCantilever;
                ext.GetStirrupsDistribution().DistanceOnLeftEdgeSupport  = ext.GetBeamData().ResultSet.DistanceOnLeftEdgeSupport;
                ext.GetStirrupsDistribution().DistanceOnRightEdgeSupport = ext.GetBeamData().ResultSet.DistanceOnRightEdgeSupport;
                ext.GetStirrupsDistribution().DistanceToLeftEdgeSupport  = ext.GetBeamData().ResultSet.DistanceToLeftEdgeSupport;
                ext.GetStirrupsDistribution().DistanceToRightEdgeSupport = ext.GetBeamData().ResultSet.DistanceToRightEdgeSupport;

                ext.GetStirrupsDistribution().CheckedDifferentDistributionAdditionalStirrup = ext.GetBeamData().Concrete.HasSecondLayer;
                ext.GetStirrupsDistribution().SpacingAdditionalStirrup = ext.GetBeamData().Concrete.LinkSpacing;

                for (int i = 0; i < ext.GetBeamData().SpanGeometry.GeomNumberSpan; i++)
                {
                    // One distribution parameter set per span. It holds three zone distances,
                    // three zone lengths, the edge distances and the free-distribution text.
                    REX.API.Reinforcement.Beam.DistributionParam param = new REX.API.Reinforcement.Beam.DistributionParam();
                    param.DistanceFirstZone  = ext.GetBeamData().ResultSet.GetPrimaryArea(i);
                    param.DistanceSecondZone = ext.GetBeamData().ResultSet.GetSpecialArea(i);
                    param.DistanceThirdZone  = ext.GetBeamData().ResultSet.GetExtraArea(i);
                    param.LengthFirstZone    = ext.GetBeamData().ResultSet.GetDepth(i);
                    param.LengthSecondZone   = ext.GetBeamData().ResultSet.GetNetDepth(i);
                    param.LengthThirdZone    = ext.GetBeamData().ResultSet.GetPitch(i);
                    param.DistanceToLeftEdge = ext.GetBeamData().ResultSet.GetOffset(i);
                    param.DistanceToRightEdge = ext.GetBeamData().ResultSet.GetLength(i);
                    param.FreeDistribution   = ext.GetBeamData().ResultSet.GetBarName(i);
                    // Each stored bar kind is mapped to a distribution type, and the matching
                    // BarNumbers code is rewritten: 2 for spacing-and-length, 1 for free, 3 for
                    // free symmetric, 0 otherwise. A free symmetric kind is shown as
                    // FreeDistribution.
                    switch (ext.GetBeamData().ResultSet.Kinds[i])
                    {
                        case BarKinds.BarKind.SpacingAndLength:
                            param.TypeDistance = REX.API.Reinforcement.Beam.DistributionType.SpacingAndLength;
                            ext.GetBeamData().ResultSet.BarNumbers[i] = 2;
                            break;
                        case BarKinds.BarKind.Free:
                            param.TypeDistance = REX.API.Reinforcement.Beam.DistributionType.FreeDistribution;
                            ext.GetBeamData().ResultSet.BarNumbers[i] = 1;
                            break;
                        case BarKinds.BarKind.FreeSymmetric:
                            param.TypeDistance = REX.API.Reinforcement.Beam.DistributionType.FreeDistribution;
                            ext.GetBeamData().ResultSet.BarNumbers[i] = 3;
                            break;
                        default:
                            param.TypeDistance = REX.API.Reinforcement.Beam.DistributionType.Undefined;
                            ext.GetBeamData().ResultSet.BarNumbers[i] = 0;
                            break;
                    }
                    // Writes the free-distribution name back into the result set unchanged, after
                    // the switch has set BarNumbers.
                    ext.GetBeamData().ResultSet.SetBarName(i, param.FreeDistribution);
                    ext.GetStirrupsDistribution().AddDistributionParam(i, param);
                }

                for (int i = 0; i < ext.GetBeamData().SpanGeometry.GeomNumberSpan; i++)
                {
                    // Additional bars from the auxiliary span data. Supports are numbered 0 to n
                    // for n spans, with support 0 added only in the first pass. Two spans thus
                    // give supports 0, 1 and 2.
                    REX.API.Reinforcement.Beam.ReinforcementParam param = new REX.API.Reinforcement.Beam.ReinforcementParam();
                    // Only the first span adds its left support, index 0, from the Span arrays.
                    if( i == 0)
                    {
                        param.Checked = ext.GetBeamData().AuxSpanData.SpanHasBars[i];
                        param.Bar = ToRebar(ext.GetBeamData().AuxSpanData.SpanBarSets[i], ext.GetBeamData().AuxSpanData.SpanStirrupSets[i]);
                        param.Hook = ToHook(ext.GetBeamData().AuxSpanData.SpanBarGroups[i]);
                        param.LengthEdgeStart = ext.GetBeamData().AuxSpanData.SpanLeftCover[i];
                        param.LengthEdgeEnd = ext.GetBeamData().AuxSpanData.SpanRightCover[i];
                        param.NumberBar = ext.GetBeamData().AuxSpanData.SpanBarCounts[i];

                        ext.GetAdditionalBarsSecond().AddOnSupport(i, param);
                    }
                    // Every span then adds its right support, index i + 1, from the Bottom arrays
                    // at index i.
                    param = new REX.API.Reinforcement.Beam.ReinforcementParam();
                    param.Checked = ext.GetBeamData().AuxSpanData.BottomHasBars[i];
                    param.Bar = ToRebar(ext.GetBeamData().AuxSpanData.BottomBarSets[i], ext.GetBeamData().AuxSpanData.BottomStirrupSets[i]);
                    param.Hook = ToHook(ext.GetBeamData().AuxSpanData.BottomBarGroups[i]);
                    param.LengthEdgeStart = ext.GetBeamData().AuxSpanData.BottomLeftCover[i];
                    param.LengthEdgeEnd = ext.GetBeamData().AuxSpanData.BottomRightCover[i];
                    param.NumberBar = ext.GetBeamData().AuxSpanData.BottomBarCounts[i];

                    // With three spans these calls fill supports 1, 2 and 3 from Bottom entries 0,
                    // 1 and 2.
                    ext.GetAdditionalBarsSecond().AddOnSupport(i + 1, param);
                }

                for (int i = 0; i < ext.GetBeamData().SpanGeometry.GeomNumberSpan; i++)
                {
                    // The same support numbering as above, read from the main span data. This set
                    // also gets one side-bar entry per span.
                    REX.API.Reinforcement.Beam.ReinforcementParam param = new REX.API.Reinforcement.Beam.ReinforcementParam();
                    if( i == 0)
                    {
                        param.Checked = ext.GetBeamData().SpanData.SpanHasBars[i];
                        param.Bar = ToRebar(ext.GetBeamData().SpanData.SpanBarSets[i], ext.GetBeamData().SpanData.SpanStirrupSets[i]);
                        param.Hook = ToHook(ext.GetBeamData().SpanData.SpanBarGroups[i]);
                        param.LengthEdgeStart = ext.GetBeamData().SpanData.SpanLeftCover[i];
                        param.LengthEdgeEnd = ext.GetBeamData().SpanData.SpanRightCover[i];
                        param.NumberBar = ext.GetBeamData().SpanData.SpanBarCounts[i];

                        ext.GetAdditionalBarsFirst().AddOnSupport(i, param);
                    }
                    param = new REX.API.Reinforcement.Beam.ReinforcementParam();
                    param.Checked = ext.GetBeamData().SpanData.BottomHasBars[i];
                    param.Bar = ToRebar(ext.GetBeamData().SpanData.BottomBarSets[i], ext.GetBeamData().SpanData.BottomStirrupSets[i]);
                    param.Hook = ToHook(ext.GetBeamData().SpanData.BottomBarGroups[i]);
                    param.LengthEdgeStart = ext.GetBeamData().SpanData.BottomLeftCover[i];
                    param.LengthEdgeEnd = ext.GetBeamData().SpanData.BottomRightCover[i];
                    param.NumberBar = ext.GetBeamData().SpanData.BottomBarCounts[i];

                    // The right support of span i goes in at index i + 1, as in the auxiliary set.
                    ext.GetAdditionalBarsFirst().AddOnSupport(i + 1, param);

                    // Side bars belong to the span rather than to a support. They are read from
                    // the Side arrays and added with AddOnSpan at index i.
                    param = new REX.API.Reinforcement.Beam.ReinforcementParam();
                    param.Checked = ext.GetBeamData().SpanData.SideHasBars[i];
                    param.Bar = ToRebar(ext.GetBeamData().SpanData.SideBarSets[i], ext.GetBeamData().SpanData.SideStirrupSets[i]);
                    param.Hook = ToHook(ext.GetBeamData().SpanData.SideBarGroups[i]);
                    param.LengthEdgeStart = ext.GetBeamData().SpanData.SideLeftCover[i];
                    param.LengthEdgeEnd = ext.GetBeamData().SpanData.SideRightCover[i];
                    param.NumberBar = ext.GetBeamData().SpanData.SideBarCounts[i];

                    ext.GetAdditionalBarsFirst().AddOnSpan( i, param );
                }

                // Builds the required reinforcement list for the dialog, one entry for each stored
                // calculation point.
                List <REX.API.Reinforcement.Beam.ReinfAreaBeam> tempReqReinf = new List<REX.API.Reinforcement.Beam.ReinfAreaBeam>() ;

                for (int i = 0; i < ext.GetBeamData().ExtraSpans.AreaCount(); i++)
                {
                    // Each stored area is cast to the calculation-point beam type. Only position,
                    // top area and bottom area are carried over.
                    REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaBeam buf = ext.GetBeamData().ExtraSpans.ReinfAreas[i] as REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaBeam;
                    REX.API.Reinforcement.Beam.ReinfAreaBeam ReqParam = new REX.API.Reinforcement.Beam.ReinfAreaBeam();
                    ReqParam.Position = buf.Position;
                    ReqParam.TopArea = buf.ReinfAlongTop;
                    ReqParam.BottomArea = buf.ReinfAlongBottom;
                    tempReqReinf.Add( ReqParam );
                }
                // The whole list is handed over at once and replaces what the areas object held
                // before.
                ext.GetReinforcementAreas().SetRequiredReinforcement(tempReqReinf);
            }
        }
        //----------------------------------------------------------
        public override void OnRun()
        {
            // Reverse of OnCreate. It writes the dialog values back into the beam data, refills
            // the rebar lists, resets each section, and then runs the base generation with
            // progress shown.
            BeamReinforcementExtension ext = (BeamReinforcementExtension)ThisExtension;

            #region Vystupni hodnoty

            // Each main-bar field goes back to the shear field OnCreate read it from. Changing one
            // side without the other would swap values on every open and run.
            ext.GetBeamData().Shear.BottomStartOffset    = ext.GetBarsMain().BendingLengthTopStartBar;
            ext.GetBeamData().Shear.BottomEndOffset      = ext.GetBarsMain().BendingLengthTopEndBar;
            ext.GetBeamData().Shear.Order             = ext.GetBarsMain().NumberBarBottom;
            ext.GetBeamData().Shear.Index                = ext.GetBarsMain().NumberBarTop;
            ext.GetBeamData().Shear.TopStartOffset = ext.GetBarsMain().BendingLengthBottomStartBar;
            ext.GetBeamData().Shear.Depth   = ext.GetBarsMain().BendingLengthBottomEndBar;
            ext.GetBeamData().Shear.HasStirrups        = ext.GetBarsMain().DivideOverSupport;
            ext.GetBeamData().Shear.SpacingOffset            = ext.GetBarsMain().LengthSupport;

            //        Nejprovm ulozim parametry, ktere se da menit
            ext.GetBeamData().Concrete.IsLocked  = ext.GetStirrups().Checked;
            // Stirrup spacing is stored in EndSpacing, the same field OnCreate reads into Space.
            ext.GetBeamData().Concrete.EndSpacing    = ext.GetStirrups().Space;
            // Inverse of the mapping in OnCreate. An unmatched shape leaves LayoutKind as it was.
            switch (ext.GetStirrups().TypeShape)
            {
                case StirrupShape.First_Shape:
                    ext.GetBeamData().Concrete.LayoutKind = DesignModes.DesignMode.Default0; break;
                case StirrupShape.Second_Shape:
                    ext.GetBeamData().Concrete.LayoutKind = DesignModes.DesignMode.Default1; break;
                case StirrupShape.Special_Shape:
                    ext.GetBeamData().Concrete.LayoutKind = DesignModes.DesignMode.Default3; break;
                case StirrupShape.Free_Shape:
                    ext.GetBeamData().Concrete.LayoutKind = DesignModes.DesignMode.Default2; break;
            }
            ext.GetBeamData().ResultSet.IsContinuous = ext.GetStirrupsDistribution().CheckedLeftSupport;
            ext.GetBeamData().ResultSet.IsCantilever = ext.GetStirrupsDistribution().CheckedRightSupport;
            ext.GetBeamData().ResultSet.DistanceOnLeftEdgeSupport = ext.GetStirrupsDistribution().DistanceOnLeftEdgeSupport;
            ext.GetBeamData().ResultSet.DistanceOnRightEdgeSupport = ext.GetStirrupsDistribution().DistanceOnRightEdgeSupport;
            ext.GetBeamData().ResultSet.DistanceToLeftEdgeSupport = ext.GetStirrupsDistribution().DistanceToLeftEdgeSupport;
            ext.GetBeamData().ResultSet.DistanceToRightEdgeSupport = ext.GetStirrupsDistribution().DistanceToRightEdgeSupport;

            // The different-distribution flag and spacing for extra stirrups go back to
            // HasSecondLayer and LinkSpacing.
            ext.GetBeamData().Concrete.HasSecondLayer = ext.GetStirrupsDistribution().CheckedDifferentDistributionAdditionalStirrup;
            ext.GetBeamData().Concrete.LinkSpacing = ext.GetStirrupsDistribution().SpacingAdditionalStirrup;

            // Per-span distributions are written back only for spans whose parameter set exists. A
            // null entry leaves that span's stored values untouched.
            for (int i = 0; i < ext.GetBeamData().SpanGeometry.GeomNumberSpan; i++)
            {
                REX.API.Reinforcement.Beam.DistributionParam param = ext.GetStirrupsDistribution().GetDistributionParam(i);
                if (param != null)
                {
                    ext.GetBeamData().ResultSet.SetPrimaryArea(i, param.DistanceFirstZone);
                    ext.GetBeamData().ResultSet.SetSpecialArea(i, param.DistanceSecondZone);
                    ext.GetBeamData().ResultSet.SetExtraArea(i, param.DistanceThirdZone);
                    ext.GetBeamData().ResultSet.SetSpacing(i, param.LengthFirstZone);
                    // The second zone length is passed through ValidateKind rather than a plain
                    // setter, and the third zone length goes to SetPitch.
                    ext.GetBeamData().ResultSet.ValidateKind(i, param.LengthSecondZone);
                    ext.GetBeamData().ResultSet.SetPitch(i, param.LengthThirdZone);
                    ext.GetBeamData().ResultSet.SetOffset(i, param.DistanceToLeftEdge);
                    ext.GetBeamData().ResultSet.SetLength(i, param.DistanceToRightEdge);

                    // Maps the distribution type back to a bar kind and BarNumbers code:
                    // spacing-and-length gives 2, free gives 1, free symmetric gives 3, anything
                    // else gives None and 0.
                    switch (param.TypeDistance)
                    {
                        case REX.API.Reinforcement.Beam.DistributionType.SpacingAndLength:
                            ext.GetBeamData().ResultSet.Kinds[i] = BarKinds.BarKind.SpacingAndLength;
                            ext.GetBeamData().ResultSet.BarNumbers[i] = 2;
                            break;
                        case REX.API.Reinforcement.Beam.DistributionType.FreeDistribution:
                            ext.GetBeamData().ResultSet.Kinds[i] = BarKinds.BarKind.Free;
                            ext.GetBeamData().ResultSet.BarNumbers[i] = 1;
                            break;
                        case REX.API.Reinforcement.Beam.DistributionType.FreeDistributionSymetric:
                            ext.GetBeamData().ResultSet.Kinds[i] = BarKinds.BarKind.FreeSymmetric;
                            ext.GetBeamData().ResultSet.BarNumbers[i] = 3;
                            break;
                        default:
                            ext.GetBeamData().ResultSet.Kinds[i] = BarKinds.BarKind.None;
                            ext.GetBeamData().ResultSet.BarNumbers[i] = 0;
                            break;
                    }
                    ext.GetBeamData().ResultSet.SetBarName(i, param.FreeDistribution);
                }
            }

            // Auxiliary additional bars. The right support of span i is stored in the Bottom
            // arrays at i and, when a next span exists, is also copied as that span's left-support
            // entry in the Span arrays at i + 1.
            for (int i = 0; i < ext.GetBeamData().SpanGeometry.GeomNumberSpan; i++)
            {
                REX.API.Reinforcement.Beam.ReinforcementParam param = ext.GetAdditionalBarsSecond().GetOnSupport(i + 1);
                // Cleared first, so a span whose right-support parameter set is missing ends up
                // without bars.
                ext.GetBeamData().AuxSpanData.BottomHasBars[i] = false;
                if (param != null)
                {
                    // StoreBar always clears the material name. The bar name changes only when the
                    // library lookup returns a non-empty name.
                    StoreBar( param.Bar, ref ext.GetBeamData().AuxSpanData.BottomBarKeys[i], ref ext.GetBeamData().AuxSpanData.BottomBarSpecs[i] );
                    StoreHook(param.Hook, ref ext.GetBeamData().AuxSpanData.MiddleBarKeys[i]);
                    ext.GetBeamData().AuxSpanData.BottomHasBars[i] = param.Checked;
                    ext.GetBeamData().AuxSpanData.BottomLeftCover[i] = param.LengthEdgeStart;
                    ext.GetBeamData().AuxSpanData.BottomRightCover[i] = param.LengthEdgeEnd;
                    ext.GetBeamData().AuxSpanData.BottomBarCounts[i] = param.NumberBar;
                    // The last span has no following span. For three spans, support 3 is stored
                    // only in the Bottom arrays at index 2.
                    if (i < ext.GetBeamData().SpanGeometry.GeomNumberSpan - 1)
                    {
                        // Copies the same support into the next span's left-support slots. Left
                        // and right lengths cross over: BottomLeftCover goes to SpanRightCover and
                        // BottomRightCover to SpanLeftCover.
                        ext.GetBeamData().AuxSpanData.SpanBarKeys[i + 1] = ext.GetBeamData().AuxSpanData.BottomBarKeys[i];
                        ext.GetBeamData().AuxSpanData.SpanBarSpecs[i + 1] = ext.GetBeamData().AuxSpanData.BottomBarSpecs[i];
                        ext.GetBeamData().AuxSpanData.TopBarKeys[i + 1] = ext.GetBeamData().AuxSpanData.MiddleBarKeys[i];
                        ext.GetBeamData().AuxSpanData.SpanHasBars[i + 1] = ext.GetBeamData().AuxSpanData.BottomHasBars[i];
                        ext.GetBeamData().AuxSpanData.SpanRightCover[i + 1]   = ext.GetBeamData().AuxSpanData.BottomLeftCover[i];
                        ext.GetBeamData().AuxSpanData.SpanLeftCover[i + 1] = ext.GetBeamData().AuxSpanData.BottomRightCover[i];
                        ext.GetBeamData().AuxSpanData.SpanBarCounts[i + 1] = ext.GetBeamData().AuxSpanData.BottomBarCounts[i];
                    }
                }
                else
                {
                    // With no parameter set for this support, the next span's left-support bars
                    // are turned off as well.
                    if (i + 1 < ext.GetBeamData().SpanGeometry.GeomNumberSpan)
                        ext.GetBeamData().AuxSpanData.SpanHasBars[i + 1] = false;
                }
                // Support 0 has no previous span to copy from, so the first span reads it directly
                // from index 0.
                if (i == 0)
                {
                    param = ext.GetAdditionalBarsSecond().GetOnSupport(i);
                    if (param != null)
                    {
                        StoreBar(param.Bar, ref ext.GetBeamData().AuxSpanData.SpanBarKeys[i], ref ext.GetBeamData().AuxSpanData.SpanBarSpecs[i]);
                        StoreHook(param.Hook, ref ext.GetBeamData().AuxSpanData.TopBarKeys[i]);
                        ext.GetBeamData().AuxSpanData.SpanHasBars[i] = param.Checked;
                        ext.GetBeamData().AuxSpanData.SpanLeftCover[i] = param.LengthEdgeStart;
                        ext.GetBeamData().AuxSpanData.SpanRightCover[i]   = param.LengthEdgeEnd;
                        ext.GetBeamData().AuxSpanData.SpanBarCounts[i] = param.NumberBar;
                    }
                }

                // Side bars of this span. If no parameter set exists, the stored side values stay
                // as they were.
                param = ext.GetAdditionalBarsSecond().GetOnSpan(i);
                if (param != null)
                {
                    StoreBar(param.Bar, ref ext.GetBeamData().AuxSpanData.SideBarKeys[i], ref ext.GetBeamData().AuxSpanData.SideBarSpecs[i]);
                    StoreHook(param.Hook, ref ext.GetBeamData().AuxSpanData.LinkKeys[i]);
                    ext.GetBeamData().AuxSpanData.SideHasBars[i] = param.Checked;
                    ext.GetBeamData().AuxSpanData.SideLeftCover[i] = param.LengthEdgeStart;
                    ext.GetBeamData().AuxSpanData.SideRightCover[i] = param.LengthEdgeEnd;
                    ext.GetBeamData().AuxSpanData.SideBarCounts[i] = param.NumberBar;
                }
            }

            // The same write-back as above for the main additional bar set.
            for (int i = 0; i < ext.GetBeamData().SpanGeometry.GeomNumberSpan; i++)
            {
                REX.API.Reinforcement.Beam.ReinforcementParam param = ext.GetAdditionalBarsFirst().GetOnSupport(i + 1);
                // Both side and bottom flags start false for each span. A missing parameter set
                // therefore means no bars there.
                ext.GetBeamData().SpanData.SideHasBars[i] = false;
                ext.GetBeamData().SpanData.BottomHasBars[i] = false;
                if (param != null)
                {
                    StoreBar(param.Bar, ref ext.GetBeamData().SpanData.BottomBarKeys[i], ref ext.GetBeamData().SpanData.BottomBarSpecs[i]);
                    StoreHook(param.Hook, ref ext.GetBeamData().SpanData.MiddleBarKeys[i]);
                    ext.GetBeamData().SpanData.BottomHasBars[i] = param.Checked;
                    ext.GetBeamData().SpanData.BottomLeftCover[i] = param.LengthEdgeStart;
                    ext.GetBeamData().SpanData.BottomRightCover[i] = param.LengthEdgeEnd;
                    ext.GetBeamData().SpanData.BottomBarCounts[i] = param.NumberBar;
                    // Only spans before the last copy their right support into the next span's
                    // left-support slots, with the two lengths crossing over as in the auxiliary
                    // set.
                    if (i < ext.GetBeamData().SpanGeometry.GeomNumberSpan - 1)
                    {
                        ext.GetBeamData().SpanData.SpanBarKeys[i + 1] = ext.GetBeamData().SpanData.BottomBarKeys[i];
                        ext.GetBeamData().SpanData.SpanBarSpecs[i + 1] = ext.GetBeamData().SpanData.BottomBarSpecs[i];
                        ext.GetBeamData().SpanData.TopBarKeys[i + 1] = ext.GetBeamData().SpanData.MiddleBarKeys[i];
                        ext.GetBeamData().SpanData.SpanHasBars[i + 1] = ext.GetBeamData().SpanData.BottomHasBars[i];
                        ext.GetBeamData().SpanData.SpanRightCover[i + 1]   = ext.GetBeamData().SpanData.BottomLeftCover[i];
                        ext.GetBeamData().SpanData.SpanLeftCover[i + 1] = ext.GetBeamData().SpanData.BottomRightCover[i];
                        ext.GetBeamData().SpanData.SpanBarCounts[i + 1] = ext.GetBeamData().SpanData.BottomBarCounts[i];
                    }
                }
                else
                {
                    // Without a right-support parameter set, the next span's left-support bars are
                    // switched off.
                    if (i + 1 < ext.GetBeamData().SpanGeometry.GeomNumberSpan)
                        ext.GetBeamData().SpanData.SpanHasBars[i + 1] = false;
                }

                // The first span alone reads support 0 from the main additional bar set.
                if (i == 0)
                {
                    param = ext.GetAdditionalBarsFirst().GetOnSupport(i);
                    if (param != null)
                    {
                        StoreBar(param.Bar, ref ext.GetBeamData().SpanData.SpanBarKeys[i], ref ext.GetBeamData().SpanData.SpanBarSpecs[i]);
                        StoreHook(param.Hook, ref ext.GetBeamData().SpanData.TopBarKeys[i]);
                        ext.GetBeamData().SpanData.SpanHasBars[i] = param.Checked;
                        ext.GetBeamData().SpanData.SpanLeftCover[i] = param.LengthEdgeStart;
                        ext.GetBeamData().SpanData.SpanRightCover[i]   = param.LengthEdgeEnd;
                        ext.GetBeamData().SpanData.SpanBarCounts[i] = param.NumberBar;
                    }
                }

                // Side bars are read with GetOnSpan and stored in the Side arrays of this span.
                param = ext.GetAdditionalBarsFirst().GetOnSpan(i);
                if (param != null)
                {
                    StoreBar(param.Bar, ref ext.GetBeamData().SpanData.SideBarKeys[i], ref ext.GetBeamData().SpanData.SideBarSpecs[i]);
                    StoreHook(param.Hook, ref ext.GetBeamData().SpanData.LinkKeys[i]);
                    ext.GetBeamData().SpanData.SideHasBars[i] = param.Checked;
                    ext.GetBeamData().SpanData.SideLeftCover[i] = param.LengthEdgeStart;
                    ext.GetBeamData().SpanData.SideRightCover[i] = param.LengthEdgeEnd;
                    ext.GetBeamData().SpanData.SideBarCounts[i] = param.NumberBar;
                }
            }

            
            // Copies the dialog's required areas, then replaces the stored list with them.
            List<REX.API.Reinforcement.Beam.ReinfAreaBeam> tmpReinf = new List<REX.API.Reinforcement.Beam.ReinfAreaBeam>();
            
            tmpReinf.AddRange(ext.GetReinforcementAreas().GetRequiredReinforcement());

            // The stored list is emptied first, so the result holds exactly the dialog entries, in
            // the same order.
            ext.GetBeamData().ExtraSpans.ReinfAreas.Clear();
            for (int i = 0; i < tmpReinf.Count; i++)
            {
                // Created with placeholder position 0 and NaN areas. All three values are
                // overwritten from the dialog entry straight away.
                REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaBeam buf = new REX.Reinforcement.ReinfAreas.CalculationPoints.ReinfAreaBeam(0, double.NaN, double.NaN);
                buf.Position = tmpReinf[i].Position;
                buf.ReinfAlongBottom = tmpReinf[i].BottomArea;
                buf.ReinfAlongTop = tmpReinf[i].TopArea;
                ext.GetBeamData().ExtraSpans.ReinfAreas.Add(buf);
            }
            
            // Bars are matched against the bar library here. Each call writes a bar name and a
            // material name into the named beam-data fields.
            StoreBar(ext.GetBarsMain().BarBottom, ref ext.GetBeamData().Shear.BottomMaterial,       ref ext.GetBeamData().Shear.BottomBarSize);
            StoreBar(ext.GetBarsMain().BarTop, ref ext.GetBeamData().Shear.Material,      ref ext.GetBeamData().Shear.TopBarSize);
            StoreBar(ext.GetStirrups().BarStirrup, ref ext.GetBeamData().Concrete.SpanBarKey,   ref ext.GetBeamData().Concrete.SpanBarSpec);
            StoreBar(ext.GetStirrups().BarAdditionalLongitudinal, ref ext.GetBeamData().Concrete.MiddleBarKey,           ref ext.GetBeamData().Concrete.MiddleBarSpec);
            StoreBar(ext.GetStirrups().BarAdditionalStirrup, ref ext.GetBeamData().Concrete.EndBarKey,     ref ext.GetBeamData().Concrete.EndBarSpec);
            // Hooks are matched by name, angle and length factor. A field is overwritten only when
            // the library returns a non-empty name.
            StoreHook(ext.GetBarsMain().HookBottom, ref ext.GetBeamData().Shear.Label);
            StoreHook(ext.GetBarsMain().HookTop, ref ext.GetBeamData().Shear.Name);
            StoreHook(ext.GetStirrups().HookAdditionalStirrup, ref ext.GetBeamData().Concrete.SideGroupKey);
            // A free-shape stirrup hook is stored as it is in BottomGroupKey. Any other shape goes
            // through the angle filter in StoreStirrupHook and into TopGroupKey.
            if (ext.GetStirrups().TypeShape == StirrupShape.Free_Shape)
                StoreHook(ext.GetStirrups().HookStirrup, ref ext.GetBeamData().Concrete.BottomGroupKey);
            else
                StoreStirrupHook(ext.GetStirrups().HookStirrup, ref ext.GetBeamData().Concrete.TopGroupKey);
            // Stores the cover either as a matching named layer or as a plain distance with no
            // name and index -1.
            StoreCover(ext.GetStirrups().Cover, ref ext.GetBeamData().Concrete.LinkSet, ref ext.GetBeamData().Concrete.MiddleSpacing,
                                  ref ext.GetBeamData().Concrete.LinkKey, ref ext.GetBeamData().Concrete.LinkIndex);
            // One of two paths for filling the bar and hook lists. After that, each stored section
            // runs Reset before generation reads it.
            if (ext.GetBeamData().GetLocked())
                PopulateFromStoredLists();
            else
                PopulateRebarLibrary();
            // Every stored section runs Reset once the lists are populated. Concrete runs it
            // twice, before and after the other sections.
            ext.GetBeamData().Concrete.Reset();
            ext.GetBeamData().SpanData.Reset();
            ext.GetBeamData().AuxSpanData.Reset();
            ext.GetBeamData().Shear.Reset();
            ext.GetBeamData().Concrete.Reset();
            ext.GetBeamData().ResultSet.Reset();
            ext.GetBeamData().ExtraSpans.Reset();
            #endregion
            //      a ted zaciname vyztuzovat
            ShowProgress = true;
            // Progress is shown only during this base generation. It is hidden again afterwards so
            // later dialog steps run without it.
            base.OnRun();
            ShowProgress = false;
        }
        //----------------------------------------------------------
        public override void OnSetDialogs()
        {
            // Adds nothing to the base setup of the dialogs.
            base.OnSetDialogs();

        }
        //----------------------------------------------------------
        #endregion

        //----------------------------------------------------------
        #region Run help members

        void OnRebarProcessed(Autodesk.Revit.DB.Structure.Rebar rebar)
        {
            // Called once for each rebar the lookup reports while Execute's run is in progress.
            BeamReinforcementExtension ext = (BeamReinforcementExtension)ThisExtension;
            rebarCounter++;
            // Steps the progress bar once every ReinforcementCount rebars. For example, with a
            // count of 12, the 12th and 24th rebars each give one step, and the counter drops back
            // to zero each time.
            if (rebarCounter == ReinforcementCount)
            {
                rebarCounter = 0;
                stepCounter++;
                ext.System.SystemBase.Tools.Prograss.Step();
            }
        }
        //------------------------------------------------------
        void SolveProgressEnd()
        {
            // Adds the steps the counted rebars did not reach, so the bar ends at the analytical
            // beam count. For example, 5 beams with 3 steps taken move the position by 2.
            if (stepCounter != BarCollection.CountAnalytical() )
            {
                int temp = BarCollection.CountAnalytical() - stepCounter;
                BeamReinforcementExtension ext = (BeamReinforcementExtension)ThisExtension;
                ext.System.SystemBase.Tools.Prograss.Position += temp;
            }
            // Reset for the next run whether or not a top-up was needed.
            stepCounter = 0; 
        }
        /// <summary>
        /// Ends a run. The progress top-up must come before BarCollection is cleared, because it
        /// reads the analytical count from that collection.
        /// </summary>
        void SolveDelete()
        {
            SolveProgressEnd();
            // Then the bar lookup is released, and the collection, geometry cache and rebar lists
            // are emptied.
            BarLookup.Release();
            BarCollection.Clear();
            GeometryBuilder.ResetCache();
            ClearRebarLists();
         }
        /// <summary>
        /// Keeps only the FamilyInstance entries, in order, and silently drops any others. The
        /// result of ProcessFamilyInstances is passed back unchanged.
        /// </summary>
        bool ProcessElements(List<object> elements)
        {
            List<FamilyInstance> familyInstances = new List<FamilyInstance>();
            for (int i = 0; i < elements.Count; i++)
            {
                FamilyInstance element = elements[i] as FamilyInstance;
                if (element != null)
                    familyInstances.Add(element);
            }
            return ProcessFamilyInstances(familyInstances);
        }
        /// <summary>
        /// Runs only when processing the instances succeeds. It records parameter states for every
        /// analytical beam, tries to load this extension's data, and then applies the recorded
        /// states.
        /// </summary>
        void ConvertDataToRST(List<object> elements)
        {
            BeamReinforcementExtension ext = (BeamReinforcementExtension)ThisExtension;

            if (ProcessElements(elements))
            {
                // One state slot per analytical beam. The array index matches the index used by
                // GetAnalytical.
                REX.Common.REXParameter.ParameterState[] Params = new REX.Common.REXParameter.ParameterState[BarCollection.CountAnalytical()];
                for (int i = 0; i < BarCollection.CountAnalytical(); i++)
                {
                    Element element = BarCollection.GetAnalytical(i);
                    // The state is captured before any load from the host for the same element.
                    Params[i] = ext.Revit.Parameters.State(element);
                    List<Element> categorys = new List<Element>();
                    List<string> extensionsIds = ThisExtension.Revit.Parameters.GetExtensionsIdFromElement(element, ref categorys);
                    // Data is loaded only for elements that carry this extension's id.
                    if (extensionsIds.Contains(ThisApplication.Context2.Extension.Name))
                    {
                        // The status is checked only when LoadFromHost returns false, because ||
                        // stops at the first true operand.
                        if (ext.Revit.Parameters.LoadFromHost(element) || ext.GetBeamData().Status != REX.Common.REXExtensionData.OperationStatus.OperationStatusNewExtension)
                        {
                            REX.Common.REXExtensionData.OperationStatus BufStatus = ext.GetBeamData().Status;
                        }
                    }
                }
                // Applied once, after all beams are visited, with the states in GetAnalytical
                // order.
                ApplyParameterStates(Params);
            }
            
        }

        /// <summary>
        /// Builds the failure texts. Bar lookup errors come first, then beams without an analytical
        /// model, and collection stops at the first error whose message reports stop.
        /// </summary>
        List<string> SolveSendMessageToSoft(BeamReinforcementExtension ext)
        {
            List<ErrorItem> noAnalyticalErrors = BarCollection.GetNoAnalyticalErrors();
            List<ErrorItem> barErrors = BarLookup.GetFailedItems();
            List<string> Texts = new List<string>();
            // The text of the stopping error is added before returning. With three bar errors
            // where the second stops, the result holds two texts.
            for (int i = 0; i < barErrors.Count; i++)
            {
                string Text = "";
                bool stop = ext.TryGetErrorMessage(barErrors[i], out Text);
                Texts.Add(Text);
                if (stop)
                    return Texts;
            }
            for (int i = 0; i < noAnalyticalErrors.Count; i++)
            {
                string Text = "";
                bool stop = ext.TryGetErrorMessage(noAnalyticalErrors[i], out Text);
                Texts.Add(Text);
                if (stop)
                    return Texts;
            }
            // When neither source reported anything, the result still carries one generic "Error"
            // entry, so a failed run never looks like success to a caller that checks for an empty
            // list.
            if (Texts.Count == 0)
                Texts.Add("Error");
            return Texts;
        }
        
        //--------
        void StoreBar(REX.API.Reinforcement.Rebar bar, ref string barName, ref string materialName)
        {
            // The material name is cleared on every call, including a null bar, while the bar name
            // is left alone unless a match is found.
            materialName = "";
            if (bar != null)
            {
                // Copies the API steel properties into a library entry. A material that is not
                // MaterialSteel makes the entry null instead.
                REX.API.MaterialSteel steel = bar.MaterialBar as REX.API.MaterialSteel;
                BarTypeEntry material = new BarTypeEntry();
                if (steel != null)
                {
                    material.DampingRatio = steel.DampingRatio;
                    material.MinimumTensileStress = steel.MinimumTensilStress;
                    material.MinimumYieldStress = steel.MinimumYieldStress;
                    material.SetName(steel.Name);
                    material.SetPoissonRatio(steel.PoissonRatio);
                    material.ReductionFactor = steel.ReductionFactor;
                    material.ShearModulus = steel.ShearModulus;
                    material.SetThermalExpansionCoeff(steel.ThermalExpansionCoeff);
                    material.SetUnitWeight(steel.UnitWeight);
                    material.YoungModulus = steel.YoungModulus;
                }
                else
                    material = null;
                // The bend diameter fills all three bend values of the material item.
                RebarMaterials.MaterialItem tmp = new RebarMaterials.MaterialItem(bar.BendDiameter, bar.BendDiameter, bar.BendDiameter, material);
                BarItem pb = new BarItem(bar.Name, bar.Diameter, tmp);
                // The bar is looked up in the library by name, diameter and material, then
                // resolved against the active document.
                BarItem found = CoverDistanceConverter.ResolveBar(ActiveDocument, BarLookup.FindBar(pb));
                // Only the first material of the match supplies the material name, and only if it
                // has an entry.
                if (found.GetMaterialCount() > 0)
                {
                    RebarMaterials.MaterialItem first = found.GetMaterial(0);
                    if (null != first.GetEntry())
                        materialName = first.GetEntry().GetName();
                }
                // An empty name from the match leaves the caller's bar name unchanged.
                if (found.GetName() != "")
                    barName = found.GetName();
            }
        }

        /// <summary>
        /// A null hook, or one whose matched standard-style hook has an empty name, leaves the
        /// stored name unchanged.
        /// </summary>
        void StoreHook(REX.API.Reinforcement.Hook hook, ref string hookName)
        {
            if( hook != null)
            {
                RebarHooks.HookItem tmp = new RebarHooks.HookItem(hook.Name,hook.Angle,hook.LengthFactory);
                RebarHooks.HookItem pn = CoverDistanceConverter.ResolveHook(BarLookup.FindHook(tmp, RebarStyle.Standard));
                if (pn.GetName() != "")
                    hookName = pn.GetName();
            }
        }

        /// <summary>
        /// Like StoreHook, but only hooks bent between a right angle and a straight angle are
        /// considered. Angles are in radians.
        /// </summary>
        void StoreStirrupHook(REX.API.Reinforcement.Hook hook, ref string hookName)
        {
            if (hook != null)
            {
                // Accepts angles from π/2 to π inclusive, with a tolerance of 0.00001 at both
                // ends. For example, 3π/4 (about 2.356) and π pass, while π/3 leaves the name
                // unchanged.
                double aaa = Math.PI * 0.5;
                double bbb = Math.PI;
                if( (aaa < hook.Angle && hook.Angle < bbb ) ||
                    Math.Abs(aaa - hook.Angle) < 0.00001 ||
                    Math.Abs(bbb - hook.Angle) < 0.00001)
                {
                    RebarHooks.HookItem tmp = new RebarHooks.HookItem(hook.Name, hook.Angle, hook.LengthFactory);
                    RebarHooks.HookItem pn = CoverDistanceConverter.ResolveHook(BarLookup.FindHook(tmp, RebarStyle.Standard));
                    if (pn.GetName() != "")
                        hookName = pn.GetName();
                }
            }
        }
        /// <summary>
        /// A null cover changes none of the four outputs.
        /// </summary>
        void StoreCover(REX.API.Reinforcement.Cover cover, ref CoverTypeInfo coverType, ref double distance, ref string name, ref int index)
        {
            if (cover != null)
            {
                // Looks up a layer by the cover's name, passing -1 as the second argument.
                CoverTypeInfo tmp = ((BeamReinforcementExtension)ThisExtension).GetBeamData().FindLayerByName(cover.Name, -1);
                if (null != tmp)
                {
                    coverType = tmp;
                    distance = tmp.Distance;
                    name = tmp.GetName();
                    // When a layer is found, all four outputs come from it, and the index is found
                    // again by the layer's name.
                    index = ((BeamReinforcementExtension)ThisExtension).GetBeamData().FindLayerIndex(tmp.GetName());
                    return;
                }
                // When no layer matches, only the distance is kept from the cover. The type
                // becomes null, the name empty, and the index -1.
                coverType = null;
                distance = cover.Distance;
                name = "";
                index = -1;
            }
        }

        
        /// <summary>
        /// Returns null unless both the bar and its material item are given. The bend diameter
        /// comes from the material item, and the steel properties from its entry.
        /// </summary>
        REX.API.Reinforcement.Rebar ToRebar(BarItem bar, RebarMaterials.MaterialItem material)
        {
            REX.API.Reinforcement.Rebar r = null;
            if (bar != null && material != null)
            {
                // An entry that is not a NamedItem leaves the rebar with no material.
                NamedItem buf = material.GetEntry() as NamedItem;
                REX.API.MaterialSteel Mat = null;
                if (buf != null)
                {
                    Mat = new REX.API.MaterialSteel();
                    Mat.DampingRatio = buf.DampingRatio;
                    Mat.MinimumTensilStress = buf.MinimumTensileStress;
                    Mat.MinimumYieldStress = buf.MinimumYieldStress;
                    Mat.PoissonRatio = buf.GetPoissonRatio();
                    Mat.ReductionFactor = buf.ReductionFactor;
                    Mat.ShearModulus = buf.ShearModulus;
                    Mat.ThermalExpansionCoeff = buf.GetThermalExpansionCoeff();
                    Mat.UnitWeight = buf.GetUnitWeight();
                    Mat.YoungModulus = buf.YoungModulus;
                    Mat.Name = buf.GetName();
                    // An entry whose name equals the resource text FormTypeMaterialNull also
                    // becomes no material, even though its properties were copied.
                    if (buf.GetName() == REX.DReinfBeam.Resources.Strings.Texts.FormTypeMaterialNull())
                        Mat = null;
                }
                r = new REX.API.Reinforcement.Rebar();
                r.Name = bar.GetName();
                r.Diameter = bar.GetDiameter();
                r.BendDiameter = material.GetBendDiameter();
                r.MaterialBar = Mat;
            }
            return r;
        }
        /// <summary>
        /// Null in, null out. Otherwise it copies name, angle and length factor, which StoreHook
        /// later uses to look the hook up again.
        /// </summary>
        REX.API.Reinforcement.Hook ToHook(RebarHooks.HookItem hook)
        {
            REX.API.Reinforcement.Hook h = null;
            if (hook != null)
            {
                h = new REX.API.Reinforcement.Hook();
                h.Name = hook.GetName();
                h.Angle = hook.GetAngle();
                h.LengthFactory = hook.GetLengthFactor();
            }
            return h;
        }
        /// <summary>
        /// Null in, null out. Otherwise it carries over only the layer's name and distance, the two
        /// values StoreCover uses to find the layer again.
        /// </summary>
        REX.API.Reinforcement.Cover ToCover(CoverTypeInfo coverType)
        {
            REX.API.Reinforcement.Cover c = null;
            if( coverType != null)
            {
                c = new REX.API.Reinforcement.Cover();
                c.Name = coverType.GetName();
                c.Distance = coverType.Distance;
            }
            return c;
        }
        #endregion
    }
}
