/*
 * Defines the girder bridge element: a member that spans between a front and a back support and
 * has a cross-section profile built from eight length parameters. Each parameter object is created
 * lazily with a default value and validations. The girder's category flags (concrete or steel,
 * symmetric or non-symmetric) decide which parameters are exposed, which profile shape is traced,
 * which Civil 3D solid is built and which Revit family path is the default. The plan outline comes
 * from the top width placed at every cross section. Each cross section also yields an analytical
 * line and two analytical points, all located from the side offset and the bridge's top offset.
 */
#region Namespaces
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Runtime.Serialization;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Bridge.Analytical;
using REX.Bridges.Common.Bridge.Civil;
using REX.Bridges.Common.Bridge.Revit;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Extension.Civil3D;
using REX.Bridges.Common.Utilities;
using Strings = REX.Bridges.Common.Resources.Strings;
#endregion

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// Implementation of Girder
    /// </summary>
    [Serializable]
    public class BGirder : BSpannedElement, IBCreatableElement
    {
        #region Constructors

        /// <summary>
        /// Passes the owning bridge and the two supports the girder spans between straight to the
        /// spanned-element base; the girder adds no state here.
        /// </summary>
        public BGirder(BBridge bridge, BSupport frontSupport, BSupport backSupport)
          : base(bridge, frontSupport, backSupport)
        {

        }

        /// <summary>
        /// Deserialization constructor required by the serialization pattern of the base. It sets
        /// none of the eight parameter fields, so if they are still null afterwards the Core
        /// getters rebuild them with defaults on first access.
        /// </summary>
        protected BGirder(SerializationInfo info, StreamingContext context)
          : base(info, context)
        {

        }
        #endregion Constructors

        #region Methods
        /// <summary>
        /// Runs the base creation step first and then overrides the category choice, so a newly
        /// created girder starts as a concrete, non-symmetric girder.
        /// </summary>
        protected override void OnCreating()
        {
            base.OnCreating();
            
            // The three presets are what GetParameters, CreateGirderCurves, the Civil 3D Create
            // and the Revit path selection later test through Categories.
            Preset(BElementCategory.BElement.Type.Girder,  BElementCategory.Girder.Type.Concrete, BElementCategory.Girder.SymmetryType.NonSymmetric);

            // Marks the girder-type and symmetry category types as visible, one call per category
            // type.
            PresetVisibleTypes(BElementCategory.Girder.Type.Concrete.ElementCategoryType);
            PresetVisibleTypes(BElementCategory.Girder.SymmetryType.NonSymmetric.ElementCategoryType);

        }

        #region Parameters
        /// <summary>
        /// Exposes the Core parameter only while it is in this element's Parameters collection, and
        /// otherwise returns BParameter.Empty. The public double properties read and write through
        /// these guarded getters, so a dimension that the current categories hide resolves to Empty
        /// instead of the stored parameter. The seven getters below follow the same rule.
        /// </summary>
        protected BParameter<IBLength> HeightParameter
        {
            get
            {
                if (!this.Parameters.Contains(HeightParameterCore))
                    return BParameter<IBLength>.Empty;
                return HeightParameterCore;
            }
        }

        protected BParameter<IBLength> TopHeightParameter
        {
            get
            {
                if (!this.Parameters.Contains(TopHeightParameterCore))
                    return BParameter<IBLength>.Empty;
                return TopHeightParameterCore;
            }
        }

        protected BParameter<IBLength> TopSlopeHeightParameter
        {
            get
            {
                if (!this.Parameters.Contains(TopSlopeHeightParameterCore))
                    return BParameter<IBLength>.Empty;
                return TopSlopeHeightParameterCore;
            }
        }

        protected BParameter<IBLength> BottomSlopeHeightParameter
        {
            get
            {
                if (!this.Parameters.Contains(BottomSlopeHeightParameterCore))
                    return BParameter<IBLength>.Empty;
                return BottomSlopeHeightParameterCore;
            }
        }

        protected BParameter<IBLength> BottomHeightParameter
        {
            get
            {
                if (!this.Parameters.Contains(BottomHeightParameterCore))
                    return BParameter<IBLength>.Empty;
                return BottomHeightParameterCore;
            }
        }

        protected BParameter<IBLength> TopWidthParameter
        {
            get
            {
                if (!this.Parameters.Contains(TopWidthParameterCore))
                    return BParameter<IBLength>.Empty;
                return TopWidthParameterCore;
            }
        }

        protected BParameter<IBLength> CenterWidthParameter
        {
            get
            {
                if (!this.Parameters.Contains(CenterWidthParameterCore))
                    return BParameter<IBLength>.Empty;
                return CenterWidthParameterCore;
            }
        }

        protected BParameter<IBLength> BottomWidthParameter
        {
            get
            {
                if (!this.Parameters.Contains(BottomWidthParameterCore))
                    return BParameter<IBLength>.Empty;
                return BottomWidthParameterCore;
            }
        }
        #endregion   

        #region Private Fields
        /// <summary>
        /// Backing fields for the lazily built parameters. Each stays null until its Core getter
        /// runs, and after that the same instance is reused.
        /// </summary>
        private BParameter<IBLength> _HeightParameter;
        private BParameter<IBLength> _TopHeightParameter;
        private BParameter<IBLength> _TopSlopeHeightParameter;
        private BParameter<IBLength> _BottomSlopeHeightParameter;
        private BParameter<IBLength> _BottomHeightParameter;
        private BParameter<IBLength> _TopWidthParameter;
        private BParameter<IBLength> _CenterWidthParameter;
        private BParameter<IBLength> _BottomWidthParameter;
        #endregion

        #region Parameter Creation
        /// <summary>
        /// Builds the height parameter on first access with the internal name "Height". That name
        /// must stay the same as the string the Civil 3D Create passes to GetCreateInterfaceValue.
        /// Every Core getter below repeats this recipe with its own name, symbol and default.
        /// </summary>
        private BParameter<IBLength> HeightParameterCore
        {
            get
            {
                if (_HeightParameter == null)
                {
                    // Arguments are the owning element, the internal name, the localized display
                    // symbol and the group label "Dimensions" shared by all eight girder
                    // parameters.
                    _HeightParameter = new BParameter<IBLength>(this, "Height", Strings.BParameterSymbol.GirderHeight, "Dimensions");
                    _HeightParameter.RevitXml = true;
                    // Seeds the default from BDefaultValue and then attaches two validations: the
                    // value must be positive and must not exceed the maximum length.
                    _HeightParameter.Value = BDefaultValue.Bridge.BGirder.DefaultHeight;
                    _HeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(_HeightParameter));
                    _HeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(_HeightParameter));
                }
                return _HeightParameter;
            }
        }

        private BParameter<IBLength> TopHeightParameterCore
        {
            get
            {
                if (_TopHeightParameter == null)
                {
                    _TopHeightParameter = new BParameter<IBLength>(this, "TopHeight", Strings.BParameterSymbol.GirderTopHeight, "Dimensions");
                    _TopHeightParameter.RevitXml = true;
                    _TopHeightParameter.Value = BDefaultValue.Bridge.BGirder.DefaultTopHeight;
                    _TopHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(_TopHeightParameter));
                    _TopHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(_TopHeightParameter));
                }
                return _TopHeightParameter;
            }
        }

        private BParameter<IBLength> TopSlopeHeightParameterCore
        {
            get
            {
                if (_TopSlopeHeightParameter == null)
                {
                    _TopSlopeHeightParameter = new BParameter<IBLength>(this, "TopSlopeHeight", Strings.BParameterSymbol.GirderTopSlopeHeight, "Dimensions");
                    _TopSlopeHeightParameter.RevitXml = true;
                    _TopSlopeHeightParameter.Value = BDefaultValue.Bridge.BGirder.DefaultTopSlopeHeight;
                    _TopSlopeHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(_TopSlopeHeightParameter));
                    _TopSlopeHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(_TopSlopeHeightParameter));
                }
                return _TopSlopeHeightParameter;
            }
        }

        private BParameter<IBLength> BottomSlopeHeightParameterCore
        {
            get
            {
                if (_BottomSlopeHeightParameter == null)
                {
                    _BottomSlopeHeightParameter = new BParameter<IBLength>(this, "BottomSlopeHeight", Strings.BParameterSymbol.GirderBottomSlopeHeight, "Dimensions");
                    _BottomSlopeHeightParameter.RevitXml = true;
                    _BottomSlopeHeightParameter.Value = BDefaultValue.Bridge.BGirder.DefaultBottomSlopeHeight;
                    _BottomSlopeHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(_BottomSlopeHeightParameter));
                    _BottomSlopeHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(_BottomSlopeHeightParameter));
                }
                return _BottomSlopeHeightParameter;
            }
        }

        private BParameter<IBLength> BottomHeightParameterCore
        {
            get
            {
                if (_BottomHeightParameter == null)
                {
                    _BottomHeightParameter = new BParameter<IBLength>(this, "BottomHeight", Strings.BParameterSymbol.GirderBottomHeight, "Dimensions");
                    _BottomHeightParameter.RevitXml = true;
                    _BottomHeightParameter.Value = BDefaultValue.Bridge.BGirder.DefaultBottomHeight;
                    _BottomHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(_BottomHeightParameter));
                    _BottomHeightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(_BottomHeightParameter));
                }
                return _BottomHeightParameter;
            }
        }

        private BParameter<IBLength> TopWidthParameterCore
        {
            get
            {
                if (_TopWidthParameter == null)
                {
                    _TopWidthParameter = new BParameter<IBLength>(this, "TopWidth", Strings.BParameterSymbol.GirderTopWidth, "Dimensions");
                    _TopWidthParameter.RevitXml = true;
                    _TopWidthParameter.Value = BDefaultValue.Bridge.BGirder.DefaultTopWidth;
                    _TopWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(_TopWidthParameter));
                    _TopWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(_TopWidthParameter));
                }
                return _TopWidthParameter;
            }
        }

        private BParameter<IBLength> CenterWidthParameterCore
        {
            get
            {
                if (_CenterWidthParameter == null)
                {
                    _CenterWidthParameter = new BParameter<IBLength>(this, "CenterWidth", Strings.BParameterSymbol.GirderCenterWidth, "Dimensions");
                    _CenterWidthParameter.RevitXml = true;
                    _CenterWidthParameter.Value = BDefaultValue.Bridge.BGirder.DefaultCenterWidth;
                    _CenterWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(_CenterWidthParameter));
                    _CenterWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(_CenterWidthParameter));
                }
                return _CenterWidthParameter;
            }
        }

        private BParameter<IBLength> BottomWidthParameterCore
        {
            get
            {
                if (_BottomWidthParameter == null)
                {
                    _BottomWidthParameter = new BParameter<IBLength>(this, "BottomWidth", Strings.BParameterSymbol.GirderBottomWidth, "Dimensions");
                    _BottomWidthParameter.RevitXml = true;
                    _BottomWidthParameter.Value = BDefaultValue.Bridge.BGirder.DefautlBottomWidth;
                    _BottomWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(_BottomWidthParameter));
                    _BottomWidthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(_BottomWidthParameter));
                }
                return _BottomWidthParameter;
            }
        }
        #endregion

        #region Implementation of IBParametrable
        /// <summary>
        /// Yields the base element's parameters first, then the girder dimensions that apply to the
        /// current categories. The order here is the order in which consumers receive them.
        /// </summary>
        public override IEnumerable<IBParameter> GetParameters()
        {
            foreach (IBParameter parameter
                in base.GetParameters())
                yield return parameter;

            // Top width, centre width, height and top flange height belong to every girder shape,
            // so they are yielded without any category test.
            yield return TopWidthParameterCore;
            yield return CenterWidthParameterCore;
            yield return HeightParameterCore;
            yield return TopHeightParameterCore;

            // Because && binds tighter than ||, this reads as Concrete || (Steel && NonSymmetric).
            // Example: a concrete girder gets both bottom parameters, a steel non-symmetric girder
            // gets both, and a steel symmetric girder gets neither, since its profile reuses the
            // top values.
            if (Categories.Contains(BElementCategory.Girder.Type.Concrete) ||
              Categories.Contains(BElementCategory.Girder.Type.Steel) && 
              Categories.Contains(BElementCategory.Girder.SymmetryType.NonSymmetric))
            {
                yield return BottomWidthParameterCore;
                yield return BottomHeightParameterCore;
            }

            // Only the concrete profile has sloped haunches between the flanges and the web, so
            // only concrete girders expose the two slope heights.
            if (Categories.Contains(BElementCategory.Girder.Type.Concrete))
                yield return TopSlopeHeightParameterCore;

            if (Categories.Contains(BElementCategory.Girder.Type.Concrete))
                yield return BottomSlopeHeightParameterCore;
        }
        #endregion Implementation of IBParametrable

        /// <summary>
        /// Reads through HeightParameter, not the Core field, so the value comes from
        /// BParameter.Empty whenever Height is not in Parameters.
        /// </summary>
        public double Height
        {
            get { return HeightParameter.Value; }
            set { HeightParameter.Value = value; }
        }

        public double TopWidth
        {
            get { return TopWidthParameter.Value; }
            set { TopWidthParameter.Value = value; }
        }

        public double CenterWidth
        {
            get { return CenterWidthParameter.Value; }
            set { CenterWidthParameter.Value = value; }
        }

        public double TopHeight
        {
            get { return TopHeightParameter.Value; }
            set { TopHeightParameter.Value = value; }
        }

        /// <summary>
        /// For a steel symmetric girder the bottom parameters are not yielded by GetParameters, so
        /// this property reaches BParameter.Empty through the guarded getter.
        /// </summary>
        public double BottomWidth
        {
            get { return BottomWidthParameter.Value; }
            set { BottomWidthParameter.Value = value; }
        }

        public double BottomHeight
        {
            get { return BottomHeightParameter.Value; }
            set { BottomHeightParameter.Value = value; }
        }

        public double TopSlopeHeight
        {
            get { return TopSlopeHeightParameter.Value; }
            set { TopSlopeHeightParameter.Value = value; }
        }

        public double BottomSlopeHeight
        {
            get { return BottomSlopeHeightParameter.Value; }
            set { BottomSlopeHeightParameter.Value = value; }
        }

        #region Implementation of BElement
        /// <summary>
        /// Supplies the Revit adapter, which picks a default family path from the girder's
        /// categories.
        /// </summary>
        protected override IBElementRevit NewRevit()
        {
            IBElementRevit result = new BGirderRevit(this);
            return result;
        }

        /// <summary>
        /// The getter always reports true. The setter still passes the value to the base, but that
        /// value has no effect on what this getter returns.
        /// </summary>
        public override bool Drawable
        {
            get { return true; }
            set { base.Drawable = value; }
        }

        /// <summary>
        /// Plan outline of one girder
        /// </summary>
        /// <returns>Closed outline curves along the cross sections</returns>
        protected virtual IList<BCurve> GirderHorizontal()
        {
            // Builds a closed plan outline from the girder's top width, taking one left point and
            // one right point per cross section in CrossSections order.
            List<BCurve> resultingCurves = new List<BCurve>();

            List<BXyz> leftPoints = new List<BXyz>();
            List<BXyz> rightPoints = new List<BXyz>();

            foreach (var cross in CrossSections)
            {
                // Each point is a local offset of half the top width along the section's Y axis,
                // mapped into world space by the cross section. The positive-Y side is collected
                // as "left".
                leftPoints.Add(cross.Transform(new BXyz(0, TopWidth / 2, 0)));
                rightPoints.Add(cross.Transform(new BXyz(0, -TopWidth / 2, 0)));
            }

            // With fewer than two cross sections these loops add nothing. The two closing lines
            // then join the single left and right points. With none, the outline is empty.
            if (leftPoints.Count == 0)
                return resultingCurves.AsReadOnly();
            // Walks forward along the left edge, one line per pair of consecutive sections.
            // Example: three sections give two lines here.
            for (int i = 0; i < leftPoints.Count - 1; i++) 
                resultingCurves.Add(new BLine(leftPoints[i], leftPoints[i + 1]));
            // Joins the last left point to the last right point, which closes the outline across
            // the final cross section.
            resultingCurves.Add(new BLine(leftPoints[leftPoints.Count - 1], rightPoints[rightPoints.Count - 1]));
            // Walks the right edge backwards so the outline keeps one direction. With three
            // sections the total is 2 + 1 + 2 + 1 = 6 lines.
            for (int i = rightPoints.Count - 1; i > 0; i--) 
                resultingCurves.Add(new BLine(rightPoints[i], rightPoints[i - 1]));
            // Joins the first left point to the first right point, which closes the outline across
            // the first cross section.
            resultingCurves.Add(new BLine(leftPoints[0], rightPoints[0]));

            return resultingCurves.AsReadOnly();
        }

        /// <summary>
        /// Plan outlines of the element
        /// </summary>
        /// <returns>List of outline curve sets</returns>
        public override IList<IList<BCurve>> GetCurvesHorizontal()
        {
            // Wraps the single girder outline as one curve set. An empty outline is left out, so
            // the result holds either zero sets or one.
            List<IList<BCurve>> list = new List<IList<BCurve>>();
            IList<BCurve> girderCurves = GirderHorizontal();

            if (girderCurves != null && girderCurves.Count > 0) list.Add(girderCurves);
            return list.AsReadOnly();
        }

        protected override void DrawCore(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight, Brush brush, Pen pen)
        {
            // The base draws first, so the girder's plan fill and outline are painted on top of
            // whatever the base put on the canvas.
            base.DrawCore(graphics, size, topLeft, bottomRight, brush, pen);

            DrawSupportCore(graphics, size, topLeft, bottomRight, brush, pen);
        }

        protected virtual void DrawSupportCore(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight, Brush brush, Pen pen)
        {
            // Despite its name, this method paints the girder's own plan outline from
            // GirderHorizontal.
            IList<BCurve> girderCurves = GirderHorizontal();
            // Requires more than two curves. A single cross section produces exactly two lines
            // between the same points, so it is not painted.
            if (girderCurves != null && girderCurves.Count > 2)
            {
                // AsDrawable maps the model curves into a GDI+ path for the given canvas size and
                // the model-space window between the two corner points.
                GraphicsPath girderPath = girderCurves.AsDrawable(size, topLeft, bottomRight);

                // Fills before stroking, so the pen outline stays visible over the brush fill.
                graphics.FillPath(brush, girderPath);
                graphics.DrawPath(pen, girderPath);
            }
        }



        /// <summary>
        /// Traces the girder's cross-section profile at one cross section as straight lines in
        /// world coordinates. Local Y is offset by lineOffset and local Z is measured down from the
        /// girder top.
        /// </summary>
        private IList<BCurve> CreateGirderCurves(BCrossSection crossSection)
        {
            List<BCurve> curves = new List<BCurve>();

            // Negates the side offset, so the girder axis sits at local Y = lineOffset. The same
            // sign convention is used in GetAnalyticalCurves and GetAnalyticalPoints, which keeps
            // the outline and the analytical data aligned.
            double lineOffset = -GetSideOffset(crossSection);
            // Takes the section's surface height at the girder axis as the starting Z. The line
            // below adds the bridge's top offset to it, and the sum is the Z of the girder's top
            // face.
            double vHeight = crossSection.GetPointYZ(lineOffset).Z;

            vHeight += this.Bridge.GetTopOffset(this, crossSection, lineOffset);

            // Concrete is tested first, so a concrete girder always gets the sloped profile
            // whatever its symmetry category.
            if (Categories.Contains(BElementCategory.Girder.Type.Concrete))
            {
                // Points come in pairs at +half-width and -half-width: a/b are the top corners,
                // e/f the underside of the top flange, i/j the web top below the top slope, k/l
                // the web bottom above the bottom slope, g/h the top of the bottom flange, and c/d
                // the bottom corners.
                BXyz a = crossSection.Transform(0, TopWidth / 2 + lineOffset, vHeight);
                BXyz b = crossSection.Transform(0, -TopWidth / 2 + lineOffset, vHeight);

                BXyz c = crossSection.Transform(0, BottomWidth / 2 + lineOffset, -Height + vHeight);
                BXyz d = crossSection.Transform(0, -BottomWidth / 2 + lineOffset, -Height + vHeight);

                BXyz e = crossSection.Transform(0, TopWidth / 2 + lineOffset, vHeight - TopHeight);
                BXyz f = crossSection.Transform(0, -TopWidth / 2 + lineOffset, vHeight - TopHeight);

                BXyz g = crossSection.Transform(0, BottomWidth / 2 + lineOffset, vHeight - Height + BottomHeight);
                BXyz h = crossSection.Transform(0, -BottomWidth / 2 + lineOffset, vHeight - Height + BottomHeight);

                // Example with vHeight 10, Height 2, TopHeight 0.2, TopSlopeHeight 0.1,
                // BottomHeight 0.3 and BottomSlopeHeight 0.15: a/b sit at Z 10, e/f at 9.8, i/j at
                // 9.7, k/l at 8.45, g/h at 8.3 and c/d at 8.0.
                BXyz i = crossSection.Transform(0, CenterWidth / 2 + lineOffset, vHeight - TopHeight - TopSlopeHeight);
                BXyz j = crossSection.Transform(0, -CenterWidth / 2 + lineOffset, vHeight - TopHeight - TopSlopeHeight);

                BXyz k = crossSection.Transform(0, CenterWidth / 2 + lineOffset, vHeight - Height + BottomHeight + BottomSlopeHeight);
                BXyz l = crossSection.Transform(0, -CenterWidth / 2 + lineOffset, vHeight - Height + BottomHeight + BottomSlopeHeight);
                
                // These lines form one closed loop: from d up the negative-Y side to b, across the
                // top to a, down the positive-Y side to c, and across the bottom back to d.
                curves.Add(new BLine(d, h));
                curves.Add(new BLine(h, l));
                curves.Add(new BLine(l, j));
                curves.Add(new BLine(j, f));
                curves.Add(new BLine(f, b));
                curves.Add(new BLine(b, a));

                curves.Add(new BLine(a, e));
                curves.Add(new BLine(e, i));
                curves.Add(new BLine(i, k));
                curves.Add(new BLine(k, g));
                curves.Add(new BLine(g, c));
                
                curves.Add(new BLine(c, d));
            }
            else if (Categories.Contains(BElementCategory.Girder.SymmetryType.Symmetric))
            {
                // Symmetric non-concrete profile. Both flanges use TopWidth, and the bottom flange
                // takes its thickness from TopHeight, so the bottom parameters and slope heights
                // are never read here. i/j are the top corners, k/l the bottom corners, m/n and
                // o/p the inner faces of the flanges, and q/r and s/t the web ends.
                BXyz i = crossSection.Transform(0, TopWidth / 2 + lineOffset, vHeight);
                BXyz j = crossSection.Transform(0, -TopWidth / 2 + lineOffset, vHeight);

                BXyz k = crossSection.Transform(0, TopWidth / 2 + lineOffset, -Height + vHeight);
                BXyz l = crossSection.Transform(0, -TopWidth / 2 + lineOffset, -Height + vHeight);

                BXyz m = crossSection.Transform(0, TopWidth / 2 + lineOffset, vHeight - TopHeight);
                BXyz n = crossSection.Transform(0, -TopWidth / 2 + lineOffset, vHeight - TopHeight);

                BXyz o = crossSection.Transform(0, TopWidth / 2 + lineOffset, -Height + vHeight + TopHeight);
                BXyz p = crossSection.Transform(0, -TopWidth / 2 + lineOffset, -Height + vHeight + TopHeight);

                BXyz q = crossSection.Transform(0, CenterWidth / 2 + lineOffset, vHeight - TopHeight);
                BXyz r = crossSection.Transform(0, -CenterWidth / 2 + lineOffset, vHeight - TopHeight);

                BXyz s = crossSection.Transform(0, CenterWidth / 2 + lineOffset, vHeight - Height + TopHeight);
                BXyz t = crossSection.Transform(0, -CenterWidth / 2 + lineOffset, vHeight - Height + TopHeight);

                // The lines start along the bottom edge k-l, run up the negative-Y side to j, and
                // then run from i down the positive-Y side back to k.
                curves.Add(new BLine(k, l));
                curves.Add(new BLine(l, p));
                curves.Add(new BLine(p, t));
                curves.Add(new BLine(t, r));
                curves.Add(new BLine(r, n));
                curves.Add(new BLine(n, j));

                curves.Add(new BLine(i, m));
                curves.Add(new BLine(m, q));
                curves.Add(new BLine(q, s));
                curves.Add(new BLine(s, o));
                curves.Add(new BLine(o, k));

                curves.Add(new BLine(k, l));
            }
            else
            {
                // Reached by any girder that is neither concrete nor symmetric. It has the same
                // I-shape as the symmetric branch, but the bottom flange uses BottomWidth and
                // BottomHeight.
                BXyz i = crossSection.Transform(0, TopWidth / 2 + lineOffset, vHeight);
                BXyz j = crossSection.Transform(0, -TopWidth / 2 + lineOffset, vHeight);

                BXyz k = crossSection.Transform(0, BottomWidth / 2 + lineOffset, -Height + vHeight);
                BXyz l = crossSection.Transform(0, -BottomWidth / 2 + lineOffset, -Height + vHeight);

                BXyz m = crossSection.Transform(0, TopWidth / 2 + lineOffset, vHeight - TopHeight);
                BXyz n = crossSection.Transform(0, -TopWidth / 2 + lineOffset, vHeight - TopHeight);

                BXyz o = crossSection.Transform(0, BottomWidth / 2 + lineOffset, -Height + vHeight + BottomHeight);
                BXyz p = crossSection.Transform(0, -BottomWidth / 2 + lineOffset, -Height + vHeight + BottomHeight);

                BXyz q = crossSection.Transform(0, CenterWidth / 2 + lineOffset, vHeight - TopHeight);
                BXyz r = crossSection.Transform(0, -CenterWidth / 2 + lineOffset, vHeight - TopHeight);

                BXyz s = crossSection.Transform(0, CenterWidth / 2 + lineOffset, vHeight - Height + BottomHeight);
                BXyz t = crossSection.Transform(0, -CenterWidth / 2 + lineOffset, vHeight - Height + BottomHeight);

                curves.Add(new BLine(k, l));
                curves.Add(new BLine(l, p));
                curves.Add(new BLine(p, t));
                curves.Add(new BLine(t, r));
                curves.Add(new BLine(r, n));
                curves.Add(new BLine(n, j));

                curves.Add(new BLine(i, m));
                curves.Add(new BLine(m, q));
                curves.Add(new BLine(q, s));
                curves.Add(new BLine(s, o));
                curves.Add(new BLine(o, k));

                curves.Add(new BLine(k, l));
            }
            return curves;
        }

        /// <summary>
        /// Clips the X extent of a rectangle given by four corner points to the plan line between
        /// the cross section's left and right points. The two X values where that line crosses the
        /// rectangle's edges become the new left and right X of the corners. Y and Z are kept as
        /// they are.
        /// </summary>
        protected void xxxxxxxxxx(BCrossSection crossSection,
          ref BXyz leftBottomPoint, ref BXyz rightBottomPoint,
          ref BXyz leftTopPoint, ref BXyz rightTopPoint)
        {
            // Holds up to two intersections, one per loop pass. A result equal to zeroPoint counts
            // as no intersection.
            BXyz[] intersectionPoints = new BXyz[2];
            BXyz zeroPoint = new BXyz(0, 0, 0);

            // state records which edge (1 bottom, 2 left, 3 right, 4 top) produced the previous
            // hit. The second pass skips that edge so it cannot report the same edge twice.
            // Example: the bottom edge hits on pass 0, so state is 1, and pass 1 starts testing at
            // the left edge.
            int state = 0;
            for (int i = 0; i < 2; i++)
            {
                if (state != 1)
                {
                    intersectionPoints[i] = BLine.GetIntersectionXY(
                      new BLine(leftBottomPoint, rightBottomPoint),
                      new BLine(crossSection.PointLeft, crossSection.PointRight));
                    // On a hit the pass ends at once through continue, so each pass stores the
                    // first edge it finds in bottom, left, right, top order.
                    if (intersectionPoints[i] != zeroPoint)
                    {
                        state = 1;
                        continue;
                    }
                }

                if (state != 2)
                {
                    intersectionPoints[i] = BLine.GetIntersectionXY(
                      new BLine(leftBottomPoint, leftTopPoint),
                      new BLine(crossSection.PointLeft, crossSection.PointRight));
                    if (intersectionPoints[i] != zeroPoint)
                    {
                        state = 2;
                        continue;
                    }
                }

                if (state != 3)
                {
                    intersectionPoints[i] = BLine.GetIntersectionXY(
                      new BLine(rightTopPoint, rightBottomPoint),
                      new BLine(crossSection.PointLeft, crossSection.PointRight));
                    if (intersectionPoints[i] != zeroPoint)
                    {
                        state = 3;
                        continue;
                    }
                }

                if (state != 4)
                {
                    intersectionPoints[i] = BLine.GetIntersectionXY(
                      new BLine(rightTopPoint, leftTopPoint),
                      new BLine(crossSection.PointLeft, crossSection.PointRight));
                    if (intersectionPoints[i] != zeroPoint)
                    {
                        state = 4;
                        continue;
                    }
                }
            }

            // The smaller X goes to the two left corners and the larger X to the two right
            // corners, whichever edge hit first. Example: hits at X 4 and X 1 give xMin 1 and xMax
            // 4.
            double xMin = System.Math.Min(intersectionPoints[0].X, intersectionPoints[1].X);
            double xMax = System.Math.Max(intersectionPoints[0].X, intersectionPoints[1].X);

            leftBottomPoint = new BXyz(xMin, leftBottomPoint.Y, leftBottomPoint.Z);
            rightBottomPoint = new BXyz(xMax, rightBottomPoint.Y, rightBottomPoint.Z);
            leftTopPoint = new BXyz(xMin, leftTopPoint.Y, leftTopPoint.Z);
            rightTopPoint = new BXyz(xMax, rightTopPoint.Y, rightTopPoint.Z);
        }

        /// <summary>
        /// Returns one vertical analytical line per cross section, along the girder axis from its
        /// underside up to its top. Example: sectionHeight 10 and Height 2 run from local Z 8 to Z
        /// 10.
        /// </summary>
        protected override IList<BAnalyticalCurve> GetAnalyticalCurves(BCrossSection crossSection)
        {
            double lineOffset = -GetSideOffset(crossSection);
            double sectionHeight = crossSection.GetPointYZ(lineOffset).Z;

            sectionHeight += this.Bridge.GetTopOffset(this, crossSection, lineOffset);

            BXyz v1 = crossSection.Transform(0, lineOffset, sectionHeight);
            BXyz v2 = crossSection.Transform(0, lineOffset, -Height + sectionHeight);
            // Runs from the bottom point v2 to the top point v1. Reversing the arguments would
            // flip the line's direction.
            BCurve c0 = new BLine(v2, v1);
            BAnalyticalCurve a0 = new BAnalyticalCurve(this, c0, null);
            return new BAnalyticalCurve[] { a0 };
        }

        /// <summary>
        /// Turns each profile line from CreateGirderCurves into an analytical curve, so the outline
        /// follows the same category branch and point order as the profile.
        /// </summary>
        protected override IList<BAnalyticalCurve> GetOutline(BCrossSection crossSection)
        {
            List<BAnalyticalCurve> result = new List<BAnalyticalCurve>();
            foreach (BCurve curve in CreateGirderCurves(crossSection))
            {
                result.Add(new BAnalyticalCurve(this, curve, null));
            }
            return result;
        }

        /// <summary>
        /// Returns the top point and the bottom point of the girder axis at this cross section,
        /// both tagged with the side of the bridge the girder lies on.
        /// </summary>
        protected override IList<BAnalyticalPoint> GetAnalyticalPoints(BCrossSection crossSection)
        {
            List<BAnalyticalPoint> result = new List<BAnalyticalPoint>();

            double lineOffset = -GetSideOffset(crossSection);

            double sectionHeight = crossSection.GetPointYZ(lineOffset).Z;

            sectionHeight += this.Bridge.GetTopOffset(this, crossSection, lineOffset);

            BXyz v1 = crossSection.Transform(0, lineOffset, sectionHeight);
            BXyz v2 = crossSection.Transform(0, lineOffset, -Height + sectionHeight);
            
            // A positive lineOffset, meaning a negative side offset, marks the Left side. Example:
            // a side offset of -1.5 gives lineOffset 1.5, which is Left. A side offset of 0 falls
            // through to Right.
            if (lineOffset > 0)
            {
                result.Add(new BAnalyticalPoint(this, v1, BElementSide.Left, null));
                result.Add(new BAnalyticalPoint(this, v2, BElementSide.Left, null));
            }
            else
            {
                result.Add(new BAnalyticalPoint(this, v1, BElementSide.Right, null));
                result.Add(new BAnalyticalPoint(this, v2, BElementSide.Right, null));
            }
            return result;
        }
        #endregion Implementation of BElement
        #endregion Methods

        #region Implementation of IBCreatableElement
        /// <summary>
        /// Supplies the Civil 3D adapter whose Create builds the girder solid.
        /// </summary>
        protected override IBElementCivil3D NewCivil3D()
        {
            IBElementCivil3D result = new BGirderCivil3D(this);
            return result;
        }

        /// <summary>
        /// Localized display name of the element type, the same for every girder category.
        /// </summary>
        public virtual string ElementTypeName
        {
            get { return Strings.Bridge.ElementName_BGirder; }
        }

        /// <summary>
        /// Reports false for every girder.
        /// </summary>
        public override bool EnableBElementWithFirstMechanism
        {
            get { return false; }
        }
        #endregion

        #region Inner classes
        /// <summary>
        /// Civil 3D adapter that builds one Solid3d between the girder's front and back end points
        /// from its parameter values.
        /// </summary>
        protected class BGirderCivil3D : BElementCivil3D<BGirder>
        {
            public BGirderCivil3D(BGirder element)
              : base(element)
            {

            }

            /// <summary>
            /// A concrete girder takes the slope branch whatever its symmetry category, and other
            /// girders take a non-slope branch chosen by their symmetry category. Values come from GetCreateInterfaceValue by
            /// parameter name, and the names must match the names given in the Core properties.
            /// </summary>
            public override bool Create()
            {
                // The factory both creates the solid and owns the CivilBridgeEntity collection
                // that the finished solid is added to.
                BFactoryCivil3D factory = this.Extension.ExtensionCivil.Factory;

                Autodesk.AutoCAD.DatabaseServices.Solid3d girder = null;

                // Steel symmetric branch. Only non-concrete girders reach the first two branches,
                // so a concrete girder always falls through to the last branch.
                if (!Element.Categories.Contains(BElementCategory.Girder.Type.Concrete) &&
                  Element.Categories.Contains(BElementCategory.Girder.SymmetryType.Symmetric))
                {
                    double topWidth = Element.GetCreateInterfaceValue("TopWidth");
                    double topHeight = Element.GetCreateInterfaceValue("TopHeight");
                    // The top width and top height are passed again as the bottom width and bottom
                    // height, and the slope heights are zero. This matches the symmetric profile
                    // in CreateGirderCurves.
                    girder = factory.CreateGirder(
                      topWidth, topWidth,
                      Element.GetCreateInterfaceValue("CenterWidth"),
                      Element.GetCreateInterfaceValue("Height"),
                      topHeight, 0.0,
                      topHeight, 0.0,
                      0.0, 0.0,
                      ExtensionCivil.AsPoint3d(Element.FrontEndPoint),
                      ExtensionCivil.AsPoint3d(Element.BackEndPoint));
                }
                else if (!Element.Categories.Contains(BElementCategory.Girder.Type.Concrete) &&
                  Element.Categories.Contains(BElementCategory.Girder.SymmetryType.NonSymmetric))
                {
                    // The non-symmetric non-concrete solid uses its own bottom values and zero
                    // slope heights.
                    girder = factory.CreateGirder(
                      Element.GetCreateInterfaceValue("TopWidth"),
                      Element.GetCreateInterfaceValue("BottomWidth"),
                      Element.GetCreateInterfaceValue("CenterWidth"),
                      Element.GetCreateInterfaceValue("Height"),
                      Element.GetCreateInterfaceValue("TopHeight"), 0.0,
                      Element.GetCreateInterfaceValue("BottomHeight"), 0.0,
                      0.0, 0.0,
                      ExtensionCivil.AsPoint3d(Element.FrontEndPoint),
                      ExtensionCivil.AsPoint3d(Element.BackEndPoint));
                }
                else if (Element.Categories.Contains(BElementCategory.Girder.Type.Concrete))
                {
                    // The concrete solid takes all eight dimensions, including both slope heights.
                    girder = factory.CreateGirder(
                      Element.GetCreateInterfaceValue("TopWidth"),
                      Element.GetCreateInterfaceValue("BottomWidth"),
                      Element.GetCreateInterfaceValue("CenterWidth"),
                      Element.GetCreateInterfaceValue("Height"),
                      Element.GetCreateInterfaceValue("TopHeight"),
                      Element.GetCreateInterfaceValue("TopSlopeHeight"),
                      Element.GetCreateInterfaceValue("BottomHeight"),
                      Element.GetCreateInterfaceValue("BottomSlopeHeight"),
                      0.0, 0.0,
                      ExtensionCivil.AsPoint3d(Element.FrontEndPoint),
                      ExtensionCivil.AsPoint3d(Element.BackEndPoint));
                }

                // If no branch matched, for example a non-concrete girder with neither symmetry
                // category, girder stays null and nothing is added.
                if (girder != null)
                {
                    girder.Color = BDefaultValue.Extension.Civil3D.Colors.Girder.AsCivil();
                    factory.CivilBridgeEntity.Add(girder);
                }
                // Returns true whether or not a solid was created.
                return true;
            }

            /// <summary>
            /// Adds nothing to the base update.
            /// </summary>
            public override bool Update()
            {
                return base.Update();
            }
        }

        /// <summary>
        /// Revit adapter that chooses a default family path from the girder's categories.
        /// </summary>
        protected class BGirderRevit : BElementRevit<BGirder>
        {
            /// <summary>
            /// Per-instance copies of three default family paths taken from BDefaultPathsRevit.
            /// UpdateDefaultFamilyPaths chooses one of them.
            /// </summary>
            private BDefaultPathRevit _defaultRevitPathSteelSymmetric
              = BDefaultPathsRevit.Girder.SteelSymmetric;
            private BDefaultPathRevit _defaultRevitPathSteelNonSymmetric
              = BDefaultPathsRevit.Girder.SteelNonSymmetric;
            private BDefaultPathRevit _defaultRevitPathConcreteNonSymmetric
              = BDefaultPathsRevit.Girder.ConcreteNonSymmetric;

            public BGirderRevit(BGirder girder)
              : base(girder)
            {

            }

            /// <summary>
            /// Concrete takes the concrete non-symmetric path whatever its symmetry. Steel takes
            /// the symmetric path only when the Symmetric category is present and the non-symmetric
            /// path otherwise. A girder that is neither concrete nor steel leaves DefaultBothCore
            /// unchanged.
            /// </summary>
            protected override void UpdateDefaultFamilyPaths()
            {
                if (Element.Categories.Contains(BElementCategory.Girder.Type.Concrete))
                {
                    this.DefaultBothCore = _defaultRevitPathConcreteNonSymmetric;
                }
                else if (Element.Categories.Contains(BElementCategory.Girder.Type.Steel))
                {
                    if (Element.Categories.Contains(BElementCategory.Girder.SymmetryType.Symmetric))
                    {
                        this.DefaultBothCore = _defaultRevitPathSteelSymmetric;
                    }
                    else
                    {
                        this.DefaultBothCore = _defaultRevitPathSteelNonSymmetric;
                    }
                }
            }
        }
        #endregion Inner classes
    }
}
