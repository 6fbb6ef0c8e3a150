/*
 * Models a bridge haunch as a mass element between two supports, joined to the first deck, and
 * turns its parameters into geometry for preview drawing, analysis and a Civil 3D solid. Each
 * parameter is created lazily on first access, and most are read through private wrappers that
 * fall back to an empty parameter when the element's Parameters collection does not hold them.
 * Which values are live therefore depends on the haunch categories and on that collection.
 * Geometry is computed per cross section: GetHeight measures from the deck surface plus the top
 * offset down to the nearest girder line, and the outline, analytical line and points hang that
 * height below the surface. The nested Civil 3D extension builds one profile entity per section,
 * asks the factory for a solid made from them, disposes the profiles and adds the colored solid to
 * the bridge entity set.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Runtime.Serialization;
using System.Resources;

using Autodesk.Civil;
using Autodesk.Civil.DatabaseServices;
using AutodesK_Civil3D_DB = global::Autodesk.Civil.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Colors;
using Autodesk_AutoCAD_Db = global::Autodesk.AutoCAD.DatabaseServices;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using AcIntegerCollection = global::Autodesk.AutoCAD.DatabaseServices.IntegerCollection;
using AcCadApplication = global::Autodesk.AutoCAD.ApplicationServices.Application;

using REX.Bridges.Common.Extension.Civil3D;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Utilities;
using REX.Bridges.Common.Bridge.Analytical;
using REX.Bridges.Common.Bridge.Civil;
using REX.Bridges.Common.Bridge.Revit;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Resources.Strings;
using BElementCategory = REX.Bridges.Common.Bridge.ElementCategory.BElementCategory;

using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;

using Autodesk.Revit.DB.Analysis;
using Autodesk.Revit.Exceptions;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// Haunch element whose creatable parameters vary with its category (straight, angle only, or
    /// angle and straight), as listed by GetParameters.
    /// </summary>
    [Serializable]
    public class BHaunch : BMassElement, IBCreatableElement
    {
        #region fields

        /// <summary>
        /// Backing fields for lazily created parameters; each stays null until its property is
        /// first read, and from then on that same instance is reused.
        /// </summary>
        private BParameter<IBLength> _FrontHeightParameter;
        private BParameter<IBLength> _BackHeightParameter;
        private BParameter<IBLength> _HaunchMinHeightParameter;
        private BParameter<IBLength> _HaunchWidthParameter;
        private BParameter<IBAngle> _HaunchAngleParameter;
        /// <summary>
        /// Backs the height-with-angle value, although it is registered under the name and symbol
        /// "TopHeight".
        /// </summary>
        private BParameter<IBLength> _HaunchHeightWithAngleParameter;
        private BParameter<IBAngle> _HaunchBottomAngleParameter;

        #endregion

        #region creator

        /// <summary>
        /// Creates an instance of haunch into the bridge data.
        /// </summary>
        /// <param name="bridge">A bridge to which the element is contained.</param>
        /// <param name="frontSupport">A front support.</param>
        /// <param name="backSupport">A back support.</param>
        public BHaunch(BBridge bridge, BSupport frontSupport, BSupport backSupport)
            : base(bridge, frontSupport, backSupport)
        {
            // Requires the bridge to hold at least one deck, because the first deck in that
            // collection becomes the element this haunch is joined to.
            this.JoinElement = this.Bridge.WithDecks.Decks[0];
        }

        #endregion

        #region serialization

        #region serialization

        /// <summary>
        /// Initializes a new instance of the BHaunch class with serialized data.
        /// </summary>
        /// <param name="info">The object that holds the serialized object data.</param>
        /// <param name="context">The contextual information about the source or destination.</param>
        protected BHaunch(SerializationInfo info, StreamingContext context)
            : base(info, context) { }

        #endregion

        #endregion

        #region overrides

        /// <summary>
        /// Supplies the Civil 3D extension; BHaunchCivil3D below does the solid construction for
        /// this element.
        /// </summary>
        protected override IBElementCivil3D NewCivil3D()
        {
            IBElementCivil3D result = new BHaunchCivil3D(this);

            return result;
        }

        #endregion

        #region implementation

        #region virtual members

        /// <summary>
        /// New haunches start in the straight category as a haunch and straight spanned element,
        /// and only the straight haunch type is made visible.
        /// </summary>
        protected override void OnCreating()
        {
            this.Preset(BElementCategory.Haunch.Type.Straight,
                        BElementCategory.BElement.Type.Haunch,
                        BElementCategory.SpannedElement.Type.Straight);
            this.PresetVisibleTypes(BElementCategory.Haunch.Type.Straight.ElementCategoryType);
        }

        #region parameters

        /// <summary>
        /// Front and back heights skip the Parameters membership check that the other values use,
        /// so these properties always read and write the real parameter.
        /// </summary>
        protected virtual BParameter<IBLength> FrontHeightParameter
        {
            get
            {
                if (_FrontHeightParameter == null)
                {
                    _FrontHeightParameter = new BParameter<IBLength>(this,
                        "FrontHeight", BParameterSymbol.FrontHeight, "Haunch");
                    // Like every parameter here, it is not refreshed from context, so it keeps
                    // whatever value was set on it.
                    _FrontHeightParameter.RefreshFromContext = false;
                }
                return _FrontHeightParameter;
            }
        }

        protected virtual BParameter<IBLength> BackHeightParameter
        {
            get
            {
                if (_BackHeightParameter == null)
                {
                    _BackHeightParameter = new BParameter<IBLength>(this,
                        "BackHeight", BParameterSymbol.BackHeight, "Haunch");
                    _BackHeightParameter.RefreshFromContext = false;
                }
                return _BackHeightParameter;
            }
        }

        /// <summary>
        /// The Core properties create the parameter and its default. The private wrappers below
        /// decide whether the public property actually reaches it.
        /// </summary>
        protected virtual BParameter<IBLength> HaunchMinHeightParameterCore
        {
            get
            {
                if (_HaunchMinHeightParameter == null)
                {
                    _HaunchMinHeightParameter = new BParameter<IBLength>(this,
                        "HaunchMinHeight", BParameterSymbol.HaunchMinHeight, "Haunch");
                    _HaunchMinHeightParameter.RefreshFromContext = false;
                    // Limits the value with the shared maximum-length validation built for this
                    // parameter.
                    _HaunchMinHeightParameter.AddValidationFunction(
                        BParameter<IBLength>.Validations.MaxLengthValue(_HaunchMinHeightParameter));
                    _HaunchMinHeightParameter.Value = BDefaultValue.Bridge.BHaunch.DefaultHaunchMinHeight;
                }
                return _HaunchMinHeightParameter;
            }
        }

        private BParameter<IBLength> HaunchMinHeightParameter
        {
            get
            {
                // When this parameter is not in the element's Parameters collection, the shared
                // Empty parameter is returned, so MinHeight reads and writes that instead of the
                // real value.
                if (!this.Parameters.Contains(this.HaunchMinHeightParameterCore))
                    return BParameter<IBLength>.Empty;

                return HaunchMinHeightParameterCore;
            }
        }

        /// <summary>
        /// Same lazy pattern as the minimum height, but the default is assigned before the
        /// max-length validation is attached.
        /// </summary>
        protected virtual BParameter<IBLength> HaunchWidthParameterCore
        {
            get
            {
                if (_HaunchWidthParameter == null)
                {
                    _HaunchWidthParameter = new BParameter<IBLength>(this,
                        "HaunchWidth", BParameterSymbol.HaunchWidth, "Haunch");
                    _HaunchWidthParameter.RefreshFromContext = false;
                    _HaunchWidthParameter.Value = BDefaultValue.Bridge.BHaunch.DefaultHaunchWidth;
                    _HaunchWidthParameter.AddValidationFunction(
                        BParameter<IBLength>.Validations.MaxLengthValue(_HaunchWidthParameter));
                }
                return _HaunchWidthParameter;
            }
        }

        private BParameter<IBLength> HaunchWidthParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.HaunchWidthParameterCore))
                    return BParameter<IBLength>.Empty;

                return HaunchWidthParameterCore;
            }
        }

        /// <summary>
        /// The angle parameter gets a default and no validation function.
        /// </summary>
        protected virtual BParameter<IBAngle> HaunchAngleParameterCore
        {
            get
            {
                if (_HaunchAngleParameter == null)
                {
                    _HaunchAngleParameter = new BParameter<IBAngle>(this,
                        "HaunchAngle", BParameterSymbol.HaunchAngle, "Haunch");
                    _HaunchAngleParameter.RefreshFromContext = false;
                    _HaunchAngleParameter.Value = BDefaultValue.Bridge.BHaunch.DefaultHaunchAngle;
                }
                return _HaunchAngleParameter;
            }
        }

        private BParameter<IBAngle> HaunchAngleParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.HaunchAngleParameterCore))
                    return BParameter<IBAngle>.Empty;

                return HaunchAngleParameterCore;
            }
        }

        /// <summary>
        /// Serves the AngleAndStraight category; GetParameters yields it only for that category.
        /// </summary>
        protected virtual BParameter<IBLength> HaunchHeightWithAngleParameterCore
        {
            get
            {
                if (_HaunchHeightWithAngleParameter == null)
                {
                    _HaunchHeightWithAngleParameter = new BParameter<IBLength>(this,
                        "TopHeight", BParameterSymbol.TopHeight, "Haunch");
                    _HaunchHeightWithAngleParameter.RefreshFromContext = false;
                    _HaunchHeightWithAngleParameter.Value = BDefaultValue.Bridge.BHaunch.DefaultHaunchHeightWithAngle;
                    _HaunchHeightWithAngleParameter.AddValidationFunction(
                        BParameter<IBLength>.Validations.MaxLengthValue(_HaunchHeightWithAngleParameter));
                }
                return _HaunchHeightWithAngleParameter;
            }
        }

        private BParameter<IBLength> HaunchHeightWithAngleParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.HaunchHeightWithAngleParameterCore))
                    return BParameter<IBLength>.Empty;

                return HaunchHeightWithAngleParameterCore;
            }
        }

        /// <summary>
        /// Serves the AngleOnly category; it carries the bottom-angle symbol and a max-length
        /// validation built for an angle parameter.
        /// </summary>
        protected virtual BParameter<IBAngle> HaunchBottomAngleParameterCore
        {
            get
            {
                if (_HaunchBottomAngleParameter == null)
                {
                    _HaunchBottomAngleParameter = new BParameter<IBAngle>(this,
                        "HaunchBottomAngle", BParameterSymbol.BottomAngle, "Haunch");
                    _HaunchBottomAngleParameter.RefreshFromContext = false;
                    _HaunchBottomAngleParameter.Value = BDefaultValue.Bridge.BHaunch.DefaultHaunchBottomAngle;
                    _HaunchBottomAngleParameter.AddValidationFunction(
                        BParameter<IBAngle>.Validations.MaxLengthValue(_HaunchBottomAngleParameter));
                }
                return _HaunchBottomAngleParameter;
            }
        }

        private BParameter<IBAngle> HaunchBottomAngleParameter
        {
            get
            {
                if (!this.Parameters.Contains(this.HaunchBottomAngleParameterCore))
                    return BParameter<IBAngle>.Empty;

                return HaunchBottomAngleParameterCore;
            }
        }

        #endregion

        #region geometry

        /// <summary>
        /// Возвращает высоту вута на сечении.
        /// </summary>
        public virtual double GetHeight(BCrossSection crossSection)
        {
            // The side offset is used with its sign as returned, while the outline and analytical
            // methods negate it.
            double sideOffset = this.GetSideOffset(crossSection);

            // Смещение относительно верха главной балки
            double offsetZTop = Bridge.GetTopOffset(this, crossSection, sideOffset);

            // Точка сечения на указанном смещении
            BXyz crossSectionPoint = crossSection.GetPointYZ(sideOffset).AddZ(offsetZTop);

            // Ближайшая линия балки на сечении
            BXyz nearestGirderLinePoint = this.GetLinePoint(crossSection);

            // Преобразованные координаты в систему координат сооружения
            nearestGirderLinePoint = crossSection.TransformBack(nearestGirderLinePoint);

            // MinHeight goes through the wrapper, so it comes from the Empty parameter when the
            // minimum height is not in Parameters.
            double zParameter = MinHeight;

            // Height is the deck point (surface plus top offset) minus the girder line Z, both in
            // structure coordinates, plus the end height for MinHeight. Example: surface 10.0 with
            // offset -0.2 gives 9.8; a girder line at 9.0 yields 0.8 plus GetEndHeight(MinHeight).
            double height = crossSectionPoint.Z - nearestGirderLinePoint.Z + GetEndHeight(zParameter);

            return height;
        }

        /// <summary>
        /// Возвращает высоту вута на сечении с указанным пикетом и углом косины.
        /// </summary>
        public virtual double GetHeight(double station, double skewAngle)
        {
            // Builds a section at the given station and skew from the road wrapper and measures it
            // the same way as the overload above.
            BCrossSection crossSection = this.Bridge.RoadWrapper.GetCrossSection(station, skewAngle);

            double result = GetHeight(crossSection);

            return result;
        }
        #endregion

        /// <summary>
        /// Parameter list order is base parameters, then minimum height, width and angle. Then come
        /// the bottom angle only for AngleOnly and the height with angle only for AngleAndStraight.
        /// Front and back height are not yielded here.
        /// </summary>
        public override System.Collections.Generic.IEnumerable<IBParameter> GetParameters()
        {
            foreach (IBParameter parameter in base.GetParameters())
                yield return parameter;

            yield return HaunchMinHeightParameterCore;
            yield return HaunchWidthParameterCore;
            yield return HaunchAngleParameterCore;
            if (this.Categories.Contains(BElementCategory.Haunch.Type.AngleOnly))
                yield return HaunchBottomAngleParameterCore;
            if (this.Categories.Contains(BElementCategory.Haunch.Type.AngleAndStraight))
                yield return HaunchHeightWithAngleParameterCore;
        }

        #endregion

        #endregion

        #region info

        /// <summary>
        /// Gets a name of the type fitted for the element.
        /// </summary>
        public override string ElementTypeName { get { return global::REX.Bridges.Common.Resources.Strings.Bridge.ElementName_BHaunch; } }

        /// <summary>
        /// Конечная высота с заднего конца пролётного строения.
        /// </summary>
        public double BackHeight 
        {
            // Reads the stored value directly; there is no Empty fallback for this property.
            get { return this.BackHeightParameter.Value; }
            set { this.BackHeightParameter.Value = value; }
        }

        /// <summary>
        /// Конечная высота с переднего конца пролётного строения.
        /// </summary>
        public double FrontHeight 
        {
            get { return this.FrontHeightParameter.Value; }
            set { this.FrontHeightParameter.Value = value; }
        }

        /// <summary>
        /// Минимальная высота.
        /// </summary>
        public double MinHeight
        {
            // Through the wrapper, so a value set while the parameter is outside Parameters lands
            // on the Empty parameter.
            get { return this.HaunchMinHeightParameter.Value; }
            set { this.HaunchMinHeightParameter.Value = value; }
        }

        /// <summary>
        /// Ширина вута.
        /// </summary>
        public double Width
        {
            get { return this.HaunchWidthParameter.Value; }
            set { this.HaunchWidthParameter.Value = value; }
        }

        /// <summary>
        /// Угол вута.
        /// </summary>
        public double HaunchAngle 
        {
            get { return this.HaunchAngleParameter.Value; }
            set { this.HaunchAngleParameter.Value = value; }
        }

        /// <summary>
        /// Нижний угол вута.
        /// </summary>
        public double HaunchBottomAngle
        {
            // Live only when the bottom-angle parameter is in Parameters; GetParameters yields it
            // only for AngleOnly haunches.
            get { return this.HaunchBottomAngleParameter.Value; }
            set { this.HaunchBottomAngleParameter.Value = value; }
        }

        /// <summary>
        /// Высота
        /// </summary>
        public double HeightWithAngle
        {
            // Live only when the parameter is in Parameters; GetParameters yields it only for
            // AngleAndStraight haunches.
            get { return this.HaunchHeightWithAngleParameter.Value; }
            set { this.HaunchHeightWithAngleParameter.Value = value; }
        }

        #endregion

        #region overrides

        /// <summary>
        /// Supplies the Revit extension as a mass built from this haunch.
        /// </summary>
        protected override IBElementRevit NewRevit()
        {
            IBElementRevit result = new BHaunchRevitMass(this);

            return result;
        }

        /// <summary>
        /// Gets a value indicating if cross sections previous and after actual use for element construction.
        /// </summary>
        public override bool UseCrossSectionsBeforeAndAfter { get { return false; } }

        /// <summary>
        /// Gets or sets a value indicating whether the element can be drawn
        /// </summary>
        public override bool Drawable { get { return true; } set { base.Drawable = value; } }

        #endregion

        #region geometry

        #region drawable

        /// <summary>
        /// Builds the plan outline from the points at +Width/2 and -Width/2 on each section's local
        /// Y axis.
        /// </summary>
        protected virtual IList<BCurve> GirderHorizontal()
        {
            List<BCurve> crossSectionSequence = new List<BCurve>();
            List<BXyz> curvePoints = new List<BXyz>();
            List<BXyz> curvePoints2 = new List<BXyz>();

            // Sections are taken in their collection order, which fixes the direction the outline
            // is walked.
            foreach (BCrossSection crossSection in this.CrossSections)
            {
                curvePoints.Add(crossSection.Transform(new BXyz(0, Width / 2, 0)));
                curvePoints2.Add(crossSection.Transform(new BXyz(0, -Width / 2, 0)));
            }
            // With no cross sections the outline is empty; one section gives only two degenerate
            // crossing lines.
            if (curvePoints.Count == 0)
                return crossSectionSequence.AsReadOnly();
            // Walks the +Width/2 side forward, crosses at the last section, walks the -Width/2
            // side back, then closes at the first section. Three sections give 2 + 1 + 2 + 1 = 6
            // lines.
            for (int i = 0; i < curvePoints.Count - 1; i++)
            {
                crossSectionSequence.Add(new BLine(curvePoints[i], curvePoints[i + 1]));
            }
            crossSectionSequence.Add(new BLine(curvePoints[curvePoints.Count - 1], curvePoints2[curvePoints2.Count - 1]));
            for (int i = curvePoints2.Count - 1; i > 0; i--)
            {
                crossSectionSequence.Add(new BLine(curvePoints2[i], curvePoints2[i - 1]));
            }
            // The closing line runs from the first +Width/2 point to the first -Width/2 point, so
            // it ends where the return walk ended rather than continuing from it.
            crossSectionSequence.Add(new BLine(curvePoints[0], curvePoints2[0]));
            return crossSectionSequence.AsReadOnly();
        }

        /// <summary>
        /// Gets curves which make up the plan geometry for the bottoms of girders
        /// </summary>
        /// <returns></returns>
        public override IList<IList<BCurve>> GetCurvesHorizontal()
        {
            List<IList<BCurve>> result = new List<IList<BCurve>>();

            // Packs the single plan outline as one curve loop; with no sections the result is an
            // empty list.
            IList<BCurve> curves = this.GirderHorizontal();

            if (curves != null && curves.Count > 0)
                result.Add(curves);

            return result.AsReadOnly();
        }

        /// <summary>
        /// Lets the base draw first, then paints the haunch outline over it with the same brush and
        /// pen.
        /// </summary>
        protected override void DrawCore(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight, Brush brush,
            Pen pen)
        {
            base.DrawCore(graphics, size, topLeft, bottomRight, brush, pen);

            this.DrawSupportCore(graphics, size, topLeft, bottomRight, brush, pen);
        }

        protected virtual void DrawSupportCore(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight, Brush brush,
            Pen pen)
        {
            // нарисовать каркас
            IList<BCurve> supportFrame = this.GirderHorizontal();
            // Needs more than two curves, so the two coincident lines from a one-section outline
            // are never drawn.
            if (supportFrame != null && supportFrame.Count > 2)
            {
                // Maps the plan curves into the drawing area given by the size and the top-left
                // and bottom-right corners, then fills and strokes the same path.
                System.Drawing.Drawing2D.GraphicsPath path = BEx.AsDrawable(supportFrame, size, topLeft, bottomRight);
                graphics.FillPath(brush, path);
                graphics.DrawPath(pen, path);
            }
        }

        /// <summary>
        /// Builds a four-sided section outline for one cross section, centred on the negated side
        /// offset with half the width to each side.
        /// </summary>
        private IList<BCurve> GetSectionCurves(BCrossSection crossSection)
        {
            // Составить список профильных линий затрагиваемых сооружений.
            List<BCurve> z = new List<BCurve>();

            // Смещение боковой линии
            double sideOffset = -this.GetSideOffset(crossSection);

            double pointZ;

            // Each head point's Z is the section surface at that edge plus the girder top offset
            // at the same edge.
            pointZ = crossSection.GetPointYZ(Width / 2 + sideOffset).Z;
            pointZ = pointZ
                // Смещение от верха главной балки
                + this.Bridge.GetTopOffset(this, crossSection, Width / 2 + sideOffset);

            BXyz headStart = crossSection.Transform(0, Width / 2 + sideOffset, pointZ);

            // pointZ is overwritten with the -Width/2 edge value, and the two toe points below
            // reuse it.
            pointZ = crossSection.GetPointYZ(-Width / 2 + sideOffset).Z;
            pointZ = pointZ
                // Смещение от верха главной балки
                + this.Bridge.GetTopOffset(this, crossSection, -Width / 2 + sideOffset);

            BXyz headEnd = crossSection.Transform(0, -Width / 2 + sideOffset, pointZ);

            // Both toes hang GetHeight below the -Width/2 head level, so the bottom edge is
            // horizontal in section coordinates even when the heads differ.
            BXyz toeStart = crossSection.Transform(0, Width / 2 + sideOffset, -this.GetHeight(crossSection) + pointZ);
            BXyz toeEnd = crossSection.Transform(0, -Width / 2 + sideOffset, -this.GetHeight(crossSection) + pointZ);

            // Order toe, toe, head, head, back to the first toe makes one closed loop.
            z.Add(new BLine(toeStart, toeEnd));
            z.Add(new BLine(toeEnd, headEnd));
            z.Add(new BLine(headEnd, headStart));
            z.Add(new BLine(headStart, toeStart));

            return z;
        }

        #endregion

        #region analytic

        /// <summary>
        /// The analytical model is one line from the nose, at the haunch height below the top, up
        /// to the head, both on the negated side offset.
        /// </summary>
        protected override IList<BAnalyticalCurve> GetAnalyticalCurves(BCrossSection crossSection)
        {
            double sideOffset = -this.GetSideOffset(crossSection);
            double pointZ = crossSection.GetPointYZ(sideOffset).Z;
            pointZ = pointZ
                // Смещение от верха главной балки
                + this.Bridge.GetTopOffset(this, crossSection, sideOffset);
            BXyz headPoint = crossSection.Transform(0, sideOffset, pointZ);
            BXyz nosePoint = crossSection.Transform(0, sideOffset, -this.GetHeight(crossSection) + pointZ);

            BCurve innerCurve = new BLine(nosePoint, headPoint);

            BAnalyticalCurve curveInner = new BAnalyticalCurve(this, innerCurve);

            return new BAnalyticalCurve[] { curveInner };
        }

        /// <summary>
        /// The outline wraps each of the four section curves from GetSectionCurves as an analytical
        /// curve for this element.
        /// </summary>
        protected override IList<BAnalyticalCurve> GetOutline(BCrossSection crossSection)
        {
            List<BAnalyticalCurve> result = new List<BAnalyticalCurve>();

            foreach (BCurve curve in GetSectionCurves(crossSection))
            {
                result.Add(new BAnalyticalCurve(this, curve));
            }

            return result;
        }

        /// <summary>
        /// Head and nose points are found the same way as in GetAnalyticalCurves.
        /// </summary>
        protected override IList<BAnalyticalPoint> GetAnalyticalPoints(BCrossSection crossSection)
        {
            List<BAnalyticalPoint> result = new List<BAnalyticalPoint>();

            double sideOffset = -this.GetSideOffset(crossSection);
            double pointZ = crossSection.GetPointYZ(sideOffset).Z;
            pointZ = pointZ
                // Смещение от верха главной балки
                + this.Bridge.GetTopOffset(this, crossSection, sideOffset);

            BXyz headPoint = crossSection.Transform(0, sideOffset, pointZ);
            BXyz nosePoint = crossSection.Transform(0, sideOffset, -this.GetHeight(crossSection) + pointZ);

            // Side is chosen from the negated offset: positive marks both points Left, and zero or
            // negative marks them Right. Example: GetSideOffset of -0.5 gives 0.5 and Left.
            if (sideOffset > 0)
            {
                result.Add(new BAnalyticalPoint(this, headPoint, BElementSide.Left));
                result.Add(new BAnalyticalPoint(this, nosePoint, BElementSide.Left));
            }
            else
            {
                result.Add(new BAnalyticalPoint(this, headPoint, BElementSide.Right));
                result.Add(new BAnalyticalPoint(this, nosePoint, BElementSide.Right));
            }
            return result;
        }

        #endregion

        #endregion

        #region extensions

        /// <summary>
        /// Сущность вута в проекте Civil3D.
        /// </summary>
        protected class BHaunchCivil3D : BElementCivil3D<BHaunch>
        {
            #region constructors

            /// <summary>
            /// Wraps the haunch so the Civil 3D factory can build its solid from the haunch's
            /// sections.
            /// </summary>
            public BHaunchCivil3D(BHaunch element) : base(element) { }

            #endregion

            public override bool Create()
            {
                // The factory both builds the profiles and solid and holds the bridge entity set
                // the result is added to.
                BFactoryCivil3D factory = this.Extension.ExtensionCivil.Factory;

                List<Autodesk_AutoCAD_Db.Entity> crossSections = new List<Autodesk_AutoCAD_Db.Entity>();

                Autodesk_AutoCAD_Db.Entity entity = null;

                // Width is taken in interface units, while other lengths are converted below from
                // internal units.
                double evidentHaunchWidth = Element.GetCreateInterfaceValue("HaunchWidth");

                // создание сечений
                foreach (BCrossSection crossSection in Element.CrossSections)
                {

                    // отступ линии в плане
                    double sideOffset = Element.GetSideOffset(crossSection);

                    BXyz pointZ = crossSection.GetPointYZ(sideOffset);

                    double offsetZTop = pointZ.Z;
                    offsetZTop = offsetZTop
                        // Смещение от верха главной балки
                        + Element.Bridge.GetTopOffset(Element, crossSection, sideOffset);

                    // The section angle at the side offset is passed to every profile call as its
                    // rotation input.
                    double dposition = crossSection.GetAngle(sideOffset);

                    // Из внутреннего представления в Аи6еСАD
                    sideOffset = Extension.UnitsBridge.AsInterfaceLength(sideOffset);
                    offsetZTop = Extension.UnitsBridge.AsInterfaceLength(offsetZTop);
                    double localheight = Extension.UnitsBridge.AsInterfaceLength(Element.GetHeight(crossSection));

                    BXyz rot = crossSection.Rotations;
                    // The rotation point is the section's Rotations vector taken as a point.
                    Point3d rotationPoint = new Point3d(
                        rot.X,
                        crossSection.Rotations.Y,
                        crossSection.Rotations.Z);

                    bool mirrorSide = factory.MirrorSide;

                    // Прямолинейные вуты
                    if (Element.Categories.Contains(BElementCategory.Haunch.Type.Straight))
                    {
                        // Straight haunch: both angle arguments are zero, so only width and height
                        // shape the profile.
                        entity = factory.CreateCrossSectionForHaunch(
                            evidentHaunchWidth, localheight, dposition,
                            0.0, 0.0,
                            offsetZTop, sideOffset,
                            rotationPoint, ExtensionCivil.AsVector3d(crossSection.AlignmentPoint));
                    }

                    // Наклонные вуты
                    if (Element.Categories.Contains(BElementCategory.Haunch.Type.AngleOnly))
                    {
                        // AngleOnly haunch: the haunch angle goes in the first angle argument and
                        // the second stays zero.
                        double haunchAngle = Element.GetCreateInterfaceValue("HaunchAngle");

                        entity = factory.CreateCrossSectionForHaunch(
                            evidentHaunchWidth, localheight, dposition,
                            haunchAngle, 0.0,
                            offsetZTop, sideOffset,
                            rotationPoint, ExtensionCivil.AsVector3d(crossSection.AlignmentPoint));
                    }

                    // Прямолинейные с наклонной частью вуты
                    if (Element.Categories.Contains(BElementCategory.Haunch.Type.AngleAndStraight))
                    {
                        // AngleAndStraight haunch: the value read under the key "HaunchAngle" goes
                        // in the second angle argument, with the first at zero.
                        double haunchBottomAngle = Element.GetCreateInterfaceValue("HaunchAngle");

                        entity = factory.CreateCrossSectionForHaunch(
                            evidentHaunchWidth, localheight, dposition,
                            0, haunchBottomAngle,
                            offsetZTop, sideOffset,
                            rotationPoint, ExtensionCivil.AsVector3d(crossSection.AlignmentPoint));
                    }

                    // Only a non-null entity is added to the profile list.
                    if (entity != null)
                    {
                        crossSections.Add(entity);
                    }
                }

                // The solid is built from all the profiles in section order, and the profiles are
                // disposed right after because only the solid is kept.
                Solid3d solid = factory.SolidFromCrossSection(crossSections);
                foreach (Autodesk_AutoCAD_Db.Entity s in crossSections) s.Dispose();
                crossSections.Clear();

                // Поместить cболоченный 3D объект
                // в набор объетов.
                if (solid != null)
                {
                    // Sets the haunch color from the defaults before the solid joins the bridge
                    // entity set.
                    solid.Color
                        = BDefaultValue.Extension.Civil3D.Colors.Haunch.AsCivil();

                    factory.CivilBridgeEntity.Add(solid);
                }

                // Reports success even when the factory returned no solid.
                return true;
            }

            /// <summary>
            /// Adds nothing of its own to the base update.
            /// </summary>
            public override bool Update()
            {
                return base.Update();
            }
        }

        #endregion

    }
}
