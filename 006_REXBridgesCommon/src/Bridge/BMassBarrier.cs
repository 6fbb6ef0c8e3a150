/*
 * Models a mass barrier that runs along one edge of a bridge. Its dimensions are lazily created
 * parameters, each read through a guard that returns an empty placeholder when the element's
 * parameter set lacks it. Width and the element's cross sections produce a closed plan outline,
 * which feeds both GetCurvesHorizontal and the 2D drawing. The nested Civil 3D creator builds one
 * profile per cross section from the same dimensions, lofts the profiles into a coloured solid and
 * disposes them. Setting the end offset copies the value into both the back and front end offsets
 * through a change handler.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Linq;
using System.Runtime.Serialization;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Bridge.Civil;
using REX.Bridges.Common.Bridge.Revit;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Extension.Civil3D;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Resources.Strings;
using BElementCategory = REX.Bridges.Common.Bridge.ElementCategory.BElementCategory;
using REX.Bridges.Common.Utilities;

namespace REX.Bridges.Common.Bridge
{
    [Serializable]
    public class BMassBarrier : BMassElement, IBCreatableElement
    {
        #region Fields
        /// <summary>
        /// Created on first read of EndOffsetParameterCore, which also subscribes
        /// EndOffsetParameterChanged once, so later value changes keep both end offsets in step.
        /// </summary>
        private BParameter<IBLength> endOffsetParameter;
        private BParameter<IBLength> heightParameter;
        private BParameter<IBLength> widthParameter;
        /// <summary>
        /// Listed by GetParameters only while the element has the Sloped category, and created
        /// hidden with no default or validation.
        /// </summary>
        private BParameter<IBAngle> bottomAngleParameter;
        private BParameter<IBLength> horizontalOffsetParameter;
        private BParameter<IBLength> verticalOffsetParameter;
        /// <summary>
        /// Left and Right are kept only in this field; other side values also reach the base setter
        /// first.
        /// </summary>
        private BElementSide side = BElementSide.Left;
        #endregion

        #region Constructors
        public BMassBarrier(BBridge bridge) : base(bridge) { }
        /// <summary>
        /// Deserialization entry point; nothing here reads the barrier's own fields from info, so
        /// unset parameter fields are built again by their lazy getters on first access.
        /// </summary>
        protected BMassBarrier(SerializationInfo info, StreamingContext context) : base(info, context) { }
        #endregion

        #region BMassElement Members
        protected override IBElementCivil3D NewCivil3D()
        {
            IBElementCivil3D element = new BMassBarrierCivil3D(this);
            return element;
        }

        /// <summary>
        /// Presets the element as an Unsloped barrier and offers Sloped as a visible alternative
        /// type. The 1.25 end offset goes through the guarded EndOffsetParameter, so it reaches the
        /// real parameter and its change handler only when Parameters already holds it.
        /// </summary>
        protected override void OnCreating()
        {
            base.OnCreating();
            Preset(BElementCategory.BElement.Type.Barrier, BElementCategory.Barrier.Type.Unsloped);
            PresetVisibleTypes(BElementCategory.Barrier.Type.Sloped.ElementCategoryType);
            EndOffsetParameter.Value = 1.25;
        }


        /// <summary>
        /// Yields the base parameters first, then height, width, horizontal offset, vertical offset
        /// and end offset. The bottom angle comes last and only for Sloped barriers, so switching
        /// category changes how many parameters are listed.
        /// </summary>
        public override IEnumerable<IBParameter> GetParameters()
        {
            foreach (IBParameter parameter in base.GetParameters())
                yield return parameter;
            yield return this.HeightParameterCore;
            yield return this.WidthParameterCore;
            yield return this.HorizontalOffsetParameterCore;
            yield return this.VerticalOffsetParameterCore;
            yield return this.EndOffsetParameterCore;
            if (this.Categories.Contains(BElementCategory.Barrier.Type.Sloped))
                yield return this.BottomAngleParameterCore;

            yield break;
        }
        #endregion

        #region BSpannedElement Members
        protected override BElementSide GetSideCore()
        {
            return this.side;
        }
        /// <summary>
        /// Example: setting Right skips base.SetSideCore and only updates this.side. Setting any
        /// other value runs the base setter, and if that throws, this.side keeps its old value.
        /// </summary>
        protected override void SetSideCore(BElementSide value)
        {
            switch (value)
            {
                case BElementSide.Left:
                case BElementSide.Right:
                    break;
                default:
                    base.SetSideCore(value);
                    break;
            }
            this.side = value;
        }

        /// <summary>
        /// Always false, whatever the bridge state.
        /// </summary>
        public override bool EnableBElementWithFirstMechanism
        {
            get { return false; }
        }
        #endregion

        #region BElement Properties
        /// <summary>
        /// Position of this barrier in the bridge's Barriers list, found by IndexOf each time it is
        /// read rather than stored.
        /// </summary>
        public override int Index
        {
            get
            {
                int index = (this.Bridge as IBridgeWithBarriers).Barriers.IndexOf(this);
                return index;
            }
        }
        #endregion

        #region BElement Members
        protected override IBElementRevit NewRevit()
        {
            IBElementRevit element = new BMassBarrierRevit(this);
            return element;
        }
        #endregion

        #region properties
        #region Parameters
        #region EndOffset
        /// <summary>
        /// Lazily builds the end offset parameter with a positive-value check. Because the handler
        /// is attached inside the null check, it is subscribed only once per parameter instance.
        /// </summary>
        protected BParameter<IBLength> EndOffsetParameterCore
        {
            get
            {
                if (this.endOffsetParameter == null)
                {
                    this.endOffsetParameter = new BParameter<IBLength>(this, "BarrierEndOffset", BParameterSymbol.EndOffset, "Dimensions");
                    this.endOffsetParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(this.endOffsetParameter));
                    this.endOffsetParameter.ValueChanged += EndOffsetParameterChanged;
                }
                return this.endOffsetParameter;
            }
        }
        /// <summary>
        /// Both ends always receive the same value. Separate back and front offsets have to be set
        /// directly rather than through this parameter.
        /// </summary>
        private void EndOffsetParameterChanged(object sender, EventArgs e)
        {
            this.BackEndOffset = this.EndOffsetParameter.Value;
            this.FrontEndOffset = this.EndOffsetParameter.Value;
        }
        /// <summary>
        /// Returns BParameter.Empty when Parameters doesn't contain the core parameter, so callers
        /// reading Value get the placeholder's value instead of the barrier's own setting.
        /// </summary>
        protected BParameter<IBLength> EndOffsetParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.EndOffsetParameterCore))
                    return BParameter<IBLength>.Empty;
                return this.EndOffsetParameterCore;
            }
        }
        #endregion
        #region Height
        /// <summary>
        /// Height defaults to 0.7 and must be positive and within the maximum length; it is flagged
        /// for both cross sections and Revit XML.
        /// </summary>
        protected BParameter<IBLength> HeightParameterCore
        {
            get
            {
                if (this.heightParameter == null)
                {
                    this.heightParameter = new BParameter<IBLength>(this, "Height",
                        BParameterSymbol.Height, "Dimensions");
                    this.heightParameter.CrossSection = true;
                    this.heightParameter.RevitXml = true;
                    this.heightParameter.Value = 0.7;
                    this.heightParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(this.heightParameter));
                    this.heightParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.heightParameter));
                }
                return this.heightParameter;
            }
        }
        protected BParameter<IBLength> HeightParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.HeightParameterCore))
                    return BParameter<IBLength>.Empty;
                return this.HeightParameterCore;
            }
        }
        #endregion
        #region Width
        /// <summary>
        /// Width defaults to 0.2 with the same checks as height, but unlike height it isn't flagged
        /// as a cross-section parameter.
        /// </summary>
        protected BParameter<IBLength> WidthParameterCore
        {
            get
            {
                if (this.widthParameter == null)
                {
                    this.widthParameter = new BParameter<IBLength>(this, "Width",
                        BParameterSymbol.Width, "Dimensions");
                    this.widthParameter.RevitXml = true;
                    this.widthParameter.Value = 0.2;
                    this.widthParameter.AddValidationFunction(BParameter<IBLength>.Validations.Positive(this.widthParameter));
                    this.widthParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.widthParameter));
                }
                return this.widthParameter;
            }
        }
        protected BParameter<IBLength> WidthParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.WidthParameterCore))
                    return BParameter<IBLength>.Empty;
                return this.WidthParameterCore;
            }
        }
        #endregion
        #region BottomAngle
        protected BParameter<IBAngle> BottomAngleParameterCore
        {
            get
            {
                if (this.bottomAngleParameter == null)
                {
                    this.bottomAngleParameter = new BParameter<IBAngle>(this, "BottomAngle", "a", "Dimensions");
                    this.bottomAngleParameter.CrossSection = true;
                    this.bottomAngleParameter.RevitXml = true;
                    this.bottomAngleParameter.Visible = false;
                }
                return this.bottomAngleParameter;
            }
        }
        #endregion
        #region HorizontalOffset
        /// <summary>
        /// Only the maximum-length check applies and no default is set here, so the offset may be
        /// zero or negative.
        /// </summary>
        protected BParameter<IBLength> HorizontalOffsetParameterCore
        {
            get
            {
                if (this.horizontalOffsetParameter == null)
                {
                    this.horizontalOffsetParameter = new BParameter<IBLength>(this, "HorizontalOffset",
                        BParameterSymbol.HorizontalOffset, "Dimensions");
                    this.horizontalOffsetParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.horizontalOffsetParameter));
                }
                return this.horizontalOffsetParameter;
            }
        }
        protected BParameter<IBLength> HorizontalOffsetParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.HorizontalOffsetParameterCore))
                    return BParameter<IBLength>.Empty;
                return this.HorizontalOffsetParameterCore;
            }
        }
        #endregion
        #region VerticalOffset
        /// <summary>
        /// Defaults to 0.07 and, like the horizontal offset, has only a maximum-length check, so
        /// negative values pass validation.
        /// </summary>
        protected BParameter<IBLength> VerticalOffsetParameterCore
        {
            get
            {
                if (this.verticalOffsetParameter == null)
                {
                    this.verticalOffsetParameter = new BParameter<IBLength>(this, "VerticalOffset",
                        BParameterSymbol.VerticalOffset, "Dimensions");
                    this.verticalOffsetParameter.Value = 0.07;
                    this.verticalOffsetParameter.AddValidationFunction(BParameter<IBLength>.Validations.MaxLengthValue(this.verticalOffsetParameter));
                }
                return this.verticalOffsetParameter;
            }
        }
        protected BParameter<IBLength> VerticalOffsetParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.VerticalOffsetParameterCore))
                    return BParameter<IBLength>.Empty;
                return this.VerticalOffsetParameterCore;
            }
        }
        #endregion
        #endregion
        #region Barrier
        /// <summary>
        /// Reads through the guarded accessor, so it yields the Empty placeholder's value whenever
        /// Height isn't in the element's parameter set; Width and both offsets behave the same way.
        /// </summary>
        public virtual double Height
        {
            get
            {
                return this.HeightParameter.Value;
            }
        }
        public virtual double Width
        {
            get
            {
                return this.WidthParameter.Value;
            }
        }
        public virtual double HorizontalOffset
        {
            get
            {
                return this.HorizontalOffsetParameter.Value;
            }
        }
        public virtual double VerticalOffset
        {
            get
            {
                return this.VerticalOffsetParameter.Value;
            }
        }
        #endregion
        #region BBarrier Members
        /// <summary>
        /// Joins the localized barrier label with the bridge's text for the current Side, separated
        /// by a space.
        /// </summary>
        public override string Name
        {
            get
            {
                string name = Resources.Strings.Bridge.ElementName_Barrier + " " + 
                    this.Bridge.GetText(this.Side);
                return name;
            }
        }
        /// <summary>
        /// The getter always reports true; a value given to the setter is passed to the base but
        /// never changes what this getter returns.
        /// </summary>
        public override bool Drawable 
        {
            get
            {
                return true;
            }
            set
            {
                base.Drawable = value;
            }
        }
        #endregion
        #endregion

        #region methods
        /// <summary>
        /// Offsets each cross section by plus and minus half the width in its local y axis and
        /// links the points into one loop. The loop runs down the plus side, across the last
        /// section, back up the minus side and across the first section. Example: width 0.2 gives
        /// points at y = 0.1 and y = -0.1; three cross sections give 2 + 1 + 2 + 1 = 6 lines, and n
        /// sections give 2n.
        /// </summary>
        protected virtual IList<BCurve> GetBarrierCurvesHorizontal()
        {
            List<BCurve> curves = new List<BCurve>();

            List<BXyz> centerLine = new List<BXyz>();
            List<BXyz> centerLine2 = new List<BXyz>();
            foreach (BCrossSection crossSection in this.CrossSections)
            {
                centerLine.Add(crossSection.Transform(new BXyz(0d, this.Width / 2, 0d)));
                centerLine2.Add(crossSection.Transform(new BXyz(0d, -this.Width / 2, 0d)));
            }
            // An outline needs at least one cross section. With none, the empty list is returned.
            // With exactly one, the loop adds nothing and both end edges join
            // the same two points.
            if (centerLine.Count == 0)
                return curves.AsReadOnly();
            // Joins consecutive plus-side points in cross-section order.
            for (int i = 0; i < centerLine.Count - 1; i++)
                curves.Add(new BLine(centerLine[i], centerLine[i + 1]));

            // Crosses the last cross section from its plus point to its minus point.
            curves.Add(new BLine(centerLine[centerLine.Count - 1], centerLine2[centerLine2.Count - 1]));

            // Walks the minus side backwards, so the loop continues from where the previous edge
            // ended.
            for (int i = centerLine2.Count - 1; i > 0; i--)
                curves.Add(new BLine(centerLine2[i], centerLine2[i - 1]));

            // Closes the outline across the first cross section.
            curves.Add(new BLine(centerLine[0], centerLine2[0]));
            return curves.AsReadOnly();
        }

        /// <summary>
        /// Wraps the barrier outline as the single entry of the result and returns an empty list
        /// when there are no cross sections.
        /// </summary>
        public override IList<IList<BCurve>> GetCurvesHorizontal()
        {
            List<IList<BCurve>> drainages = new List<IList<BCurve>>();
            IList<BCurve> barierCurves = GetBarrierCurvesHorizontal();
            if (barierCurves != null && barierCurves.Count > 0)
                drainages.Add(barierCurves);
            return drainages.AsReadOnly();
        }

        /// <summary>
        /// The base content is drawn first, so the barrier fill and outline are painted over it.
        /// </summary>
        protected override void DrawCore(Graphics graphics, System.Drawing.Size size, BXyz topLeft, BXyz bottomRight, Brush brush, Pen pen)
        {
            base.DrawCore(graphics, size, topLeft, bottomRight, brush, pen);
            this.DrawBarrierCore(graphics, size, topLeft, bottomRight, brush, pen);
        }

        /// <summary>
        /// Needs more than two curves, which means at least two cross sections. A single cross
        /// section gives only two coinciding edges and is skipped. The outline is filled with the
        /// brush and then stroked with the pen.
        /// </summary>
        protected virtual void DrawBarrierCore(Graphics graphics, System.Drawing.Size size, BXyz topLeft, BXyz bottomRight, Brush brush, Pen pen)
        {
            IList<BCurve> curves = GetBarrierCurvesHorizontal();
            if (curves != null && curves.Count > 2)
            {
                GraphicsPath path = curves.AsDrawable(size, topLeft, bottomRight);
                graphics.FillPath(brush, path);
                graphics.DrawPath(pen, path);
            }
        }
        #endregion

        #region internal editor class
        protected class BMassBarrierCivil3D : BElementCivil3D<BMassBarrier>
        {
            #region constructor
            public BMassBarrierCivil3D(BMassBarrier element) : base(element) { }
            #endregion

            #region methods
            /// <summary>
            /// Reads dimensions in interface units and builds one barrier profile per cross
            /// section. Right is tested before Left, so a side containing both is treated as right.
            /// Sloped barriers get a rise of width times the section's slope, for example 0.2 ×
            /// 0.02 = 0.004. Unsloped barriers get the section angle instead, negated for the right
            /// side and again when the factory mirrors sides. Returns true even when no solid
            /// results.
            /// </summary>
            public override bool Create()
            {
                BFactoryCivil3D factory = this.Extension.ExtensionCivil.Factory;
                double width = this.Element.GetCreateInterfaceValue("Width");
                double height = this.Element.GetCreateInterfaceValue("Height");
                double verticalOffset = this.Element.GetCreateInterfaceValue("VerticalOffset");
                double horizontalOffset = this.Element.GetCreateInterfaceValue("HorizontalOffset");

                List<Entity> entities = new List<Entity>();
                double horizontal = 0d;
                double slope = 0d;
                double angle = 0d;
                Entity one;
                Vector3d alignmentNormal;
                Point3d rotations;
                bool direction = true;
                foreach (BCrossSection crossSection in this.Element.CrossSections)
                {
                    alignmentNormal = this.ExtensionCivil.AsVector3d(crossSection.AlignmentPoint);
                    BXyz xyzRotations = crossSection.Rotations; rotations = new Point3d(xyzRotations.X, crossSection.Rotations.Y, crossSection.Rotations.Z);
                    // Reset each pass so a section matching neither side gets zero offset, slope
                    // and angle. Direction isn't reset and keeps the previous section's value,
                    // starting from true.
                    horizontal = 0d;
                    slope = 0d;
                    angle = 0d;
                    if (BEx.Contains(this.Element.Side, BElementSides.Right))
                    {
                        direction = true;
                        // The section's right-hand distance is converted to interface length
                        // before the horizontal offset, already in interface units, is added.
                        horizontal = this.Extension.UnitsBridge.AsInterfaceLength(crossSection.DistanceRight) +
                            Element.GetCreateInterfaceValue("HorizontalOffset");
                        if (this.Element.Categories.Contains(BElementCategory.Barrier.Type.Sloped))
                        {
                            slope = this.Element.GetCreateInterfaceValue("Width") * crossSection.SlopeRight;
                        }
                        else if (this.Element.Categories.Contains(BElementCategory.Barrier.Type.Unsloped))
                        {
                            angle = -crossSection.AngleRight;
                        }
                    }
                    else if (BEx.Contains(this.Element.Side, BElementSides.Left))
                    {
                        direction = false;
                        horizontal = this.Extension.UnitsBridge.AsInterfaceLength(crossSection.DistanceLeft) +
                            Element.GetCreateInterfaceValue("HorizontalOffset");
                        if (this.Element.Categories.Contains(BElementCategory.Barrier.Type.Sloped))
                        {
                            slope = this.Element.GetCreateInterfaceValue("Width") * crossSection.SlopeLeft;
                        }
                        else if (this.Element.Categories.Contains(BElementCategory.Barrier.Type.Unsloped))
                        {
                            angle = crossSection.AngleLeft;
                        }
                    }
                    if (factory.MirrorSide)
                        angle = -angle;

                    one = factory.CreateCrossSectionForBarrier(width, height, horizontal, verticalOffset,
                        slope, angle, alignmentNormal, rotations, direction);
                    // Profiles the factory can't build are left out, so the solid is lofted from
                    // the remaining ones.
                    if (one != null)
                    {
                        entities.Add(one);
                    }
                }

                // The profiles serve only as input to the solid. They are disposed and the list is
                // cleared once SolidFromCrossSection has used them.
                Solid3d one2 = factory.SolidFromCrossSection(entities);
                foreach (Entity entity in entities)
                {
                    entity.Dispose();
                }
                entities.Clear();
                // Only a non-null solid is coloured with the default barrier colour and added to
                // the bridge entity collection.
                if (one2 != null)
                {
                    one2.Color = BDefaultValue.Extension.Civil3D.Colors.Barrier.AsCivil();
                    factory.CivilBridgeEntity.Add(one2);
                }
                return true;
            }

            /// <summary>
            /// Adds no barrier-specific behaviour; updating is left entirely to the base class.
            /// </summary>
            public override bool Update()
            {  
                return base.Update();
            }
            #endregion
        }
        #endregion
    }
}
