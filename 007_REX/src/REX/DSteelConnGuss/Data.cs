/*
 * Holds the input for a gusset-plate steel connection as public fields, grouped into nested
 * parameter classes and enums, with a REXData subclass at the root. OnSetDefaults builds the whole
 * tree again: it creates each parameter object anew, sets the bar type to flange, and gives both
 * plate bolt groups the class name "default" and a zero diameter. Nested constructors create their
 * own sub-objects and lists. After defaults run, the bar, connector, section, bolt group and list
 * fields are non-null, while most strings are still null.
 */
namespace REX.DSteelConnGuss
{
    using System.Collections.Generic;
    using System.Drawing;
    using System.IO;
    using Autodesk.REX.Common;
    using REX.Common;
    using REX.Common.Robot.Tools;

    public class Data : REXData
    {
        /// <summary>
        /// The constructor shown does not create these fields; OnSetDefaults does. Each bar slot
        /// gets its own BarParams instance, so editing one diagonal never changes another.
        /// </summary>
        public Data.GussetFlangeParams gussetFlange;
        public Data.GussetCrossParams gussetCross;
        public Data.PlateParams gussetPlate;
        public Data.GlobalParams globalParams;
        public Data.BarParams post;
        public Data.BarParams diagonalLeft;
        public Data.BarParams diagonalRight;
        public Data.BarParams diagonalUpperLeft;
        public Data.BarParams diagonalLowerLeft;
        public Data.BarParams diagonalUpperRight;
        public Data.BarParams diagonalLowerRight;
        public Data.BarParams flangeLeft;
        public Data.BarParams flangeRight;
        public Data.PlateConnectorsParams plateConnectors;
        public Data.BarTypeParams barType;

        public Data(REXExtension Ext)
            : base(Ext)
        {
            // Only the version number is set here; the parameter objects are created in
            // OnSetDefaults.
            VersionCurrent = 1L;
        }

        protected override void OnSetDefaults(REXUnitsSystemType UnitsSystem)
        {
            // The local named empty holds the text "default", which becomes the class name of both
            // plate bolt groups below.
            string empty = "default";
            // Every field gets a fresh object, so calling this again throws away all earlier
            // values instead of merging with them.
            this.globalParams = new Data.GlobalParams();
            this.gussetFlange = new Data.GussetFlangeParams();
            this.gussetCross = new Data.GussetCrossParams();
            this.gussetPlate = new Data.PlateParams();
            this.post = new Data.BarParams();
            this.diagonalLeft = new Data.BarParams();
            this.diagonalRight = new Data.BarParams();
            this.diagonalUpperLeft = new Data.BarParams();
            this.diagonalLowerLeft = new Data.BarParams();
            this.diagonalUpperRight = new Data.BarParams();
            this.diagonalLowerRight = new Data.BarParams();
            this.flangeLeft = new Data.BarParams();
            this.flangeRight = new Data.BarParams();
            this.plateConnectors = new Data.PlateConnectorsParams();
            this.barType = Data.BarTypeParams.flange;
            // The other bolt fields keep their C# defaults: nb, e1, e2 and the indexes are zero,
            // diam is null and pp is an empty list.
            this.plateConnectors.hBolts.className = empty;
            this.plateConnectors.hBolts.diameter = 0.0;
            this.plateConnectors.vBolts.className = empty;
            this.plateConnectors.vBolts.diameter = 0.0;
        }

        protected override bool OnSave(ref BinaryWriter Data)
        {
            return true;
        }

        protected override bool OnLoad(ref BinaryReader Data)
        {
            return true;
        }

        public class BarParams
        {
            /// <summary>
            /// The constructor sets neither exist nor fixType, so exist starts false and fixType
            /// starts at bolted, the enum's zero value.
            /// </summary>
            public bool exist;
            public Data.FixTypeParams fixType;
            public Data.DiagParams bar;
            public Data.ConnectorParams connector;

            /// <summary>
            /// Creates bar and connector up front, so callers can assign into them without null
            /// checks.
            /// </summary>
            public BarParams()
            {
                this.bar = new Data.DiagParams();
                this.connector = new Data.ConnectorParams();
            }
        }

        public class ConnectorParams
        {
            public double diameter;
            public string diam;
            public int diam_idx;
            public int class_idx;
            public string cls;
            public int nb;
            public double e1;
            public double e2;
            public double l1;
            public double l2;
            public double DimensionA;
            public double DimensionB;
            public bool b_weld_exist;
            /// <summary>
            /// Starts empty; nothing here ties its length to nb.
            /// </summary>
            public List<double> spacing;

            public ConnectorParams()
            {
                this.spacing = new List<double>();
            }
        }

        public enum BarTypeParams
        {
            /// <summary>
            /// flange is the zero value, and it is also the value OnSetDefaults gives barType.
            /// </summary>
            flange,
            diagonal,
            post,
        }

        public enum DiagPosition
        {
            /// <summary>
            /// long_arm is the zero value, so a new DiagParams starts in this position.
            /// </summary>
            long_arm,
            long_arm_rot,
            short_arm,
            short_arm_rot,
            isosceles,
            isosceles_rot,
            web,
            flange,
            flange_rot,
        }

        public class DiagParams
        {
            public double alfa;
            public double ec;
            public Data.DiagPosition diagPosition;
            public SectionParams section;

            public DiagParams()
            {
                this.section = new SectionParams();
            }
        }

        public enum FixTypeParams
        {
            /// <summary>
            /// HINGE and FIX reuse the values of bolted and welded, so a comparison cannot tell an
            /// alias from its member, and a new field of this type reads as bolted.
            /// </summary>
            bolted,
            welded,
            // The joint's names: a hinged end is bolted, a fixed end welded.
            HINGE = bolted,
            FIX = welded,
        }

        public class GlobalParams
        {
            /// <summary>
            /// code is never assigned here, so it stays 0, a value that no named JointCodeNumber
            /// member has.
            /// </summary>
            public Data.JointCodeNumber code;
            public bool isFromStructure;
            public ConnectionType connectionType;
            public string[] availableMaterials;
            public string[] boltsDimensionNamesVector;
            public string[] boltsClassVector;
            public List<double> boltsDimensionsVector;
            public System.Drawing.Point Location;

            public GlobalParams()
            {
                // Each array starts with one null slot instead of being empty, so Length is 1
                // until a real array is assigned.
                this.availableMaterials = new string[1];
                this.boltsDimensionNamesVector = new string[1];
                this.boltsClassVector = new string[1];
                this.boltsDimensionsVector = new List<double>();
                this.Location = new System.Drawing.Point(1, 1);
            }

            public enum ConnectionType
            {
                /// <summary>
                /// simple is the zero value, so a new GlobalParams reports a simple connection.
                /// </summary>
                simple,
                flange,
                cross,
            }
        }

        public enum GussCrossProfCutParams
        {
            UperLeft_LowerRight,
            LowerLeft_UperRight,
            allCutted,
        }

        public class GussetCrossParams
        {
            /// <summary>
            /// The class has no constructor, so this starts at UperLeft_LowerRight, the zero value.
            /// </summary>
            public Data.GussCrossProfCutParams profileCut;
        }

        public class GussetFlangeParams
        {
            public bool isContinuous12line;
        }

        public enum JointCodeNumber
        {
            /// <summary>
            /// Every member has an explicit value, so its stored number does not depend on
            /// declaration order.
            /// </summary>
            NF_P22_250 = 0x1f5,
            NF_P22_255 = 0x1f6,
            NF_P22_258 = 0x1f7,
            NF_P22_430 = 0x1f8,
            NF_P22_460 = 0x1f9,
            GER = 0x1fa,
            USA = 0x1fb,
            PN03200 = 0x1fc,
            BEL = 0x1fd,
            ESP = 0x1fe,
            ITALY = 0x1ff,
            UK = 0x200,
            NORGE = 0x201,
            EURO = 0x202,
            CM66 = 0x203,
            SOLRADEX = 0x205,
            LRFD = 0x206,
            BS5950 = 0x207,
            PN03215 = 0x208,
            SNIP = 0x209,
            CAN = 0x20a,
            EURO2004 = 0x20b,
            EURO2004_POL = 0x20c,
            EURO2004_ESP = 0x20d,
            EURO2004_FRA = 0x20e,
        }

        public class PlateBoltsParams
        {
            public string className;
            public int class_idx;
            public double diameter;
            public string diam;
            public int diam_idx;
            public int nb;
            public double e1;
            public double e2;
            public List<double> pp;

            public PlateBoltsParams()
            {
                // Created empty so entries can be added at once; nothing links its length to nb.
                this.pp = new List<double>();
            }
        }

        public class PlateConnectorsParams
        {
            public double thickA;
            public double thickB;
            public Data.PlateBoltsParams hBolts;
            public Data.PlateBoltsParams vBolts;
            public WeldsConnType weldType;
            public bool isPlateToMainCorner;

            public PlateConnectorsParams()
            {
                // Both bolt groups are created here, and OnSetDefaults relies on that when it
                // writes their class names and diameters.
                this.hBolts = new Data.PlateBoltsParams();
                this.vBolts = new Data.PlateBoltsParams();
            }

            public enum WeldsConnType
            {
                butt,
                fillet,
            }
        }

        /// <summary>
        /// There is no constructor, so materialName starts null, fixType starts at bolted and
        /// profilePosition starts at vertical.
        /// </summary>
        public class PlateParams
        {
            public string materialName;
            public double lp;
            public double hp;
            public double tp;
            public double h1;
            public double h2;
            public double h3;
            public double h4;
            public double v1;
            public double v2;
            public double v3;
            public double v4;
            public double ev;
            public double eh;
            public double e0;
            public Data.FixTypeParams fixType;
            public ProfilePosition profilePosition;

            public enum ProfilePosition
            {
                vertical,
                diagonal,
            }
        }

        /// <summary>
        /// count starts at zero, and the class holds nothing else.
        /// </summary>
        public class RobotValueArayParams
        {
            public int count;
        }
    }
}
