/*
 * Builds a 3D reinforcement model of a multi-span beam from parameter objects, copies it into the
 * host's RO3d manager and then asks the host drawing service to generate reinforcement drawings
 * for it. The constructor reads typed parameters from a sorted list. Execute then runs a fixed
 * sequence: it sets up the section outline, local axes, support nodes and clear-span regions,
 * creates the beam element, adds solid bodies for spans and supports and section markers, and
 * unless only formwork is wanted, adds bars, stirrups and anchorage reinforcement. Every bar path
 * turns input points into a shape through RebarShapeBuilder, registers that shape and a
 * distribution with the rebar writer, and appends an item that refers to both. SetBarPosition then
 * tags the item with a position type and 1-based span numbers. The geometry fields and Element are
 * shared by all later steps, so they must be filled before any bar method runs.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Windows.Forms;

using Rcad.Common;
using Rcad.Common.Reinforcement;
using RO3dDataLib;
using REX.Common.Geometry;
using REX.Common.Reinforcement;
using RBCTCOMSERVERLib;
using REX.DReinfBeam;
using Strings = REX.DReinfBeam.Resources.Strings;
using BarGroups;
using BarModels;
using DrawingViews;
using HookModels;
using ShrinkageModels;
using StirrupModels;
using DesignModes;

namespace BeamModel3d
{
    using PlacementModels;
    /// <summary>
    /// Progress helpers (StartProgress, GetProgress) and the Execute entry point come from
    /// DrawingView. All state lives in the protected fields below, which Execute fills in order.
    /// </summary>
    internal class BeamReinforcementBuilder : DrawingView
    {
        /// <summary>
        /// Keys into the SortedList given to the constructor. A missing key gives a null field, and
        /// a value of the wrong type makes the cast in the constructor throw.
        /// </summary>
        public struct ParamKeys
        {
            public const string GeometryParamKey = "GEOMPARAM";
            public const string StirrupParamKey = "STIRPARAM";
            public const string BarParamKey = "BARPARAM";
            public const string ShrinkParamKey = "SHRINKPARAM";
            public const string SteelParamKey = "STEELPARAM";
            public const string ReinfObjKey = "REINFOBJ";
            public const string DrawingDataKey = "DRAWINGDATA";
            public const string BarDatabaseKey = "BARDBASE";
        }

        protected Rcad.Common.RCADSystem RcadSystem;
        protected bool IsElementNameMode;
        protected bool IsAdvanceSteel;
        protected BarLists.SteelParameters ProcessParams;
        protected GeometryModels.GeometryParams GeometryParams;
        protected StirrupParameters StirrupParams;
        protected BarParameters BarParams;
        protected ShrinkageParams ShrinkageParams;
        protected ExportModels.ReinforcementObject ReinfObject;
        protected REX.Drawing.RCADDrawingData DrawingData;
        protected RCAD_DB_Bar[] BarDatabase;
        protected EUnit Unit;
        protected EUnit MassUnit;
        /// <summary>
        /// Cross-section polygon, converted to MassUnit and then moved into local axes in
        /// InitializeGeometry. Its first point is the reference start of the beam axis for section
        /// lines and zone distributions.
        /// </summary>
        protected RCADPointArray SectionOutline;
        protected double SectionWidth;
        protected double SectionFlangeHeight;
        protected double SectionWebWidth;
        /// <summary>
        /// Taken from the converted outline's X and Y extents before the flanged outline and the
        /// local transform are applied.
        /// </summary>
        protected double BeamWidth;
        protected double BeamHeight;
        /// <summary>
        /// Distance from X = 0 to the outer face of the last support, in MassUnit.
        /// </summary>
        protected double BeamLength;
        /// <summary>
        /// Three X stations per span (left, middle, right), rebuilt by each BuildSegmentPoints call
        /// and indexed as 3 * span + station.
        /// </summary>
        private RCADPointArray SegmentPoints;
        /// <summary>
        /// One point per support at its converted position along local X. Span i runs from node i
        /// to node i + 1, so there are spanCount + 1 nodes.
        /// </summary>
        protected RCADPointArray SpanNodePoints;
        /// <summary>
        /// One two-point array per span, running from the inner face of its left support to the
        /// inner face of its right support.
        /// </summary>
        protected RCADPointArray[] SpanRegions;
        /// <summary>
        /// Converted support widths, indexed like SpanNodePoints. Half of each width is the offset
        /// from a node to a support face.
        /// </summary>
        protected double[] SupportLengths;
        protected string ElementKey;
        /// <summary>
        /// Maps input coordinates into the beam's local axes, where X runs along the beam and the
        /// section lies in the Y-Z plane with its origin at the bottom centre.
        /// </summary>
        protected TransformDbl LocalTransform;
        /// <summary>
        /// Id of the appended beam element. It is set only when TryAppendElement succeeds and is
        /// passed to the drawing generator.
        /// </summary>
        protected IROId DrawingId;
        /// <summary>
        /// Ids of the per-span sweep bodies. A span whose sweep returns no id is left out.
        /// </summary>
        protected System.Collections.Generic.List<IROId> BarIds;
        protected System.Collections.Generic.List<IROId> SupportBarIds;
        protected IRO3dElement Element;
        protected AREXRO3d Reinforcement;
        /// <summary>
        /// Stirrup type taken from the layout mode in InitializeGeometry and used for the main
        /// stirrup set.
        /// </summary>
        protected EROStirrupType StirrupType;
        /// <summary>
        /// Cleared in the constructor when formworkOnly is set. When it is false, Execute skips all
        /// bar, stirrup and anchorage creation.
        /// </summary>
        protected bool IsBarPlacementEnabled = true;

        /// <summary>
        /// True whenever bars are not placed. Otherwise it follows the host preference.
        /// </summary>
        protected bool DrawDimensions = true;
        /// <summary>
        /// Each parameter is read with a cast from the list under its ParamKeys entry. The
        /// extension object goes to the DrawingView base, and the progress bar is started at the
        /// end.
        /// </summary>
        public BeamReinforcementBuilder(RCADSystem _sys, System.Collections.SortedList _param,
            EUnit _unit, EUnit _massunit, REX.Common.REXExtensionObject ext)
            : base(ext)
        {
            RcadSystem = _sys;
            Unit = _unit;
            MassUnit = EUnit.M;
            // The user unit preference and the bar database units are set from the arguments
            // before any parameter is read or converted.
            RcadSystem.Pref.Unit.User = Unit;
            RcadSystem.Database.GetBarDatabase().LengthUnit = _unit;
            RcadSystem.Database.GetBarDatabase().MassUnit = _massunit;

            GeometryParams = (GeometryModels.GeometryParams)_param[ParamKeys.GeometryParamKey];
            StirrupParams = (StirrupParameters)_param[ParamKeys.StirrupParamKey];
            BarParams = (BarParameters)_param[ParamKeys.BarParamKey];
            ShrinkageParams = (ShrinkageParams)_param[ParamKeys.ShrinkParamKey];
            ReinfObject = (ExportModels.ReinforcementObject)_param[ParamKeys.ReinfObjKey];
            DrawingData = (REX.Drawing.RCADDrawingData)_param[ParamKeys.DrawingDataKey];
            BarDatabase = (RCAD_DB_Bar[])_param[ParamKeys.BarDatabaseKey];

            // Two flags are set from the host product type, and at most one of them can be true.
            // ResolveElement uses them to pick how the element name is made unique; when neither
            // is set, the given name is kept.
            IsElementNameMode = AppHost.ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.RCAD;
            IsAdvanceSteel = AppHost.ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.AdvanceSteel;
            IsBarPlacementEnabled = !GeometryParams.formworkOnly;
            // Dimensions are always wanted when only formwork is built. With bars, the RBCR
            // preference decides.
            DrawDimensions = !IsBarPlacementEnabled || RcadSystem.Pref.RBCR.DrawDimensions;
            InitProgress();
        }

        private void InitProgress()
        {
            // The progress bar gets six steps, but Execute calls ShowStatus more often than that.
            int stepCount = 6;
            StartProgress(Strings.Texts.ProgressHeader(), stepCount);
        }

        #region PROGRESS

        /// <summary>
        /// Stepping shortcut
        /// </summary>
        /// <param name="stepIndex">Index</param>
        public void ShowStatus(int stepIndex)
        {
            // Indices 1 to 14 each step the progress with their own resource text, and any other
            // index leaves the progress unchanged. If fetching the text throws, the catch still
            // advances the bar with a fixed message.
            try
            {
                if (stepIndex == 1) this.GetProgress().Step(RCADTXT.Qy2AMuO0sj());
                else if (stepIndex == 2) this.GetProgress().Step(RCADTXT.M8nASJCXSP());
                else if (stepIndex == 3) this.GetProgress().Step(RCADTXT.ye());
                else if (stepIndex == 4) this.GetProgress().Step(RCADTXT.yd());
                else if (stepIndex == 5) this.GetProgress().Step(RCADTXT.UoEZH0StT());
                else if (stepIndex == 6) this.GetProgress().Step(RCADTXT.xMjAh96ELZ());
                else if (stepIndex == 7) this.GetProgress().Step(RCADTXT.wZiAV40Vn6());
                else if (stepIndex == 8) this.GetProgress().Step(RCADTXT.VrMAEe9K7m());
                else if (stepIndex == 9) this.GetProgress().Step(RCADTXT.F4IAGPH1KL());
                else if (stepIndex == 10) this.GetProgress().Step(RCADTXT.YXeAyQmkkC());
                else if (stepIndex == 11) this.GetProgress().Step(RCADTXT.GYqFF0YY9());
                else if (stepIndex == 12) this.GetProgress().Step(RCADTXT.mLsApq1jWy());
                else if (stepIndex == 13) this.GetProgress().Step(RCADTXT.s92AWaw6RW());
                else if (stepIndex == 14) this.GetProgress().Step(RCADTXT.r0eANDwkUi());
            }
            catch
            {
                this.GetProgress().Step("Resources error!");
            }
        }

        #endregion

        /// <summary>
        /// The order is required. The geometry must exist before any conversion to local axes. The
        /// reinforcement container must exist before ResolveElement appends the element to it. The
        /// element must exist before bodies and bars refer to it. The data is copied to the host
        /// before drawings are generated for DrawingId.
        /// </summary>
        public override void Execute()
        {
            ShowStatus(14);
            InitializeGeometry();
            // A fresh container holds this run's element and bars until CopyRo3dData merges them
            // into the host manager.
            Reinforcement = new REX.Common.Reinforcement.AREXRO3d();
            ResolveElement();
            ShowStatus(1);
            BuildReinforcement();
            // In formwork-only mode the beam still gets its span and support solids and section
            // markers, but no reinforcement items.
            if (IsBarPlacementEnabled) AddBarsFromReinfObject();

            ShowStatus(14);
            CopyRo3dData();
            ShowStatus(11);
            GenerateDrawings();
            // Hides the progress after drawing generation, including when that step reported an
            // error in a message box.
            GetProgress().Hide();
        }

  
        /// <summary>
        /// Wraps the single element id in a component-id collection for the drawing service. Any
        /// exception, including a null DrawingId when the element was not appended, is shown in a
        /// message box and does not stop Execute.
        /// </summary>
        protected virtual void GenerateDrawings()
        {
            try
            {
                IRbctDgService iRbctDgService = ((IRbctRcad)RcadSystem.ObjRcad).GetRbctService().GetDgService();
                IRbctComponentIdsArr iRbctComponentIds2 = iRbctDgService.CreateRbctComponentIdsObject();
                iRbctComponentIds2.Add(DrawingId.String);
                iRbctDgService.GenerateReinfDrawings(iRbctComponentIds2);
            }
            catch (Exception exception)
            {
                MessageBox.Show("Drawing generator error: " + exception.Message, Strings.Texts.NameBeam());
            }
        }

        /// <summary>
        /// Appends everything built in Reinforcement.Manager to the host's RO3d manager. A failed
        /// cast or append is reported in a message box and not rethrown.
        /// </summary>
        protected void CopyRo3dData()
        {
            // RE model
            try
            {
                object mgr = ((IRbctRcad)RcadSystem.ObjRcad).GetRO3dMngr();
                RO3dDataLib.RO3dMngr mgre = (RO3dDataLib.RO3dMngr)mgr;
                mgre.AppendFrom(Reinforcement.Manager);
            }
            catch (Exception exception)
            {
                MessageBox.Show("RO3d copying error: " + exception.Message, Strings.Texts.NameBeam());
            }
        }

        /// <summary>
        /// Makes the element name unique in the host before the element is created, so the appended
        /// element carries the adjusted name.
        /// </summary>
        protected void ResolveElement()
        {
            if (IsElementNameMode)
            {
                DrawingData.ElementName = RcadSystem.Tool.steelDraw.UniqueElementName(DrawingData.ElementName);
            }
            else if (IsAdvanceSteel)
            {
                // Under the second product flag, the name comes from the drawing position with the
                // suffix "B" and not from the given element name.
                DrawingData.ElementName = RcadSystem.Tool.steelDraw.UniqueElementNameWithSuffix(DrawingData.Position, "B");
            }

            // Under the second product flag the element is keyed by its position; otherwise by its
            // name.
            ElementKey = IsAdvanceSteel ? DrawingData.Position : DrawingData.ElementName;
            // Element comes back through the out argument. DrawingId stays null if the append
            // fails.
            if (Reinforcement.GetElementWriter().TryAppendElement(EROElementType.Beam, DrawingData.ElementName, DrawingData.ElementQuantity, out Element))
                DrawingId = Element.ReturnId();
        }

        /// <summary>
        /// AddSectionBodies and AddSupports must run first, because they create the BarIds and
        /// SupportBarIds lists whose arrays are handed to AppendSolidBodies. In the reverse order
        /// those lists would still be null.
        /// </summary>
        protected void BuildReinforcement()
        {
            AddSectionBodies();
            AddSupports();

            Reinforcement.GetElementWriter().AppendSolidBodies(
                Element,
                BarIds.ToArray(),
                SupportBarIds.ToArray());

            PrepareBarLayout();
            ApplySectionCheck();
            AddDistributionBars();
        }

        /// <summary>
        /// Collects the X stations whose span flags are set and gives each one a signed offset,
        /// then appends them as section markers along a line of length BeamLength from the
        /// section's first point.
        /// </summary>
        protected void AddDistributionBars()
        {
            // A fixed 10 cm gap converted to MassUnit, for example 0.1 when MassUnit is metres. It
            // shifts the end stations inward and shortens the end offsets.
            double gDistBtwnBars = RcadSystem.Pref.Convert(10, EUnit.CM, MassUnit);
            BuildSegmentPoints(gDistBtwnBars);
            RCADPointArray vA2L1 = new RCADPointArray();
            vA2L1.Add(SectionOutline[0]);
            vA2L1.Add(new RCADPoint(SectionOutline[0].X + BeamLength, SectionOutline[0].Y, SectionOutline[0].Z));
            
            List<double> pointsX = new List<double>();
            List<double> posOffs = new List<double>();

            for (int i = 0; i < GeometryParams.spanCount; i++)
            {
                // A quarter of the clear span. For example, a region from 0.15 to 4.15 gives dist
                // = 1.0.
                double dist = 0.25 * (SpanRegions[i][1].X - SpanRegions[i][0].X);
                //add to generation lists
                for (int j = 0; j < 3; j++)
                {
                    // Span flags are read three per span, so span 0 uses flags 0 to 2 and span 1
                    // uses flags 3 to 5, in left, middle, right order.
                    if (IsSpanIndexFlagged(3 * i + j))
                    {
                        pointsX.Add(SegmentPoints[3 * i + j].X);
                        // Offsets per station are: left +(2·dist − gap), middle +dist, right
                        // −(dist − gap). With dist = 1.0 and gap = 0.1 this gives 1.9, 1.0 and
                        // −0.9, so the end offsets point into the span.
                        posOffs.Add((j == 2 ? -1 : 1) * ((j == 0 ? 2 : 1) * dist - (j == 1 ? 0 : 1) * gDistBtwnBars));
                    }
                }
            }

            Reinforcement.GetElementWriter().AppendSolidSection(
                Element,
                vA2L1[0],
                vA2L1[1],
                pointsX.ToArray(),
                posOffs.ToArray());
        }

        /// <summary>
        /// For each span, adds a left point just inside the left support face, the midpoint of the
        /// clear-span region, and a right point just inside the right support face. The argument
        /// sets how far inside the faces the end points sit. Example: nodes at 0 and 5, supports
        /// 0.3 wide, offset 0.1 give X = 0.25, 2.5 and 4.75.
        /// </summary>
        protected void BuildSegmentPoints(double gistEndOffs)
        {
            SegmentPoints = new RCADPointArray();
            for (int i = 0; i < GeometryParams.spanCount; i++)
            {
                SegmentPoints.Add(SpanNodePoints[i] + new RCADPoint(0.5 * SupportLengths[i] + gistEndOffs, 0, 0));//left support offset
                SegmentPoints.Add(SpanRegions[i].Min + new RCADPoint(0.5 * SpanRegions[i].LenX, 0, 0));                               
                SegmentPoints.Add(SpanNodePoints[i + 1] + new RCADPoint(-0.5 * SupportLengths[i + 1] - gistEndOffs, 0, 0));//right support offset
            }
        }

        /// <summary>
        /// Checks one bit of GeometryParams.spanFlags through the drawer's IsFlagSet. The index
        /// follows the 3 * span + station layout.
        /// </summary>
        protected bool IsSpanIndexFlagged(int index)
        {
            return BeamDrawing.BeamReinforcementDrawer.IsFlagSet(GeometryParams.spanFlags, index);
        }

        #region BARS GENERATING METHODS

        protected void ApplySectionCheck()
        {
        }

        protected void PrepareBarLayout()
        {
        }

        /// <summary>
        /// Sweeps the section outline along each span to make one body per span. Interior spans run
        /// node to node, the first span reaches back to the outer face of the first support, and
        /// the last span reaches forward to the outer face of the last support. Example: supports
        /// at 0, 5, 10, each 0.4 wide, give bodies from −0.2 to 5 and from 5 to 10.2, both shifted
        /// by the outline's first X.
        /// </summary>
        protected void AddSectionBodies()
        {
            BarIds = new List<IROId>();
            IROId nova;


            for (int i = 0; i < GeometryParams.spanCount; i++)
            {
                double p1x = SectionOutline[0].X + SpanNodePoints[i].X - (i == 0 ? 0.5 * SupportLengths[i] : 0);
                double p2x = SectionOutline[0].X + SpanNodePoints[i + 1].X + (i == (GeometryParams.spanCount - 1) ? 0.5 * SupportLengths[i + 1] : 0);

                RCADPointArray vAL1 = new RCADPointArray();
                vAL1.Add(new RCADPoint(p1x, SectionOutline[0].Y, SectionOutline[0].Z));
                vAL1.Add(new RCADPoint(p2x, SectionOutline[0].Y, SectionOutline[0].Z));

                // The profile copy is moved to the start X of its span, so the sweep starts at
                // that span's end.
                RCADPointArray v1 = new RCADPointArray(SectionOutline);
                v1.X = p1x;
                IROId uid = null;
                RO3dBody rob = null;

                Reinforcement.GetSolidBuilder().CreateSweepBody(v1, vAL1, out uid, ref rob);
                nova = uid;
                // The body records the profile's Y and Z extents as its section width and height.
                rob.SectionWidth = v1.LenY;
                rob.SectionHeight = v1.LenZ;
                if (nova != null) 
                    BarIds.Add(nova);
            }
        }

        /// <summary>
        /// Adds one solid per support, or two for supports connected above and below. All positions
        /// are converted from Unit to MassUnit.
        /// </summary>
        protected void AddSupports()
        {
            SupportBarIds = new System.Collections.Generic.List<IROId>();

            // A fixed 1000 mm depth in MassUnit, used as the height of the support boxes and in
            // the widening of beam supports.
            double w = RcadSystem.Pref.Convert(1000, EUnit.MM, MassUnit);
            for (int i = 0; i < GeometryParams.supportPositions.Length; i++)
            {
                // The supportTypes, supportPositions and supportWidths arrays are read with the
                // same index, so they must be the same length.
                AddSupportBars(GeometryParams.supportTypes[i], RcadSystem.Pref.Convert(GeometryParams.supportPositions[i], Unit, MassUnit), RcadSystem.Pref.Convert(GeometryParams.supportWidths[i], Unit, MassUnit), w);
            }
        }

        /// <summary>
        /// Builds an axis-aligned box centred on the support position along X. Supports of type
        /// Neither or Free get no solid, and neither does a width below 1 mm.
        /// </summary>
        protected void AddSupportBars(REX.DReinfBeam.eBeamSupport ty, double offs, double bb, double h12)
        {
            if (ty == REX.DReinfBeam.eBeamSupport.Neither || ty == eBeamSupport.Free)
                return;

            if (bb < RcadSystem.Pref.Convert(1, EUnit.MM, MassUnit))
                return;


            // Default box: as wide as the beam in Y, and reaching from the beam bottom (Z = 0)
            // down by the given depth.
            RCADPoint v1 = new RCADPoint(offs - 0.5 * bb, -0.5 * BeamWidth, -h12);
            RCADPoint v2 = new RCADPoint(offs + 0.5 * bb, 0.5 * BeamWidth, 0.0);
            if (ty == eBeamSupport.Beam)
            {
                // A supporting beam is drawn wider than the beam by 1.5 times the depth on each
                // side and reaches only half the beam height below it.
                v1.Set(offs - 0.5 * bb, -0.5 * BeamWidth - 1.5 * h12, -0.5 * BeamHeight);
                v2.Set(offs + 0.5 * bb, 0.5 * BeamWidth + 1.5 * h12, 0.0);
            }

            if (ty == eBeamSupport.NotConnected)
            {
                // For NotConnected, the upper corner is set again to the same values as the
                // default.
                v2.Set(offs + 0.5 * bb, 0.5 * BeamWidth, 0.0);
            }

            IROId suid;
            Reinforcement.GetSolidBuilder().CreateBoxFromPoints(v1, v2, out suid);
            SupportBarIds.Add(suid);
            // ConnectedBoth adds a second box of the same depth on top of the beam, from
            // BeamHeight upward.
            if (ty == eBeamSupport.ConnectedBoth)
            {
                v1.Set(offs - 0.5 * bb, -0.5 * BeamWidth, BeamHeight);
                v2.Set(offs + 0.5 * bb, 0.5 * BeamWidth, BeamHeight + h12);
                Reinforcement.GetSolidBuilder().CreateBoxFromPoints(v1, v2, out suid);
                SupportBarIds.Add(suid);
            }
        }

        protected void InitializeGeometry()
        {
            // The outline is converted first, and the width and height are read from it before any
            // flange shaping or local transform.
            SectionOutline = new RCADPointArray(RcadSystem.Pref.Convert(GeometryParams.outline, Unit, MassUnit));
            BeamWidth = SectionOutline.LenX;
            BeamHeight = SectionOutline.LenY;

            // The transform origin is the bottom-centre of the converted outline: mid X, minimum
            // Y, minimum Z.
            RCADPoint inkBMax = new RCADPoint(0.5 * (SectionOutline.Min.X + SectionOutline.Max.X), SectionOutline.Min.Y, SectionOutline.Min.Z);
            // For non-rectangular sections, three converted parameters are passed to
            // BuildFlangedOutline, which replaces SectionOutline through the ref argument.
            if (GeometryParams.section != eBeamSection.Rectangular)
            {
                SectionWidth = RcadSystem.Pref.Convert(GeometryParams.leftFlange, Unit, MassUnit);
                SectionFlangeHeight = RcadSystem.Pref.Convert(GeometryParams.rightFlange, Unit, MassUnit);
                SectionWebWidth = RcadSystem.Pref.Convert(GeometryParams.flangeHeight, Unit, MassUnit);
                BeamDrawing.BeamReinforcementDrawer.BuildFlangedOutline(ref SectionOutline, SectionWidth, SectionFlangeHeight, SectionWebWidth);
            }

            LocalTransform = new TransformDbl();
            LocalTransform.Origin = inkBMax.ToArray(); 
            // With this basis the global Z axis becomes local X (the beam axis), global X becomes
            // local Y (the width) and global Y becomes local Z (the height). That is why later
            // code measures spans in X and sets box widths in Y and heights in Z.
            LocalTransform.BasisX = new double[] { 0, 0, 1 };
            LocalTransform.BasisY = new double[] { 1, 0, 0 };
            LocalTransform.BasisZ = new double[] { 0, 1, 0 };
            SectionOutline = new RCADPointArray(REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(SectionOutline.ToArray(), LocalTransform));

            // Example: a last support at 10 with width 0.4 gives a length of 10.2 after
            // conversion.
            BeamLength = RcadSystem.Pref.Convert(GeometryParams.supportPositions[GeometryParams.supportPositions.Length - 1] + 0.5 * GeometryParams.supportWidths[GeometryParams.supportWidths.Length - 1], Unit, MassUnit);

            // One region per span is filled in the loop below from consecutive supports, which
            // needs exactly spanCount + 1 support positions.
            SpanRegions = new RCADPointArray[GeometryParams.spanCount];

            SpanNodePoints = new RCADPointArray();
            SupportLengths = new double[GeometryParams.supportWidths.Length];

            // tacka stays at the origin, so adding it changes nothing. prek carries half the
            // previous support's width into each iteration.
            RCADPoint tacka = new RCADPoint(0, 0, 0);//left
            RCADPoint prek = new RCADPoint(0, 0, 0);//left
            for (int i = 0; i < GeometryParams.supportPositions.Length; i++)
            {
                SpanNodePoints.Add(tacka + new RCADPoint(RcadSystem.Pref.Convert(GeometryParams.supportPositions[i], Unit, MassUnit), 0, 0));
                SupportLengths[i] = RcadSystem.Pref.Convert(GeometryParams.supportWidths[i], Unit, MassUnit);
                if (i > 0)
                {
                    // The region's start is set while prek still holds half of support i − 1,
                    // which puts the start on that support's right face.
                    SpanRegions[i-1] = new RCADPointArray();
                    SpanRegions[i-1].Add(tacka + SpanNodePoints[i-1] + prek);
                }

                // prek is now updated to half of support i, so the region's end below falls on
                // that support's left face. Example: supports at 0 (0.3 wide) and 5 (0.4 wide)
                // give a region from 0.15 to 4.8.
                prek = new RCADPoint(0.5 * SupportLengths[i], 0, 0);//right

                if (i > 0)
                {
                    SpanRegions[i-1].Add(tacka + SpanNodePoints[i] - prek);
                }
            }
           
            // Both closed layouts map to Closed stirrups, PinStirrup maps to Pin, Default2 maps to
            // Open, and any other mode maps to None.
            if (StirrupParams.StirrupLayoutMode == DesignMode.ClosedStirrup)
            {
                StirrupType = EROStirrupType.Closed;
            }
            else if (StirrupParams.StirrupLayoutMode == DesignMode.ClosedStirrupGroups)
            {
                StirrupType = EROStirrupType.Closed;
            }
            else if (StirrupParams.StirrupLayoutMode == DesignMode.PinStirrup)
            {
                StirrupType = EROStirrupType.Pin;
            }
            else if (StirrupParams.StirrupLayoutMode == DesignMode.Default2)
            {
                StirrupType = EROStirrupType.Open;
            }
            else
            {
                StirrupType = EROStirrupType.None;
            }
        }

        /// <summary>
        /// Tags an item with a position type and adds each given span number to its solid-body
        /// index list. A null item is ignored. Span numbers are passed through unchanged, and
        /// callers supply them starting at 1.
        /// </summary>
        protected virtual void SetBarPosition(IRO3dReItem a, EROReBarPositionType position, int[] span)
        {
            bool showMessage = false;
            if (a != null)
            {
                if (showMessage)
                {
                    MessageBox.Show("Setting bar " + position.ToString());
                }

                a.PositionType = position;
                

                for (int i = 0; i < span.Length; i++)
                {
                    if (showMessage)
                    {
                        MessageBox.Show("Setting span " + span[i].ToString());
                    }

                    a.SolidBodiesIdxes.Append(span[i]);
                }
            }
        }

        /// <summary>
        /// This method creates positioned bars from the reinforcement object
        /// </summary>
        protected virtual void AddBarsFromReinfObject()
        {
            // Beam design data comes from the running extension, and the cast throws if that
            // extension is of a different type.
            BeamDesign.BeamDesignData a = ((BeamReinforcement.BeamReinforcementExtension)AppHost.ThisExtension).GetBeamData();
            // With BarsPerSpan, one top and one bottom set is read per span and each is tied to
            // its own span. Otherwise only set 0 is read and it is tied to every span.
            bool isLinear = BarParams.BarsPerSpan;
            int num_gekros = isLinear ? GeometryParams.spanCount : 1;
            bool shlqRep = !BarParams.BarsPerSpan;
            IRO3dReItem a0 = null;
            #region Init
            // Span numbers start at 1: with three spans, spanAll is {1, 2, 3}.
            int[] spanAll = new int[GeometryParams.spanCount];
            for (int i = 0; i < spanAll.Length; i++) spanAll[i] = i + 1;
            #endregion

            ShowStatus(4);
            // Longitudinal bars and stirrups are added only when load cases are enabled and the
            // data has no overrides. The anchorage sections further down run in every case.
            if (a.LoadCases.GetEnabled() && !a.HasOverrides)
            {
                #region Top Long
                // Top layer sets are tagged Longitudinal.
                if (ReinfObject.TopLayerCount > 0)
                {
                    for (int i = 0; i < num_gekros; i++)
                    {
                        AddBarElement(ReinfObject.TopLayerBars[i], out a0);
                        SetBarPosition(a0, EROReBarPositionType.Longitudinal, shlqRep ? spanAll : new int[] { i + 1 });
                    }
                }
                #endregion

                #region Bottom Long
                if (ReinfObject.BottomLayerCount > 0)
                {
                    for (int i = 0; i < num_gekros; i++)
                    {
                        AddBarElement(ReinfObject.BottomLayerBars[i], out a0);
                        // Bottom layer sets are tagged MidSpan.
                        SetBarPosition(a0, EROReBarPositionType.MidSpan, shlqRep ? spanAll : new int[] { i + 1 });
                    }
                }
                #endregion

                #region Middle longs
                // Entry j below spanCount belongs to span j + 1. Entries with a zero count are
                // skipped.
                for (int j = 0; j < ReinfObject.AdditionalBottomBarCounts.GetLength(0); j++)
                {
                    if (ReinfObject.AdditionalBottomBarCounts[j] > 0)
                    {
                        AddBarElement(ReinfObject.AdditionalBottomBars[j], out a0);
                        if (j < GeometryParams.spanCount)
                        {
                            SetBarPosition(a0, EROReBarPositionType.Longitudinal, new int[] { j + 1 });
                        }
                        else
                        {
                            // Indices past the span count map back to spans: index spanCount goes
                            // to span 1, and later ones go to j − spanCount.
                            SetBarPosition(a0, EROReBarPositionType.Longitudinal, new int[] { j == GeometryParams.spanCount ? 1 : j - GeometryParams.spanCount });
                        }
                    }
                }
                #endregion

                #region Bent up, down
                // Entry 0 is tagged as the left support of span 1. Every later entry j is tagged
                // as a right support of span j, so entry 2 goes to span 2.
                for (int j = 0; j < ReinfObject.AdditionalTopBarCounts.GetLength(0); j++)
                {
                    if (ReinfObject.AdditionalTopBarCounts[j] > 0)
                    {
                        AddBarElement(ReinfObject.AdditionalTopBars[j], out a0);
                        SetBarPosition(a0, j == 0 ? EROReBarPositionType.LeftSupport : EROReBarPositionType.RightSupport, new int[] { j > 0 ? j : j + 1 });
                    }
                }
                #endregion

                #region Torsional Longs
                // A single end-section set, when present and non-empty, is tied to all spans as
                // longitudinal reinforcement.
                if (ReinfObject.EndSectionBars != null && ReinfObject.EndSectionBars.GetLength(0) > 0)
                {
                    AddBarElement(ReinfObject.EndSectionBars, out a0);
                    SetBarPosition(a0, EROReBarPositionType.Longitudinal, spanAll);
                }

                RO3dDataLib.IRO3dReItem[] uaO = null;
                #endregion

                ShowStatus(2);
                #region Stirrups

                // Every stirrup item from the main set is tagged Normal on span 1. Placements
                // whose shape fails stay null in uaO, and SetBarPosition skips them.
                if (ReinfObject.StirrupPlacements != null && ReinfObject.StirrupPlacements.GetLength(0) > 0 && ReinfObject.StirrupZones != null)
                {
                    AddStirrupsWithDistribution(ReinfObject.StirrupPlacements, ReinfObject.StirrupZones, StirrupType, out uaO);
                    if (uaO != null)
                    {
                        for (int i = 0; i < uaO.Length; i++)
                        {
                            SetBarPosition(uaO[i], EROReBarPositionType.Normal, new[] { 1 });
                        }
                    }
                }

                if (ReinfObject.LinkPlacements != null && ReinfObject.LinkPlacements.GetLength(0) > 0 && ReinfObject.LinkPlacements != null && ReinfObject.LinkZones != null)
                {
                    // Links are built the same way as stirrups but always with the Torsion stirrup
                    // type.
                    AddStirrupsWithDistribution(ReinfObject.LinkPlacements, ReinfObject.LinkZones, EROStirrupType.Torsion, out uaO);
                    if (uaO != null)
                    {
                        for (int i = 0; i < uaO.Length; i++)
                        {
                            SetBarPosition(uaO[i], EROReBarPositionType.Normal, new[] { 1 });
                        }
                    }
                }
                #endregion
            }


            int[] y = null;
            #region Diaphragms

            #region Diaphragms as corners
            // Node i is paired with anchorage element i. When that element exists and has a
            // positive count, the bar is built with its groups. Otherwise, and also when
            // AddSingleBar fails, the node falls back to a single stirrup.
            if (a.Anchorage.IsEnabled())
            {
                for (int i = 0; i < a.Anchorage.GetNodes().Count; i++)
                {
                    RebarPlacement crn = a.Anchorage.GetNodes()[i].GetPlacement();
                    #region groups
                    if (a.Anchorage.GetElements().Count > i && a.Anchorage.GetElements()[i].GetCount() > 0 &&
                        AddSingleBar(crn, a.Anchorage.GetElements()[i].GetGroups(), out a0, out y))
                    {
                        SetBarPosition(a0, EROReBarPositionType.Normal, y);
                    }
                    #endregion

                    #region no-groups
                    else if (AddSingleStirrup(crn, out a0, out y))
                    {
                        SetBarPosition(a0, EROReBarPositionType.Normal, y);
                    }
                    #endregion
                }
            }
            #endregion

            #region Diaphragms as stirrups
            if (a.Anchorage.IsEnabled())
            {
                // Load i is paired with anchorage support i. When that support has a positive
                // count, the grouped path is used and a failure there adds nothing. Otherwise the
                // bar is added alone with its position classified from its points.
                for (int i = 0; i < a.Anchorage.GetLoads().Count; i++)
                {
                    BarHookData bCasda = a.Anchorage.GetLoads()[i].GetBarData();
                    EROReBarPositionType type;
                    #region groups
                    if (a.Anchorage.GetSupports().Count > i && a.Anchorage.GetSupports()[i].GetCount() > 0)
                    {
                        if (AddBarAtPosition(bCasda, a.Anchorage.GetSupports()[i].GetGroups(), out a0, out y, out type))
                        {
                            SetBarPosition(a0, type, y);
                        }
                    }
                    #endregion

                    #region no-groups
                    else if (AddBarWithPosition(bCasda, out a0, out y, out type))
                    {
                        SetBarPosition(a0, type, y);
                    }
                    #endregion
                }
            }
            #endregion
            #endregion
        }

        /// <summary>
        /// Builds one stirrup shape from the placement at index and reuses that shape for every
        /// placement. Each copy is moved by a translation and a rotation about the beam axis. It
        /// returns with stirrups null when either input is null or the two lengths differ. If the
        /// shape cannot be built, the array is allocated but left empty.
        /// </summary>
        protected void AddStirrupShapes(RebarPlacement[] diph, BarGroup[][][] distr, int index, EROStirrupType stType, out RO3dDataLib.IRO3dReItem[] stirrups)
        {
            stirrups = null;
            if (diph == null)
                return;

            if (distr == null)
                return;

            if (diph.Length != distr.Length)
                return;

            stirrups = new RO3dDataLib.IRO3dReItem[diph.Length];

            // Shape geometry uses the raw points moved to local axes. CreateReinfShapeWithStirrup
            // converts the resulting shape points to MassUnit afterwards.
            RCADPointArray pnow = new RCADPointArray(REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(diph[index].Points, LocalTransform));

            RCADVector solradex = null;
            RCADVector y1 = null;

            if (diph[index].Normal != null)
            {
                y1 = new RCADVector(REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(diph[index].Normal, LocalTransform));
            }
            if (diph[index].HookVector != null)
            {
                solradex = new RCADVector(REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(diph[index].HookVector, LocalTransform));
            }
            else if (pnow.Count < 3)
            {
                RCADVector vBA1 = new RCADVector(pnow[0], pnow[1]);
                solradex = RCADVector.ProductVector(vBA1, new RCADVector(1, 0, 0));
            }
            

            RebarShapeBuilder ksakjd = new RebarShapeBuilder(pnow.ToArray(), y1 != null ? y1.ToArray() : null, solradex != null ? solradex.ToArray() : null, diph[index].ShapeDiameter, diph[index].ShapeBendDiameter, diph[index].ShapeHookBendDiameter, Math.PI * diph[index].ShapeStartHookAngle / 180.0, diph[index].ShapeStartHookLength, Math.PI * diph[index].ShapeEndHookAngle / 180.0, diph[index].ShapeEndHookLength);
            // Node cover applies only to shapes with more than two points, and only in the
            // ClosedStirrup or Default2 layout.
            ksakjd.HasNodeCover(pnow.Count > 2 && (StirrupParams.StirrupLayoutMode == DesignMode.ClosedStirrup || 
                                                StirrupParams.StirrupLayoutMode == DesignMode.Default2));
            AREXRO3dShapeData[] shapedata = null;
            if (!ksakjd.TryGetShapes(out shapedata))
                return;

            // A hook counts only when its angle is non-zero and its length is positive. The same
            // test is used for each end.
            int shp = CreateReinfShapeWithStirrup(shapedata, diph[index].SteelGrade, diph[index].ShapeDiameter, diph[index].ShapeStartHookAngle != 0 && diph[index].ShapeStartHookLength > 0, diph[index].ShapeEndHookAngle != 0 && diph[index].ShapeEndHookLength > 0, false, stType);

            // solradex is overwritten here and becomes the reference direction for the rotation angles.
            // Its earlier value is only used to build the shape.
            solradex = new RCADVector(pnow[0], pnow[1]);
            // The reference points are converted to MassUnit before the transform, matching the
            // per-placement points below, so the translation and angle are measured in the same
            // units.
            RCADPointArray pnowM = new RCADPointArray(REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(RcadSystem.Pref.Convert(diph[index].Points, Unit, MassUnit), LocalTransform));
            ROGeLib.ROGeVector3d zl = new ROGeLib.ROGeVector3d();
            // The rotation axis is local X (the beam axis) through the reference's first point.
            zl.SetXYZ(1, 0, 0);
            ROGeLib.ROGePoint3d zlp = new ROGeLib.ROGePoint3d();
            zlp.SetXYZ(pnowM[0].X, pnowM[0].Y, pnowM[0].Z);
            

            for (int i = 0; i < diph.Length; i++)
            {
                // Each placement gets its own zone distribution from its own group set, while all
                // share the single shape index.
                int dist = CreateDistributionZones(distr[i]);

                stirrups[i] = Element.Reinforcement.Items.Append();

                stirrups[i].ShapeIdx = shp;
                stirrups[i].DistributionIdx = (dist != 0) ? dist : -1;

                // Both pnowM and pomera are unit-converted. Offsets are differences
                // between the two.
                RCADPointArray pomera = new RCADPointArray(REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(RcadSystem.Pref.Convert(diph[i].Points, Unit, MassUnit), LocalTransform) );
                RCADVector novo = new RCADVector(pomera[0], pomera[1]);
                // The rotation is the angle between the reference's first segment and this
                // placement's first segment.
                double ugao = RCADVector.Angle(solradex, novo);

                RCADVector ump = new RCADVector(pnowM[0], pomera[0]);
                ROGeLib.ROGeVector3d pomerza = new ROGeLib.ROGeVector3d();
                pomerza.SetXYZ(ump.X, ump.Y, ump.Z);

                ROGeLib.ROGeMatrix3d trnz = new ROGeLib.ROGeMatrix3d();
                trnz.SetToTranslation(pomerza);
                stirrups[i].ShapeLCSMatrix.SetToRotation(ugao, zl, zlp);
                // The translation is pre-multiplied onto the rotation, so the rotation about the
                // reference point comes first and the move to this placement's first point second.
                stirrups[i].ShapeLCSMatrix.PreMultBy(trnz );
            }
        }

        /// <summary>
        /// Adds a bar set and throws away the created item.
        /// </summary>
        protected bool AddBars(BarHookData[] bcas)
        {
            IRO3dReItem bcs;
            return AddBarElement(bcas, out bcs);
        }

        /// <summary>
        /// Adds a bar set and keeps only the item. The span and position results of
        /// AddBarsWithDistribution are dropped.
        /// </summary>
        protected bool AddBarElement(BarHookData[] bcas, out IRO3dReItem bcs)
        {
            int[] windex;
            EROReBarPositionType pot;
            return AddBarsWithDistribution(bcas, out bcs, out windex, out pot);
        }

        /// <summary>
        /// The first entry defines the shape, and the whole array, including that first entry,
        /// becomes a fan distribution around it. The array must hold at least one entry. The method
        /// returns true whenever a shape was built, even when registering it gave index 0 and no
        /// item was appended.
        /// </summary>
        protected bool AddBarsWithDistribution(BarHookData[] bcas, out IRO3dReItem bcs, out int[] spans, out EROReBarPositionType potype)
        {
            bcs = null;
            spans = null;
            potype = EROReBarPositionType.Normal;
            if (bcas == null)
                return false;

            BarHookData bcs_1 = bcas[0];

            AREXRO3dShapeData[] rshp = null;
            RCADPointArray rpar1 = new RCADPointArray(REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(bcs_1.BarPoints, LocalTransform));

            // Span and position come from the unit-converted local points. If classification
            // throws, the result falls back to span 1.
            if (!ClassifyBarPosition(new RCADPointArray(REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(RcadSystem.Pref.Convert(bcs_1.BarPoints, Unit, MassUnit), LocalTransform)), out spans, out potype))
            {//default
                spans = new int[] { 1 };
            }

            RCADVector vr1 = new RCADVector(REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(bcs_1.Normal.ToArray(), LocalTransform));
            // The bar normal and start-hook direction are moved to local axes for the shape
            // builder.
            RCADVector vr2 = new RCADVector(REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(bcs_1.StartHookDirection.ToArray(), LocalTransform));

            RebarShapeBuilder ksakjd = new RebarShapeBuilder(rpar1.ToArray(), vr1.ToArray(), vr2.ToArray(), bcs_1.ShapeDiameter, bcs_1.ShapeBendDiameter, bcs_1.ShapeHookBendDiameter, Math.PI * bcs_1.ShapeStartHookAngle / 180.0, bcs_1.ShapeStartHookLength, Math.PI * bcs_1.ShapeEndHookAngle / 180.0, bcs_1.ShapeEndHookLength);

            if (!ksakjd.TryGetShapes(out rshp))
                return false;
            
            int shpn = CreateReinfShape(rshp, bcs_1.SteelGrade, bcs_1.ShapeDiameter, bcs_1.ShapeStartHookAngle != 0 && bcs_1.ShapeStartHookLength > 0, bcs_1.ShapeEndHookAngle != 0 && bcs_1.ShapeEndHookLength > 0, true);
            
            //distribution
            int distrn = CreateFanBars(bcs_1, bcas);
            // Index 0 means shape registration failed, so no item is appended and bcs stays null.
            if (shpn > 0)
            {
                bcs = Element.Reinforcement.Items.Append();
                bcs.ShapeIdx = shpn;
                bcs.DistributionIdx = (distrn != 0) ? distrn : -1;
            }
            return true;
        }

        /// <summary>
        /// Builds one shape and a fan distribution from a placement array, using the first
        /// placement as the master. Its span is the span containing that placement's first local
        /// point, or 1 if none does. Normal and HookVector must be set, because both are turned
        /// into arrays.
        /// </summary>
        protected bool AddStirrupsFromShape(RebarPlacement[] a, out IRO3dReItem b, out int[] spans)
        {
            b = null;
            spans = null;

            if (a == null)
                return false;

            RebarPlacement a1 = a[0];

            AREXRO3dShapeData[] rshp = null;
            RCADPointArray rpar1 = new RCADPointArray(REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(a1.Points, LocalTransform));
            
            #region spans

            int span;
            if (!FindSpanIndex(rpar1[0], out span))
            {
                span = 1;
            }

            #endregion
            spans = new int[] { span };

            RCADVector vr1 = new RCADVector(REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(a1.Normal.ToArray(), LocalTransform));
            RCADVector vr2 = new RCADVector(REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(a1.HookVector.ToArray(), LocalTransform));

            RebarShapeBuilder ksakjd = new RebarShapeBuilder(rpar1.ToArray(), vr1.ToArray(), vr2.ToArray(), a1.ShapeDiameter, a1.ShapeBendDiameter, a1.ShapeHookBendDiameter, Math.PI * a1.ShapeStartHookAngle / 180.0, a1.ShapeStartHookLength, Math.PI * a1.ShapeEndHookAngle / 180.0, a1.ShapeEndHookLength);

            if (!ksakjd.TryGetShapes(out rshp))
                return false;

            // The final argument is true here, while the stirrup builders pass false.
            int shpn = CreateReinfShape(rshp, a1.SteelGrade, a1.ShapeDiameter, a1.ShapeStartHookAngle != 0 && a1.ShapeStartHookLength > 0, a1.ShapeEndHookAngle != 0 && a1.ShapeEndHookLength > 0, true);

            //distribution
            int distrn = CreateFanStirrups(a1, a);
            if (shpn > 0)
            {
                b = Element.Reinforcement.Items.Append();
                b.ShapeIdx = shpn;
                b.DistributionIdx = (distrn != 0) ? distrn : -1;
            }
            return true;
        }
        
        /// <summary>
        /// Registers a shape with no stirrup type.
        /// </summary>
        protected int CreateReinfShape(AREXRO3dShapeData[] reShape, string matName, double dia, bool rotX, bool rotZ, bool _360)
        {
            return CreateReinfShapeWithStirrup(reShape, matName, dia, rotX, rotZ, _360, EROStirrupType.None);
        }

        /// <summary>
        /// Converts each shape's points and the diameter from Unit to MassUnit, writing the new
        /// points back into the passed array. It then registers the segments, stamps the stirrup
        /// type on the new bar and returns its shape index. Any exception returns 0, which callers
        /// treat as no shape.
        /// </summary>
        protected int CreateReinfShapeWithStirrup(AREXRO3dShapeData[] reShape, string matName, double dia, bool rotX, bool rotZ, bool _360, EROStirrupType stType)
        {
            try
            {
                int npozicija = 0;

                for (int i = 0; i < reShape.Length; i++)
                {
                    reShape[i].Points = RcadSystem.Pref.Convert(reShape[i].Points, Unit, MassUnit);
                }

                dia = RcadSystem.Pref.Convert(dia, Unit, MassUnit); ; 
                IRO3dReBar _newRebar;
                // the writer's last flag is the bar type: a beam's bars and stirrups are ordinary reinforcement, not prestress
                Reinforcement.GetRebarWriter().AddBarShapeSegments(Element, reShape, matName, dia, rotX, rotZ, true,out npozicija,out _newRebar);
                _newRebar.StirrupType = stType;
                return npozicija;
            }
            catch
            {
                return 0;
            }
        }
        /// <summary>
        /// Describes each distributed bar relative to the main one. The offset is the vector from
        /// the main bar's first converted local point to the distributed bar's first point, and the
        /// angle is between the two normals. These are written as a free distribution anchored at
        /// the main bar's first point with the beam axis as reference. Because callers include the
        /// main bar in the array, its own entry has a zero offset.
        /// </summary>
        protected int CreateFanBars(BarHookData main, BarHookData[] distributed)
        {
            try
            {
                RCADPointArray mainParr = new RCADPointArray(REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(RcadSystem.Pref.Convert(main.BarPoints, Unit, MassUnit), LocalTransform));
                RCADVector mainVec = new RCADVector(main.Normal);

                RCADVector[] distrVecs = new RCADVector[distributed.Length];
                double[] angles = new double[distributed.Length];

                for (int i = 0; i < distributed.Length; i++)
                {
                    RCADPointArray itdistr = new RCADPointArray(REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(RcadSystem.Pref.Convert(distributed[i].BarPoints, Unit, MassUnit), LocalTransform));

                    distrVecs[i] = new RCADVector(mainParr[0], itdistr[0]);
                    RCADVector distvec = new RCADVector(distributed[i].Normal.ToArray());
                    angles[i] = RCADVector.Angle(mainVec, distvec);
                }

                int ndistr = 0;
                Reinforcement.GetRebarWriter().AddFreeDistribution(
                     Element,
                     distrVecs,
                     angles,
                     mainParr[0],
                     new RCADVector(1, 0, 0),
                     out ndistr);
                // Returns the distribution index, or 0 from the catch on any failure.
                return ndistr;
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Same as CreateFanBars, but for stirrup placements: it uses their Points and Normal.
        /// </summary>
        protected int CreateFanStirrups(RebarPlacement main, RebarPlacement[] distributed)
        {
            try
            {
                RCADPointArray mainParr = new RCADPointArray(REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(RcadSystem.Pref.Convert(main.Points, Unit, MassUnit), LocalTransform));
                RCADVector mainVec = new RCADVector(main.Normal);

                RCADVector[] distrVecs = new RCADVector[distributed.Length];
                double[] angles = new double[distributed.Length];

                for (int i = 0; i < distributed.Length; i++)
                {
                    RCADPointArray itdistr = new RCADPointArray(REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(RcadSystem.Pref.Convert(distributed[i].Points, Unit, MassUnit), LocalTransform));

                    distrVecs[i] = new RCADVector(mainParr[0], itdistr[0]);
                    RCADVector distvec = new RCADVector(distributed[i].Normal.ToArray());
                    angles[i] = RCADVector.Angle(mainVec, distvec);
                }

                int ndistr = 0;
                Reinforcement.GetRebarWriter().AddFreeDistribution(
                     Element,
                     distrVecs,
                     angles,
                     mainParr[0],
                     new RCADVector(1, 0, 0),
                     out ndistr);
                return ndistr;
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Adds stirrups and throws away the created items.
        /// </summary>
        protected void AddStirrups(RebarPlacement[] diph, BarGroup[][][] distr, EROStirrupType stType)
        {
            IRO3dReItem[] stirrups;
            AddStirrupsWithDistribution(diph, distr, stType, out stirrups);
        }

        /// <summary>
        /// Builds an independent shape and zone distribution for each placement. distr needs an
        /// entry for every placement, since distr[i] is read without a length check. A placement
        /// whose shape cannot be built leaves a null slot and the loop continues.
        /// </summary>
        protected void AddStirrupsWithDistribution(RebarPlacement[] diph, BarGroup[][][] distr, EROStirrupType stType, out RO3dDataLib.IRO3dReItem[] stirrups)
        {
            stirrups = null;
            if (diph == null)
                return;

            stirrups = new RO3dDataLib.IRO3dReItem[diph.Length];

            for (int i = 0; i < diph.Length; i++)
            {
                AREXRO3dShapeData[] rshp = null;
                RCADPointArray rpar1 = new RCADPointArray(REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(diph[i].Points, LocalTransform));

                RCADVector vr1 = null;
                RCADVector vr2 = null;
                if (diph[i].Normal != null)
                {
                    // vr2 holds the normal and vr1 the hook direction. They go to the builder in
                    // that order.
                    vr2 = new RCADVector(REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(diph[i].Normal, LocalTransform));
                }
                if (diph[i].HookVector != null)
                {
                    vr1 = new RCADVector(REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(diph[i].HookVector, LocalTransform));
                }
                else if (rpar1.Count < 3)
                {
                    RCADVector vBA1 = new RCADVector(rpar1[0], rpar1[1]);
                    vr1 = RCADVector.ProductVector(vBA1, new RCADVector(1, 0, 0));
                }


                RebarShapeBuilder ksakjd = new RebarShapeBuilder(rpar1.ToArray(), vr2 != null ? vr2.ToArray() : null, vr1 != null ? vr1.ToArray() : null, diph[i].ShapeDiameter, diph[i].ShapeBendDiameter, diph[i].ShapeHookBendDiameter, Math.PI * diph[i].ShapeStartHookAngle / 180.0, diph[i].ShapeStartHookLength, Math.PI * diph[i].ShapeEndHookAngle / 180.0, diph[i].ShapeEndHookLength);
                ksakjd.HasNodeCover(rpar1.Count > 2 && (StirrupParams.StirrupLayoutMode == DesignMode.ClosedStirrup ||
                                                    StirrupParams.StirrupLayoutMode == DesignMode.Default2));

                if (!ksakjd.TryGetShapes(out rshp))
                    continue;

                int shpn = CreateReinfShapeWithStirrup(rshp, diph[i].SteelGrade, diph[i].ShapeDiameter, diph[i].ShapeStartHookAngle != 0 && diph[i].ShapeStartHookLength > 0, diph[i].ShapeEndHookAngle != 0 && diph[i].ShapeEndHookLength > 0, false, stType);


                //distribution
                int distrn = CreateDistributionZones(distr[i]);
                if (shpn > 0)
                {
                    stirrups[i] = Element.Reinforcement.Items.Append();
                    stirrups[i].ShapeIdx = shpn;
                    stirrups[i].DistributionIdx = (distrn != 0) ? distrn : -1;
                }
            }
        }

        protected void AddStirrupGroups(RebarPlacement first, BarGroup[][] distr, EROStirrupType stType)
        {
            RO3dDataLib.IRO3dReItem[] stirrups;
            int[] sps;
            AddStirrupGroupsWithSpans(first, distr, stType, out stirrups, out sps);
        }

        /// <summary>
        /// Builds a single shape from the first placement and registers one copy of it per group,
        /// each with its own zone distribution over that group. Null groups leave both the item and
        /// its span at default values.
        /// </summary>
        protected void AddStirrupGroupsWithSpans(RebarPlacement first, BarGroup[][] distr, EROStirrupType stType, out RO3dDataLib.IRO3dReItem[] stirrups, out int[] sps)
        {
            stirrups = null;
            sps = null;

            AREXRO3dShapeData[] rshp = null;
            RCADPointArray rpar1 = new RCADPointArray(REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(first.Points, LocalTransform));

            RCADVector vr1 = null;
            RCADVector vr2 = null;
            if (first.Normal != null)
            {
                vr2 = new RCADVector(REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(first.Normal, LocalTransform));
            }
            if (first.HookVector != null)
            {
                vr1 = new RCADVector(REX.Common.Geometry.REXGeomUtilityBase.TransformVector2Local(first.HookVector, LocalTransform));
            }
            else if (rpar1.Count < 3)
            {
                RCADVector vBA1 = new RCADVector(rpar1[0], rpar1[1]);
                vr1 = RCADVector.ProductVector(vBA1, new RCADVector(1, 0, 0));
            }


            RebarShapeBuilder ksakjd = new RebarShapeBuilder(rpar1.ToArray(), vr2 != null ? vr2.ToArray() : null, vr1 != null ? vr1.ToArray() : null, first.ShapeDiameter, first.ShapeBendDiameter, first.ShapeHookBendDiameter, Math.PI * first.ShapeStartHookAngle / 180.0, 
               first.ShapeStartHookLength, Math.PI * first.ShapeEndHookAngle / 180.0, first.ShapeEndHookLength);
            ksakjd.HasNodeCover(rpar1.Count > 2 && (StirrupParams.StirrupLayoutMode == DesignMode.ClosedStirrup ||
                                                 StirrupParams.StirrupLayoutMode == DesignMode.Default2));

            if (!ksakjd.TryGetShapes(out rshp))
                return;

            stirrups = new RO3dDataLib.IRO3dReItem[distr.Length];
            sps = new int[distr.Length];

            for (int i = 0; i < distr.Length; i++)
            {
                if (distr[i] != null)
                {
                    // Each group registers its own shape index from a cloned array of the shared
                    // shape data.
                    int shpn = CreateReinfShapeWithStirrup((AREXRO3dShapeData[])rshp.Clone(), first.SteelGrade, first.ShapeDiameter, first.ShapeStartHookAngle != 0 && first.ShapeStartHookLength > 0, first.ShapeEndHookAngle != 0 && first.ShapeEndHookLength > 0, false, stType);

                    //distribution
                    int distrn;
                    distrn = CreateDistributionZones(new BarGroup[1][] { distr[i] });
                    if (shpn > 0)
                    {
                        stirrups[i] = Element.Reinforcement.Items.Append();
                        stirrups[i].ShapeIdx = shpn;
                        stirrups[i].DistributionIdx = (distrn != 0) ? distrn : -1;

                        // Span numbers by group position: the first group is span 1, the last is
                        // its index minus one, and the others keep their index. With four groups
                        // this gives 1, 1, 2, 2.
                        if (i == 0)
                        {
                            sps[i] = 1;
                        }
                        else if (i == distr.Length - 1)
                        {
                            sps[i] = i - 1;
                        }
                        else
                        {
                            sps[i] = i;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Converts the groups into distribution zones and lays them along the beam axis, from the
        /// section's first point to BeamLength further along X. Any exception returns 0.
        /// </summary>
        protected int CreateDistributionZones(BarGroup[][] olas)//distribution
        {
            try
            {
                RCADDistrZone[] rcZone = RcadConversion.REXAbsBeamReinforcement.BuildDistrZonesFromGroups(olas, RcadSystem, 0,
                   Unit, MassUnit);
                int ndistr;

                Reinforcement.GetRebarWriter().AddZoneDistribution(Element, SectionOutline[0], SectionOutline[0] + new RCADVector(BeamLength, 0, 0), 0, rcZone, out ndistr);
                return ndistr;
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Moves the placement to local axes, builds its shape, and spaces it by the given groups.
        /// The spans come from where that distribution starts and ends. The method returns false
        /// only if the shape cannot be built.
        /// </summary>
        protected bool AddSingleBar(RebarPlacement crn1, BarGroup[] ty1, out IRO3dReItem cb, out int[] spans)
        {
            cb = null;
            spans = null;
            RebarPlacement crn = crn1;

            // The transform is applied before the shape builder reads the placement, so the shape
            // is in local axes.
            crn.Transform(LocalTransform);

            AREXRO3dShapeData[] rshp = null;
            RebarShapeBuilder ksakjd = new RebarShapeBuilder(crn);

            if (!ksakjd.TryGetShapes(out rshp))
                return false;

            int shpn = CreateReinfShape(rshp, crn.SteelGrade, crn.ShapeDiameter, crn.ShapeStartHookAngle != 0 && crn.ShapeStartHookLength > 0, crn.ShapeEndHookAngle != 0 && crn.ShapeEndHookLength > 0, false);

            //distribution
            int distrn = CreateGroupDistribution(crn, ty1, out spans);
            if (shpn > 0)
            {
                cb = Element.Reinforcement.Items.Append();
                cb.ShapeIdx = shpn;
                cb.DistributionIdx = (distrn != 0) ? distrn : -1;
            }

            return true;
        }

        /// <summary>
        /// Wraps one placement in an array so the shape-and-fan path can be reused. With a single
        /// entry, the fan holds only the master.
        /// </summary>
        protected bool AddSingleStirrup(RebarPlacement dph1, out IRO3dReItem cb, out int[] spans)
        {
            cb = null; spans = null;
            RebarPlacement dph = dph1;

            return AddStirrupsFromShape(new RebarPlacement[1] { dph }, out cb, out spans);
        }

        /// <summary>
        /// Classifies one bar from its converted local points, falling back to span 1, and then
        /// adds it as a one-entry fan. It always returns true, whether or not an item was appended.
        /// </summary>
        protected bool AddBarWithPosition(BarHookData dwt1, out IRO3dReItem cb, out int[] spans, out EROReBarPositionType potype)
        {
            cb = null;
            spans = null;
            potype = EROReBarPositionType.Normal;
            BarHookData dwt = dwt1;
            BarHookData[] arr = new BarHookData[1] { dwt };

            if (!ClassifyBarPosition(new RCADPointArray(REX.Common.Geometry.REXGeomUtilityBase.TransformManyPt2Local(RcadSystem.Pref.Convert(dwt.BarPoints, Unit, MassUnit), LocalTransform)), out spans, out potype))
            {//default
                spans = new int[] { 1 };
            }
            #region pozicioniranje

            // The original dwt1 is passed on untransformed, and is moved to local axes by the
            // called method. The spans found above are returned, while the item's own classification
            // result is discarded.
            AddBarElement(new BarHookData[] { dwt1 }, out cb);

            #endregion
            return true;
        }

        /// <summary>
        /// Moves the bar to local axes, builds its shape, takes its span and position from its
        /// transformed points, and spaces it by the given groups. It returns false only when the
        /// shape cannot be built.
        /// </summary>
        protected bool AddBarAtPosition(BarHookData dwt1, BarGroup[] ty1, out IRO3dReItem cb, out int[] spans, out EROReBarPositionType potype)
        {
            cb = null; spans = null; potype = EROReBarPositionType.Normal;
            BarHookData dwt = dwt1;

            dwt.Transform(LocalTransform);

            AREXRO3dShapeData[] rshp = null;
            RebarShapeBuilder ksakjd = new RebarShapeBuilder(dwt);

            if (!ksakjd.TryGetShapes(out rshp))
                return false;

            #region shape
            int shpn = CreateReinfShape(rshp, dwt.SteelGrade, dwt.ShapeDiameter, dwt.ShapeStartHookAngle != 0 && dwt.ShapeStartHookLength > 0, dwt.ShapeEndHookAngle != 0 && dwt.ShapeEndHookLength > 0, false);

            #endregion
            #region distribucija
            if (!ClassifyBarPosition(new RCADPointArray(dwt.BarPoints), out spans, out potype))
            {//default
                spans = new int[] { 1 };
            }

            int distrn = CreateZoneDistribution(dwt, ty1);
            #endregion
            if (shpn > 0)
            {
                cb = Element.Reinforcement.Items.Append();
                cb.ShapeIdx = shpn;
                cb.DistributionIdx = (distrn != 0) ? distrn : -1;
            }

            return true;
        }

        /// <summary>
        /// Lays the zones along the bar's normalized direction. The start is the first point moved
        /// back by the first group's offset, and the end is the first point plus the first offset
        /// plus all group lengths. Example: offset 0.05 and lengths 1.0 and 0.5 give a line from P
        /// − 0.05·d to P + 1.55·d. Any exception, including an empty group array, returns 0.
        /// </summary>
        protected int CreateZoneDistribution(BarHookData bck, BarGroup[] olas)
        {
            try
            {
                RCADDistrZone[] rcZone = RcadConversion.REXAbsBeamReinforcement.BuildDistrZones(olas, RcadSystem, 0,
                   Unit, MassUnit);
                int ndistr;
                double[] ptO = REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(bck.BarPoints, 0);
                double[] ptt = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(bck.Directions);
                double vsi = olas[0].Offset;
                for (int i = 0; i < olas.Length; i++)
                    vsi += olas[i].Length;
                double[] ptO1 = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(ptO, REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(ptt, vsi));
                ptO = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(ptO, REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(ptt, -olas[0].Offset));
                Reinforcement.GetRebarWriter().AddZoneDistribution(Element, new RCADPoint(ptO), new RCADPoint(ptO1), 0, rcZone, out ndistr);
                return ndistr;
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Builds zones from the groups with the first zone's start offset cleared. They run from
        /// the placement's first point along its distribution direction for the first offset plus
        /// all group lengths. The spans are then found from the covered stretch, defaulting to span
        /// 1. Any exception returns 0 and leaves spans null.
        /// </summary>
        private int CreateGroupDistribution(RebarPlacement crn, BarGroup[] grp, out int[] spans)
        {
            spans = null;
            try
            {
                RCADDistrZone[] rcZone;

                rcZone = RcadConversion.REXAbsBeamReinforcement.BuildDistrZones(grp, RcadSystem, 0,
                   Unit, MassUnit);
                // Clearing the start offset means the distribution starts exactly at the
                // placement's first point. It also makes rp1 below equal that point.
                rcZone[0].dOffsetBeg = 0;

                int ndistr;
                double[] ptO = REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(crn.Points, 0);
                double[] ptt = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(crn.DistributionDirection);
                double vsi = grp[0].Offset;
                for (int i = 0; i < grp.Length; i++)
                    vsi += grp[i].Length;
                double[] ptO1 = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(ptO, REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(ptt, vsi));
                Reinforcement.GetRebarWriter().AddZoneDistribution(Element, new RCADPoint(ptO), new RCADPoint(ptO1), 0, rcZone, out ndistr);

                RCADVector ptt2 = new RCADVector(ptt).Unitary;
                RCADPoint rp1 = new RCADPoint(ptO) + rcZone[0].dOffsetBeg * ptt2;
                // The stretch used for the span search ends before the last zone's end offset.
                RCADPoint rp2 = new RCADPoint(ptO1) - rcZone[rcZone.Length - 1].dOffsetEnd * ptt2;
                if (!FindSpanIndexes(rp1, rp2, out spans))
                    spans = new int[] { 1 };
                 
                return ndistr;
            }
            catch
            {
                return 0;
            }
        }
        /// <summary>
        /// This method determines span index for 2 points on the beam
        /// </summary>
        protected bool FindSpanIndexes(RCADPoint a, RCADPoint b, out int[] spans)
        {
            // Only one span is returned. It is the span of the first point if that point lies in a
            // span, otherwise the span of the second point, otherwise 1. The method always returns
            // true.
            spans = null;
            List<int> candidates = new List<int>();

            int ia;
            if ( !FindSpanIndex(a, out ia) && !FindSpanIndex(b, out ia))
            {
                ia = 1; //default
            }

            spans = new int[1] { ia };
            return true;
        }
        /// <summary>
        /// This method determines span index for a given point given by X coordinate localy
        /// </summary>
        protected bool FindSpanIndex(RCADPoint v, out int span)
        {
            // Returns the first span whose X range holds the point, inclusive at both ends. The
            // first span extends left to the outer face of the first support, the last span
            // extends right to the outer face of the last support, and a point on an interior node
            // goes to the earlier span. Example: nodes 0, 5, 10 with 0.4-wide supports give −0.1
            // in span 1, 5.0 in span 1, 5.1 in span 2, and no span for 10.3.
            span=0;
            for (int i = 0; i < SpanRegions.Length; i++)
            {
                if (SpanNodePoints[i].X - (i == 0 ? 0.5 * SupportLengths[i] : 0) <= v.X &&
                (SpanNodePoints[i + 1].X + (i == (SpanRegions.Length - 1) ? 0.5 * SupportLengths[i + 1] : 0)) >= v.X)
                {
                    span = 1 + i;
                    return true;
                }
            }
            return false; 
        }

        /// <summary>
        /// Finds the span from the midpoint of the points' bounding box, falling back to span 1.
        /// The type is then chosen from where the second point sits in height and where the
        /// midpoint sits along the span. The points need at least two entries; any exception
        /// returns false.
        /// </summary>
        protected bool ClassifyBarPosition(RCADPointArray a, out int[] spans, out EROReBarPositionType type)
        {
            spans = null; type = EROReBarPositionType.Normal;
            try
            {
                RCADPoint vemi = a.Min + 0.5 * new RCADVector(a.LenX, a.LenY, a.LenZ);
                
                int ia;
                if (!FindSpanIndex(vemi, out ia))
                {
                    ia = 1;//default
                }

                spans = new int[1] { ia };

                int izoz = ia;
                // One third of the node-to-node span. Example: a span from 0 to 6 gives 1.98.
                double razmak = 0.33 * (SpanNodePoints[izoz].X - SpanNodePoints[izoz - 1].X);

                // When the second point is farther from the section top than from its bottom, that
                // is, nearer the bottom, the bar is Longitudinal.
                if (Math.Abs(new RCADVector(a[1], SectionOutline.Max).Z) > Math.Abs(new RCADVector(a[1], SectionOutline.Min).Z))
                {
                    type = EROReBarPositionType.Longitudinal;
                }
                else if (vemi.X <= SpanNodePoints[izoz-1].X || Math.Abs(new RCADVector(vemi, SpanNodePoints[izoz - 1]).X) < razmak)
                {
                    type = EROReBarPositionType.LeftSupport;
                }
                else if (vemi.X >= SpanNodePoints[izoz].X || Math.Abs(new RCADVector(vemi, SpanNodePoints[izoz]).X) < razmak)
                {
                    type = EROReBarPositionType.RightSupport;
                }
                else
                {
                    type = EROReBarPositionType.MidSpan;
                }

                return true;
            }
            catch 
            {
                return false;
            }
        }

        #endregion
    }
}
