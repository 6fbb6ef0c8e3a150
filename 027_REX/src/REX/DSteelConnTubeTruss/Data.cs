/*
 * Holds the tube-truss connection's parameters: global options, chord and post bars, three
 * diagonals and brackets, each built from the nested parameter classes. OnSetDefaults creates
 * fresh instances of all of these, and the constructor sets the data version to 1. Of these
 * values, only GeomGroupsCount goes through OnSave and OnLoad.
 */
using REX.Common;
using Autodesk.REX.Common;
using REX.Common.Robot.Tools;

using System.Drawing;
using System.IO;
using BinaryReader = System.IO.BinaryReader;
using BinaryWriter = System.IO.BinaryWriter;


namespace REX.DSteelConnTubeTruss
{
    /// <summary>
    /// Contains data regarding node and structure.
    /// </summary>
    public class Data : REXData
    {
        public string[] availableMaterials = null;

        public double ReferenceValue = (double)0;
        public int GeomGroupsCount = 0;
        public GlobalParams global = null;
        public BarParams flange = null;
        public BarParams post = null;
        public DiagonalParams diagLeft = null;
        public DiagonalParams diagRight = null;
        public DiagonalParams diagLeftLower = null;
        public BracketsParams brackets = null;
        public double GeneralValue = 0;


        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="Ext">The main instance of the extension.</param>
        public Data(REXExtension Ext)
            : base(Ext)
        {
            // The version number is set to 1.
            VersionCurrent = 1;
        }

        protected override void OnSetDefaults(REXUnitsSystemType UnitsSystem)
        {
            global = new GlobalParams();
            flange = new BarParams();
            post = new BarParams();
            diagLeft = new DiagonalParams();
            diagRight = new DiagonalParams();
            diagLeftLower = new DiagonalParams();
            brackets = new BracketsParams();

            // Nothing follows this return, so every unit system gets the same defaults.
            if (UnitsSystem == REXUnitsSystemType.UNITS_SI)
                return;
        }

        protected override bool OnSave(ref BinaryWriter Data)
        {
            // Only GeomGroupsCount is written. OnLoad reads back exactly one Int32, so both
            // methods must change together to keep saved data readable.
            Data.Write(GeomGroupsCount);

            return true;
        }

        protected override bool OnLoad(ref BinaryReader Data)
        {
            GeomGroupsCount = Data.ReadInt32();

            return true;
        }

        public enum ChordProfType
        { 
                chord_Prof_O,
                chord_Prof_R,
                chord_Prof_I,
                chord_Prof_NONE
        }
        
        public enum TubeType
        { 
            tube_T,
            tube_Y,
            tube_X,
            tube_N,
            tube_K,
            tube_KT,
            tube_NONE 
        }


        /// <summary>
        /// General Params
        /// </summary>
        public class GlobalParams
        {
            /// <summary>
            /// The dialog position starts at (1, 1).
            /// </summary>
            public System.Drawing.Point Location = new System.Drawing.Point(1, 1);
            public string[] availableMaterials = { "default" };
            public bool isFromStructure = false;
            /// <summary>
            /// New global parameters start with the T tube type.
            /// </summary>
            public TubeType tubeType = REX.DSteelConnTubeTruss.Data.TubeType.tube_T;
        }

        /// <summary>
        /// For chord or post.
        /// </summary>
        public class BarParams
        {
            /// <summary>
            /// The constructor gives each bar its own SectionParams, which in turn creates its own
            /// Dimens.
            /// </summary>
            public SectionParams section;
            public bool exist = false;
            public double Length = 0;

            public BarParams()
            {
                section = new SectionParams();
            }
        }

        /// <summary>
        /// For Plates.
        /// </summary>
        public class Plate
        {
            public double length = 0;
            public double height = 0;
            public double thick = 0;
            public bool exist = false;
            public string materialName;
        }

        /// <summary>
        /// For diagonals.
        /// </summary>
        public class DiagonalParams
        {
            public BarParams bar;
            public double alpha = 0;
            public double Gap = 0;
            public double Height = 0;

            public DiagonalParams()
            {
                // Each diagonal gets its own bar parameters, so changing one diagonal's section
                // does not affect another.
                bar = new BarParams();
            }
        }

        public class BracketsParams
        {
            public Plate bracketV;
            public Plate bracketH;
            public double BracketOffset = 0;

            public BracketsParams()
            {
                // Both bracket plates are created up front with exist false. Their materialName
                // stays null until set.
                bracketH = new Plate();
                bracketV = new Plate();
            }
        }
    }
}
