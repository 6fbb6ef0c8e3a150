using System;
using System.Collections.Generic;
using System.Drawing;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Bridge.Revit;
using REX.Bridges.Common.Bridge.Civil;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Resources.Strings;
using REX.Bridges.Common.Utilities;
using ADSk = Autodesk;

namespace REX.Bridges.Common.Bridge
{
    // ======================================
    /// <summary>
    /// Bearing pedestal placed under a bearing set.
    /// </summary>
    [Serializable]
    public class BBearingPedestal : BElementChild<BBearingSet>, IBCreatableElement
    {
        //- Class variables
        private static double _width1;
        private static double _width2;
        private static double _depth1;
        private static double _depth2;

        private int _index;
        private BParameter<IBLength> _parDepth1;
        private BParameter<IBLength> _parDepth2;
        private BParameter<IBLength> _parWidth1;
        private BParameter<IBLength> _parWidth2;
        private BParameter<IBLength> _parHeight1;
        private BParameter<IBLength> _parHeight2;
        private BParameter<IBLength> _parHeight3;
        private BParameter<IBLength> _parHeight4;

        /// <summary>
        /// Constructor of the class.
        /// </summary>
        /// <param name="parentElement">Parent element.</param>
        /// <param name="index">Child's index within the parent list.</param>
        public BBearingPedestal(BBearingSet parentElement, int index)
            : base(parentElement)
        {
            _index = index;

            // Initialize the default values
            Width1 = _width1;
            Width2 = _width2;
            Depth1 = _depth1;
            Depth2 = _depth2;
        }

        /// <summary>
        /// Creates a new element instance and populates it with the serialized data.
        /// </summary>
        /// <param name="info">Serialization information.</param>
        /// <param name="context">Streaming context.</param>

        public BBearingPedestal(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
            : base(info, context)
        {
            // The set reads its pedestals in their order and adds each once it is read, so the
            // pedestals before this one are already in the set.
            _index = Parent.GetBearingPedestals().Count + 1;
        }

        static BBearingPedestal()
        {
            // The defaults are read once per process into static fields. Every instance built
            // afterwards starts from these same four values.
            _width1 = BDefaultValue.Bridge.BBearingPedestal.DefaultBearingPedestalWidth1;
            _width2 = BDefaultValue.Bridge.BBearingPedestal.DefaultBearingPedestalWidth2;
            _depth1 = BDefaultValue.Bridge.BBearingPedestal.DefaultBearingPedestalDepth1;
            _depth2 = BDefaultValue.Bridge.BBearingPedestal.DefaultBearingPedestalDepth2;
        }

        // ------------------------------
        #region Civil 3D

        ///<summary>
        /// Creates a civil 3d object appropriate to this element.
        ///</summary>
        protected override Civil.IBElementCivil3D NewCivil3D()
        {
            Civil.IBElementCivil3D elem = new BBearingPedestalCivil3D(this);
            return elem;
        }


        /// <summary>
        /// Civil 3D child instance related to this Bridge type.
        /// </summary>
        protected class BBearingPedestalCivil3D: BElementCivil3D<BBearingPedestal>
        {
            /// <summary>
            /// Constructor of the class
            /// </summary>
            /// <param name="BearingPedestal">The element itself.</param>
            public BBearingPedestalCivil3D(BBearingPedestal BearingPedestal)
                : base(BearingPedestal)
            {
            }

            static BBearingPedestalCivil3D()
            {
            }

            /// <summary>
            /// Creates the Civil 3D entity.
            /// </summary>
            public override bool Create()
            {
                var factory = this.Extension.ExtensionCivil.Factory;
                // The argument order is width, width, depth, depth, then the four heights, then
                // location and azimuth. The keys must match the names the parameters are
                // registered with below, or the wrong values are read.
                var newSolid = factory.CreateBearingPedestalBasic(
                    Element.GetCreateInterfaceValue("Bearings_BearingPedestalWidth1"),
                    Element.GetCreateInterfaceValue("Bearings_BearingPedestalWidth2"),
                    Element.GetCreateInterfaceValue("Bearings_BearingPedestalDepth1"),
                    Element.GetCreateInterfaceValue("Bearings_BearingPedestalDepth2"), 
                    Element.GetCreateInterfaceValue("Bearings_BearingPedestalHeight1"), 
                    Element.GetCreateInterfaceValue("Bearings_BearingPedestalHeight2"), 
                    Element.GetCreateInterfaceValue("Bearings_BearingPedestalHeight3"),
                    Element.GetCreateInterfaceValue("Bearings_BearingPedestalHeight4"),
                    ExtensionCivil.AsVector3d(Element.Location), Element.Azimuth);

                // The colour is set and the solid is added to the bridge entity only when the
                // factory returned one. The method returns true in either case.
                if (newSolid != null)
                {
                    newSolid.Color = BDefaultValue.Extension.Civil3D.Colors.BearingPedestal.AsCivil();
                    factory.CivilBridgeEntity.Add(newSolid);
                }
                return true;

            }

            /// <summary>
            /// Updates the Civil 3D entity.
            /// </summary>
            public override bool Update()
            {
                return base.Update();
            }
        }

        #endregion

        // ------------------------------
        #region Overrriden element properties

        /// <summary>
        /// Called when the element has been initialized.
        /// </summary>
        protected override void OnInitialized()
        {
            base.OnInitialized();
            // The base initialization runs before the category update, so the update sees a fully
            // initialized element.
            Update(REX.Bridges.Common.Bridge.ElementCategory.BElementCategory.BElement.Type.BearingPedestal);
        }

        // ------------------------------
        /// <summary>
        /// Child's index within the parent list.
        /// </summary>
        public override int Index
        {
            // The index is fixed when the element is constructed and is not recomputed if the
            // parent list changes.
            get { return _index; }
        }

        /// <summary>
        /// Element's name
        /// </summary>
        public override string Name
        {
            get
            {
                // For Index 2 the name reads as the pedestal type name, then "2", then the
                // localized "in" word, then the parent's name.
                string parentname = this.Parent.Name;
                string init = REX.Bridges.Common.Resources.Strings.Bridge.BelementTypeName_In;
                return REX.Bridges.Common.Resources.Strings.Bridge.ElementName_BBearingPedestal +
                        " " + this.Index + " " +
                        init + " " +
                        parentname;
            }
        }

        /// <summary>
        /// Inherits azimuth value from dropped set.
        /// </summary>
        /// <value></value>
        public override double Azimuth
        {
            // The azimuth always comes from the grandparent. Assigned values are discarded, so the
            // pedestal cannot be rotated on its own.
            get { return this.Parent.Parent.Azimuth; }
            set
            {
            }
        }

        /// <summary>
        /// Inherits skew angle value from dropped set.
        /// </summary>
        /// <value></value>
        public override double SkewAngle
        {
            // The skew angle always comes from the grandparent, and assignments are ignored, as
            // for Azimuth.
            get { return this.Parent.Parent.SkewAngle; }
            set { }
        }

        /// <summary>
        /// Azimuth value used for AddBElement command output.
        /// In this class, default azimuth is persistent.
        /// </summary>
        /// <value></value>
        public override double AzimuthCreateValue
        {
            get
            {
                // The create command outputs the inherited azimuth, so the value it writes matches
                // what the element reports.
                return this.Azimuth;
            }
        }

        /// <summary>
        /// Enables BELEMENT command to avoid asking for alignment if first mechanism is used.
        /// Overriden in this type.
        /// </summary>
        /// <value></value>
        public override bool EnableBElementWithFirstMechanism
        {
            get
            {
                // Returning false keeps the command from skipping the alignment prompt for this
                // type.
                return false;
            }
        }

        #endregion
        // -------------

        #region Specific Element Parameters
        /// <summary>
        /// Gets or sets H1.
        /// </summary>
        public double H1
        {
            get { return this.Height1Parameter.Value; }
            set { this.Height1Parameter.Value = value; }
        }

        /// <summary>
        /// Gets or sets H2.
        /// </summary>
        public double H2
        {
            get { return this.Height2Parameter.Value; }
            set { this.Height2Parameter.Value = value; }
        }

        /// <summary>
        /// Gets or sets H3.
        /// </summary>
        public double H3
        {
            get { return this.Height3Parameter.Value; }
            set { this.Height3Parameter.Value = value; }
        }

        /// <summary>
        /// Gets or sets H4.
        /// </summary>
        public double H4
        {
            get { return this.Height4Parameter.Value; }
            set { this.Height4Parameter.Value = value; }
        }

        /// <summary>
        /// Gets or sets Width1.
        /// </summary>
        public double Width1
        {
            get { return this.Width1Parameter.Value; }
            set { this.Width1Parameter.Value = value; }
        }

        /// <summary>
        /// Gets or sets Width2.
        /// </summary>
        public double Width2
        {
            get { return this.Width2Parameter.Value; }
            set { this.Width2Parameter.Value = value; }
        }

        /// <summary>
        /// Gets or sets Depth1.
        /// </summary>
        public double Depth1
        {
            get { return this.Depth1Parameter.Value; }
            set { this.Depth1Parameter.Value = value; }
        }

        /// <summary>
        /// Gets or sets Depth2.
        /// </summary>
        public double Depth2
        {
            get { return this.Depth2Parameter.Value; }
            set { this.Depth2Parameter.Value = value; }
        }
        #endregion

        #region Special Parameters (relaying, custom code to be executed outside a general purpose)

        /// <summary>
        /// Defines lazy instantiation and defaults of the Depth1 parameter.
        /// </summary>
        protected virtual BParameter<IBLength> Depth1ParameterCore
        {
            get
            {
                if (this._parDepth1 == null)
                {
                    // The instance is created on first access and then reused. The guarded
                    // accessor's Contains check and GetParameters both depend on getting this same
                    // object back.
                    this._parDepth1 = new BParameter<IBLength>(this,
                        "Bearings_BearingPedestalDepth1",
                        REX.Bridges.Common.Resources.Strings.BParameterSymbol.BearingPedestalDepth1,
                        "Dimensions");
                    // RevitXml is set so the value is carried in the Revit exchange data.
                    // RefreshFromContext is turned off so the stored value is not replaced from
                    // the context.
                    this._parDepth1.RevitXml = true;
                    this._parDepth1.RefreshFromContext = false;
                }
                return this._parDepth1;
            }
        }

        /// <summary>
        /// The element's parameter.
        /// </summary>
        private BParameter<IBLength> Depth1Parameter
        {
            get
            {
                // When the parameter is not registered with the element, reads return the Empty
                // parameter's value and writes go to it. The element's own value is then neither
                // read nor changed.
                if (!this.Parameters.Contains(Depth1ParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                else
                {
                    return this.Depth1ParameterCore;
                }
            }
        }

        // ----------------------

        /// <summary>
        /// Defines lazy instantiation and defaults of the Depth2 parameter.
        /// </summary>
        protected virtual BParameter<IBLength> Depth2ParameterCore
        {
            get
            {
                if (this._parDepth2 == null)
                {
                    this._parDepth2 = new BParameter<IBLength>(this,
                        "Bearings_BearingPedestalDepth2",
                        REX.Bridges.Common.Resources.Strings.BParameterSymbol.BearingPedestalDepth2,
                        "Dimensions");
                    this._parDepth2.RevitXml = true;
                    this._parDepth2.RefreshFromContext = false;
                    // The handler is attached once, inside the lazy branch. Attaching it again on
                    // later accesses would add duplicate subscriptions.
                    this._parDepth2.ValueChanged += new EventHandler(OnDepth2Changed);

                }
                return this._parDepth2;
            }
        }

        private void OnDepth2Changed(object b, EventArgs e)
        {
        }

        /// <summary>
        /// The element's parameter.
        /// </summary>
        private BParameter<IBLength> Depth2Parameter
        {
            get
            {
                if (!this.Parameters.Contains(Depth2ParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                else
                {
                    return this.Depth2ParameterCore;
                }
            }
        }

        // ----------------------

        /// <summary>
        /// Defines lazy instantiation and defaults of the Width1 parameter.
        /// </summary>
        protected virtual BParameter<IBLength> Width1ParameterCore
        {
            get
            {
                if (this._parWidth1 == null)
                {
                    this._parWidth1 = new BParameter<IBLength>(this,
                        "Bearings_BearingPedestalWidth1",
                        REX.Bridges.Common.Resources.Strings.BParameterSymbol.BearingPedestalWidth1,
                        "Dimensions");
                    this._parWidth1.RevitXml = true;

                    this._parWidth1.RefreshFromContext = false;
                    // The handler is attached only when the parameter is first created, so it is
                    // subscribed once.
                    this._parWidth1.ValueChanged += new EventHandler(OnWidth1Changed);

                }
                return this._parWidth1;
            }
        }

        private void OnWidth1Changed(object b, EventArgs e)
        {
        }

        /// <summary>
        /// The element's parameter.
        /// </summary>
        private BParameter<IBLength> Width1Parameter
        {
            get
            {
                if (!this.Parameters.Contains(Width1ParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                else
                {
                    return this.Width1ParameterCore;
                }
            }
        }

        // ----------------------

        /// <summary>
        /// Defines lazy instantiation and defaults of the Width2 parameter.
        /// </summary>
        protected virtual BParameter<IBLength> Width2ParameterCore
        {
            get
            {
                if (this._parWidth2 == null)
                {
                    this._parWidth2 = new BParameter<IBLength>(this,
                        "Bearings_BearingPedestalWidth2",
                        REX.Bridges.Common.Resources.Strings.BParameterSymbol.BearingPedestalWidth2,
                        "Dimensions");
                    this._parWidth2.RevitXml = true;

                    this._parWidth2.RefreshFromContext = false;
                    // The handler is attached only when the parameter is first created, so it is
                    // subscribed once.
                    this._parWidth2.ValueChanged += new EventHandler(OnWidth2Changed);

                }
                return this._parWidth2;
            }
        }

        private void OnWidth2Changed(object b, EventArgs e)
        {
        }

        /// <summary>
        /// The element's parameter.
        /// </summary>
        private BParameter<IBLength> Width2Parameter
        {
            get
            {
                if (!this.Parameters.Contains(Width2ParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                else
                {
                    return this.Width2ParameterCore;
                }
            }
        }

        // ----------------------

        /// <summary>
        /// Defines lazy instantiation and defaults of the Height1 parameter.
        /// </summary>
        protected virtual BParameter<IBLength> Height1ParameterCore
        {
            get
            {
                if (this._parHeight1 == null)
                {
                    this._parHeight1 = new BParameter<IBLength>(this,
                        "Bearings_BearingPedestalHeight1",
                        REX.Bridges.Common.Resources.Strings.BParameterSymbol.BearingPedestalHeight1,
                        "Dimensions");
                    this._parHeight1.RefreshFromContext = false;
                    // The heights are hidden in the editor but are still exchanged with Revit and
                    // passed to the Civil 3D solid.
                    this._parHeight1.Visible = false;

                    this._parHeight1.RevitXml = true;

                }
                return this._parHeight1;
            }
        }

        /// <summary>
        /// The element's parameter.
        /// </summary>
        private BParameter<IBLength> Height1Parameter
        {
            get
            {
                if (!this.Parameters.Contains(Height1ParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                else
                {
                    return this.Height1ParameterCore;
                }
            }
        }

        // ----------------------

        /// <summary>
        /// Defines lazy instantiation and defaults of the Height2 parameter.
        /// </summary>
        protected virtual BParameter<IBLength> Height2ParameterCore
        {
            get
            {
                if (this._parHeight2 == null)
                {
                    this._parHeight2 = new BParameter<IBLength>(this,
                        "Bearings_BearingPedestalHeight2",
                        REX.Bridges.Common.Resources.Strings.BParameterSymbol.BearingPedestalHeight2,
                        "Dimensions");
                    this._parHeight2.RefreshFromContext = false;

                    // This height is hidden like Height1 and still takes part in creation and the
                    // bottom bounding plane.
                    this._parHeight2.Visible = false;

                    this._parHeight2.RevitXml = true;

                }
                return this._parHeight2;
            }
        }

        /// <summary>
        /// The element's parameter.
        /// </summary>
        private BParameter<IBLength> Height2Parameter
        {
            get
            {
                if (!this.Parameters.Contains(Height2ParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                else
                {
                    return this.Height2ParameterCore;
                }
            }
        }

        // ----------------------

        /// <summary>
        /// Defines lazy instantiation and defaults of the Height3 parameter.
        /// </summary>
        protected virtual BParameter<IBLength> Height3ParameterCore
        {
            get
            {
                if (this._parHeight3 == null)
                {
                    this._parHeight3 = new BParameter<IBLength>(this,
                        "Bearings_BearingPedestalHeight3",
                        REX.Bridges.Common.Resources.Strings.BParameterSymbol.BearingPedestalHeight3,
                        "Dimensions");
                    this._parHeight3.RefreshFromContext = false;

                    // This height is hidden like Height1 and still takes part in creation and the
                    // bottom bounding plane.
                    this._parHeight3.Visible = false;

                    this._parHeight3.RevitXml = true;

                }
                return this._parHeight3;
            }
        }

        /// <summary>
        /// The element's parameter.
        /// </summary>
        private BParameter<IBLength> Height3Parameter
        {
            get
            {
                if (!this.Parameters.Contains(Height3ParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                else
                {
                    return this.Height3ParameterCore;
                }
            }
        }

        // ----------------------

        /// <summary>
        /// Defines lazy instantiation and defaults of the Height4 parameter.
        /// </summary>
        protected virtual BParameter<IBLength> Height4ParameterCore
        {
            get
            {
                if (this._parHeight4 == null)
                {
                    this._parHeight4 = new BParameter<IBLength>(this,
                        "Bearings_BearingPedestalHeight4",
                        REX.Bridges.Common.Resources.Strings.BParameterSymbol.BearingPedestalHeight4,
                        "Dimensions");
                    this._parHeight4.RefreshFromContext = false;

                    // This height is hidden like Height1 and still takes part in creation and the
                    // bottom bounding plane.
                    this._parHeight4.Visible = false;

                    this._parHeight4.RevitXml = true;

                }
                return this._parHeight4;
            }
        }

        /// <summary>
        /// The element's parameter.
        /// </summary>
        private BParameter<IBLength> Height4Parameter
        {
            get
            {
                if (!this.Parameters.Contains(Height4ParameterCore))
                {
                    return BParameter<IBLength>.Empty;
                }
                else
                {
                    return this.Height4ParameterCore;
                }
            }
        }

        #endregion
        // ------------------------------

        // ------------------------------
        #region Parameters associated methods

        /// <summary>
        /// Returns a module with all parameters in this class. Overriden in
        /// this class.
        /// </summary>
        public override IEnumerable<IBParameter> GetParameters()
        {
            // The Core properties are yielded so that every parameter is created and listed, even
            // before it is registered. The yield order sets the order in which the parameters are
            // enumerated.
            yield return this.Depth1ParameterCore;
            yield return this.Depth2ParameterCore;
            yield return this.Height1ParameterCore;
            yield return this.Height2ParameterCore;
            yield return this.Height3ParameterCore;
            yield return this.Height4ParameterCore;
            yield return this.Width1ParameterCore;
            yield return this.Width2ParameterCore;
        }

        /// <summary>
        /// Determines if the element should be a single element in tabular
        /// parameters editor or a collection
        /// </summary>
        /// <value></value>
        public override bool IsCollection
        {
            get
            {
                // The tabular editor shows this element as a single row, not as a collection.
                return false;
            }
        }
        #endregion
        // ------------------------------

        #region Revit
        ///<summary>
        /// Creates a Revit object appropriate to this element.
        ///</summary>
        protected override Revit.IBElementRevit NewRevit()
        {
            Revit.IBElementRevit elem = new BBearingPedestalRevit(this);
            return elem;
        }


        /// <summary>
        /// Revit child instance related to this Bridge type.
        /// </summary>
        protected class BBearingPedestalRevit : BElementRevit<BBearingPedestal>
        {
            /// <summary>
            /// Default paths for this type.
            /// </summary>
            private BDefaultPathRevit _defaultPath = BDefaultPathsRevit.BearingPedestal.Straight;

            /// <summary>
            /// Constructor of the class
            /// </summary>
            /// <param name="BearingPedestal">The element itself.</param>
            public BBearingPedestalRevit(BBearingPedestal BearingPedestal)
                : base(BearingPedestal)
            {
            }

            static BBearingPedestalRevit()
            {
            }

            /// <summary>
            /// Updates default path for element family.
            /// </summary>
            protected override void UpdateDefaultFamilyPaths()
            {
                // Every pedestal uses the straight family path for both defaults, whatever the
                // parent's geometry.
                this.DefaultBothCore = _defaultPath;
            }
        }

        #endregion
        // ------------------------------

        #region Drawing

        // ------------------------------
        /// <summary>
        /// Determines if elements should be included in the ShowElements while drawing the elevation view.
        /// Overriden in this class.
        /// </summary>
        public override bool Drawable
        {
            get
            {
                // The getter always reports true. A value set through the setter reaches the base
                // but does not change what this property returns.
                return true;
            }
            set
            {
                base.Drawable = value;
            }
        }

        /// <summary>
        /// Calculates the outline curves of the bearing pedestal in plan. Virtual for customization on the child level.
        /// </summary>
        protected virtual IList<BCurve> BearingPiedestalCurvesHorizontal()
        {
            // The cross-section comes from the grandparent's station and skew, not this element's
            // own values. Azimuth and SkewAngle are also read from the grandparent, so all three
            // stay consistent.
            var bCross = Bridge.RoadWrapper.GetCrossSection(Parent.Parent.Station, Parent.Parent.SkewAngle);
            // The local X offset runs along depth and the local Y offset along width. Depth1 and
            // Width1 sit on the positive sides, and Depth2 and Width2 on the negative sides. For
            // Depth1 = 0.3, Depth2 = 0.2, Width1 = 0.5 and Width2 = 0.4, the footprint spans X
            // from -0.2 to 0.3 and Y from -0.4 to 0.5, which is 0.5 by 0.9. The offsets are
            // rotated by the cross-section of the grandparent's station and skew before Location
            // is added, so the outline follows the skew.
            BXyz a = bCross.Rotate(new BXyz(this.Depth1, this.Width1, 0)) + this.Location;
            BXyz b = bCross.Rotate(new BXyz(this.Depth1, -this.Width2, 0)) + this.Location;
            BXyz c = bCross.Rotate(new BXyz(-this.Depth2, this.Width1, 0)) + this.Location;
            BXyz d = bCross.Rotate(new BXyz(-this.Depth2, -this.Width2, 0)) + this.Location;
            // The edges go a-b, b-d, d-c, c-a, which walks the perimeter. Joining a-b-c-d in order
            // would draw crossing diagonals and give a bowtie fill.
            return new List<BCurve> { new BLine(a, b), new BLine(b, d), new BLine(d, c), new BLine(c, a) }.AsReadOnly();

        }
        /// <summary>
        /// List of curves to draw in plan view. Virtual for customization on the child level.
        /// </summary>
        /// <returns>List of curves to draw in plan view.</returns>
        public override IList<IList<BCurve>> GetCurvesHorizontal()
        {
            List<IList<BCurve>> curvesList = new List<IList<BCurve>>();

            // The plan outline is wrapped as a single group, so callers get one closed loop per
            // pedestal. If the outline is null or empty, an empty read-only list is returned
            // instead of a list holding an empty group.
            IList<BCurve> BearingPiedestalOtherCurves = BearingPiedestalCurvesHorizontal();
            if (BearingPiedestalOtherCurves != null && BearingPiedestalOtherCurves.Count > 0)
            {
                curvesList.Add(BearingPiedestalOtherCurves);
            }

            return curvesList.AsReadOnly();
        }

        /// <summary>
        /// Method that actually draws the bearing pedestal based on the geometries generated above.
        /// Overriden in this class.
        /// </summary>
        protected override void DrawCore(System.Drawing.Graphics graphics, System.Drawing.Size size, BXyz topLeft, BXyz bottomRight, System.Drawing.Brush brush, System.Drawing.Pen pen)
        {
            // The base drawing is done first and the pedestal fill and outline are painted over
            // it.
            base.DrawCore(graphics, size, topLeft, bottomRight, brush, pen);
            DrawSupportBearingPiedestalCore(graphics, size, topLeft, bottomRight, brush, pen);

        }

        /// <summary>
        /// Draw the support Bearing Piedestal to the given graphics device.  Virtual for customization on the child level.
        /// </summary>
        /// <param name="graphics">Graphics device to draw to.</param>
        /// <param name="size">Size of the drawing context.</param>
        /// <param name="topLeft">The top left coordinate of the drawing.</param>
        /// <param name="bottomRight">The bottom right coordinate of the drawing.</param>
        /// <param name="brush">Brush to use for filling in the Piedestal.</param>
        /// <param name="pen">Pen to use for drawing the Piedestal.</param>
        protected virtual void DrawSupportBearingPiedestalCore(Graphics graphics, Size size, BXyz topLeft, BXyz bottomRight, Brush brush, Pen pen)
        {
            var BearingPiedestalCurves = BearingPiedestalCurvesHorizontal();
            // At least three curves are needed before the path is filled. Fewer could not enclose
            // an area.
            if (BearingPiedestalCurves != null && BearingPiedestalCurves.Count > 2)
            {
                // The plan curves are mapped into the drawing area set by size, topLeft and
                // bottomRight before filling. The outline is stroked after the fill so it stays
                // visible.
                var BearingPiedestalPath = BearingPiedestalCurves.AsDrawable(size, topLeft, bottomRight);
                graphics.FillPath(brush, BearingPiedestalPath);
                graphics.DrawPath(pen, BearingPiedestalPath);
            }

        }

        // ------------------------------

        /// <summary>
        /// Returns a list with planes that confirm a bounding box around this bearing pedestal.
        /// </summary>
        public override IEnumerable<BPlane> GetPlanes()
        {
            BPlane plane;

            // Base planes come first, and the pedestal's own planes are appended after them.
            // Callers that index into the sequence rely on this order.
            foreach (var pln in base.GetPlanes())
            {
                yield return pln;
            }

           // The side planes use the same sign rules as the plan outline: Width1 positive, Width2
           // negative, Depth1 positive, Depth2 negative. Together with the bottom plane they bound
           // the box reported for this pedestal.
           plane = this.PlaneVerticalPlane.Move(this.Width1, BElementSide.LeftVertical);
                    yield return plane;

           plane = this.PlaneVerticalPlane.Move(-this.Width2, BElementSide.RightVertical);
                    yield return plane;

           plane = this.CrossVerticalPlane.Move(this.Depth1, BElementSide.Vertical);
                    yield return plane;

           plane = this.CrossVerticalPlane.Move(-this.Depth2, BElementSide.FrontVertical);
                    yield return plane;

           // The bottom plane is lowered by the smallest of the four corner heights. For H1..H4 =
           // 0.40, 0.35, 0.45, 0.50 it moves by -0.35 from the tangent plane. Any change to how
           // the heights are applied to the solid must be matched here.
           plane = this.TangentHorizontalPlane.Move(-BExMath.Min(this.H1, this.H2, this.H3, this.H4), BElementSide.BottomHorizontal);
                    yield return plane;
        }

        #endregion
        // ------------------------------

    }
}
