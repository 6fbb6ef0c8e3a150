// revit
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
// other
using Autodesk.REX.Common;
using REX.API;
using REX.Common;

namespace REX.DReinfBeam
{
    /// <summary>
    /// Container for Beam Geometry data.
    /// </summary>
    public class DataGeometry : REXElementData
    {
        #region Member variables
        /// <summary>
        /// Default support width.
        /// </summary>
        public double DefaultSupportWidth;
        
        /// <summary>
        /// Type of Support
        /// </summary>
        public eBeamSupport DefaultSupportType = eBeamSupport.Beam;

        /// <summary>
        /// Type of middle support
        /// </summary>
        public eBeamSupport DefaultSupportMiddleType = eBeamSupport.Connected;
        
        /// <summary>
        /// Default span width.
        /// </summary>
        public double DefaultSpanWidth;
        
        /// <summary>
        /// Beam section type.
        /// </summary>
        public eBeamSection Section;

        /// <summary>
        /// Beam weidth.
        /// </summary>
        public double GeomBBeam;
        
        /// <summary>
        /// Beam height.
        /// </summary>
        public double GeomHBeam;

        /// <summary>
        /// Total beam length.
        /// </summary>
        public double GeomLength;

        /// <summary>
        /// Corner height (L section).
        /// </summary>
        public double GeomH1;
        
        /// <summary>
        /// Corner width right (L section).
        /// </summary>
        public double GeomL1;
        
        /// <summary>
        /// Corner width left (L section).
        /// </summary>
        public double GeomL2;

        /// <summary>
        /// Number of spans
        /// </summary>
        public int GeomNumberSpan;

        /// <summary>
        /// Number of supports
        /// </summary>
        public int GeomNumberSupp;

        /// <summary>
        /// Outline contour.
        /// </summary>
        public double[] OutlineContur;

        /// <summary>
        /// Main span dimensions
        /// </summary>
        public double[] GeomSpan;

        /// <summary>
        /// Support widths
        /// </summary>
        public double[] GeomSupp;

        /// <summary>
        /// Span support clear width
        /// </summary>
        public double[] GeomSpanSupp;

        /// <summary>
        /// Connection type flags
        /// </summary>
        public TypeSupportConnect[] GeomSuppConnect;

        /// <summary>
        /// Support type flags (Legacy)
        /// </summary>
        private bool[] legacySupportSeparate;

        /// <summary>
        /// Short description.
        /// </summary>
        private string shortDescription;
        
        /// <summary>
        /// Offset in X, USED only in interface.
        /// </summary>
        public double Xoffset;

        /// <summary>
        /// Offset in Y, USED only in interface.
        /// </summary>
        public double Yoffset;
        #endregion
        #region Constructors
        /// <summary>
        /// Default constructor for class DataGeometry.
        /// </summary>
        public DataGeometry() 
            : base()
        {
            // initialize this class
            Clear();
        }
        #endregion
        #region Public functions
        /// <summary>
        /// Sets default input data.
        /// </summary>
        public void Clear()
        {
            // GeomSuppConnect and the default support fields are left untouched here, so they keep
            // earlier values after a clear.
            Section = eBeamSection.Null;

            GeomBBeam = 0.0;
            GeomHBeam = 0.0;
            GeomLength = 0.0;
            GeomH1 = 0.0;
            GeomL1 = 0.0;
            GeomL2 = 0.0;
            GeomNumberSpan = 0;
            GeomNumberSupp = 0;
            GeomSpan = null;
            GeomSupp = null;
            GeomSpanSupp = null;

            OutlineContur = null;

            Xoffset = 0.0;
            Yoffset = 0.0;
        }
        /// <summary>
        /// Sets default input data.
        /// </summary>
        /// <param name="num">Parameter</param>
        public void Clear(int num)
        {
            // call for basic clear
            Clear();

            // set geometry
            GeomSpan = new double[num];
            // There is one more support than spans: n spans lie between n + 1 supports. For
            // example, 2 spans need 3 support widths.
            GeomSupp = new double[num + 1];
            GeomSpanSupp = new double[num];
        }
        /// <summary>
        /// Sets defaults data for container.
        /// </summary>
        public void SetDefault()
        {
            // This fills in a section type only when none is set, and it leaves every other value
            // as it is.
            if (Section == eBeamSection.Null)
                Section = eBeamSection.Rectangular;
        }
        /// <summary>
        /// Sets default input data.
        /// </summary>
        public void SetDefault(REXInterfaceType ItfType, REXUnitsSystemType UnitSystem)
        {
            // defaults in the detailing host only (its handler is the one caller, with the host's type)
            if (ItfType == REXInterfaceType.SOLRADEX)
            {
                // concrete section type
                Section = eBeamSection.Rectangular;

                // units
                if (UnitSystem == REXUnitsSystemType.METRIC)
                {
                    // These metric defaults give one span with two supports. The span clear width
                    // is 3.30 - 0.30 = 3.00.
                    DefaultSpanWidth = 3.30;
                    DefaultSupportWidth = 0.30;
                    GeomBBeam = 0.40;
                    GeomHBeam = 0.60;
                    GeomLength = 3.60;
                    GeomH1 = 0.45;
                    GeomL1 = 0.10;
                    GeomL2 = 0.10;
                    GeomNumberSpan = 1;
                    GeomNumberSupp = 2;
                    GeomSpan = new double[] { DefaultSpanWidth };
                    GeomSupp = new double[] { DefaultSupportWidth, DefaultSupportWidth };
                    GeomSpanSupp = new double[] { DefaultSpanWidth - DefaultSupportWidth };
                    // The metric and imperial defaults differ in connection type. Metric uses
                    // DOWN_INCLUDE and imperial uses DOWN_SEPERATE.
                    GeomSuppConnect = new TypeSupportConnect[] { TypeSupportConnect.DOWN_INCLUDE, TypeSupportConnect.DOWN_INCLUDE };
                }
                else if (UnitSystem == REXUnitsSystemType.IMPERIAL)
                {
                    // These imperial defaults are the same layout in metres: 11 ft span, 1 ft
                    // supports and 16 in by 24 in section. The clear width is 3.3528 - 0.3048 =
                    // 3.048 (10 ft).
                    DefaultSpanWidth = 3.3528;
                    DefaultSupportWidth = 0.3048;
                    GeomBBeam = 0.4064;
                    GeomHBeam = 0.6096;
                    GeomLength = 3.6576;
                    GeomH1 = 0.4572;
                    GeomL1 = 0.1016;
                    GeomL2 = 0.1016;
                    GeomNumberSpan = 1;
                    GeomNumberSupp = 2;
                    GeomSpan = new double[] { DefaultSpanWidth };
                    GeomSupp = new double[] { DefaultSupportWidth, DefaultSupportWidth };
                    GeomSpanSupp = new double[] { DefaultSpanWidth - DefaultSupportWidth };
                    GeomSuppConnect = new TypeSupportConnect[] { TypeSupportConnect.DOWN_SEPERATE, TypeSupportConnect.DOWN_SEPERATE };
                }
            }
        }
        /// <summary>
        /// Save container data to stream.
        /// </summary>
        /// <param name="Data">Stream for saving parameter data</param>
        /// <param name="version">Version</param>
        public void Save(System.IO.BinaryWriter Data,
            double version)
        {
            // save values
            Save(Data);

            // save values
			Data.Write((int)Section);
            // The versioned block is written after the common block. Load(reader, version) reads
            // it in this same order, and only when the version is 8.0 or higher.
            Data.Write(GeomH1);
            Data.Write(GeomL1);
            Data.Write(GeomL2);
            Data.Write(DefaultSpanWidth);
            Data.Write(DefaultSupportWidth);
            Data.Write((int)DefaultSupportType);
            Data.Write((int)DefaultSupportMiddleType);
		}
        /// <summary>
        /// Save container data to stream.
        /// </summary>
        /// <param name="Data">Stream for saving parameter data</param>
        public void Save(System.IO.BinaryWriter Data)
        {
            // save values
			Data.Write(GeomBBeam);
            Data.Write(GeomHBeam);
            Data.Write(GeomLength);
            // The counts are written before the arrays because Load uses them to size the arrays.
            // Each array must hold at least as many items as its count.
            Data.Write(GeomNumberSpan);
            Data.Write(GeomNumberSupp);

            // arrays
            for (int i = 0; i < GeomNumberSpan; i++)
            {
                // Each span writes its span value and its clear width interleaved, and Load reads
                // them back in pairs in this order.
                Data.Write(GeomSpan[i]);
                Data.Write(GeomSpanSupp[i]);
            }
            for (int i = 0; i < GeomNumberSupp; i++)
            {
                Data.Write(GeomSupp[i]);
                // A false boolean fills the slot where a per-support flag used to be stored, which
                // keeps the byte layout readable by Load and by older files.
                Data.Write((bool)false); // for historical purpose, the space will remain used
            }
            // Connection types come last, as ints. Load reads them only for files of version 6 or
            // higher.
            for (int i = 0; i < GeomNumberSupp; i++)
                Data.Write((int)GeomSuppConnect[i]);
		}
        /// <summary>
        /// Load container data from stream.
        /// </summary>
        /// <param name="Data">Stream for reading parameter data</param>
        /// <param name="version">Version</param>
        public void Load(System.IO.BinaryReader Data, double version)
        {
            // load common
            Load(Data);

            // load
            if (version >= 8.0)
            {
                Section = (eBeamSection)Data.ReadInt32();
                GeomH1 = Data.ReadDouble() * BeamDesign.BeamDesignData.LegacyLengthScale;
                GeomL1 = Data.ReadDouble() * BeamDesign.BeamDesignData.LegacyLengthScale;
                GeomL2 = Data.ReadDouble() * BeamDesign.BeamDesignData.LegacyLengthScale;
                DefaultSpanWidth = Data.ReadDouble() * BeamDesign.BeamDesignData.LegacyLengthScale;
                DefaultSupportWidth = Data.ReadDouble() * BeamDesign.BeamDesignData.LegacyLengthScale;
                DefaultSupportType = (eBeamSupport)Data.ReadInt32();
                DefaultSupportMiddleType = (eBeamSupport)Data.ReadInt32();
            }
        }
        /// <summary>
        /// Loads container data from stream.
        /// </summary>
        /// <param name="Data">Stream for reading parameter data</param>
        public void Load(System.IO.BinaryReader Data)
        {
            // load
            GeomBBeam = Data.ReadDouble() * BeamDesign.BeamDesignData.LegacyLengthScale;
            GeomHBeam = Data.ReadDouble() * BeamDesign.BeamDesignData.LegacyLengthScale;
            GeomLength = Data.ReadDouble() * BeamDesign.BeamDesignData.LegacyLengthScale;

            // Array sizes come from the stream. A negative count makes array allocation throw.
            GeomNumberSpan = Data.ReadInt32();
            GeomNumberSupp = Data.ReadInt32();

            GeomSpan = new double[GeomNumberSpan];
            GeomSupp = new double[GeomNumberSupp];
            GeomSpanSupp = new double[GeomNumberSpan];
            GeomSuppConnect = new TypeSupportConnect[GeomNumberSupp];

            // The legacy per-support flags are always read to keep the stream position, even when
            // the version 6 connection block follows.
            legacySupportSeparate = new bool[GeomNumberSupp];
            for (int i = 0; i < GeomNumberSpan; i++)
            {
                GeomSpan[i] = Data.ReadDouble() * BeamDesign.BeamDesignData.LegacyLengthScale;
                GeomSpanSupp[i] = Data.ReadDouble() * BeamDesign.BeamDesignData.LegacyLengthScale;
            }
            for (int i = 0; i < GeomNumberSupp; i++)
            {
                GeomSupp[i] = Data.ReadDouble() * BeamDesign.BeamDesignData.LegacyLengthScale;
                legacySupportSeparate[i] = Data.ReadBoolean();
            }

            // loaded file version has been 6+
            if (BeamDesign.BeamDesignData.FileVersion >= 6)
            {
                // load in new version
                for (int i = 0; i < GeomNumberSupp; i++)
                    GeomSuppConnect[i] = (TypeSupportConnect)Data.ReadInt32();
            }
            else
            {
                // loaded file version was old, acquaire variables according to outdated one
                for (int i = 0; i < GeomNumberSupp; i++)
                {
                    // Before version 6 the connection type is derived from the flag: true maps to
                    // DOWN_SEPERATE and false maps to DOWN_JOINT.
                    if (legacySupportSeparate[i] == true)
                        GeomSuppConnect[i] = TypeSupportConnect.DOWN_SEPERATE;
                    else
                        GeomSuppConnect[i] = TypeSupportConnect.DOWN_JOINT;
                }
            }
        }
        /// <summary>
        /// Compares this and other class and returns true if identical.
        /// </summary>
        /// <param name="cntr1">Left object</param>
        /// <param name="cntr2">Right object</param>
        /// <returns>True if both objects are identical</returns>
        public static bool operator ==(DataGeometry cntr1, DataGeometry cntr2)
        {
            // both valid
            if ((object)cntr1 != null && (object)cntr2 != null)
            {
                // test section type
                if (cntr1.Section != eBeamSection.Null && cntr2.Section != eBeamSection.Null)
                {
                    // The section type is compared only when both sides have one set, so a cleared
                    // container with a Null section matches a container of any section type.
                    if (cntr1.Section != cntr2.Section) return false;
                }

                // generic
                if (System.Math.Abs(cntr1.GeomBBeam - cntr2.GeomBBeam) > 1.0 * 10e-6) return false;                
                if (System.Math.Abs(cntr1.GeomHBeam - cntr2.GeomHBeam) > 1.0 * 10e-6) return false;                
                if (System.Math.Abs(cntr1.GeomLength - cntr2.GeomLength) > 1.0 * 10e-6) return false;

                // corners (L)
                if (cntr1.Section == eBeamSection.LshapeLeft)
                {
                    if (System.Math.Abs(cntr1.GeomH1 - cntr2.GeomH1) > 1.0 * 10e-6) return false;
                    if (System.Math.Abs(cntr1.GeomL1 - cntr2.GeomL1) > 1.0 * 10e-6) return false;
                }
                // The L and T corner checks use only the first operand's section, so with one
                // section Null these checks follow the other operand's type.
                if (cntr1.Section == eBeamSection.LshapeRight)
                {
                    if (System.Math.Abs(cntr1.GeomH1 - cntr2.GeomH1) > 1.0 * 10e-6) return false;
                    if (System.Math.Abs(cntr1.GeomL2 - cntr2.GeomL2) > 1.0 * 10e-6) return false;
                }

                // corners (T)
                if (cntr1.Section == eBeamSection.Tshape)
                {
                    // T sections compare the corner height only when the loaded file version is 14
                    // or higher, so older files match on corner height whatever it holds.
                    if (BeamDesign.BeamDesignData.FileVersion >= 14 && System.Math.Abs(cntr1.GeomH1 - cntr2.GeomH1) > 1.0 * 10e-6) return false;

                    // A T-section flange width of zero on either side is treated as unset and
                    // matches any width on the other side.
                    if (cntr1.GeomL1 > 1.0 * 10e-6 && cntr2.GeomL1 > 1.0 * 10e-6 && System.Math.Abs(cntr1.GeomL1 - cntr2.GeomL1) > 1.0 * 10e-6) return false;
                    if (cntr1.GeomL2 > 1.0 * 10e-6 && cntr2.GeomL2 > 1.0 * 10e-6 && System.Math.Abs(cntr1.GeomL2 - cntr2.GeomL2) > 1.0 * 10e-6) return false;
                }

                // Counts must match before the arrays are indexed, because the loops below take
                // their bounds from cntr1 and index both sides.
                if (System.Math.Abs(cntr1.GeomNumberSpan - cntr2.GeomNumberSpan) > 1.0 * 10e-6) return false;
                if (System.Math.Abs(cntr1.GeomNumberSupp - cntr2.GeomNumberSupp) > 1.0 * 10e-6) return false;

                // The arrays must hold at least GeomNumberSpan and GeomNumberSupp items, or the
                // indexing here throws.
                for (int i = 0; i < cntr1.GeomNumberSpan; i++)
                {
                    if (System.Math.Abs(cntr1.GeomSpan[i] - cntr2.GeomSpan[i]) > 1.0 * 10e-6) return false;
                    if (System.Math.Abs(cntr1.GeomSpanSupp[i] - cntr2.GeomSpanSupp[i]) > 1.0 * 10e-6) return false;
                }

                for (int i = 0; i < cntr1.GeomNumberSupp; i++)
                {
                    if (cntr1.GeomSuppConnect[i] != cntr2.GeomSuppConnect[i]) return false;
                    if (System.Math.Abs(cntr1.GeomSupp[i] - cntr2.GeomSupp[i]) > 1.0 * 10e-6) return false;
                }
            }

            // NOT all valid 
            if ((object)cntr1 != null && (object)cntr2 == null) return false;
            if ((object)cntr2 != null && (object)cntr1 == null) return false;
            if ((object)cntr1 == null) return true;
            
            // offset
            if (System.Math.Abs(cntr1.Xoffset - cntr2.Xoffset) > 1.0 * 10e-6) return false;
            if (System.Math.Abs(cntr1.Yoffset - cntr2.Yoffset) > 1.0 * 10e-6) return false;
            return true;
        }
        /// <summary>
        /// Compares this and other class and returns true if different.
        /// </summary>
        /// <param name="cntr1">Left object</param>
        /// <param name="cntr2">Right object</param>
        /// <returns>True if both objects are different</returns>
        public static bool operator !=(DataGeometry cntr1, DataGeometry cntr2)
        {
            // not identical
            if (cntr1 == cntr2) return false;
            return true;
        }
        #endregion
        #region Properties
        /// <summary>
        /// Sets short name.
        /// </summary>
        public string SetShortDescription
        {
            set
            {
                shortDescription = value;
            }
        }
        #endregion
        #region Overrides
        /// <summary>
        /// Gets short name.
        /// </summary>
        /// <returns>Sets short name</returns>
        public override string GetShortDescription()
        {
            // This returns null until SetShortDescription has been assigned, because Clear does
            // not set it.
            return shortDescription;
        }
        #endregion
    }
}
