/*
 * Holds the cross-section and height data of a reinforced column element. It provides default
 * value sets per host and unit system, a versioned binary format and an equality test with a
 * tolerance. Save writes a fixed head of five values and then extra blocks gated on the data
 * version (above 7, 14, 19 and 22), and Load reads the same blocks back in the same order, so the
 * two must stay in step field by field. Load multiplies lengths read from the stream by
 * ColumnReinforcementData.LengthScale, except the reference point and the real element height. The
 * == operator compares only the dimensions each section type uses, and IsFullSupportedGeom reports
 * false for a fixed set of section types and shapes.
 */
using System;
using System.IO;

using REX.API;
using REX.Common;
using Autodesk.REX.Common;
using ReinforcedColumn;

namespace REX.DReinfColumn
{
    /// <summary>
    /// Класс, описывающий геометрию
    /// </summary>
    public class DataGeometry : REXElementData
    {
        /// <summary>
        /// Absolute margin for every double comparison in this class: two values count as equal
        /// when they differ by at most 0.00001, e.g. heights 3.8 and 3.800004 match.
        /// </summary>
        private const double Tolerance = 0.00001;

        /// <summary>
        /// Text returned by GetShortDescription; it is set only through the write-only
        /// SetShortDescription property, and Clear does not reset it nor Save store it.
        /// </summary>
        private string shortDescription;

        // Тип сечения
        public int SectType;
        // Габариты
        public double B;
        public double H;
        public double h1 = 0;
        public double l1 = 0;
        public double l2 = 0;
        public double h2 = 0;
        public double Rad = 0;
        public double Height = 0;
        public double H_beam = 0;
        public double H_slab = 0;
        // Координаты контура
        public double[] Section = new double[] {};
        // Опорная плоскость 
        public double BottomLevel;
        // Направления осей
        public String AxisX;
        public String AxisY;
        /// <summary>
        /// Clear resets this to 6, it is stored from version 14 on, and == compares it only for
        /// section type 12.
        /// </summary>
        public int BarCount = 6;
        /// <summary>
        /// Stored from version 14 on; the == operator does not look at these three flags.
        /// </summary>
        public bool B_fixed = true;
        public bool H_fixed = true;
        public bool Rad_fixed = true;

        /// <summary>
        /// Stored as a length-prefixed list of doubles from version 19 on; Load reads the values
        /// without LengthScale, and a null array is written as count 0, so it reloads as an empty
        /// array.
        /// </summary>
        public double[] BottomRefPt = new double[] { };

        /// <summary>
        /// A value at or below Tolerance, such as the default 0, makes == skip comparing this
        /// field; it is stored from version 22 on and read without LengthScale.
        /// </summary>
        public double RealElemHeight = 0;


        /// <summary>
        /// Runs Clear so the axis strings start as empty strings rather than null, as the field
        /// initializers alone would leave them.
        /// </summary>
        public DataGeometry()
        {
            Clear();
        }

        /// <summary>
        /// Resets every stored field to zero, an empty value or its default (BarCount 6, the three
        /// fixed flags true); shortDescription is left as it is.
        /// </summary>
        public void Clear()
        {
            // Габариты
            SectType = 0;
            B = 0;
            H = 0;
            h1 = 0;
            l1 = 0;
            l2 = 0;
            Rad = 0;
            Height = 0;
            H_beam = 0;
            H_slab = 0;
            Section = new double[0] { };
            BottomLevel = 0;
            AxisX = "";
            AxisY = "";
            h2 = 0;
            BarCount = 6;
            B_fixed = true;
            H_fixed = true;
            Rad_fixed = true;
            BottomRefPt = new double[0];

            RealElemHeight = 0;
        }

        public void SetDefault()
        {
        }

        /// <summary>
        /// Brings the derived values up to date after the bar library changed: the geometry holds
        /// none (its dimensions are read from the element), so nothing changes.
        /// </summary>
        public void Update()
        {
        }
        /// <summary>
        /// Fills sample dimensions for the given host and unit system; only Revit or Robot with
        /// Metric or US change anything, and other combinations leave the fields as they are. The
        /// Revit branch sets the axis names but not h2, the Robot branch sets h2 but not the axes,
        /// and neither touches BarCount, the fixed flags or the reference point.
        /// </summary>
        public void SetDefault(REXInterfaceType ItfType, REXUnitsSystemType UnitSystem)
        {
            if (ItfType == REXInterfaceType.Revit)
            {
                if (UnitSystem == REXUnitsSystemType.Metric)
                {
                    // For section type 2, == compares H and B besides the height.
                    SectType = 2;
                    B = 0.4;
                    H = 0.6;
                    h1 = 0.4;
                    l1 = 0.1;
                    l2 = 0.1;
                    Rad = 0.2;
                    Height = 3.8;
                    H_beam = 0.6;
                    H_slab = 0.2;
                    BottomLevel = 0;
                    AxisX = "X";
                    AxisY = "Y";
                }

                else if (UnitSystem == REXUnitsSystemType.US)
                {
                    // The US values go straight into the same fields; no unit conversion happens
                    // here.
                    SectType = 2;
                    B = 0.4064;
                    H = 0.6096;
                    h1 = 0.4064;
                    l1 = 0.1016;
                    l2 = 0.1016;
                    Rad = 0.2032;
                    Height = 3.8608;
                    H_beam = 0.6096;
                    H_slab = 0.2032;
                    BottomLevel = 0;
                    AxisX = "X";
                    AxisY = "Y";
                }
            }

            else if (ItfType == REXInterfaceType.Robot)
            {
                if (UnitSystem == REXUnitsSystemType.Metric)
                {
                    SectType = 2;
                    B = 0.4;
                    H = 0.6;
                    // Unlike the Revit defaults, h1 equals h2 here, so a type 4 section with these
                    // values makes IsFullSupportedGeom return true.
                    h1 = 0.15;
                    h2 = 0.15;
                    l1 = 0.15;
                    l2 = 0.15;
                    Rad = 0.2;
                    Height = 3.8;
                    H_beam = 0.6;
                    H_slab = 0.2;
                    BottomLevel = 0;
                }

                else if (UnitSystem == REXUnitsSystemType.US)
                {
                    SectType = 2;
                    B = 0.4064;
                    H = 0.6096;
                    h1 = 0.1016;
                    h2 = 0.1016;
                    l1 = 0.1016;
                    l2 = 0.1016;
                    Rad = 0.2032;
                    Height = 3.8608;
                    H_beam = 0.6096;
                    H_slab = 0.2032;
                    BottomLevel = 0;
                }
            }
       }

        /// <summary>
        /// Writes the version-independent head: SectType as an Int32, then B, H, Rad and Height as
        /// doubles; Load(BinaryReader) reads exactly this sequence.
        /// </summary>
        public void Save(BinaryWriter Data)
        {
            Data.Write(SectType);
            Data.Write(B);
            Data.Write(H);
            Data.Write(Rad);
            Data.Write(Height);
        }

        /// <summary>
        /// Appends blocks whose presence depends on Version, e.g. Version 15 writes the head and
        /// the blocks for above 7 and above 14, but not the reference point or RealElemHeight;
        /// Load(BinaryReader, double) must get the same Version to read it back.
        /// </summary>
        public void Save(BinaryWriter Data, double Version)
        {
            Save(Data);

            if (Version > 7.0)
            {
                Data.Write(h1);
                Data.Write(l1);
                Data.Write(l2);
                Data.Write(H_beam);
                Data.Write(H_slab);
                Data.Write(BottomLevel);
                // AxisX and AxisY must not be null here, since BinaryWriter.Write(string) throws
                // on null; Clear sets them to empty strings.
                Data.Write(AxisX);
                Data.Write(AxisY);
            }

            if (Version > 14.0)
            {
                Data.Write(h2);
                Data.Write(BarCount);
                Data.Write(B_fixed);
                Data.Write(H_fixed);
                Data.Write(Rad_fixed);
            }

            if (Version > 19.0)
            {
                if (BottomRefPt != null)
                {
                    // The count goes first so Load knows how many doubles follow.
                    Data.Write(BottomRefPt.GetLength(0));
                    for (int i = 0; i < BottomRefPt.GetLength(0); i++)
                    {
                        Data.Write(BottomRefPt[i]);
                    }
                }
                else
                {
                    // A null array is written as count 0 so the reader stays aligned with the
                    // later fields.
                    Data.Write(0);
                }

            }

            if (Version > 22.0)
            {
                Data.Write(RealElemHeight);
            }
        }

        /// <summary>
        /// Reads the head written by Save(BinaryWriter) and multiplies each length by
        /// ColumnReinforcementData.LengthScale, e.g. a stored B of 0.4 with a scale of 1000 becomes
        /// 400.
        /// </summary>
        public void Load(BinaryReader Data)
        {
            SectType = Data.ReadInt32();
            B = Data.ReadDouble() * ColumnReinforcementData.LengthScale;
            H = Data.ReadDouble() * ColumnReinforcementData.LengthScale;
            Rad = Data.ReadDouble() * ColumnReinforcementData.LengthScale;
            Height = Data.ReadDouble() * ColumnReinforcementData.LengthScale;
		}

        /// <summary>
        /// Reads the version-gated blocks in the same order as Save(BinaryWriter, double); fields
        /// whose block is absent from an older stream keep whatever value the object held before.
        /// </summary>
        public void Load(BinaryReader Data,double Version)
        {
            Load(Data);
            if (Version > 7.0)
            {
                h1 = Data.ReadDouble() * ColumnReinforcementData.LengthScale;
                l1 = Data.ReadDouble() * ColumnReinforcementData.LengthScale;
                l2 = Data.ReadDouble() * ColumnReinforcementData.LengthScale;
                H_beam = Data.ReadDouble() * ColumnReinforcementData.LengthScale;
                H_slab = Data.ReadDouble() * ColumnReinforcementData.LengthScale;
                BottomLevel = Data.ReadDouble() * ColumnReinforcementData.LengthScale;
                AxisX = Data.ReadString();
                AxisY = Data.ReadString();
            }

            if (Version > 14.0)
            {
                h2 = Data.ReadDouble() * ColumnReinforcementData.LengthScale;
                BarCount = Data.ReadInt32();
                B_fixed = Data.ReadBoolean();
                H_fixed = Data.ReadBoolean();
                Rad_fixed = Data.ReadBoolean();
            }

            if (Version > 19.0)
            {
                // The count comes from the stream; a count of zero leaves an empty array.
                int count = Data.ReadInt32();
                BottomRefPt = new double[count];

                for (int i = 0; i < count; i++)
                {
                    BottomRefPt[i] = Data.ReadDouble();
                }
            }

            if (Version > 22.0)
            {
                // Read as stored, without LengthScale, like BottomRefPt above.
                RealElemHeight = Data.ReadDouble();
            }
        }

        /// <summary>
        /// Compares SectType and Height first, then only the dimensions the section type uses; two
        /// nulls are equal and one null is unequal. After the type checks H_slab and H_beam are
        /// compared, and RealElemHeight only when both sides hold it above Tolerance. A SectType
        /// outside the switch, e.g. 5, is compared only by type, Height, H_slab, H_beam and
        /// RealElemHeight.
        /// </summary>
        public static bool operator == (DataGeometry cntr1, DataGeometry cntr2)
        {
            // Casting to object keeps the null checks from calling this operator recursively.
            if ((object)cntr1 != null && (object)cntr2 != null)
            {
                if (cntr1.SectType != cntr2.SectType)
                    return false;
                if (Math.Abs(cntr1.Height - cntr2.Height) > Tolerance)
                    return false;
                // Switching on cntr1 alone is enough because unequal types have already returned
                // false above.
                switch (cntr1.SectType)
                {
                    case 2:
                        {
                            if (Math.Abs(cntr1.H - cntr2.H) > Tolerance)
                                return false;
                            if (Math.Abs(cntr1.B - cntr2.B) > Tolerance)
                                return false;
                        }
                        break;
                    case 3:
                        {
                            if (Math.Abs(cntr1.H - cntr2.H) > Tolerance)
                                return false;
                            if (Math.Abs(cntr1.B - cntr2.B) > Tolerance)
                                return false;
                            if (Math.Abs(cntr1.h1 - cntr2.h1) > Tolerance)
                                return false;
                            if (Math.Abs(cntr1.l1 - cntr2.l1) > Tolerance)
                                return false;
                        }
                        break;
                    case 4:
                        {
                            if (Math.Abs(cntr1.H - cntr2.H) > Tolerance)
                                return false;
                            if (Math.Abs(cntr1.B - cntr2.B) > Tolerance)
                                return false;
                            if (Math.Abs(cntr1.h1 - cntr2.h1) > Tolerance)
                                return false;
                            if (Math.Abs(cntr1.l1 - cntr2.l1) > Tolerance)
                                return false;
                            if (Math.Abs(cntr1.l2 - cntr2.l2) > Tolerance)
                                return false;
                            // В старых версиях данных h2 не сохранялся, поэтому он сравнивается только в новых.
                            if (ColumnReinforcementData.DataVersion > 14)
                            {
                                if (Math.Abs(cntr1.h2 - cntr2.h2) > Tolerance)
                                    return false;
                            }
                        }
                        break;
                    // Type 11 always compares h2, unlike type 4, where that depends on the data
                    // version.
                    case 11:
                        {
                            if (Math.Abs(cntr1.H - cntr2.H) > Tolerance)
                                return false;
                            if (Math.Abs(cntr1.B - cntr2.B) > Tolerance)
                                return false;
                            if (Math.Abs(cntr1.h1 - cntr2.h1) > Tolerance)
                                return false;
                            if (Math.Abs(cntr1.l1 - cntr2.l1) > Tolerance)
                                return false;
                            if (Math.Abs(cntr1.l2 - cntr2.l2) > Tolerance)
                                return false;
                            if (Math.Abs(cntr1.h2 - cntr2.h2) > Tolerance)
                                return false;
                        }
                        break;
                    // These three types are compared by radius only.
                    case 7:
                    case 13:
                    case 14:
                        {
                            if (Math.Abs(cntr1.Rad - cntr2.Rad) > Tolerance)
                                return false;
                        }
                        break;
                    // Type 12 also requires an exactly equal BarCount.
                    case 12:
                        {
                            if (Math.Abs(cntr1.Rad - cntr2.Rad) > Tolerance)
                                return false;
                            if (cntr1.BarCount != cntr2.BarCount)
                                return false;
                        }
                        break;
                }
            }
            if ((object)cntr1 != null && (object)cntr2 == null)
                return false;
            if ((object)cntr2 != null && (object)cntr1 == null)
                return false;
            // Both are null at this point, so null == null yields true before any field is read.
            if ((object)cntr1 == null)
                return true;

            if (Math.Abs(cntr1.H_slab - cntr2.H_slab) > Tolerance)
                return false;
            if (Math.Abs(cntr1.H_beam - cntr2.H_beam) > Tolerance)
                return false;

            // Zero on either side, as after Clear or in data older than version 22, skips this
            // check, e.g. 0 and 3.5 still compare equal.
            if (cntr1.RealElemHeight > Tolerance && cntr2.RealElemHeight > Tolerance)
            {
                if (Math.Abs(cntr1.RealElemHeight - cntr2.RealElemHeight) > Tolerance)
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Defined as the negation of ==, so the same tolerance and null rules apply.
        /// </summary>
        public static bool operator != (DataGeometry cntr1, DataGeometry cntr2)
        {
            if (cntr1 == cntr2)
                return false;
            return true;
        }

        public string SetShortDescription
        {
            set { shortDescription = value; }
        }

        /// <summary>
        /// Returns null until SetShortDescription has been assigned.
        /// </summary>
        public override string GetShortDescription()
        {
            return shortDescription;
        }

        /// <summary>
        /// Returns false for section types 11, 12, 13 and 14, and for type 4 when h1 and h2 differ
        /// by more than Tolerance; e.g. type 4 with h1 0.4 and h2 0 gives false, and with both at
        /// 0.15 gives true. Any other type gives true.
        /// </summary>
        public bool IsFullSupportedGeom()
        {
            if (SectType == 11 || SectType == 13 || SectType == 14 || SectType == 12
              || (SectType == 4 && Math.Abs(h1 - h2) > Tolerance))
            {
                return false;
            }
            return true;
        }
    }
}
