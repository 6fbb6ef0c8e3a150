/*
 * Models a bearing pedestal that sits on a bridge support and keeps its dimensions as named length
 * parameters, each created lazily on first use. Each public double property reads or writes its
 * value through a guard getter, which falls back to the shared empty parameter when the element's
 * Parameters collection lacks that parameter. OnGetParameters supplies the base parameters
 * followed by the nine dimension parameters. A nested Civil 3D class builds a solid from those
 * values at the element's location and azimuth. A nested Revit class supplies the straight
 * pedestal family path.
 */
using Strings = REX.Bridges.Common.Resources.Strings;
using System;
using System.Linq;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Autodesk.AutoCAD.DatabaseServices;
using REX.Bridges.Common.Bridge.Civil;
using REX.Bridges.Common.Bridge.Revit;
using REX.Bridges.Common.Extension.Civil3D;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Utilities;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Resources;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// A support-mounted element that can be created in Civil 3D and Revit; its position among the
    /// pedestals of a support is held in its own index field.
    /// </summary>
    [Serializable]
    public class BBearingPedestal2 : BOnSupportElement, IBCreatableElement
    {
        /// <summary>
        /// Supplies the Civil 3D companion whose Create method builds the pedestal solid from this
        /// element's named parameter values.
        /// </summary>
        protected override IBElementCivil3D NewCivil3D()
        {
            var civil3D = new BBearingPedestalCivil3D(this);
            return civil3D;
        }
        /// <summary>
        /// Set by the regular constructor, or copied from the base Index during deserialization;
        /// the Index override returns it.
        /// </summary>
        private int index;

        /// <summary>
        /// Only the two widths and two depths get default values here; the four heights keep
        /// whatever their parameters start with.
        /// </summary>
        public BBearingPedestal2(BBridge b, BSupport support, int index)
            : base(b, support)
        {

            this.index = index;

            Width1 = BDefaultValue.Bridge.BBearingPedestal.DefaultBearingPedestalWidth1;
            Width2 = BDefaultValue.Bridge.BBearingPedestal.DefaultBearingPedestalWidth2;
            Depth1 = BDefaultValue.Bridge.BBearingPedestal.DefaultBearingPedestalDepth1;
            Depth2 = BDefaultValue.Bridge.BBearingPedestal.DefaultBearingPedestalDepth2;
        }
        /// <summary>
        /// Deserialization constructor. The index field is restored from the index that the base
        /// class read, which the set gave each pedestal as it was added.
        /// </summary>
        public BBearingPedestal2(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
            index = base.Index;
        }

        /// <summary>
        /// Returns the stored field rather than the base value, so the numbering comes from the
        /// constructor argument or from the deserialized base index.
        /// </summary>
        public override int Index
        {
            get { return index; }
        }

        public override string Name
        {
            get
            {
                // With index 2, this produces the pedestal name, then "2", then the localized word
                // for "in", then the support's name; without a support, a bracketed placeholder
                // replaces the support's name.
                var supportName = Support != null ? Support.Name : "[NO SUPPORT]";
                string In = Strings.Bridge.BelementTypeName_In;
                return Strings.Bridge.ElementName_BBearingPedestal + " " + Index + " " + In + " " + supportName;
            }
        }

        /// <summary>
        /// H1 to H4 map to the four height parameters, which are hidden from display (Visible =
        /// false) but still take part in creation and Revit export.
        /// </summary>
        public double H1
        {
            get { return Height1Parameter.Value; }
            set { Height1Parameter.Value = value; }
        }

        public double H2
        {
            get { return Height2Parameter.Value; }
            set { Height2Parameter.Value = value; }
        }

        public double H3
        {
            get { return Height3Parameter.Value; }
            set { Height3Parameter.Value = value; }
        }

        public double H4
        {
            get { return Height4Parameter.Value; }
            set { Height4Parameter.Value = value; }
        }

        /// <summary>
        /// Width1 and Width2 are the two width parts; setting the total Width parameter overwrites
        /// both.
        /// </summary>
        public double Width1
        {
            get { return Width1Parameter.Value; }
            set { Width1Parameter.Value = value; }
        }

        public double Width2
        {
            get { return Width2Parameter.Value; }
            set { Width2Parameter.Value = value; }
        }

        public double Depth1
        {
            get { return Depth1Parameter.Value; }
            set { Depth1Parameter.Value = value; }
        }

        public double Depth2
        {
            get { return Depth2Parameter.Value; }
            set { Depth2Parameter.Value = value; }
        }

        /// <summary>
        /// Base parameters come first, then depths, heights, the two width parts and the total
        /// width; enumerating them also creates each parameter on first use.
        /// </summary>
        protected override IEnumerable<IBParameter> OnGetParameters()
        {
            foreach (var parameter in base.OnGetParameters())
                yield return parameter;

            yield return Depth1Core;
            yield return Depth2Core;
            yield return Height1Core;
            yield return Height2Core;
            yield return Height3Core;
            yield return Height4Core;
            yield return WidthCore1;
            yield return WidthCore2;
            yield return WidthCore;
        }

        private BParameter<IBLength> _depth1;
        /// <summary>
        /// Each core parameter is built once and cached in its backing field; RefreshFromContext is
        /// off and RevitXml is on, so the value is kept as set and written to the Revit data.
        /// </summary>
        private BParameter<IBLength> Depth1Core
        {
            get
            {
                return _depth1 ?? (_depth1 = new BParameter<IBLength>(this, "Bearings_BearingPedestalDepth1",
                    Strings.BParameterSymbol.BearingPedestalDepth1,
                    "Dimensions") { RefreshFromContext = false, RevitXml = true });
            }
        }

        /// <summary>
        /// Reads and writes reach the real parameter only while the element's Parameters collection
        /// contains it; otherwise they go to the shared empty parameter.
        /// </summary>
        private BParameter<IBLength> Depth1Parameter
        {
            get { return Parameters.Contains(Depth1Core) ? Depth1Core : BParameter<IBLength>.Empty; }
        }

        private BParameter<IBLength> _depth2;
        /// <summary>
        /// Same lazy pattern as Depth1Core, written with an explicit null check instead of the
        /// null-coalescing form.
        /// </summary>
        private BParameter<IBLength> Depth2Core
        {
            get
            {
                if (_depth2 == null)
                {
                    _depth2 = new BParameter<IBLength>(this, "Bearings_BearingPedestalDepth2",
                        Strings.BParameterSymbol.BearingPedestalDepth2,
                        "Dimensions") { RefreshFromContext = false, RevitXml = true };
                }
                return _depth2;
            }
        }

        private BParameter<IBLength> Depth2Parameter
        {
            get { return Parameters.Contains(Depth2Core) ? Depth2Core : BParameter<IBLength>.Empty; }
        }

        private BParameter<IBLength> _width1;
        /// <summary>
        /// RevitXml is set after construction here rather than in the initializer; the outcome
        /// matches the depth parameters.
        /// </summary>
        private BParameter<IBLength> WidthCore1
        {
            get
            {
                if (_width1 == null)
                {
                    _width1 = new BParameter<IBLength>(this, "Bearings_BearingPedestalWidth1",
                        Strings.BParameterSymbol.BearingPedestalWidth1, "Dimensions") { RefreshFromContext = false };
                    _width1.RevitXml = true;
                }
                return _width1;
            }
        }

        private BParameter<IBLength> Width1Parameter
        {
            get { return Parameters.Contains(WidthCore1) ? WidthCore1 : BParameter<IBLength>.Empty; }
        }

        private BParameter<IBLength> _width2;
        private BParameter<IBLength> WidthCore2
        {
            get
            {
                if (_width2 == null)
                {
                    _width2 = new BParameter<IBLength>(this, "Bearings_BearingPedestalWidth2",
                        Strings.BParameterSymbol.BearingPedestalWidth2,
                        "Dimensions") { RefreshFromContext = false };
                    _width2.RevitXml = true;
                }
                return _width2;
            }
        }

        private BParameter<IBLength> Width2Parameter
        {
            get { return Parameters.Contains(WidthCore2) ? WidthCore2 : BParameter<IBLength>.Empty; }
        }

        private BParameter<IBLength> _width;
        /// <summary>
        /// The total width is the only dimension parameter that leaves RefreshFromContext and
        /// RevitXml at their defaults, and it has no guard getter or public property of its own.
        /// </summary>
        private BParameter<IBLength> WidthCore
        {
            get
            {
                if (_width == null)
                {
                    _width = new BParameter<IBLength>(this, "Bearings_BearingPedestalWidth",
                        Strings.BParameterSymbol.BearingPedestalWidth, "Dimensions");
                    // The handler is attached once, when the parameter is first created, and
                    // splits the total evenly: a width of 1.2 sets Width1 to 0.6 and Width2 to
                    // 0.6. Setting Width1 or Width2 directly does not change the total.
                    _width.ValueChanged += ((b, e) =>
                    {
                        Width1 = _width.Value / 2.0;
                        // Copies the half just written to Width1, so the two parts stay equal.
                        Width2 = Width1;
                    });
                }
                return _width;
            }
        }

        private BParameter<IBLength> _height1;
        private BParameter<IBLength> Height1Core
        {
            get
            {
                // The height parameters follow the same lazy pattern as the others and are also
                // hidden with Visible = false.
                return _height1 ?? (_height1 = new BParameter<IBLength>(this, "Bearings_BearingPedestalHeight1",
                    Strings.BParameterSymbol.BearingPedestalHeight1, "Dimensions")
                { RefreshFromContext = false, Visible = false, RevitXml = true });
            }
        }

        private BParameter<IBLength> Height1Parameter
        {
            get { return Parameters.Contains(Height1Core) ? Height1Core : BParameter<IBLength>.Empty; }
        }

        private BParameter<IBLength> _height2;
        private BParameter<IBLength> Height2Core
        {
            get
            {
                return _height2 ?? (_height2 = new BParameter<IBLength>(this, "Bearings_BearingPedestalHeight2",
                    Strings.BParameterSymbol.BearingPedestalHeight2, "Dimensions")
                { RefreshFromContext = false, Visible = false, RevitXml = true });
            }
        }

        private BParameter<IBLength> Height2Parameter
        {
            get { return Parameters.Contains(Height2Core) ? Height2Core : BParameter<IBLength>.Empty; }
        }

        private BParameter<IBLength> _height3;
        private BParameter<IBLength> Height3Core
        {
            get
            {
                return _height3 ?? (_height3 = new BParameter<IBLength>(this, "Bearings_BearingPedestalHeight3",
                    Strings.BParameterSymbol.BearingPedestalHeight3, "Dimensions")
                { RefreshFromContext = false, Visible = false, RevitXml = true });
            }
        }

        private BParameter<IBLength> Height3Parameter
        {
            get { return Parameters.Contains(Height3Core) ? Height3Core : BParameter<IBLength>.Empty; }
        }

        private BParameter<IBLength> _height4;
        private BParameter<IBLength> Height4Core
        {
            get
            {
                return _height4 ?? (_height4 = new BParameter<IBLength>(this, "Bearings_BearingPedestalHeight4",
                    Strings.BParameterSymbol.BearingPedestalHeight4, "Dimensions")
                { RefreshFromContext = false, Visible = false, RevitXml = true });
            }
        }

        private BParameter<IBLength> Height4Parameter
        {
            get { return Parameters.Contains(Height4Core) ? Height4Core : BParameter<IBLength>.Empty; }
        }

        //-------------------------------------------------------- Civil 3D-------------------------------------------------------                   
        protected class BBearingPedestalCivil3D : BElementCivil3D<BBearingPedestal2>
        {
            public BBearingPedestalCivil3D(BBearingPedestal2 BearingPedestal2)
                : base(BearingPedestal2)
            {
            }

            /// <summary>
            /// Looks up the eight dimensions by their parameter key names, in the order the factory
            /// expects: widths, depths, then heights. The solid is placed at the element's
            /// location, converted to a vector, and turned by its azimuth.
            /// </summary>
            public override bool Create()
            {
                var factory = Extension.ExtensionCivil.Factory;
                var solid = factory.CreateBearingPedestalBasic(
                    Element.GetCreateInterfaceValue("Bearings_BearingPedestalWidth1"),
                    Element.GetCreateInterfaceValue("Bearings_BearingPedestalWidth2"),
                    Element.GetCreateInterfaceValue("Bearings_BearingPedestalDepth1"),
                    Element.GetCreateInterfaceValue("Bearings_BearingPedestalDepth2"),
                    Element.GetCreateInterfaceValue("Bearings_BearingPedestalHeight1"),
                    Element.GetCreateInterfaceValue("Bearings_BearingPedestalHeight2"),
                    Element.GetCreateInterfaceValue("Bearings_BearingPedestalHeight3"),
                    Element.GetCreateInterfaceValue("Bearings_BearingPedestalHeight4"),
                    ExtensionCivil.AsVector3d(Element.Location), Element.Azimuth);
                // A null solid is skipped without adding anything, yet the method still returns
                // true.
                if (solid != null)
                {
                    // Gives the solid the configured pedestal color before adding it to the bridge
                    // entity collection.
                    solid.Color = BExCivil3D.AsCivil(BDefaultValue.Extension.Civil3D.Colors.BearingPedestal);
                    factory.CivilBridgeEntity.Add(solid);
                }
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

        //--------------------------------------------------------------Revit--------------------------------------------------------------           

        protected class BBearingPedestalRevit : BElementRevit<BBearingPedestal2>
        {
            public BBearingPedestalRevit(BBearingPedestal2 BearingPedestal)
                : base(BearingPedestal)
            {
            }

            /// <summary>
            /// The straight pedestal family path; UpdateDefaultFamilyPaths assigns it to
            /// DefaultBothCore each time it runs.
            /// </summary>
            BDefaultPathRevit defaultPathRevit = BDefaultPathsRevit.BearingPedestal.Straight;

            protected override void UpdateDefaultFamilyPaths()
            {
                DefaultBothCore = defaultPathRevit;
            }
        }

        /// <summary>
        /// Runs the base initialization first, then updates the element with the BearingPedestal
        /// category type.
        /// </summary>
        protected override void OnInitialized()
        {
            base.OnInitialized();
            Update(ElementCategory.BElementCategory.BElement.Type.BearingPedestal);
        }

        /// <summary>
        /// Supplies the Revit companion, which provides the default family path used for this
        /// pedestal.
        /// </summary>
        protected override IBElementRevit NewRevit()
        {
            var BearingPedestalRevit = new BBearingPedestalRevit(this);
            return BearingPedestalRevit;
        }
    }
}
