/*
 * Draws a side elevation of a multi-span concrete beam and its reinforcement on a single
 * DrawingControl, and turns clicks on that drawing into span selections for the reinforcement
 * settings controls. RebuildDrawing has to run first: it reads the beam data, sizes the drawing
 * with ComputeScale, creates the pens, brushes and per-mode selection array, then draws the
 * outline and the geometry dimensions once and saves that as the base state. Each mode draw method
 * (picked through SetRegionValue) reloads that saved base and may rebuild the clickable span
 * regions. It then draws the reinforcement with one group highlighted, adds that mode's dimensions
 * and confirms. All geometry is worked out in model coordinates, with x running from the beam's
 * left end and y upward from its bottom, and converted by ToDrawing. A selection made in the
 * control comes back through OnSelectionChanged, which stores the span for the current mode and
 * passes it to the matching settings control.
 */
namespace App.SectionDrawing
{
    using BarPlacement.Ui;
    using BeamDesign;
    using BeamReinforcement;
    using ReinforcedBeamBars;
    using ReinforcementBarsUI;
    using REX.Common;
    using REX.Common.Geometry;
    using Stirrup;
    using StirrupZones;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;

    /// <summary>
    /// Panel hosting one DrawingControl that shows the beam in one of eight modes (0 to 7); the
    /// mode number indexes selectedRegions and picks the draw routine in SetRegionValue.
    /// </summary>
    internal class SectionDrawPanel : REXExtensionControl
    {
        /// <summary>
        /// Nine pens created in RebuildDrawing: 0 and 1 thin black, 2 dashed black, 3 thin gray, 4
        /// and 6 thick gray, 5 thick black, 7 thick red for active items and 8 thick blue for
        /// selected items; null until RebuildDrawing runs.
        /// </summary>
        private Pen[] pens;
        /// <summary>
        /// Three hatch brushes: 0 (black on light gray) fills separated support blocks, 1 fills the
        /// beam body and 2 is set as the outline's upper brush.
        /// </summary>
        private HatchBrush[] brushes;
        /// <summary>
        /// When false, DrawReinforcement draws nothing at all and DrawStirrupsMode skips its
        /// stirrup dimensions; the geometry dimensions drawn in RebuildDrawing are not affected.
        /// </summary>
        public bool DimensionsEnabled = true;
        /// <summary>
        /// Mode last passed to SetRegionValue; OnSelectionChanged and DrawStirrupDimensions use it
        /// to pick which selectedRegions entry they read or write.
        /// </summary>
        private int currentMode;
        /// <summary>
        /// Zero-based selected span index for each mode 0 to 7, allocated with eight entries in
        /// RebuildDrawing; a mode outside 0 to 7 throws IndexOutOfRangeException wherever it is
        /// used as an index.
        /// </summary>
        private int[] selectedRegions;
        /// <summary>
        /// Vertical drawing space kept above and below the beam, set by ComputeScale; many offsets
        /// below are fractions of it, such as marginY / 3 for support depth and marginY / 15 for
        /// the gap above a separated support.
        /// </summary>
        private double marginY;
        /// <summary>
        /// Horizontal drawing space added left of the beam by ToDrawing, set by ComputeScale.
        /// </summary>
        private double marginX;
        /// <summary>
        /// Height at which the beam is drawn, set by ComputeScale; it equals the real depth only
        /// when that depth fits, so vertical bar lengths pass through ScaleAnchorLength to follow
        /// it.
        /// </summary>
        private double beamHeight;
        /// <summary>
        /// Beam geometry and settings, refreshed by every RebuildDrawing call; all draw methods
        /// read spans and supports from it.
        /// </summary>
        private BeamDesignData beamData;
        /// <summary>
        /// Typed copy of the base ThisExtension, used to reach the settings controls and the
        /// isGeometryProduct flag.
        /// </summary>
        private BeamReinforcementExtension extension;
        /// <summary>
        /// Unit category passed to every Units.Display and FormatDisplayValue call, so all
        /// dimension text shares one unit.
        /// </summary>
        private REXUnits.EnumUnits dimensionUnits = REXUnits.EnumUnits.Dimensions_SectionDim;
        private IContainer components;
        private DrawControl.DrawingControl drawingControl;

        /// <summary>
        /// InitializeComponent creates drawingControl before anything else can touch it; the cast
        /// throws InvalidCastException if Ext is not a BeamReinforcementExtension.
        /// </summary>
        public SectionDrawPanel(REXExtension Ext) : base(Ext)
        {
            this.InitializeComponent();
            this.extension = (BeamReinforcementExtension) Ext;
        }

        /// <summary>
        /// Full rebuild that must precede any mode drawing: it allocates pens, brushes and
        /// selectedRegions, sizes the drawing, draws and saves the base state, and subscribes
        /// OnSelectionChanged to the control's selection event.
        /// </summary>
        public void RebuildDrawing()
        {
            BeamReinforcementExtension thisExtension = (BeamReinforcementExtension) this.ThisExtension;
            this.beamData = thisExtension.GetBeamData();
            double controlWidth = this.drawingControl.ControlWidth;
            double controlHeight = this.drawingControl.ControlHeight;
            double geomLength = this.beamData.SpanGeometry.GeomLength;
            double geomHBeam = this.beamData.SpanGeometry.GeomHBeam;
            // Sets beamHeight, marginX and marginY from the beam length and depth against the
            // control's size; everything after this depends on those three fields.
            this.ComputeScale(geomLength, geomHBeam, controlWidth, controlHeight, true);
            // The height handed to Initialize is the whole vertical extent, margin above plus beam
            // plus margin below; with marginY 1.1583 and beamHeight 0.6 that gives 2.9167.
            geomHBeam = ((2.0 * this.marginY) + this.beamHeight);
            geomLength += (2.0 * this.marginX);
            // One entry per mode 0 to 7; entries 5, 6 and 7 keep the default 0 because only
            // entries 0 to 4 are seeded below.
            this.selectedRegions = new int[8];
            this.pens = new Pen[9];
            this.brushes = new HatchBrush[3];
            this.pens[0] = new Pen(Color.Black);
            this.pens[0].Width = 1f;
            this.pens[0].LineJoin = LineJoin.MiterClipped;
            this.pens[1] = new Pen(Color.Black);
            this.pens[1].Width = 1f;
            this.pens[1].LineJoin = LineJoin.MiterClipped;
            this.pens[2] = new Pen(Color.Black);
            this.pens[2].DashStyle = DashStyle.Dash;
            this.pens[2].Width = 1f;
            this.pens[2].LineJoin = LineJoin.MiterClipped;
            this.pens[3] = new Pen(Color.Gray);
            this.pens[3].Width = 1f;
            this.pens[3].LineJoin = LineJoin.MiterClipped;
            this.pens[4] = new Pen(Color.Gray);
            this.pens[4].Width = 2f;
            this.pens[4].LineJoin = LineJoin.MiterClipped;
            this.pens[5] = new Pen(Color.Black);
            this.pens[5].Width = 2f;
            this.pens[5].LineJoin = LineJoin.MiterClipped;
            this.pens[6] = new Pen(Color.Gray);
            this.pens[6].Width = 2f;
            this.pens[6].LineJoin = LineJoin.MiterClipped;
            this.pens[7] = new Pen(Color.Red);
            this.pens[7].Width = 2f;
            this.pens[7].LineJoin = LineJoin.MiterClipped;
            this.pens[8] = new Pen(Color.Blue);
            this.pens[8].Width = 2f;
            this.pens[8].LineJoin = LineJoin.MiterClipped;
            // Brush 0 hatches separated support blocks in DrawBeamOutline; the other two hatch in
            // one colour, so they act as plain fills.
            this.brushes[0] = new HatchBrush(HatchStyle.BackwardDiagonal, Color.Black, Color.LightGray);
            this.brushes[1] = new HatchBrush(HatchStyle.BackwardDiagonal, Color.LightGray, Color.LightGray);
            this.brushes[2] = new HatchBrush(HatchStyle.BackwardDiagonal, Color.FromArgb(0xc1, 0xc1, 0xc1), Color.FromArgb(0xc1, 0xc1, 0xc1));
            // Mode 0 starts on the first span.
            this.selectedRegions[0] = 0;
            // The stored numbers are treated as one-based: a value above the span count falls back
            // to 1, and the decrements below then make it zero-based, so SpanNumber 3 on a
            // four-span beam gives 2 and SpanNumber 6 gives 0.
            this.selectedRegions[1] = (this.beamData.Concrete.SpanNumber <= this.beamData.SpanGeometry.GeomNumberSpan) ? this.beamData.Concrete.SpanNumber : 1;
            this.selectedRegions[2] = (this.beamData.Concrete.SpanNumber <= this.beamData.SpanGeometry.GeomNumberSpan) ? this.beamData.Concrete.SpanNumber : 1;
            // For mode 3 the starting span is taken from the count of the Shear collection,
            // clamped and decremented the same way.
            this.selectedRegions[3] = (this.beamData.Shear.Count <= this.beamData.SpanGeometry.GeomNumberSpan) ? this.beamData.Shear.Count : 1;
            this.selectedRegions[4] = (this.beamData.SpanData.SelectedSpan <= this.beamData.SpanGeometry.GeomNumberSpan) ? this.beamData.SpanData.SelectedSpan : 1;
            // A stored 0 stays 0 instead of going negative, so every seeded entry is a valid span
            // index as long as the beam has at least one span.
            if (this.selectedRegions[1] > 0)
            {
                this.selectedRegions[1]--;
            }
            if (this.selectedRegions[2] > 0)
            {
                this.selectedRegions[2]--;
            }
            if (this.selectedRegions[3] > 0)
            {
                this.selectedRegions[3]--;
            }
            if (this.selectedRegions[4] > 0)
            {
                this.selectedRegions[4]--;
            }
            // Background is set to white directly and again through Initialize, replacing the
            // ButtonHighlight value set in InitializeComponent.
            this.drawingControl.BackGroundColor = Color.White;
            this.drawingControl.Initialize(geomHBeam, Color.White, Color.White, Color.White, false);
            // A negative text offset for dimension lines, kept for every dimension drawn afterward
            // through DimLineStyle.
            this.drawingControl.DimLineStyle.TxtOffset = -1;
            // The outline and geometry dimensions are drawn once here and captured by SaveState,
            // so each mode method only has to call ReloadSave and draw its own overlay on top.
            this.DrawBeamOutline();
            this.DrawGeometryDimensions();
            this.drawingControl.SaveState();
            // Clicks on regions added by AddSpanRegions, DrawAdditionalBars or DrawUpperBars
            // arrive through this event as a span index.
            this.drawingControl.EventSelectionChanged += new DrawControl.DrawingControl.SelectionChanged(this.OnSelectionChanged);
        }

        public void ResetState()
        {
        }

        /// <summary>
        /// Redraws the given mode with the span it last had selected, for instance after switching
        /// tabs.
        /// </summary>
        public void SelectRegion(int mode)
        {
            this.SetRegionValue(mode, this.selectedRegions[mode]);
        }

        /// <summary>
        /// Makes mode current, stores region for it, redraws that mode and highlights the region,
        /// all between SuspendMyLayout and ResumeMyLayout so the control updates once at the end.
        /// </summary>
        public void SetRegionValue(int mode, int region)
        {
            this.drawingControl.SuspendMyLayout();
            // Set before drawing because DrawStirrupDimensions reads currentMode to find which
            // span to dimension.
            this.currentMode = mode;
            this.selectedRegions[mode] = region;
            switch (mode)
            {
                case 0:
                    // In the geometry product mode 0 shows the stirrup view with clickable span
                    // regions; otherwise it shows the plain geometry without regions.
                    if (this.extension.isGeometryProduct)
                    {
                        this.DrawStirrupsMode();
                    }
                    else
                    {
                        this.DrawGeometryMode();
                    }
                    // ChangeSelectRegion comes after the draw call because stirrup and bar modes
                    // delete and recreate the regions while drawing.
                    this.drawingControl.ChangeSelectRegion(this.selectedRegions[mode]);
                    break;

                case 1:
                    this.DrawStirrupsOverview();
                    this.drawingControl.ChangeSelectRegion(this.selectedRegions[mode]);
                    break;

                // Modes 2 and 6 draw the same stirrup view; they differ only in which settings
                // control OnSelectionChanged notifies.
                case 2:
                    this.DrawStirrupsMode();
                    this.drawingControl.ChangeSelectRegion(this.selectedRegions[mode]);
                    break;

                case 3:
                    this.DrawMainBarsMode();
                    this.drawingControl.ChangeSelectRegion(this.selectedRegions[mode]);
                    break;

                case 4:
                    this.DrawUpperBarsMode();
                    this.drawingControl.ChangeSelectRegion(this.selectedRegions[mode]);
                    break;

                case 5:
                    this.DrawAdditionalBarsMode();
                    this.drawingControl.ChangeSelectRegion(this.selectedRegions[mode]);
                    break;

                case 6:
                    this.DrawStirrupsMode();
                    this.drawingControl.ChangeSelectRegion(this.selectedRegions[mode]);
                    break;

                case 7:
                    this.DrawTotalLengthMode();
                    this.drawingControl.ChangeSelectRegion(this.selectedRegions[mode]);
                    break;
            }
            this.drawingControl.ResumeMyLayout();
        }

        /// <summary>
        /// Moves the highlight to a new span without redrawing, for callers whose drawing already
        /// matches the mode.
        /// </summary>
        public void UpdateRegionValue(int mode, int region)
        {
            this.selectedRegions[mode] = region;
            this.drawingControl.ChangeSelectRegion(this.selectedRegions[mode]);
        }

        /// <summary>
        /// Only records the span; nothing changes on screen until SetRegionValue or SelectRegion
        /// draws this mode.
        /// </summary>
        public void StoreRegionValue(int mode, int region)
        {
            this.selectedRegions[mode] = region;
        }

        /// <summary>
        /// Geometry view: regions hidden, saved base restored, and reinforcement drawn with
        /// highlight -1, which matches no highlight branch, so every group uses its default pen.
        /// </summary>
        private void DrawGeometryMode()
        {
            this.drawingControl.RegionsVisible(false);
            this.drawingControl.ReloadSave();
            this.DrawReinforcement(-1);
            this.drawingControl.Confirm();
        }

        /// <summary>
        /// Same as the geometry view except highlight 3, which only switches the stirrup line pen
        /// to red so all stirrups stand out.
        /// </summary>
        private void DrawStirrupsOverview()
        {
            this.drawingControl.RegionsVisible(false);
            this.drawingControl.ReloadSave();
            this.DrawReinforcement(3);
            this.drawingControl.Confirm();
        }

        /// <summary>
        /// Stirrup view: regions are cleared and rebuilt per span so clicking picks a span,
        /// stirrups get the selected and active pens (highlight 2), and the selected span's zone
        /// lengths are dimensioned when DimensionsEnabled is set.
        /// </summary>
        private void DrawStirrupsMode()
        {
            this.drawingControl.RegionsVisible(true);
            this.drawingControl.ReloadSave();
            this.drawingControl.delRegion();
            this.AddSpanRegions(false);
            this.DrawReinforcement(2);
            if (this.DimensionsEnabled)
            {
                this.DrawStirrupDimensions();
            }
            this.drawingControl.Confirm();
        }

        /// <summary>
        /// Main bars view with highlight 0 and an overall length dimension; regions stay hidden, so
        /// nothing can be picked here.
        /// </summary>
        private void DrawMainBarsMode()
        {
            this.drawingControl.RegionsVisible(false);
            this.drawingControl.ReloadSave();
            this.DrawReinforcement(0);
            this.DrawLengthDimension();
            this.drawingControl.Confirm();
        }

        /// <summary>
        /// Additional bars view: span regions are rebuilt first, then DrawReinforcement with
        /// highlight 1 adds one more region per bar over each interior support.
        /// </summary>
        private void DrawAdditionalBarsMode()
        {
            this.drawingControl.RegionsVisible(true);
            this.drawingControl.ReloadSave();
            this.drawingControl.delRegion();
            this.AddSpanRegions(false);
            this.DrawReinforcement(1);
            this.DrawBarDimensions();
            this.drawingControl.Confirm();
        }

        /// <summary>
        /// Upper bars view, built like the additional bars view but with highlight 4.
        /// </summary>
        private void DrawUpperBarsMode()
        {
            this.drawingControl.RegionsVisible(true);
            this.drawingControl.ReloadSave();
            this.drawingControl.delRegion();
            this.AddSpanRegions(false);
            this.DrawReinforcement(4);
            this.DrawBarDimensions();
            this.drawingControl.Confirm();
        }

        /// <summary>
        /// Plain reinforcement with one overall dimension whose extent depends on the end supports
        /// and IsBusy.
        /// </summary>
        private void DrawTotalLengthMode()
        {
            this.drawingControl.RegionsVisible(false);
            this.drawingControl.ReloadSave();
            this.DrawReinforcement(-1);
            this.DrawTotalLengthDimension();
            this.drawingControl.Confirm();
        }

        /// <summary>
        /// Adds one clickable rectangle per span, indexed by span number, laid side by side from
        /// the beam's left end so that together they cover its full length.
        /// </summary>
        private void AddSpanRegions(bool enlarged)
        {
            double width = 0.0;
            DrawControl.PointDraw origin = new DrawControl.PointDraw();
            origin.X = 0.0;
            // Regions start 2 / Coeff above the beam top in model units; ToDrawing then flips this
            // to the drawing's downward y.
            origin.Y = this.beamHeight + (2.0 / this.drawingControl.Coeff);
            origin = this.ToDrawing(origin);
            for (int i = 0; i < this.beamData.SpanGeometry.GeomNumberSpan; i++)
            {
                // The first span's region also takes in the whole left support, and the last
                // span's region the whole right support; each interior support is split in half
                // between its two spans.
                if (i == 0)
                {
                    width = this.beamData.GetSupportPosition(i) + this.beamData.GetSpanSupportValue(i);
                    // With a single span the first region is also the last, so it takes both whole
                    // end supports.
                    if (i == (this.beamData.SpanGeometry.GeomNumberSpan - 1))
                    {
                        width += this.beamData.GetSupportPosition(i + 1);
                    }
                    else
                    {
                        width += this.beamData.GetSupportPosition(i + 1) / 2.0;
                    }
                }
                else if (i == (this.beamData.SpanGeometry.GeomNumberSpan - 1))
                {
                    // Worked case with supports 0.3, 0.4, 0.3 and clear spans 5.0 and 6.0: the
                    // first width is 0.3 + 5.0 + 0.2 = 5.5 and this last one is 0.2 + 6.0 + 0.3 =
                    // 6.5, together 12.0, the full length.
                    width = (this.beamData.GetSupportPosition(i) / 2.0) + this.beamData.GetSupportPosition(i + 1) + this.beamData.GetSpanSupportValue(i);
                }
                else
                {
                    width = ((this.beamData.GetSupportPosition(i) / 2.0) + (this.beamData.GetSupportPosition(i + 1) / 2.0)) + this.beamData.GetSpanSupportValue(i);
                }
                // The enlarged form widens each region by 10 % of beamHeight on both sides, so
                // neighbours overlap; both regions get the same height of 2 * marginY.
                if (enlarged)
                {
                    this.drawingControl.addRegion(i, origin.X - (this.beamHeight * 0.1), origin.Y, width + (this.beamHeight * 0.2), 2.0 * this.marginY);
                }
                else
                {
                    this.drawingControl.addRegion(i, origin.X, origin.Y, width, 2.0 * this.marginY);
                }
                // Regions abut because the next one starts where this one ends.
                origin.X += width;
            }
        }

        /// <summary>
        /// Traces the beam body as one closed, filled polygon: along the top from left to right,
        /// down the right end, then leftward along the bottom support by support, and back up to
        /// the start. A support that IsSupportSeparated gets its own hatched block drawn just below
        /// the beam; any other support makes the outline dip marginY / 3 below the bottom, with a
        /// dashed lower edge.
        /// </summary>
        private void DrawBeamOutline()
        {
            // The outline plotter gathers the whole beam and is flushed once at the end; the
            // support plotter is cleared and flushed once per separated support.
            PathPlotter outlinePlotter = new PathPlotter(this.drawingControl);
            PathPlotter supportPlotter = new PathPlotter(this.drawingControl);
            DrawControl.PointDraw corner = new DrawControl.PointDraw();
            DrawControl.PointDraw start = new DrawControl.PointDraw();
            DrawControl.PointDraw end = new DrawControl.PointDraw();
            start.X = 0.0;
            start.Y = this.beamHeight;
            end.X = this.beamData.SpanGeometry.GeomLength;
            end.Y = this.beamHeight;
            // AddLine stores two points but only one set of pens, so in these plotters the pens
            // passed with a point style the segment that ends at that point.
            outlinePlotter.AddLine(this.ToDrawing(start), this.ToDrawing(end), this.pens[1], this.pens[8], this.pens[1]);
            corner.X = this.beamData.SpanGeometry.GeomLength;
            corner.Y = 0.0;
            // Bottom-right corner of the beam; corner.X then walks leftward as support widths and
            // clear spans are subtracted.
            outlinePlotter.AddPoint(this.ToDrawing(corner), this.pens[1], this.pens[8], this.pens[1]);
            // Supports are numbered 0 to GeomNumberSpan and visited right to left; span i lies to
            // the right of support i, so each interior support first steps over span i, then over
            // its own width.
            for (int i = this.beamData.SpanGeometry.GeomNumberSpan; i >= 0; i--)
            {
                if (i == 0)
                {
                    // A left support of zero width adds no dip or block; the walk only steps over
                    // the first clear span to reach the left end.
                    if (this.beamData.GetSupportPosition(i) != 0.0)
                    {
                        if (this.beamData.IsSupportSeparated(i))
                        {
                            corner.X -= this.beamData.GetSpanSupportValue(i);
                            corner.X -= this.beamData.GetSupportPosition(i);
                            outlinePlotter.AddPoint(this.ToDrawing(corner), this.pens[1], this.pens[8], this.pens[1]);
                            supportPlotter.Clear();
                            start = corner;
                            end = corner;
                            // Outside the geometry product the left support block is drawn twice
                            // as wide, from one support width left of the beam end to one support
                            // width inside it; DrawGeometryDimensions measures the same extended
                            // length.
                            start.X -= this.extension.isGeometryProduct ? 0.0 : this.beamData.GetSupportPosition(i);
                            // The block sits marginY / 15 below the beam bottom and is marginY / 3
                            // deep; the gray pen passed with its third point styles the block's
                            // lower edge.
                            start.Y -= this.marginY / 15.0;
                            end.X += this.beamData.GetSupportPosition(i);
                            end.Y -= this.marginY / 15.0;
                            supportPlotter.AddLine(this.ToDrawing(start), this.ToDrawing(end), this.pens[1], this.pens[8], this.pens[1]);
                            end.Y -= this.marginY / 3.0;
                            supportPlotter.AddPoint(this.ToDrawing(end), this.pens[1], this.pens[8], this.pens[1]);
                            end.X -= this.beamData.GetSupportPosition(i) * (this.extension.isGeometryProduct ? 1 : 2);
                            supportPlotter.AddPoint(this.ToDrawing(end), this.pens[3], this.pens[8], this.pens[3]);
                            end.Y += this.marginY / 3.0;
                            supportPlotter.AddPoint(this.ToDrawing(end), this.pens[1], this.pens[8], this.pens[1]);
                            supportPlotter.SetFillBrush(this.brushes[0]);
                            supportPlotter.Flush();
                        }
                        else
                        {
                            corner.X -= this.beamData.GetSpanSupportValue(i);
                            outlinePlotter.AddPoint(this.ToDrawing(corner), this.pens[1], this.pens[8], this.pens[1]);
                            corner.Y -= this.marginY / 3.0;
                            outlinePlotter.AddPoint(this.ToDrawing(corner), this.pens[1], this.pens[8], this.pens[1]);
                            corner.X -= this.beamData.GetSupportPosition(i);
                            // Dashed pens[2] goes with the point ending the support's lower edge,
                            // so that edge is drawn dashed while the sides stay solid.
                            outlinePlotter.AddPoint(this.ToDrawing(corner), this.pens[2], this.pens[8], this.pens[2]);
                            corner.Y += this.marginY / 3.0;
                            outlinePlotter.AddPoint(this.ToDrawing(corner), this.pens[1], this.pens[8], this.pens[1]);
                        }
                    }
                    else
                    {
                        corner.X -= this.beamData.GetSpanSupportValue(i);
                        corner.X -= this.beamData.GetSupportPosition(i);
                        outlinePlotter.AddPoint(this.ToDrawing(corner), this.pens[1], this.pens[8], this.pens[1]);
                    }
                    continue;
                }
                // The last support is reached first; no span lies to its right, so only its own
                // width is subtracted.
                if (i == this.beamData.SpanGeometry.GeomNumberSpan)
                {
                    if (this.beamData.GetSupportPosition(i) != 0.0)
                    {
                        if (this.beamData.IsSupportSeparated(i))
                        {
                            corner.X -= this.beamData.GetSupportPosition(i);
                            outlinePlotter.AddPoint(this.ToDrawing(corner), this.pens[1], this.pens[8], this.pens[1]);
                            supportPlotter.Clear();
                            start = corner;
                            end = corner;
                            // Mirrors the left end: outside the geometry product the block runs
                            // from the support's inner face to one support width past the beam's
                            // right end.
                            start.X += this.beamData.GetSupportPosition(i) * (this.extension.isGeometryProduct ? 1 : 2);
                            start.Y -= this.marginY / 15.0;
                            end.Y -= this.marginY / 15.0;
                            supportPlotter.AddLine(this.ToDrawing(start), this.ToDrawing(end), this.pens[1], this.pens[8], this.pens[1]);
                            end.Y -= this.marginY / 3.0;
                            supportPlotter.AddPoint(this.ToDrawing(end), this.pens[1], this.pens[8], this.pens[1]);
                            end.X += this.beamData.GetSupportPosition(i) * (this.extension.isGeometryProduct ? 1 : 2);
                            supportPlotter.AddPoint(this.ToDrawing(end), this.pens[3], this.pens[8], this.pens[3]);
                            end.Y += this.marginY / 3.0;
                            supportPlotter.AddPoint(this.ToDrawing(end), this.pens[1], this.pens[8], this.pens[1]);
                            supportPlotter.SetFillBrush(this.brushes[0]);
                            supportPlotter.Flush();
                        }
                        else
                        {
                            corner.Y -= this.marginY / 3.0;
                            outlinePlotter.AddPoint(this.ToDrawing(corner), this.pens[1], this.pens[8], this.pens[1]);
                            corner.X -= this.beamData.GetSupportPosition(i);
                            outlinePlotter.AddPoint(this.ToDrawing(corner), this.pens[2], this.pens[8], this.pens[2]);
                            corner.Y += this.marginY / 3.0;
                            outlinePlotter.AddPoint(this.ToDrawing(corner), this.pens[1], this.pens[8], this.pens[1]);
                        }
                    }
                    continue;
                }
                // Interior separated support: the outline stays on the beam bottom and a hatched
                // block exactly the support width is drawn below it.
                if (this.beamData.IsSupportSeparated(i))
                {
                    corner.X -= this.beamData.GetSpanSupportValue(i);
                    outlinePlotter.AddPoint(this.ToDrawing(corner), this.pens[1], this.pens[8], this.pens[1]);
                    corner.X -= this.beamData.GetSupportPosition(i);
                    outlinePlotter.AddPoint(this.ToDrawing(corner), this.pens[1], this.pens[8], this.pens[1]);
                    supportPlotter.Clear();
                    start = corner;
                    end = corner;
                    start.X += this.beamData.GetSupportPosition(i);
                    start.Y -= this.marginY / 15.0;
                    end.Y -= this.marginY / 15.0;
                    supportPlotter.AddLine(this.ToDrawing(start), this.ToDrawing(end), this.pens[1], this.pens[8], this.pens[1]);
                    end.Y -= this.marginY / 3.0;
                    supportPlotter.AddPoint(this.ToDrawing(end), this.pens[1], this.pens[8], this.pens[1]);
                    end.X += this.beamData.GetSupportPosition(i);
                    supportPlotter.AddPoint(this.ToDrawing(end), this.pens[3], this.pens[8], this.pens[3]);
                    end.Y += this.marginY / 3.0;
                    supportPlotter.AddPoint(this.ToDrawing(end), this.pens[1], this.pens[8], this.pens[1]);
                    supportPlotter.SetFillBrush(this.brushes[0]);
                    supportPlotter.Flush();
                }
                else
                {
                    // Interior support that is not separated: the outline steps down at the
                    // support's right face, runs along a dashed lower edge and steps back up at
                    // its left face.
                    corner.X -= this.beamData.GetSpanSupportValue(i);
                    outlinePlotter.AddPoint(this.ToDrawing(corner), this.pens[1], this.pens[8], this.pens[1]);
                    corner.Y -= this.marginY / 3.0;
                    outlinePlotter.AddPoint(this.ToDrawing(corner), this.pens[1], this.pens[8], this.pens[1]);
                    corner.X -= this.beamData.GetSupportPosition(i);
                    outlinePlotter.AddPoint(this.ToDrawing(corner), this.pens[2], this.pens[8], this.pens[2]);
                    corner.Y += this.marginY / 3.0;
                    outlinePlotter.AddPoint(this.ToDrawing(corner), this.pens[1], this.pens[8], this.pens[1]);
                }
            }
            // Returning to the top-left start point closes the polygon; Flush does not close it on
            // its own.
            corner.X = 0.0;
            corner.Y = this.beamHeight;
            outlinePlotter.AddPoint(this.ToDrawing(corner), this.pens[1], this.pens[8], this.pens[1]);
            // SetFillBrush also resets the upper and lower brushes, so SetUpperBrush has to come
            // after it to take effect.
            outlinePlotter.SetFillBrush(this.brushes[1]);
            outlinePlotter.SetUpperBrush(this.brushes[2]);
            outlinePlotter.Flush();
        }

        /// <summary>
        /// Draws two chains of horizontal dimensions below the beam: the first alternates support
        /// widths and clear spans, the second gives each GetSpanLength value. Each text is the
        /// drawn length converted and formatted in dimensionUnits.
        /// </summary>
        private void DrawGeometryDimensions()
        {
            double offset = 0.0;
            double value = 0.0;
            string text = "";
            DrawControl.PointDraw start = new DrawControl.PointDraw();
            DrawControl.PointDraw end = new DrawControl.PointDraw();
            // Outside the geometry product a separated left support is measured from one support
            // width left of the beam end, the same extent as its hatched block.
            start.X = ((this.beamData.IsSupportSeparated(0) && !this.extension.isGeometryProduct) ? (0.0 - this.beamData.GetSupportPosition(0)) : 0.0);
            start.Y = 0.0;
            end.X = this.beamData.GetSupportPosition(0);
            end.Y = 0.0;
            // ToDrawing only shifts x, so later x differences between drawing points still equal
            // model lengths.
            start = this.ToDrawing(start);
            end = this.ToDrawing(end);
            // Zero-width supports and spans are skipped instead of getting empty dimensions; the
            // chain goes on from the same end point.
            if (this.beamData.GetSupportPosition(0) != 0.0)
            {
                // The offsets are fractions of the space between the beam bottom and Height /
                // Coeff; this row uses 0.55 and 0.3 of it, and the span-length row below uses 0.85
                // and 0.5, so the two rows do not overlap.
                offset = (this.drawingControl.Height / this.drawingControl.Coeff) - start.Y;
                value = Math.Abs(end.X - start.X);
                value = this.ThisExtension.Units.Display(value, this.dimensionUnits, 1);
                text = this.ThisExtension.Units.FormatDisplayValue(this.dimensionUnits, value);
                this.drawingControl.DrawDimHoriz(text, start.X, end.X, start.Y, offset * 0.55, offset * 0.3);
            }
            for (int i = 0; i < this.beamData.SpanGeometry.GeomNumberSpan; i++)
            {
                double length = this.beamData.GetSpanSupportValue(i);
                if (length != 0.0)
                {
                    // Each dimension starts where the previous one ended, so the chain follows the
                    // bottom edge from left to right.
                    start = end;
                    end.X += length;
                    offset = (this.drawingControl.Height / this.drawingControl.Coeff) - start.Y;
                    value = Math.Abs(end.X - start.X);
                    value = this.ThisExtension.Units.Display(value, this.dimensionUnits, 1);
                    text = this.ThisExtension.Units.FormatDisplayValue(this.dimensionUnits, value);
                    this.drawingControl.DrawDimHoriz(text, start.X, end.X, start.Y, offset * 0.55, offset * 0.3);
                }
                // After span i comes support i + 1, which is the right end support on the last
                // pass.
                length = this.beamData.GetSupportPosition(i + 1);
                // As on the left, a separated right end support outside the geometry product is
                // measured at double width to cover its block past the beam end.
                if ((((i + 1) == this.beamData.SpanGeometry.GeomNumberSpan) && this.beamData.IsSupportSeparated(i + 1)) && !this.extension.isGeometryProduct)
                {
                    length += this.beamData.GetSupportPosition(i + 1);
                }
                if (length != 0.0)
                {
                    start = end;
                    end.X += length;
                    offset = (this.drawingControl.Height / this.drawingControl.Coeff) - start.Y;
                    value = Math.Abs(end.X - start.X);
                    value = this.ThisExtension.Units.Display(value, this.dimensionUnits, 1);
                    text = this.ThisExtension.Units.FormatDisplayValue(this.dimensionUnits, value);
                    this.drawingControl.DrawDimHoriz(text, start.X, end.X, start.Y, offset * 0.55, offset * 0.3);
                }
            }
            // The second row starts at the centre of the left support, or at the beam end for a
            // separated left support outside the geometry product, and is placed in drawing
            // coordinates before the loop adds span lengths.
            end.X = ((this.beamData.IsSupportSeparated(0) && !this.extension.isGeometryProduct) ? 0.0 : (this.beamData.GetSupportPosition(0) / 2.0));
            end.Y = 0.0;
            end = this.ToDrawing(end);
            for (int j = 0; j < this.beamData.SpanGeometry.GeomNumberSpan; j++)
            {
                double spanLength = this.beamData.GetSpanLength(j);
                if (spanLength != 0.0)
                {
                    start = end;
                    end.X += spanLength;
                    offset = (this.drawingControl.Height / this.drawingControl.Coeff) - start.Y;
                    value = Math.Abs(end.X - start.X);
                    value = this.ThisExtension.Units.Display(value, this.dimensionUnits, 1);
                    text = this.ThisExtension.Units.FormatDisplayValue(this.dimensionUnits, value);
                    this.drawingControl.DrawDimHoriz(text, start.X, end.X, start.Y, offset * 0.85, offset * 0.5);
                }
            }
        }

        /// <summary>
        /// Draws every reinforcement group in a fixed order, letting highlight decide which group
        /// gets the selectable blue and red pens: 0 main bars, 1 additional bars, 2 stirrups, 3
        /// stirrup lines in red, 4 upper bars, any other value none. Main bars drawn in gray come
        /// first so highlighted groups are painted over them.
        /// </summary>
        private void DrawReinforcement(int highlight)
        {
            if (this.DimensionsEnabled)
            {
                Pen selectedPen;
                Pen activePen;
                Pen linePen;
                BeamReinforcementExtension ext = (BeamReinforcementExtension) this.ThisExtension;
                StirrupSettingsControl stirrupSettings = ext.GetBeamControl();
                StirrupZoneControl stirrupZones = ext.GetStirrupZoneControl();
                BarsAddControl barsAdd = ext.GetBarsAddControl();
                BarsAddUserControl barsUser = ext.GetBarsControl();
                BarsMainControl barsMain = ext.GetSupportControl();
                // Bars sit inset by a cover of 10 % of beamHeight, raised to the stirrup spacing
                // value when that is larger: beamHeight 0.6 gives 0.06, which a spacing value of
                // 0.08 raises to 0.08.
                double cover = this.beamHeight * 0.1;
                if (cover < stirrupSettings.GetSpacingValue())
                {
                    cover = stirrupSettings.GetSpacingValue();
                }
                // Outside the main bar view the main bars are drawn first in plain gray so they
                // stay behind the highlighted bars.
                if (highlight != 0)
                {
                    this.DrawMainBars(cover, this.pens[4], this.pens[4], barsMain);
                }
                selectedPen = this.pens[5];
                activePen = this.pens[5];
                if (highlight == 4)
                {
                    selectedPen = this.pens[8];
                    activePen = this.pens[7];
                    // Upper bars are drawn only in the upper bar view; the last flag decides
                    // whether the last support's bar also registers a region.
                    this.DrawUpperBars(cover, selectedPen, activePen, barsUser, highlight == 1);
                }
                if (highlight == 1)
                {
                    selectedPen = this.pens[8];
                    activePen = this.pens[7];
                    // Additional bars are drawn only in their own view; passing true makes the bar
                    // at the last support also register a region for the last span.
                    this.DrawAdditionalBars(cover, selectedPen, activePen, barsAdd, highlight == 1);
                }
                selectedPen = this.pens[4];
                activePen = this.pens[4];
                if (highlight == 0)
                {
                    selectedPen = this.pens[8];
                    activePen = this.pens[7];
                }
                // In the main bar view the main bars are drawn here, after any other bars, with
                // blue for selected and red for active.
                if (highlight == 0)
                {
                    this.DrawMainBars(cover, selectedPen, activePen, barsMain);
                }
                selectedPen = this.pens[6];
                activePen = this.pens[6];
                linePen = this.pens[6];
                // Highlight 2 gives stirrups the selectable blue and red pens; highlight 3 only
                // changes their normal line pen to red.
                if (highlight == 2)
                {
                    selectedPen = this.pens[8];
                    activePen = this.pens[7];
                }
                if (highlight == 3)
                {
                    linePen = this.pens[7];
                }
                // position is the left face of the current clear span; supportCenter runs through
                // support centres by adding GetSpanLength, so with supports 0.4 and 0.3 and a span
                // length of 5.0 the next span starts at 0.2 + 5.0 + 0.15 = 5.35.
                double supportCenter = this.beamData.GetSupportPosition(0) / 2.0;
                double position = this.beamData.GetSupportPosition(0);
                for (int i = 0; i < this.beamData.SpanGeometry.GeomNumberSpan; i++)
                {
                    this.DrawSpanStirrups(i, cover, position, linePen, selectedPen, activePen, stirrupZones);
                    supportCenter += this.beamData.GetSpanLength(i);
                    position = supportCenter + (this.beamData.GetSupportPosition(i + 1) / 2.0);
                }
                // Stirrups inside the two end supports are drawn separately from the per-span
                // stirrups.
                this.DrawSupportStirrups(cover, linePen, selectedPen, activePen, stirrupZones);
            }
        }

        /// <summary>
        /// Draws the vertical stirrup lines of one span, from y = cover up to beamHeight - cover,
        /// starting at the span's left face plus the cover offset. Each zone's count is its length
        /// divided by its spacing, truncated; the spacing is then recomputed for the bar kind so
        /// the lines spread evenly, and one extra line closes the last zone.
        /// </summary>
        private void DrawSpanStirrups(int span, double cover, double position, Pen pen, Pen selectedPen, Pen activePen, StirrupZoneControl zones)
        {
            DrawControl.PointDraw start = new DrawControl.PointDraw();
            DrawControl.PointDraw end = new DrawControl.PointDraw();
            // The end limits are 10 % of beamHeight or the zone offset, whichever is larger; they
            // only feed the ThreeZones spacings.
            double leftLimit = this.beamHeight * 0.1;
            double rightLimit = this.beamHeight * 0.1;
            double startOffset = zones.GetCoverOffset(span);
            double endOffset = zones.GetHookOffset(span);
            double firstLength = zones.GetNetLength(span);
            double secondLength = zones.GetReducedLength(span);
            double thirdLength = zones.GetNetPitch(span);
            double firstSpacing = zones.GetDisplayValue(span);
            double secondSpacing = zones.GetPrimaryArea(span);
            double thirdSpacing = zones.GetSpanLength(span);
            int firstCount = 0;
            int secondCount = 0;
            int thirdCount = 0;
            if (leftLimit < startOffset)
            {
                leftLimit = startOffset;
            }
            if (rightLimit < endOffset)
            {
                rightLimit = endOffset;
            }
            // Only the first span keeps the larger left limit and only the last span the larger
            // right limit; interior spans use the plain offsets.
            if (span != 0)
            {
                leftLimit = startOffset;
            }
            if (span != (this.beamData.SpanGeometry.GeomNumberSpan - 1))
            {
                rightLimit = endOffset;
            }
            // A zero spacing leaves the count at 0 instead of dividing by zero, so that zone draws
            // no lines.
            if (firstSpacing != 0.0)
            {
                // The cast truncates: a length of 4.9 at spacing 0.2 gives 24, not 24.5.
                firstCount = (int) (firstLength / firstSpacing);
            }
            if (secondSpacing != 0.0)
            {
                secondCount = (int) (secondLength / secondSpacing);
            }
            if (thirdSpacing != 0.0)
            {
                thirdCount = (int) (thirdLength / thirdSpacing);
            }
            if (zones.GetBarKind(span) == BarKinds.BarKind.Uniform)
            {
                // A Uniform span ignores the zone length and fills the whole clear span: span 5.0,
                // offsets 0.05 each and 24 intervals give a spacing of 4.9 / 24 = 0.2042, and the
                // count is raised to 25 so lines fall at both ends.
                firstLength = this.beamData.GetSpanSupportValue(span);
                if (firstCount != 0)
                {
                    firstSpacing = (firstLength - startOffset - endOffset) / firstCount;
                }
                firstCount++;
                secondCount = 0;
                thirdCount = 0;
            }
            else if (zones.GetBarKind(span) == BarKinds.BarKind.TwoZones)
            {
                // TwoZones stretches the first zone by the start offset and the second by the end
                // offset, then adds the closing line to the second zone; any third zone is
                // dropped.
                if (firstCount != 0)
                {
                    firstSpacing = (firstLength + startOffset) / firstCount;
                }
                if (secondCount != 0)
                {
                    secondSpacing = (secondLength + endOffset) / secondCount;
                }
                secondCount++;
                thirdCount = 0;
            }
            else if (zones.GetBarKind(span) == BarKinds.BarKind.ThreeZones)
            {
                // ThreeZones subtracts the end limits from the outer zones, keeps the middle
                // zone's own length, and adds the closing line to the third zone.
                if (firstCount != 0)
                {
                    firstSpacing = ((firstLength + startOffset) - leftLimit) / firstCount;
                }
                if (secondCount != 0)
                {
                    secondSpacing = secondLength / secondCount;
                }
                if (thirdCount != 0)
                {
                    thirdSpacing = ((thirdLength + endOffset) - rightLimit) / thirdCount;
                }
                thirdCount++;
            }
            // A Custom span is laid out from the zone label instead, so the counts and spacings
            // computed above go unused for it.
            if (zones.GetBarKind(span) == BarKinds.BarKind.Custom)
            {
                List<int> expandedOn;
                List<double> expandedDim;
                string couplageStr = zones.GetZoneLabel(span);
                // The label expands into matching lists of counts and spacings, one pair per zone;
                // if the lists are empty or differ in length, nothing is drawn for this span.
                this.beamData.Concrete.ExpandSpacing(couplageStr, out expandedOn, out expandedDim);
                if ((expandedOn.Count > 0) && (expandedOn.Count == expandedDim.Count))
                {
                    position += startOffset;
                    for (int zone = 0; zone < expandedOn.Count; zone++)
                    {
                        int count = 0;
                        // Every zone draws its own count of lines and the last zone one more, so n
                        // intervals end in a closing line, the same as in the standard kinds.
                        if (zone < (expandedOn.Count - 1))
                        {
                            count = expandedOn[zone];
                        }
                        else
                        {
                            count = expandedOn[zone] + 1;
                        }
                        for (int k = 0; k < count; k++)
                        {
                            start.X = position;
                            end.X = position;
                            start.Y = cover;
                            end.Y = this.beamHeight - cover;
                            start = this.ToDrawing(start);
                            end = this.ToDrawing(end);
                            this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, pen, selectedPen, activePen);
                            // Each line advances position by its own zone's spacing, so zones
                            // follow one another with no gap.
                            position += expandedDim[zone];
                        }
                    }
                }
            }
            else
            {
                // Standard kinds draw their zones one after another from the left face plus the
                // start offset; zones with a count of 0 add nothing and do not move position.
                position += startOffset;
                for (int j = 0; j < firstCount; j++)
                {
                    start.X = position;
                    end.X = position;
                    start.Y = cover;
                    end.Y = this.beamHeight - cover;
                    start = this.ToDrawing(start);
                    end = this.ToDrawing(end);
                    this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, pen, selectedPen, activePen);
                    position += firstSpacing;
                }
                for (int k = 0; k < secondCount; k++)
                {
                    start.X = position;
                    end.X = position;
                    start.Y = cover;
                    end.Y = this.beamHeight - cover;
                    start = this.ToDrawing(start);
                    end = this.ToDrawing(end);
                    this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, pen, selectedPen, activePen);
                    position += secondSpacing;
                }
                for (int m = 0; m < thirdCount; m++)
                {
                    start.X = position;
                    end.X = position;
                    start.Y = cover;
                    end.Y = this.beamHeight - cover;
                    start = this.ToDrawing(start);
                    end = this.ToDrawing(end);
                    this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, pen, selectedPen, activePen);
                    position += thirdSpacing;
                }
            }
        }

        /// <summary>
        /// Draws stirrups inside the two end supports: from the left end going right and from the
        /// right end going left. Each count is the support width less the zone cover, divided by
        /// the extension value and truncated. The spacing is then recomputed so the lines spread
        /// over the width that is left after the larger of the zone cover and the drawing cover.
        /// </summary>
        private void DrawSupportStirrups(double cover, Pen pen, Pen selectedPen, Pen activePen, StirrupZoneControl zones)
        {
            DrawControl.PointDraw start = new DrawControl.PointDraw();
            DrawControl.PointDraw end = new DrawControl.PointDraw();
            double leftSupport = this.beamData.GetSupportPosition(0);
            // The right end support is the last of GeomNumberSupp supports.
            double rightSupport = this.beamData.GetSupportPosition(this.beamData.SpanGeometry.GeomNumberSupp - 1);
            double leftCover = zones.GetLeftCover();
            double rightCover = zones.GetRightCover();
            double leftSpacing = zones.GetLeftExtension();
            double rightSpacing = zones.GetRightExtension();
            int leftCount = 0;
            int rightCount = 0;
            if (leftSpacing != 0.0)
            {
                leftCount = (int) ((leftSupport - leftCover) / leftSpacing);
            }
            if (rightSpacing != 0.0)
            {
                rightCount = (int) ((rightSupport - rightCover) / rightSpacing);
            }
            // A cover wider than the support gives a negative count, which is clamped to 0 so no
            // lines are drawn.
            if (leftCount < 0)
            {
                leftCount = 0;
            }
            if (rightCount < 0)
            {
                rightCount = 0;
            }
            // Worked case: width 0.4, zone cover 0.05, extension 0.1 gives 3 lines; with a drawing
            // cover of 0.06 the usable width is 0.34, so the spacing is 0.1133 and lines fall at
            // 0.06, 0.173 and 0.287.
            leftSupport -= (leftCover < cover) ? cover : leftCover;
            rightSupport -= (rightCover < cover) ? cover : rightCover;
            if (leftCount != 0)
            {
                leftSpacing = leftSupport / leftCount;
            }
            if (rightCount != 0)
            {
                rightSpacing = rightSupport / rightCount;
            }
            double position = (leftCover < cover) ? cover : leftCover;
            for (int i = 0; i < leftCount; i++)
            {
                start.X = position;
                end.X = position;
                start.Y = cover;
                end.Y = this.beamHeight - cover;
                start = this.ToDrawing(start);
                end = this.ToDrawing(end);
                this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, pen, selectedPen, activePen);
                position += leftSpacing;
            }
            // The right-hand lines mirror the left ones, starting the same inset from GeomLength
            // and stepping leftward.
            position = this.beamData.SpanGeometry.GeomLength - ((rightCover < cover) ? cover : rightCover);
            for (int j = 0; j < rightCount; j++)
            {
                start.X = position;
                end.X = position;
                start.Y = cover;
                end.Y = this.beamHeight - cover;
                start = this.ToDrawing(start);
                end = this.ToDrawing(end);
                this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, pen, selectedPen, activePen);
                position -= rightSpacing;
            }
        }

        /// <summary>
        /// Draws the top and bottom main bars with short vertical anchors at both ends, either as
        /// two continuous bars or, when the division option is on with more than two supports, as
        /// pieces over each span that reach SupportSpanLength past the span's faces. The third
        /// argument is used for both the normal and active pen and the second for the selected pen,
        /// so callers passing blue then red get red lines that turn blue when selected.
        /// </summary>
        private void DrawMainBars(double cover, Pen selectedPen, Pen pen, BarsMainControl bars)
        {
            DrawControl.PointDraw start = new DrawControl.PointDraw();
            DrawControl.PointDraw end = new DrawControl.PointDraw();
            // Model y grows upward, so beamHeight - cover is the top bar; its left anchor hangs
            // downward by the BottomFirstLength value after ScaleAnchorLength clamps and scales
            // it.
            start.X = cover;
            start.Y = this.beamHeight - cover;
            end.X = start.X;
            end.Y = start.Y - this.ScaleAnchorLength(0, bars.BottomFirstLength(), cover);
            start = this.ToDrawing(start);
            end = this.ToDrawing(end);
            this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, pen, selectedPen, pen);
            start.X = this.beamData.SpanGeometry.GeomLength - cover;
            start.Y = this.beamHeight - cover;
            end.X = start.X;
            end.Y = start.Y - this.ScaleAnchorLength(this.beamData.SpanGeometry.GeomNumberSupp - 1, bars.TopFirstLength(), cover);
            start = this.ToDrawing(start);
            end = this.ToDrawing(end);
            this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, pen, selectedPen, pen);
            // The lower bar's anchors point upward from y = cover and use the raw lengths, not
            // ScaleAnchorLength.
            start.X = cover;
            start.Y = cover;
            end.X = start.X;
            end.Y = start.Y + bars.BottomSecondLength();
            start = this.ToDrawing(start);
            end = this.ToDrawing(end);
            this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, pen, selectedPen, pen);
            start.X = this.beamData.SpanGeometry.GeomLength - cover;
            start.Y = cover;
            end.X = start.X;
            end.Y = start.Y + bars.TopSecondLength();
            start = this.ToDrawing(start);
            end = this.ToDrawing(end);
            this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, pen, selectedPen, pen);
            // Division needs at least three supports, so there is at least one interior support to
            // split the bars over; otherwise the bars run unbroken from cover to GeomLength -
            // cover.
            if (bars.IsDivisionChecked() && (this.beamData.SpanGeometry.GeomNumberSupp > 2))
            {
                double position = 0.0;
                start.X = cover;
                start.Y = this.beamHeight - cover;
                // The first piece runs from the left end to the first span's right face plus
                // SupportSpanLength; position is then moved to the second span's left face, past
                // support 1.
                end.X = ((this.beamData.SpanGeometry.GeomSupp[0] + this.beamData.SpanGeometry.GeomSpanSupp[0]) + bars.SupportSpanLength());
                end.Y = start.Y;
                position = (this.beamData.SpanGeometry.GeomSupp[0] + this.beamData.SpanGeometry.GeomSpanSupp[0]) + this.beamData.SpanGeometry.GeomSupp[1];
                start = this.ToDrawing(start);
                end = this.ToDrawing(end);
                this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, pen, selectedPen, pen);
                // Each interior span's piece starts SupportSpanLength before its left face and
                // ends SupportSpanLength past its right face, so neighbouring pieces overlap over
                // a support whenever 2 * SupportSpanLength exceeds that support's width.
                for (int i = 1; i < (this.beamData.SpanGeometry.GeomNumberSpan - 1); i++)
                {
                    start.X = position - bars.SupportSpanLength();
                    start.Y = this.beamHeight - cover;
                    end.X = (position + this.beamData.SpanGeometry.GeomSpanSupp[i]) + bars.SupportSpanLength();
                    end.Y = start.Y;
                    position += this.beamData.SpanGeometry.GeomSpanSupp[i] + this.beamData.SpanGeometry.GeomSupp[i + 1];
                    start = this.ToDrawing(start);
                    end = this.ToDrawing(end);
                    this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, pen, selectedPen, pen);
                }
                // The last piece runs from SupportSpanLength before the last span's left face to
                // the right end.
                start.X = position - bars.SupportSpanLength();
                start.Y = this.beamHeight - cover;
                end.X = this.beamData.SpanGeometry.GeomLength - cover;
                end.Y = start.Y;
                start = this.ToDrawing(start);
                end = this.ToDrawing(end);
                this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, pen, selectedPen, pen);
                // The lower bar is split at the same points as the top bar.
                start.X = cover;
                start.Y = cover;
                end.X = ((this.beamData.SpanGeometry.GeomSupp[0] + this.beamData.SpanGeometry.GeomSpanSupp[0]) + bars.SupportSpanLength());
                end.Y = start.Y;
                position = (this.beamData.SpanGeometry.GeomSupp[0] + this.beamData.SpanGeometry.GeomSpanSupp[0]) + this.beamData.SpanGeometry.GeomSupp[1];
                start = this.ToDrawing(start);
                end = this.ToDrawing(end);
                this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, pen, selectedPen, pen);
                for (int j = 1; j < (this.beamData.SpanGeometry.GeomNumberSpan - 1); j++)
                {
                    start.X = position - bars.SupportSpanLength();
                    start.Y = cover;
                    end.X = (position + this.beamData.SpanGeometry.GeomSpanSupp[j]) + bars.SupportSpanLength();
                    end.Y = start.Y;
                    position += this.beamData.SpanGeometry.GeomSpanSupp[j] + this.beamData.SpanGeometry.GeomSupp[j + 1];
                    start = this.ToDrawing(start);
                    end = this.ToDrawing(end);
                    this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, pen, selectedPen, pen);
                }
                start.X = position - bars.SupportSpanLength();
                start.Y = cover;
                end.X = this.beamData.SpanGeometry.GeomLength - cover;
                end.Y = start.Y;
                start = this.ToDrawing(start);
                end = this.ToDrawing(end);
                this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, pen, selectedPen, pen);
            }
            else
            {
                start.X = cover;
                start.Y = this.beamHeight - cover;
                end.X = this.beamData.SpanGeometry.GeomLength - cover;
                end.Y = start.Y;
                start = this.ToDrawing(start);
                end = this.ToDrawing(end);
                this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, pen, selectedPen, pen);
                start.X = cover;
                start.Y = cover;
                end.X = this.beamData.SpanGeometry.GeomLength - cover;
                end.Y = start.Y;
                start = this.ToDrawing(start);
                end = this.ToDrawing(end);
                this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, pen, selectedPen, pen);
            }
        }

        /// <summary>
        /// Draws additional bottom bars at y = cover: a bar at each support flagged by HasLeftBar,
        /// and a bar around the middle of each span flagged by HasMiddleBar. End support bars get a
        /// vertical leg up to the top bar level; interior support bars add a clickable region for
        /// both neighbouring spans.
        /// </summary>
        private void DrawAdditionalBars(double cover, Pen selectedPen, Pen activePen, BarsAddControl bars, bool addLastRegion)
        {
            DrawControl.PointDraw start = new DrawControl.PointDraw();
            DrawControl.PointDraw end = new DrawControl.PointDraw();
            // position tracks the centre of each support by adding GetSpanLength values to half
            // the first support width.
            double position = this.beamData.GetSupportPosition(0) / 2.0;
            for (int i = 0; i < this.beamData.SpanGeometry.GeomNumberSupp; i++)
            {
                if (bars.HasLeftBar(i))
                {
                    // At the left end the bar starts at the cover and runs GetSpanMidCoord into
                    // the span; the second line is the vertical leg from the top bar level down to
                    // the bottom bar.
                    if (i == 0)
                    {
                        start.X = cover;
                        start.Y = cover;
                        end.X = start.X + bars.GetSpanMidCoord(i);
                        end.Y = start.Y;
                        start = this.ToDrawing(start);
                        end = this.ToDrawing(end);
                        this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, this.pens[5], selectedPen, activePen);
                        start.X = cover;
                        start.Y = this.beamHeight - cover;
                        end.X = start.X;
                        end.Y = cover;
                        start = this.ToDrawing(start);
                        end = this.ToDrawing(end);
                        this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, this.pens[5], selectedPen, activePen);
                    }
                    else if (i == (this.beamData.SpanGeometry.GeomNumberSupp - 1))
                    {
                        start.X = this.beamData.SpanGeometry.GeomLength - cover;
                        start.Y = cover;
                        end.X = start.X - bars.GetSpanStartCoord(i);
                        end.Y = start.Y;
                        start = this.ToDrawing(start);
                        end = this.ToDrawing(end);
                        this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, this.pens[5], selectedPen, activePen);
                        // Only when asked does the right end bar register a region, given the last
                        // span's index, i - 1, so clicking it selects that span.
                        if (addLastRegion)
                        {
                            this.drawingControl.addRegion(i - 1, start.X, start.Y - cover, end.X - start.X, 2.0 * cover);
                        }
                        start.X = this.beamData.SpanGeometry.GeomLength - cover;
                        start.Y = this.beamHeight - cover;
                        end.X = start.X;
                        end.Y = cover;
                        start = this.ToDrawing(start);
                        end = this.ToDrawing(end);
                        this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, this.pens[5], selectedPen, activePen);
                    }
                    else
                    {
                        // An interior bar runs GetSpanStartCoord left and GetSpanMidCoord right of
                        // the support centre; the same rectangle, 2 * cover tall and centred on
                        // the bar, is registered for the spans on both sides.
                        start.X = position - bars.GetSpanStartCoord(i);
                        start.Y = cover;
                        end.X = position + bars.GetSpanMidCoord(i);
                        end.Y = start.Y;
                        start = this.ToDrawing(start);
                        end = this.ToDrawing(end);
                        this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, this.pens[5], selectedPen, activePen);
                        this.drawingControl.addRegion(i, start.X, start.Y - cover, end.X - start.X, 2.0 * cover);
                        this.drawingControl.addRegion(i - 1, start.X, start.Y - cover, end.X - start.X, 2.0 * cover);
                    }
                }
                position += this.beamData.GetSpanLength(i);
            }
            // For middle bars position is reset to the first span's left face and moved by clear
            // span plus support width, so it always marks a span's left face.
            position = this.beamData.GetSupportPosition(0);
            for (int j = 0; j < this.beamData.SpanGeometry.GeomNumberSpan; j++)
            {
                if (bars.HasMiddleBar(j))
                {
                    // A middle bar is offset from the span's mid point: GetSpanValue to the left
                    // and GetSpanDiameter to the right.
                    start.X = position + (this.beamData.GetSpanSupportValue(j) / 2.0);
                    end.X = position + (this.beamData.GetSpanSupportValue(j) / 2.0);
                    start.X -= bars.GetSpanValue(j);
                    end.X += bars.GetSpanDiameter(j);
                    start.Y = cover;
                    end.Y = start.Y;
                    start = this.ToDrawing(start);
                    end = this.ToDrawing(end);
                    this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, this.pens[5], selectedPen, activePen);
                }
                position += this.beamData.GetSpanSupportValue(j) + this.beamData.GetSupportPosition(j + 1);
            }
        }

        /// <summary>
        /// Draws the user-defined top bars at y = beamHeight - cover over each support enabled by
        /// IsLeftBarEnabled, built like the additional bars. End bars get a downward anchor clamped
        /// and scaled by ScaleAnchorLength, and interior bars register a region for both
        /// neighbouring spans.
        /// </summary>
        private void DrawUpperBars(double cover, Pen selectedPen, Pen activePen, BarsAddUserControl bars, bool addLastRegion)
        {
            DrawControl.PointDraw start = new DrawControl.PointDraw();
            DrawControl.PointDraw end = new DrawControl.PointDraw();
            double position = this.beamData.GetSupportPosition(0) / 2.0;
            for (int i = 0; i < this.beamData.SpanGeometry.GeomNumberSupp; i++)
            {
                if (bars.IsLeftBarEnabled(i))
                {
                    if (i == 0)
                    {
                        start.X = cover;
                        start.Y = this.beamHeight - cover;
                        // At the left end the bar reaches GetSpanLowerPosition into the span; its
                        // anchor length comes from GetSpanLoadStart.
                        end.X = start.X + bars.GetSpanLowerPosition(i);
                        end.Y = start.Y;
                        start = this.ToDrawing(start);
                        end = this.ToDrawing(end);
                        this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, this.pens[5], selectedPen, activePen);
                        start.X = cover;
                        start.Y = this.beamHeight - cover;
                        end.X = start.X;
                        end.Y = start.Y - this.ScaleAnchorLength(i, bars.GetSpanLoadStart(i), cover);
                        start = this.ToDrawing(start);
                        end = this.ToDrawing(end);
                        this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, this.pens[5], selectedPen, activePen);
                    }
                    else if (i == (this.beamData.SpanGeometry.GeomNumberSupp - 1))
                    {
                        start.X = this.beamData.SpanGeometry.GeomLength - cover;
                        start.Y = this.beamHeight - cover;
                        // At the right end the bar reaches GetSpanUpperPosition back from the end;
                        // its anchor length comes from GetSpanLoadLower.
                        end.X = start.X - bars.GetSpanUpperPosition(i);
                        end.Y = start.Y;
                        start = this.ToDrawing(start);
                        end = this.ToDrawing(end);
                        this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, this.pens[5], selectedPen, activePen);
                        if (addLastRegion)
                        {
                            this.drawingControl.addRegion(i - 1, start.X, start.Y - cover, end.X - start.X, 2.0 * cover);
                        }
                        start.X = this.beamData.SpanGeometry.GeomLength - cover;
                        start.Y = this.beamHeight - cover;
                        end.X = start.X;
                        end.Y = start.Y - this.ScaleAnchorLength(i, bars.GetSpanLoadLower(i), cover);
                        start = this.ToDrawing(start);
                        end = this.ToDrawing(end);
                        this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, this.pens[5], selectedPen, activePen);
                    }
                    else
                    {
                        // An interior bar runs GetSpanUpperPosition left and GetSpanLowerPosition
                        // right of the support centre.
                        start.X = position - bars.GetSpanUpperPosition(i);
                        start.Y = this.beamHeight - cover;
                        end.X = position + bars.GetSpanLowerPosition(i);
                        end.Y = start.Y;
                        start = this.ToDrawing(start);
                        end = this.ToDrawing(end);
                        this.drawingControl.DrawLine(start.X, start.Y, end.X, end.Y, this.pens[5], selectedPen, activePen);
                        this.drawingControl.addRegion(i, start.X, start.Y - cover, end.X - start.X, 2.0 * cover);
                        this.drawingControl.addRegion(i - 1, start.X, start.Y - cover, end.X - start.X, 2.0 * cover);
                    }
                }
                position += this.beamData.GetSpanLength(i);
            }
        }

        /// <summary>
        /// Dimensions only the span selected in the current mode, in a chain above the beam top
        /// that follows that span's stirrup zones. Uniform gets one length, TwoZones two and
        /// ThreeZones three; Custom gets one per expanded zone, each count times spacing, starting
        /// after the cover offset. Each dimension is drawn in both its selected and active form,
        /// tagged with the span index.
        /// </summary>
        private void DrawStirrupDimensions()
        {
            DrawControl.PointDraw start = new DrawControl.PointDraw();
            DrawControl.PointDraw end = new DrawControl.PointDraw();
            BeamReinforcementExtension thisExtension = (BeamReinforcementExtension) this.ThisExtension;
            StirrupZoneControl zones = thisExtension.GetStirrupZoneControl();
            // Same support-centre walk as DrawReinforcement, so each span's dimensions start at
            // its left face.
            double supportCenter = this.beamData.GetSupportPosition(0) / 2.0;
            double position = this.beamData.GetSupportPosition(0);
            for (int i = 0; i < this.beamData.SpanGeometry.GeomNumberSpan; i++)
            {
                if (this.selectedRegions[this.currentMode] == i)
                {
                    if (zones.GetBarKind(i) == BarKinds.BarKind.Uniform)
                    {
                        start.X = position;
                        start.Y = this.beamHeight;
                        position += zones.GetStartValue(i);
                        end.X = position;
                        end.Y = this.beamHeight;
                        start = this.ToDrawing(start);
                        end = this.ToDrawing(end);
                        double value = this.ThisExtension.Units.Display(zones.GetStartValue(i), this.dimensionUnits, 1);
                        string text = this.ThisExtension.Units.FormatDisplayValue(this.dimensionUnits, value);
                        // Negative offsets place the dimension line above the beam top, at
                        // fractions of marginY.
                        this.drawingControl.DrawDimHorizSel(text, start.X, end.X, start.Y, (-this.marginY * 0.3), (-this.marginY * 0.1), i);
                        this.drawingControl.DrawDimHorizAct(text, start.X, end.X, start.Y, (-this.marginY * 0.3), (-this.marginY * 0.1), i);
                    }
                    else if (zones.GetBarKind(i) == BarKinds.BarKind.ThreeZones)
                    {
                        start.X = position;
                        start.Y = this.beamHeight;
                        position += zones.GetStartValue(i);
                        end.X = position;
                        end.Y = this.beamHeight;
                        start = this.ToDrawing(start);
                        end = this.ToDrawing(end);
                        double value = this.ThisExtension.Units.Display(zones.GetStartValue(i), this.dimensionUnits, 1);
                        string text = this.ThisExtension.Units.FormatDisplayValue(this.dimensionUnits, value);
                        this.drawingControl.DrawDimHorizSel(text, start.X, end.X, start.Y, (-this.marginY * 0.3), (-this.marginY * 0.1), i);
                        this.drawingControl.DrawDimHorizAct(text, start.X, end.X, start.Y, (-this.marginY * 0.3), (-this.marginY * 0.1), i);
                        start.X = position;
                        start.Y = this.beamHeight;
                        position += zones.GetTotalLength(i);
                        end.X = position;
                        end.Y = this.beamHeight;
                        start = this.ToDrawing(start);
                        end = this.ToDrawing(end);
                        value = this.ThisExtension.Units.Display(zones.GetTotalLength(i), this.dimensionUnits, 1);
                        text = this.ThisExtension.Units.FormatDisplayValue(this.dimensionUnits, value);
                        this.drawingControl.DrawDimHorizSel(text, start.X, end.X, start.Y, (-this.marginY * 0.3), (-this.marginY * 0.1), i);
                        this.drawingControl.DrawDimHorizAct(text, start.X, end.X, start.Y, (-this.marginY * 0.3), (-this.marginY * 0.1), i);
                        start.X = position;
                        start.Y = this.beamHeight;
                        position += zones.GetMinimumSpacing(i);
                        end.X = position;
                        end.Y = this.beamHeight;
                        start = this.ToDrawing(start);
                        end = this.ToDrawing(end);
                        value = this.ThisExtension.Units.Display(zones.GetMinimumSpacing(i), this.dimensionUnits, 1);
                        text = this.ThisExtension.Units.FormatDisplayValue(this.dimensionUnits, value);
                        this.drawingControl.DrawDimHorizSel(text, start.X, end.X, start.Y, (-this.marginY * 0.3), (-this.marginY * 0.1), i);
                        this.drawingControl.DrawDimHorizAct(text, start.X, end.X, start.Y, (-this.marginY * 0.3), (-this.marginY * 0.1), i);
                    }
                    else if (zones.GetBarKind(i) == BarKinds.BarKind.TwoZones)
                    {
                        start.X = position;
                        start.Y = this.beamHeight;
                        position += zones.GetStartValue(i);
                        end.X = position;
                        end.Y = this.beamHeight;
                        start = this.ToDrawing(start);
                        end = this.ToDrawing(end);
                        double value = this.ThisExtension.Units.Display(zones.GetStartValue(i), this.dimensionUnits, 1);
                        string text = this.ThisExtension.Units.FormatDisplayValue(this.dimensionUnits, value);
                        this.drawingControl.DrawDimHorizSel(text, start.X, end.X, start.Y, (-this.marginY * 0.3), (-this.marginY * 0.1), i);
                        this.drawingControl.DrawDimHorizAct(text, start.X, end.X, start.Y, (-this.marginY * 0.3), (-this.marginY * 0.1), i);
                        start.X = position;
                        start.Y = this.beamHeight;
                        position += zones.GetTotalLength(i);
                        end.X = position;
                        end.Y = this.beamHeight;
                        start = this.ToDrawing(start);
                        end = this.ToDrawing(end);
                        value = this.ThisExtension.Units.Display(zones.GetTotalLength(i), this.dimensionUnits, 1);
                        text = this.ThisExtension.Units.FormatDisplayValue(this.dimensionUnits, value);
                        this.drawingControl.DrawDimHorizSel(text, start.X, end.X, start.Y, (-this.marginY * 0.3), (-this.marginY * 0.1), i);
                        this.drawingControl.DrawDimHorizAct(text, start.X, end.X, start.Y, (-this.marginY * 0.3), (-this.marginY * 0.1), i);
                    }
                    else
                    {
                        List<int> counts;
                        List<double> spacings;
                        double startOffset = zones.GetCoverOffset(i);
                        string couplageStr = zones.GetZoneLabel(i);
                        this.beamData.Concrete.ExpandSpacing(couplageStr, out counts, out spacings);
                        if ((counts.Count > 0) && (counts.Count == spacings.Count))
                        {
                            // Worked case: two custom zones of 5 × 0.1 and 10 × 0.2 give
                            // dimensions of 0.5 and 2.0, following on from the cover offset.
                            position += startOffset;
                            for (int j = 0; j < counts.Count; j++)
                            {
                                start.X = position;
                                start.Y = this.beamHeight;
                                double length = counts[j] * spacings[j];
                                position += length;
                                end.X = position;
                                end.Y = this.beamHeight;
                                start = this.ToDrawing(start);
                                end = this.ToDrawing(end);
                                length = this.ThisExtension.Units.Display(length, this.dimensionUnits, 1);
                                string text = this.ThisExtension.Units.FormatDisplayValue(this.dimensionUnits, length);
                                this.drawingControl.DrawDimHorizSel(text, start.X, end.X, start.Y, (-this.marginY * 0.3), (-this.marginY * 0.1), i);
                                this.drawingControl.DrawDimHorizAct(text, start.X, end.X, start.Y, (-this.marginY * 0.3), (-this.marginY * 0.1), i);
                            }
                        }
                    }
                }
                supportCenter += this.beamData.GetSpanLength(i);
                position = supportCenter + (this.beamData.GetSupportPosition(i + 1) / 2.0);
            }
        }

        /// <summary>
        /// Draws one overall dimension above the beam covering the full GeomLength, labelled "l = "
        /// followed by the formatted length.
        /// </summary>
        private void DrawLengthDimension()
        {
            DrawControl.PointDraw start = new DrawControl.PointDraw();
            DrawControl.PointDraw end = new DrawControl.PointDraw();
            start.X = 0.0;
            start.Y = this.beamHeight;
            end.X = this.beamData.SpanGeometry.GeomLength;
            end.Y = this.beamHeight;
            start = this.ToDrawing(start);
            end = this.ToDrawing(end);
            double value = this.ThisExtension.Units.Display(this.beamData.SpanGeometry.GeomLength, this.dimensionUnits, 1);
            // ConnectTwoString joins the prefix to the formatted value to form the label.
            string text = REXGeomUtilityBase.ConnectTwoString("l = ", this.ThisExtension.Units.FormatDisplayValue(this.dimensionUnits, value));
            this.drawingControl.DrawDimHoriz(text, start.X, end.X, start.Y, (-this.marginY * 0.3), (-this.marginY * 0.1));
            this.drawingControl.DrawDimHoriz(text, start.X, end.X, start.Y, (-this.marginY * 0.3), (-this.marginY * 0.1));
        }

        /// <summary>
        /// Dimensions each span's clear length as a chain of segments between the ends of the
        /// additional bars in that span, read from GetBarsAddControl. Every span collects its face
        /// positions plus two end points per bar present. The points are sorted and a dimension is
        /// drawn between each pair of distinct neighbours, tagged with the span index.
        /// </summary>
        private void DrawBarDimensions()
        {
            DrawControl.PointDraw start = new DrawControl.PointDraw();
            DrawControl.PointDraw end = new DrawControl.PointDraw();
            BeamReinforcementExtension thisExtension = (BeamReinforcementExtension) this.ThisExtension;
            BarsAddControl barsAdd = thisExtension.GetBarsAddControl();
            double spanStart = this.beamData.GetSupportPosition(0);
            for (int i = 0; i < this.beamData.SpanGeometry.GeomNumberSpan; i++)
            {
                // Two span faces, plus two entries for each bar present, gives an array exactly as
                // long as the indexes filled below; the index < Length checks guard every write.
                int count = 2;
                if (barsAdd.HasMiddleBar(i))
                {
                    count += 2;
                }
                if (barsAdd.HasLeftBar(i))
                {
                    count += 2;
                }
                if (barsAdd.HasLeftBar(i + 1))
                {
                    count += 2;
                }
                double[] positions = new double[count];
                int index = -1;
                index++;
                positions[index] = spanStart;
                index++;
                positions[index] = spanStart + this.beamData.GetSpanSupportValue(i);
                if (barsAdd.HasMiddleBar(i))
                {
                    index++;
                    if (index < positions.Length)
                    {
                        // The middle bar's ends, measured from the span's mid point, match the bar
                        // drawn by DrawAdditionalBars.
                        positions[index] = spanStart + ((this.beamData.GetSpanSupportValue(i) / 2.0) - barsAdd.GetSpanValue(i));
                    }
                    index++;
                    if (index < positions.Length)
                    {
                        positions[index] = spanStart + ((this.beamData.GetSpanSupportValue(i) / 2.0) + barsAdd.GetSpanDiameter(i));
                    }
                }
                if (barsAdd.HasLeftBar(i))
                {
                    index++;
                    if (index < positions.Length)
                    {
                        // A left support bar adds the span start again; that duplicate is dropped
                        // by the tolerance check after sorting.
                        positions[index] = spanStart;
                    }
                    index++;
                    if (index < positions.Length)
                    {
                        if (i == 0)
                        {
                            // At the first support the bar end is found by going GetSpanMidCoord
                            // beyond the span start less the full support width; at interior
                            // supports the offset is taken from the support centre, half its width
                            // back from the span start.
                            positions[index] = spanStart + (barsAdd.GetSpanMidCoord(i) - this.beamData.GetSupportPosition(i));
                        }
                        if (i != 0)
                        {
                            positions[index] = spanStart + (barsAdd.GetSpanMidCoord(i) - (this.beamData.GetSupportPosition(i) / 2.0));
                        }
                    }
                }
                if (barsAdd.HasLeftBar(i + 1))
                {
                    index++;
                    if (index < positions.Length)
                    {
                        if (i == (this.beamData.SpanGeometry.GeomNumberSpan - 1))
                        {
                            // At the right-hand support the bar end is GetSpanStartCoord back from
                            // the support's outer edge on the last span and from its centre on
                            // other spans.
                            positions[index] = ((spanStart - barsAdd.GetSpanStartCoord(i + 1)) + this.beamData.GetSpanSupportValue(i)) + this.beamData.GetSupportPosition(i + 1);
                        }
                        if (i != (this.beamData.SpanGeometry.GeomNumberSpan - 1))
                        {
                            positions[index] = ((spanStart - barsAdd.GetSpanStartCoord(i + 1)) + this.beamData.GetSpanSupportValue(i)) + (this.beamData.GetSupportPosition(i + 1) / 2.0);
                        }
                    }
                    index++;
                    if (index < positions.Length)
                    {
                        positions[index] = spanStart + this.beamData.GetSpanSupportValue(i);
                    }
                }
                // Sorting turns the gathered ends into left-to-right order: span 0.3 to 5.3 with
                // middle bar marks at 1.8 and 4.3 gives dimensions of 1.5, 2.5 and 1.0.
                REXGeomUtilityBase.QuickSort(ref positions);
                double previous = positions[0];
                for (int j = positions.GetLowerBound(0) + 1; j <= positions.GetUpperBound(0); j++)
                {
                    // Points closer than 1E-05 are treated as the same, and previous only moves
                    // when a dimension is drawn, so duplicates never make zero-length dimensions.
                    if (Math.Abs(positions[j] - previous) > 1E-05)
                    {
                        start.X = previous;
                        start.Y = this.beamHeight;
                        end.X = positions[j];
                        end.Y = this.beamHeight;
                        start = this.ToDrawing(start);
                        end = this.ToDrawing(end);
                        double length = Math.Abs(positions[j] - previous);
                        double value = this.ThisExtension.Units.Display(length, this.dimensionUnits, 1);
                        string text = this.ThisExtension.Units.FormatDisplayValue(this.dimensionUnits, value);
                        this.drawingControl.DrawDimHorizSel(text, start.X, end.X, start.Y, (-this.marginY * 0.3), (-this.marginY * 0.1), i);
                        this.drawingControl.DrawDimHorizAct(text, start.X, end.X, start.Y, (-this.marginY * 0.3), (-this.marginY * 0.1), i);
                        previous = positions[j];
                    }
                }
                // Moves to the next span's left face by adding this clear span and the next
                // support's width.
                spanStart += this.beamData.GetSpanSupportValue(i) + this.beamData.GetSupportPosition(i + 1);
            }
        }

        /// <summary>
        /// Draws one dimension above the beam whose extent depends on the end supports: while
        /// IsBusy is set, each end support that is not separated and has a positive width pulls
        /// that end in by half its width. Otherwise the dimension covers the whole length.
        /// </summary>
        private void DrawTotalLengthDimension()
        {
            DrawControl.PointDraw start = new DrawControl.PointDraw();
            DrawControl.PointDraw end = new DrawControl.PointDraw();
            BeamReinforcementExtension thisExtension = (BeamReinforcementExtension) this.ThisExtension;
            // A separated end support counts as width 0, so it never shortens the dimension.
            double leftSupport = (!thisExtension.GetBeamData().IsSupportSeparated(0)) ? thisExtension.GetBeamData().GetSupportPosition(0) : 0.0;
            double rightSupport = (!thisExtension.GetBeamData().IsSupportSeparated(thisExtension.GetBeamData().SpanGeometry.GeomNumberSupp - 1)) ? thisExtension.GetBeamData().GetSupportPosition(thisExtension.GetBeamData().SpanGeometry.GeomNumberSupp - 1) : 0.0;
            // Worked case: GeomLength 12.0, end supports 0.4 and 0.3, neither separated, IsBusy
            // true gives 0.2 to 11.85, a measured length of 11.65.
            start.X = (thisExtension.IsBusy() && (leftSupport > 0.0)) ? (leftSupport / 2.0) : 0.0;
            start.Y = this.beamHeight;
            end.X = this.beamData.SpanGeometry.GeomLength - ((thisExtension.IsBusy() && (rightSupport > 0.0)) ? (rightSupport / 2.0) : 0.0);
            end.Y = this.beamHeight;
            // input starts at 0, so text is the formatted zero value; input is then reused for the
            // measured length that goes into text2, and both labels are passed to DrawDimHoriz.
            double input = 0.0;
            string text = this.ThisExtension.Units.FormatDisplayValue(this.dimensionUnits, input);
            input = this.ThisExtension.Units.Display(end.X - start.X, this.dimensionUnits, 1);
            string text2 = this.ThisExtension.Units.FormatDisplayValue(this.dimensionUnits, input);
            start = this.ToDrawing(start);
            end = this.ToDrawing(end);
            this.drawingControl.DrawDimHoriz(text, text2, start.X, end.X, start.Y, (-this.marginY * 0.3), (-this.marginY * 0.1));
        }

        /// <summary>
        /// Turns model coordinates into drawing coordinates by shifting x by marginX and flipping y
        /// so it grows downward, with no scaling. With marginY 1.0 and beamHeight 0.5 the beam top
        /// (y = 0.5) lands at 0.9 and the bottom (y = 0) at 1.4.
        /// </summary>
        private DrawControl.PointDraw ToDrawing(DrawControl.PointDraw source)
        {
            DrawControl.PointDraw point = new DrawControl.PointDraw();
            point.X = source.X + this.marginX;
            point.Y = (this.marginY + (this.beamHeight * 0.8)) - source.Y;
            return point;
        }

        /// <summary>
        /// Picks beamHeight and the margins so the whole drawing, length plus 2 * marginX wide and
        /// 2 * marginY + beamHeight high, has the control's aspect ratio. The beam gets about a
        /// third of that height. With L = 10 and an 800 by 200 control: marginX = 2.5 / 3 = 0.8333
        /// and the third is 11.6667 * 0.25 / 3 = 0.9722.
        /// </summary>
        private void ComputeScale(double beamLength, double beamDepth, double controlWidth, double controlHeight, bool fitDepth)
        {
            this.beamHeight = ((beamLength * controlHeight) / controlWidth);
            this.marginX = this.beamHeight / 3.0;
            this.beamHeight = (((beamLength + (2.0 * this.marginX)) * controlHeight) / controlWidth) / 3.0;
            if (fitDepth)
            {
                // A shallower beam keeps its real depth and the leftover height is split into the
                // two margins: depth 0.6 gives marginY = 0.9722 + 0.1861 = 1.1583, for a total of
                // 2.9167, three times the third.
                if (beamDepth < this.beamHeight)
                {
                    this.marginY = this.beamHeight + ((this.beamHeight - beamDepth) / 2.0);
                    this.beamHeight = beamDepth;
                }
                else
                {
                    // A deeper beam widens marginX to the depth, recomputes the third and draws
                    // the beam at that height, so vertical lengths are no longer true to scale and
                    // ScaleAnchorLength rescales them.
                    this.marginX = beamDepth;
                    this.beamHeight = (((beamLength + (2.0 * this.marginX)) * controlHeight) / controlWidth) / 3.0;
                    this.marginY = this.beamHeight;
                }
            }
            else
            {
                // Without depth fitting both margins equal the third.
                this.marginY = this.beamHeight;
            }
        }

        /// <summary>
        /// Stores the clicked span for the current mode, then forwards it to the settings control
        /// that mode edits. Mode 0 forwards only in the geometry product, mode 2 to the stirrup
        /// zones, mode 4 to the bars control, mode 5 to the additional bars and mode 6, again only
        /// in the geometry product, to the geometry section control. Modes 1, 3 and 7 only store
        /// it; nothing is redrawn here.
        /// </summary>
        private void OnSelectionChanged(int region)
        {
            this.selectedRegions[this.currentMode] = region;
            switch (this.currentMode)
            {
                case 0:
                    if (this.extension.isGeometryProduct)
                    {
                        this.extension.GetGeomControl().SetCurrentSpanOnViewer(region);
                    }
                    break;

                case 2:
                    this.extension.GetStirrupZoneControl().SetSpinnerValue(region);
                    break;

                case 4:
                    this.extension.GetBarsControl().SelectSpan(region);
                    break;

                case 5:
                    this.extension.GetBarsAddControl().SetSpanIndex(region);
                    break;

                case 6:
                    if (this.extension.isGeometryProduct)
                    {
                        this.extension.GetGeomSectionControl().SetCurrentSpanOnViewer(region);
                    }
                    break;
            }
        }

        /// <summary>
        /// Converts an anchor length for drawing at a support. A length too long for the beam is
        /// clamped and returned as is; any other length is scaled by beamHeight / GeomHBeam so it
        /// follows a compressed drawing.
        /// </summary>
        private double ScaleAnchorLength(int support, double length, double cover)
        {
            // At a separated support an anchor longer than beamHeight - cover is cut to beamHeight
            // - 2 * cover, so it stops one cover above the opposite face.
            if (this.beamData.IsSupportSeparated(support))
            {
                if (length > (this.beamHeight - cover))
                {
                    return (this.beamHeight - (2.0 * cover));
                }
            }
            else if (length > (this.beamHeight + (this.marginY / 3.0)))
            {
                return (this.beamHeight + (this.marginY / 3.0));
            }
            // With GeomHBeam 0.6 and beamHeight 0.3 an anchor of 0.4 is drawn as 0.2; a zero
            // GeomHBeam leaves the length unscaled to avoid dividing by zero.
            if (this.beamData.SpanGeometry.GeomHBeam != 0.0)
            {
                return ((length * this.beamHeight) / this.beamData.SpanGeometry.GeomHBeam);
            }
            return length;
        }

        /// <summary>
        /// Disposes the container when disposing managed resources, then lets the base control
        /// dispose itself.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates the single drawing control, starting with Coeff 1.0 and a default
        /// DimensionStyle, and places it inside the panel; sizes are written in hexadecimal.
        /// </summary>
        private void InitializeComponent()
        {
            DrawControl.DimensionStyle style = new DrawControl.DimensionStyle();
            this.drawingControl = new DrawControl.DrawingControl();
            this.SuspendLayout();
            this.drawingControl.AColor = Color.White;
            this.drawingControl.BackGroundColor = SystemColors.ButtonHighlight;
            this.drawingControl.BColor = Color.White;
            this.drawingControl.BorderStyle = BorderStyle.FixedSingle;
            this.drawingControl.Coeff = 1.0;
            this.drawingControl.DimLineStyle = style;
            this.drawingControl.Location = new Point(3, 3);
            this.drawingControl.Name = "drawingControl1";
            this.drawingControl.SColor = Color.White;
            this.drawingControl.Size = new Size(0x377, 0x8b);
            this.drawingControl.TabIndex = 0;
            base.AutoScaleDimensions = new SizeF(6f, 13f);
            this.AutoScaleMode = AutoScaleMode.Font;
            base.Controls.Add(this.drawingControl);
            base.Name = "UserControlDraw";
            base.Size = new Size(0x37d, 0x91);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Collects a path of points with pens for each segment, then draws it in one Flush: an
        /// optional hatched filling first, then the segments over it. Callers close a shape by
        /// ending on its first point, because Flush does not add a closing segment.
        /// </summary>
        private class PathPlotter
        {
            /// <summary>
            /// The three pen lists grow by one entry per AddLine or AddPoint call and stay the same
            /// length; entry j styles the segment from point j to point j + 1.
            /// </summary>
            private List<Pen> linePens;
            private List<Pen> selectedPens;
            private List<Pen> activePens;
            /// <summary>
            /// Points in path order; one AddLine adds two, so after a leading AddLine there is
            /// always one more point than pens, which is what the segment loop in Flush needs.
            /// </summary>
            private List<DrawControl.PointDraw> points;
            private DrawControl.DrawingControl drawingControl;
            /// <summary>
            /// When null, Flush draws only the lines; Clear resets it so a reused plotter does not
            /// fill again until SetFillBrush is called.
            /// </summary>
            private HatchBrush fillBrush = null;
            private HatchBrush upperBrush;
            private HatchBrush lowerBrush;

            public PathPlotter(DrawControl.DrawingControl drawingControl)
            {
                this.linePens = new List<Pen>();
                this.selectedPens = new List<Pen>();
                this.activePens = new List<Pen>();
                this.points = new List<DrawControl.PointDraw>();
                this.drawingControl = drawingControl;
            }

            /// <summary>
            /// Empties the path so the plotter can be reused for the next shape; the upper and
            /// lower brushes are kept but have no effect until SetFillBrush sets them again.
            /// </summary>
            public void Clear()
            {
                this.linePens.Clear();
                this.selectedPens.Clear();
                this.activePens.Clear();
                this.points.Clear();
                this.fillBrush = null;
            }

            /// <summary>
            /// Starts a path with two points but records only one pen set, so pens passed with
            /// later points style the segment ending at each of those points.
            /// </summary>
            public void AddLine(DrawControl.PointDraw start, DrawControl.PointDraw end, Pen pen, Pen selectedPen, Pen activePen)
            {
                this.linePens.Add(pen);
                this.selectedPens.Add(selectedPen);
                this.activePens.Add(activePen);
                this.points.Add(start);
                this.points.Add(end);
            }

            public void AddPoint(DrawControl.PointDraw point, Pen pen, Pen selectedPen, Pen activePen)
            {
                this.linePens.Add(pen);
                this.selectedPens.Add(selectedPen);
                this.activePens.Add(activePen);
                this.points.Add(point);
            }

            /// <summary>
            /// Sets the same brush for the filling and its upper and lower parts; call
            /// SetUpperBrush or SetLowerBrush afterward to override one of them.
            /// </summary>
            public void SetFillBrush(HatchBrush brush)
            {
                this.fillBrush = brush;
                this.lowerBrush = brush;
                this.upperBrush = brush;
            }

            public void SetUpperBrush(HatchBrush brush)
            {
                this.upperBrush = brush;
            }

            public void SetLowerBrush(HatchBrush brush)
            {
                this.lowerBrush = brush;
            }

            /// <summary>
            /// Does nothing for an empty path; it does not clear the path, so a second call without
            /// Clear draws the same shape again.
            /// </summary>
            public void Flush()
            {
                if (this.points.Count > 0)
                {
                    DrawControl.PointDraw[] drawPoints = new DrawControl.PointDraw[this.points.Count];
                    for (int i = 0; i < this.points.Count; i++)
                    {
                        drawPoints[i] = this.points[i];
                    }
                    // The filling is drawn before the lines so the edges stay visible on top of
                    // the hatch.
                    if (this.fillBrush != null)
                    {
                        this.drawingControl.DrawFilling(drawPoints, this.fillBrush, this.lowerBrush, this.upperBrush);
                    }
                    // One segment per neighbouring pair of points, each styled by the pen entries
                    // at the same index.
                    for (int j = 0; j < (this.points.Count - 1); j++)
                    {
                        this.drawingControl.DrawLine(drawPoints[j].X, drawPoints[j].Y, drawPoints[j + 1].X, drawPoints[j + 1].Y, this.linePens[j], this.selectedPens[j], this.activePens[j]);
                    }
                }
            }
        }
    }
}
