/*
 * SpanArrays keeps the reinforcement data of a multi-span beam in parallel arrays, one entry per
 * span, each with three slots: position 0 in the Span* arrays, position 1 in the Side* arrays and
 * position 2 in the Bottom* arrays. Keys, specs, indexes, styles, counts, flags and covers are
 * written and read in a fixed per-span order, and ReCalculate rebuilds the resolved bar, material
 * and hook objects from keys through the owner. A flat item number is mapped to a span and slot by
 * TryGetPosition, so a support shared by two spans is written to both spans' slots.
 * SetDesignSettingValues resets any cover outside a range computed from the owner's geometry.
 * DataStore holds the lists of detail records, contour grids and curved rebar shapes, all created
 * empty by InitializeLists.
 */
using System;
using System.Collections.Generic;
using System.IO;
using REX.Common;
using BarItems;
using CurvedShapes;
using DetailModels;
using RebarHooks;
using RebarMaterials;

namespace BeamDesign
{
    internal partial class BeamDesignData : REXData
    {
        public partial class SpanArrays : BeamDesignData.IBeamModel
        {
            #region Private methods
            /// <summary>
            /// Rebuilds the resolved objects of one span from its stored keys and indexes, so the
            /// arrays must already be sized to at least index + 1. The three bar sets are fetched
            /// first because each ResolveLayer call reads the set just stored for its slot.
            /// </summary>
            private void ReCalculate(int index)
            {
                this.SpanBarSets[index] = owner.GetSectionByName(this.SpanBarKeys[index], this.SpanBarIndexes[index]);
                this.SideBarSets[index] = owner.GetSectionByName(this.SideBarKeys[index], this.SideBarIndexes[index]);
                this.BottomBarSets[index] = owner.GetSectionByName(this.BottomBarKeys[index], this.BottomBarIndexes[index]);
                // Specs, styles and keys go by ref, so ResolveLayer can overwrite them for this
                // span. The end slot pairs with LinkStyles here, while the start and middle slots
                // use their own style arrays.
                this.SpanStirrupSets[index] = owner.ResolveLayer(this.SpanBarSets[index], ref this.SpanBarSpecs[index],
                                                                 ref this.SpanBarStyles[index], ref this.SpanBarKeys[index]);
                this.SideStirrupSets[index] = owner.ResolveLayer(this.SideBarSets[index], ref this.SideBarSpecs[index],
                                                                 ref this.SideBarStyles[index], ref this.SideBarKeys[index]);
                this.BottomStirrupSets[index] = owner.ResolveLayer(this.BottomBarSets[index], ref this.BottomBarSpecs[index],
                                                                   ref this.LinkStyles[index], ref this.BottomBarKeys[index]);
                // Hook groups come from the group keys that SetBarDesDesignBarDescription stores:
                // TopBarKeys for position 0, LinkKeys for position 1 and MiddleBarKeys for
                // position 2.
                this.SpanBarGroups[index] = owner.FindRebarDiameter(this.TopBarKeys[index], this.TopBarIndexes[index]);
                this.SideBarGroups[index] = owner.FindRebarDiameter(this.LinkKeys[index], this.LinkIndexes[index]);
                this.BottomBarGroups[index] = owner.FindRebarDiameter(this.MiddleBarKeys[index], this.MiddleBarIndexes[index]);
                return;
            }

            #endregion

            /// <summary>
            /// Writes SelectedSpan, the span count and then one fixed record per span: nine ints,
            /// nine strings, three counts, three flags and six covers. The resolved object arrays
            /// are not written. Deserialize must read exactly the same order and types, so any
            /// field added here must be added at the same place there. Every key and spec must be
            /// non-null, since BinaryWriter.Write(string) throws on null.
            /// </summary>
            public void Serialize(BinaryWriter writerSel)
            {
                writerSel.Write(this.SelectedSpan);
                // The count comes from TopBarIndexes, so every other per-span array must be at
                // least that long, or the loop throws IndexOutOfRangeException.
                writerSel.Write(this.GetCount());
                for (int i = 0; i < this.GetCount(); i++)
                {
                    writerSel.Write(TopBarIndexes[i]);
                    writerSel.Write(BottomBarIndexes[i]);
                    writerSel.Write(MiddleBarIndexes[i]);
                    writerSel.Write(SpanBarIndexes[i]);
                    writerSel.Write(SpanBarStyles[i]);
                    writerSel.Write(SideBarStyles[i]);
                    writerSel.Write(SideBarIndexes[i]);
                    writerSel.Write(LinkIndexes[i]);
                    writerSel.Write(LinkStyles[i]);
                    writerSel.Write(TopBarKeys[i]);
                    writerSel.Write(BottomBarKeys[i]);
                    writerSel.Write(MiddleBarKeys[i]);
                    writerSel.Write(SpanBarKeys[i]);
                    writerSel.Write(SpanBarSpecs[i]);
                    writerSel.Write(SideBarSpecs[i]);
                    writerSel.Write(SideBarKeys[i]);
                    writerSel.Write(LinkKeys[i]);
                    writerSel.Write(BottomBarSpecs[i]);
                    writerSel.Write(SpanBarCounts[i]);
                    writerSel.Write(SideBarCounts[i]);
                    writerSel.Write(BottomBarCounts[i]);
                    writerSel.Write(SpanHasBars[i]);
                    writerSel.Write(SideHasBars[i]);
                    writerSel.Write(BottomHasBars[i]);
                    // Covers are written as held. Deserialize multiplies each one by
                    // LegacyLengthScale on read, with no matching division here.
                    writerSel.Write(this.SpanLeftCover[i]);
                    writerSel.Write(this.SideLeftCover[i]);
                    writerSel.Write(this.BottomLeftCover[i]);
                    writerSel.Write(this.SpanRightCover[i]);
                    writerSel.Write(this.SideRightCover[i]);
                    writerSel.Write(this.BottomRightCover[i]);
                }
                return;
            }

            /// <summary>
            /// Reads the stream Serialize produces and replaces every per-span array with a new one
            /// of the stored length. Old arrays are dropped even if reading later fails part way.
            /// </summary>
            public void Deserialize(BinaryReader readerSel)
            {
                this.SelectedSpan = readerSel.ReadInt32();
                // A negative stored count makes the array allocations below throw. A zero count
                // leaves all arrays empty, and GetCount then returns 0.
                int count = readerSel.ReadInt32();
                this.TopBarIndexes = new int[count];
                this.BottomBarIndexes = new int[count];
                this.MiddleBarIndexes = new int[count];
                this.SpanBarIndexes = new int[count];
                this.SpanBarStyles = new int[count];
                this.SideBarStyles = new int[count];
                this.SideBarIndexes = new int[count];
                this.LinkIndexes = new int[count];
                this.LinkStyles = new int[count];
                this.TopBarKeys = new string[count];
                this.BottomBarKeys = new string[count];
                this.MiddleBarKeys = new string[count];
                this.SpanBarKeys = new string[count];
                this.SpanBarSpecs = new string[count];
                this.SideBarSpecs = new string[count];
                this.SideBarKeys = new string[count];
                this.LinkKeys = new string[count];
                this.BottomBarSpecs = new string[count];
                // The bar, hook and material arrays are allocated here but left filled with null,
                // since the stream holds only their keys. ReCalculate or
                // SetDesignGeometryReinfData fills them.
                this.SpanBarSets = new BarItem[count];
                this.SideBarSets = new BarItem[count];
                this.BottomBarSets = new BarItem[count];
                this.SpanBarGroups = new HookItem[count];
                this.SideBarGroups = new HookItem[count];
                this.BottomBarGroups = new HookItem[count];
                this.SpanStirrupSets = new MaterialItem[count];
                this.SideStirrupSets = new MaterialItem[count];
                this.BottomStirrupSets = new MaterialItem[count];
                this.SpanBarCounts = new int[count];
                this.SideBarCounts = new int[count];
                this.BottomBarCounts = new int[count];
                this.SpanHasBars = new bool[count];
                this.SideHasBars = new bool[count];
                this.BottomHasBars = new bool[count];
                this.SpanLeftCover = new double[count];
                this.SideLeftCover = new double[count];
                this.BottomLeftCover = new double[count];
                this.SpanRightCover = new double[count];
                this.SideRightCover = new double[count];
                this.BottomRightCover = new double[count];
                for (int i = 0; i < count; i++)
                {
                    this.TopBarIndexes[i] = readerSel.ReadInt32();
                    this.BottomBarIndexes[i] = readerSel.ReadInt32();
                    this.MiddleBarIndexes[i] = readerSel.ReadInt32();
                    this.SpanBarIndexes[i] = readerSel.ReadInt32();
                    this.SpanBarStyles[i] = readerSel.ReadInt32();
                    this.SideBarStyles[i] = readerSel.ReadInt32();
                    this.SideBarIndexes[i] = readerSel.ReadInt32();
                    this.LinkIndexes[i] = readerSel.ReadInt32();
                    this.LinkStyles[i] = readerSel.ReadInt32();
                    this.TopBarKeys[i] = readerSel.ReadString();
                    this.BottomBarKeys[i] = readerSel.ReadString();
                    this.MiddleBarKeys[i] = readerSel.ReadString();
                    this.SpanBarKeys[i] = readerSel.ReadString();
                    this.SpanBarSpecs[i] = readerSel.ReadString();
                    this.SideBarSpecs[i] = readerSel.ReadString();
                    this.SideBarKeys[i] = readerSel.ReadString();
                    this.LinkKeys[i] = readerSel.ReadString();
                    this.BottomBarSpecs[i] = readerSel.ReadString();
                    this.SpanBarCounts[i] = readerSel.ReadInt32();
                    this.SideBarCounts[i] = readerSel.ReadInt32();
                    this.BottomBarCounts[i] = readerSel.ReadInt32();
                    this.SpanHasBars[i] = readerSel.ReadBoolean();
                    this.SideHasBars[i] = readerSel.ReadBoolean();
                    this.BottomHasBars[i] = readerSel.ReadBoolean();
                    // Each stored cover is scaled by LegacyLengthScale as it is loaded.
                    this.SpanLeftCover[i] = readerSel.ReadDouble() * BeamDesignData.LegacyLengthScale;
                    this.SideLeftCover[i] = readerSel.ReadDouble() * BeamDesignData.LegacyLengthScale;
                    this.BottomLeftCover[i] = readerSel.ReadDouble() * BeamDesignData.LegacyLengthScale;
                    this.SpanRightCover[i] = readerSel.ReadDouble() * BeamDesignData.LegacyLengthScale;
                    this.SideRightCover[i] = readerSel.ReadDouble() * BeamDesignData.LegacyLengthScale;
                    this.BottomRightCover[i] = readerSel.ReadDouble() * BeamDesignData.LegacyLengthScale;
                }
            }

            /// <summary>
            /// Casting to object keeps the null tests from calling this operator again. Only
            /// indexes, keys, counts, flags and covers are compared. SelectedSpan, styles, specs
            /// and the resolved objects are ignored, so two sets differing only there compare
            /// equal.
            /// </summary>
            public static bool operator ==(SpanArrays a, SpanArrays b)
            {
                // The element loop runs only when a's TopBarIndexes and SpanBarIndexes have the
                // same length. Sets with different span counts are unequal.
                if (((object) a != null) && ((object) b != null) &&
                    (a.TopBarIndexes.Length == a.SpanBarIndexes.Length))
                {
                    // Because counts must match, the loop below can index b with a's positions.
                    if (a.GetCount() != b.GetCount())
                    {
                        return false;
                    }
                    for (int i = 0; i < a.TopBarIndexes.Length; i++)
                    {
                        if (a.TopBarIndexes[i] != b.TopBarIndexes[i])
                        {
                            return false;
                        }
                        if (a.BottomBarIndexes[i] != b.BottomBarIndexes[i])
                        {
                            return false;
                        }
                        if (a.MiddleBarIndexes[i] != b.MiddleBarIndexes[i])
                        {
                            return false;
                        }
                        if (a.SpanBarIndexes[i] != b.SpanBarIndexes[i])
                        {
                            return false;
                        }
                        if (a.SideBarIndexes[i] != b.SideBarIndexes[i])
                        {
                            return false;
                        }
                        if (a.LinkIndexes[i] != b.LinkIndexes[i])
                        {
                            return false;
                        }
                        // String != compares text, not references, so two separately read keys
                        // with the same characters match.
                        if (a.TopBarKeys[i] != b.TopBarKeys[i])
                        {
                            return false;
                        }
                        if (a.BottomBarKeys[i] != b.BottomBarKeys[i])
                        {
                            return false;
                        }
                        if (a.MiddleBarKeys[i] != b.MiddleBarKeys[i])
                        {
                            return false;
                        }
                        if (a.SpanBarKeys[i] != b.SpanBarKeys[i])
                        {
                            return false;
                        }
                        if (a.SideBarKeys[i] != b.SideBarKeys[i])
                        {
                            return false;
                        }
                        if (a.LinkKeys[i] != b.LinkKeys[i])
                        {
                            return false;
                        }
                        if (a.SpanBarCounts[i] != b.SpanBarCounts[i])
                        {
                            return false;
                        }
                        if (a.SideBarCounts[i] != b.SideBarCounts[i])
                        {
                            return false;
                        }
                        if (a.BottomBarCounts[i] != b.BottomBarCounts[i])
                        {
                            return false;
                        }
                        if (a.SpanHasBars[i] != b.SpanHasBars[i])
                        {
                            return false;
                        }
                        if (a.SideHasBars[i] != b.SideHasBars[i])
                        {
                            return false;
                        }
                        if (a.BottomHasBars[i] != b.BottomHasBars[i])
                        {
                            return false;
                        }
                        // Covers are doubles changed by scaling, so they are compared within
                        // Tolerance instead of exactly.
                        if (Math.Abs(a.SpanLeftCover[i] - b.SpanLeftCover[i]) > Tolerance)
                        {
                            return false;
                        }
                        if (Math.Abs(a.SideLeftCover[i] - b.SideLeftCover[i]) > Tolerance)
                        {
                            return false;
                        }
                        if (Math.Abs(a.BottomLeftCover[i] - b.BottomLeftCover[i]) > Tolerance)
                        {
                            return false;
                        }
                        if (Math.Abs(a.SpanRightCover[i] - b.SpanRightCover[i]) > Tolerance)
                        {
                            return false;
                        }
                        if (Math.Abs(a.SideRightCover[i] - b.SideRightCover[i]) > Tolerance)
                        {
                            return false;
                        }
                        if (Math.Abs(a.BottomRightCover[i] - b.BottomRightCover[i]) > Tolerance)
                        {
                            return false;
                        }
                    }
                }
                // Reached after a full match in the loop too. Only a one-sided null turns that
                // into false.
                if (((object)a != null) && ((object)b == null))
                {
                    return false;
                }
                if (((object)b != null) && ((object)a == null))
                {
                    return false;
                }
                // Both operands null, or every compared field matched.
                return true;
            }

            /// <summary>
            /// Defined as the exact negation of ==, so the two operators cannot disagree.
            /// </summary>
            public static bool operator !=(SpanArrays a, SpanArrays b)
            {
                if (a == b)
                {
                    return false;
                }
                return true;
            }

            /// <summary>
            /// Takes a support number, where support k is bounded by span k - 1 on its left.
            /// Support 0 adds SpanLeftCover of span 0 to the full support position, and the last
            /// support adds BottomLeftCover of span k - 1 to the full position. Any inner support
            /// adds BottomLeftCover of span k - 1 to half the position, so 50 plus half of 300
            /// gives 200. Numbers whose value minus 1 exceeds the span count return 0.
            /// </summary>
            public double GetXBeam(int index)
            {
                if (index - 1 <= GetCount())
                {
                    if (index == owner.SpanGeometry.GeomNumberSupp - 1)
                    {
                        return this.BottomLeftCover[index - 1] + owner.GetSupportPosition(index);
                    }
                    if (index == 0)
                    {
                        return this.SpanLeftCover[index] + owner.GetSupportPosition(index);
                    }
                    return this.BottomLeftCover[index - 1] + owner.GetSupportPosition(index) / 2;
                }
                return 0;
            }

            /// <summary>
            /// Mirrors GetXBeam but reads the right covers, and the last support also takes only
            /// half the support position. Support 0 still reads SpanLeftCover with the full
            /// position.
            /// </summary>
            public double GetXWall(int index)
            {
                if (index - 1 <= GetCount())
                {
                    if (index == owner.SpanGeometry.GeomNumberSupp - 1)
                    {
                        return this.BottomRightCover[index - 1] + owner.GetSupportPosition(index) / 2;
                    }
                    if (index == 0)
                    {
                        return this.SpanLeftCover[index] + owner.GetSupportPosition(index);
                    }
                    return this.BottomRightCover[index - 1] + owner.GetSupportPosition(index) / 2;

                }
                return 0;
            }

            /// <summary>
            /// Support 0 is served by the start slot of span 0, and each later support k by the end
            /// slot of span k - 1. This is the same mapping TryGetPosition uses for supports.
            /// </summary>
            public BarItem Get_beamGeometryAnchorage(int num)
            {
                if (num - 1 <= GetCount())
                {
                    if (num == 0)
                    {
                        return this.SpanBarSets[num];
                    }
                    return this.BottomBarSets[num - 1];
                }
                return null;
            }

            /// <summary>
            /// Takes a span number and returns that span's middle-slot bar set.
            /// </summary>
            public BarItem GetBeamGeometry(int num)
            {
                if (num <= GetCount())
                {
                    return this.SideBarSets[num];
                }
                return null;
            }

            /// <summary>
            /// Uses the same support-to-slot mapping as Get_beamGeometryAnchorage, applied to the
            /// hook groups.
            /// </summary>
            public HookItem Get_designGeometryReinfAnchorage(int num)
            {
                if (num - 1 <= GetCount())
                {
                    if (num == 0)
                    {
                        return this.SpanBarGroups[num];
                    }
                    return this.BottomBarGroups[num - 1];
                }
                return null;
            }

            /// <summary>
            /// Span number to middle-slot hook group, or null past the guard.
            /// </summary>
            public HookItem Get_designGeometryReinf(int num)
            {
                if (num <= GetCount()) 
                {
                    return this.SideBarGroups[num];
                }
                return null;
            }
            /// <summary>
            /// Unlike the bar and hook lookups, an out-of-range number yields a new empty
            /// MaterialItem instead of null.
            /// </summary>
            public MaterialItem GetResultsOfGeometryAnchorage(int index)
            {
                if (index - 1 <= GetCount())
                {
                    if (index == 0)
                        {
                            return this.SpanStirrupSets[index];
                        }
                    return this.BottomStirrupSets[index - 1];
                }
                return new MaterialItem();
            }

            /// <summary>
            /// Span number to middle-slot material, or a new empty MaterialItem past the guard.
            /// </summary>
            public MaterialItem Get_resultsOfGeometry(int num)
            {
                if (num <= GetCount())
                {
                    return this.SideStirrupSets[num];
                }
                return new MaterialItem();
            }

            #region Beam properties
            /// <summary>
            /// Only the last support has a nonzero value: BottomRightCover of the last span. Every
            /// other support returns 0.
            /// </summary>
            public Double Get_beamOffset(int num)
            {
                if (num - 1 <= GetCount())
                {
                    if (num == owner.SpanGeometry.GeomNumberSupp - 1)
                    {
                        return this.BottomRightCover[num - 1];
                    }
                    return 0;
                }
                else
                {
                    return 0;
                }
            }

            /// <summary>
            /// Only support 0 has a value, the start-slot right cover of span 0. Every other
            /// support returns 0.
            /// </summary>
            public Double GetOffsetSupportPlateSup2(int num)
            {
                if (num - 1 <= GetCount())
                {
                    if (num == 0)
                    {
                        return this.SpanRightCover[num];
                    }
                    return 0;
                }
                return 0;
            }

            /// <summary>
            /// Takes a span number and returns its middle-slot left cover, or 0 past the guard.
            /// </summary>
            public Double GetBeamOffsetLeft(int num)
            {
                if (num <= GetCount())
                {

                    return this.SideLeftCover[num];
                }
                return 0;

            }

            public Double GetBeamOffsetRight(int num)
            {
                if (num <= GetCount())
                {
                    return this.SideRightCover[num];
                }
                return 0;
            }
            #endregion

            #region Count of drawing

            /// <summary>
            /// Splits the support slot's bar count by Shear.Order - 1 with integer division, so 10
            /// bars with Order 3 gives 10 / 2 = 5. An Order of 1 or less gives 0 instead of
            /// dividing by zero or a negative.
            /// </summary>
            public int GetBluePDFSup1Number(int num)
            {
                if (num - 1 <= GetCount())
                {
                    int num2 = owner.Shear.Order - 1;
                    if (num2 > 0)
                    {
                        if (num == 0)
                        {
                            return this.SpanBarCounts[num] / num2;
                        }
                        return this.BottomBarCounts[num - 1] / num2;
                    }
                    return 0;
                }
                return 0;
            }

            /// <summary>
            /// Uses Shear.Index - 1 as the divisor for the span's middle slot, so 7 bars with Index
            /// 4 gives 7 / 3 = 2.
            /// </summary>
            public int GetBluePDFSpanNumber(int num)
            {
                if (num <= GetCount())
                {
                    int num2 = owner.Shear.Index - 1;
                    if (num2 > 0)
                    {
                        return this.SideBarCounts[num] / num2;
                    }
                    return 0;
                }
                return 0;
            }


            /// <summary>
            /// Support 0 reads the start-slot flag of span 0, and support k reads the end-slot flag
            /// of span k - 1.
            /// </summary>
            public bool CanDrawBluePDFSup1(int num)
            {
                if (num - 1 <= GetCount())
                {
                    if (num == 0)
                    {
                        return this.SpanHasBars[num];
                    }
                    return this.BottomHasBars[num - 1];
                }
                return false;
            }

            /// <summary>
            /// The &amp;&amp; short-circuits, so SideHasBars is read only after the number passes
            /// the count test.
            /// </summary>
            public bool CanDrawBluePDFSpan(int num)
            {
                return (num <= GetCount()) && this.SideHasBars[num];
            }

            #endregion


            /// <summary>
            /// Adds span value plus support position for every span left of index, and subtracts
            /// value once at span 0. The same sum runs from index to the last span using the
            /// support to each span's right, subtracting value once at the end. Both sums are
            /// floored at 2 * value, and span 0 gets the right-hand sum. For index 1, value 30,
            /// span 0 of 4000 and support 0 at 300, the result is 4300 - 30 = 4270.
            /// SetDesignSettingValues uses it as the upper bound of SpanLeftCover.
            /// </summary>
            public double Get_xLengthLeft(int index, double value)
            {
                double num = 0;
                for(int i = index - 1; i >= 0; i--)
                {
                    num += owner.GetSpanSupportValue(i);
                    num += owner.GetSupportPosition(i);
                    if (i == 0)
                    {
                        num -= value;
                    }
                }
                double num2 = 0;
                for (int i = index; i < GetCount(); i++)
                {
                    num2 += owner.GetSpanSupportValue(i);
                    num2 += owner.GetSupportPosition(i + 1);
                    if (i == GetCount() - 1)
                    {
                        num2 -= value;
                    }
                }
                // At index 0 the left loop does not run, so the left sum is 0 and takes the
                // right-hand sum here.
                if (num == 0)
                {
                    num = num2;
                }
                if (num < value * 2)
                {
                    num = value * 2;
                }
                if (num2 < value * 2)
                {
                    num2 = value * 2;
                }
                if (index == 0)
                {
                    return num2;
                }
                return num;
            }
            /// <summary>
            /// Counts only half of the span at index and full values for earlier spans, each with
            /// its support position, then subtracts value once. With spans of 4000 and 5000,
            /// supports at 300 and 400 and value 30, index 1 gives 2500 + 400 + 4000 + 300 - 30 =
            /// 7170. The floor is 2 * value.
            /// </summary>
            public double Get_xMinimalLengthLeft(int index, double value)
            {
                double num = 0;
                for (int i = index; i >= 0 ; i--)
                {
                    if (i == index)
                    {
                        num += owner.GetSpanSupportValue(i) / 2;
                    }
                    else
                    {
                        num += owner.GetSpanSupportValue(i);
                    }
                    num += owner.GetSupportPosition(i);
                    if (i == 0)
                    {
                        num -= value;
                    }
                }
                if (num < value * 2)
                {
                    num = value * 2;
                }
                return num;
            }
            /// <summary>
            /// Sums full span values from index down to 0 with their support positions, minus value
            /// once, floored at 2 * value. The numbers used for Get_xMinimalLengthLeft give 5000 +
            /// 400 + 4000 + 300 - 30 = 9670 at index 1.
            /// </summary>
            public double Get_xLengthSpan(int index, double value)
            {
                double num = 0;
                for (int i = index; i >= 0; i--)
                {
                    if (i == index)
                    {
                        num += owner.GetSpanSupportValue(i);
                    }
                    else
                    {
                        num += owner.GetSpanSupportValue(i);
                    }
                    num += owner.GetSupportPosition(i);
                    if (i == 0)
                    {
                        num -= value;
                    }
                }
                if (num < value * 2)
                {
                    num = value * 2;
                }
                return num;
            }

            /// <summary>
            /// The clear height is the beam height minus two covers and the anchorage bar diameter,
            /// floored at 0. A null anchorage counts as diameter 0. A height of 500 with c1 40 and
            /// diameter 16 gives 404. Span 0 returns that height when support 0 is separated, or
            /// 100 when it is not. Any other span returns its span value floored at 2 * c1.
            /// </summary>
            public double GetMaximalPocketOffsetLeft(int num, double c1, BarItem geomAnchorage)
            {
                double num2 = 0.0;
                if (null != geomAnchorage)
                {
                    num2 = geomAnchorage.GetDiameter();
                }
                double num3 = owner.GetSpanSupportValue(num);
                double num4 = (owner.SpanGeometry.GeomHBeam - (2 * c1)) - num2;
                if (num3 < (c1 * 2))
                {
                    num3 = c1 * 2;
                }
                if (num4 < 0)
                {
                    num4 = 0;
                }
                if (num == 0)
                {
                    if (owner.IsSupportSeparated(num))
                    {
                        return num4;
                    }
                    return 100;
                }
                return num3;
            }

            /// <summary>
            /// Delegates to Get_xMinimalLengthLeft, so the right middle cover shares the left one's
            /// upper bound.
            /// </summary>
            public double Get_xLengthRight(int index, double value)
            {
                return this.Get_xMinimalLengthLeft(index, value);
            }

            /// <summary>
            /// Same clear-height rule as GetMaximalPocketOffsetLeft, but checks the last span and
            /// the support after it. Other spans return the next span's value floored at 2 * value.
            /// </summary>
            public double Get_xMinimalLengthRight(int index, double value, BarItem geomAnchorage)
            {
                double num = 0.0;
                if (null != geomAnchorage)
                {
                    num = geomAnchorage.GetDiameter();
                }
                double num2 = (owner.SpanGeometry.GeomHBeam - (2 * value)) - num;
                double num3 = owner.GetSpanSupportValue(index + 1);
                if (num3 < (value * 2))
                {
                    num3 = value * 2;
                }
                if (num2 < 0)
                {
                    num2 = 0;
                }
                if (index == owner.SpanGeometry.GeomNumberSpan - 1)
                {
                    if (owner.IsSupportSeparated(index + 1))
                    {
                        return num2;
                    }
                    return 100;
                }
                return num3;
            }
            /// <summary>
            /// Lower bound used for SpanLeftCover: always 2 * value, whatever the index.
            /// </summary>
            public double GetMaximalCoverPlateSup1(int index, double value)
            {
                return 2 * value;
            }

            /// <summary>
            /// Lower bound used for SideLeftCover, twice the cover whatever the index.
            /// </summary>
            public double Get_minMaxOffsetSupportPlateSup1(int index, double c1)
            {
                return 2.0 * c1;
            }

            /// <summary>
            /// Lower bound used for BottomLeftCover, twice the cover whatever the index.
            /// </summary>
            public double GetMaxOffsetPlateSup1(int index, double c1)
            {
                return 2.0 * c1;
            }

            /// <summary>
            /// Lower bound for SpanRightCover: 0 on span 0, twice the cover elsewhere.
            /// </summary>
            public double GetMaximalPocketOffsetRight(int num, double c1)
            {
                if (num == 0)
                {
                    return 0;
                }
                return 2 * c1;
            }

            /// <summary>
            /// Lower bound used for SideRightCover, twice the cover whatever the index.
            /// </summary>
            public double GetMinOffsetSupportPlateSup2(int index, double c1)
            {
                return 2.0 * c1;
            }

            /// <summary>
            /// Lower bound for BottomRightCover: 0 on the last span, twice the cover elsewhere.
            /// </summary>
            public double GetMaxOffsetPocketSup2(int index, double c1)
            {
                if (index == owner.SpanGeometry.GeomNumberSpan - 1)
                {
                   return 0;
                   
                }
                return 2 * c1;
                
            }

            /// <summary>
            /// Every per-span loop and guard uses this length, so all arrays must keep the length
            /// of TopBarIndexes. Before Deserialize has run, the count is 0.
            /// </summary>
            public int GetCount()
            {
                if (this.TopBarIndexes != null)
                {
                   return  this.TopBarIndexes.Length;
                }
                return 0; 
            }



            /// <summary>
            /// Checks the six covers of one span against ranges from the methods above and resets
            /// any value outside its range to a default. Defaults are MinimumRatio times a
            /// neighbouring span value, or the clear height at the outer ends of the beam. A reset
            /// value is then only floored at 0 and is not checked against the range again. The
            /// arrays must already hold this span's index.
            /// </summary>
            public void SetDesignSettingValues(int index, double c1, BarItem geomAnchorage)
            {
                double num = 0.0;
                if (null != geomAnchorage)
                {
                    num = geomAnchorage.GetDiameter();
                }
                double num2 = (owner.SpanGeometry.GeomHBeam - (2 * c1)) - num;
                // The previous, current and next span values. A zero for the previous span is
                // replaced by the current span's value, and each value is then floored at 2 * c1.
                double num3 = owner.GetSpanSupportValue(index - 1);
                double num4 = owner.GetSpanSupportValue(index);
                double num5 = owner.GetSpanSupportValue(index + 1);
                if (num3 == 0.0)
                {
                    num3 = num4;
                }
                if (num4 < (c1 * 2))
                {
                    num4 = c1 * 2;
                }
                if (num3 < (c1 * 2))
                {
                    num3 = c1 * 2;
                }
                if (num5 < (c1 * 2))
                {
                    num5 = c1 * 2;
                }
                if (num2 < 0)
                {
                    num2 = 0;
                }
                // On span 0, a wrong left cover falls back to a share of this span's own value and
                // a wrong right cover to the clear height. With c1 40, a left cover of 50 is below
                // the lower bound of 80 and is reset.
                if (index == 0)
                {
                    if (this.SpanLeftCover[index] < this.GetMaximalCoverPlateSup1(index, c1)
                        || this.SpanLeftCover[index] > this.Get_xLengthLeft(index, c1))

                    {
                        this.SpanLeftCover[index] = BeamDesignData.MinimumRatio * num4;
                    }
                    if (this.SpanRightCover[index] < this.GetMaximalPocketOffsetRight(index, c1)
                        || this.SpanRightCover[index] > this.GetMaximalPocketOffsetLeft(index, c1, geomAnchorage))
                    {
                        this.SpanRightCover[index] = num2;
                    }
                    if (this.SpanLeftCover[index] < 0)
                    {
                        this.SpanLeftCover[index] = 0;
                    }
                    if (this.SpanRightCover[index] < 0)
                    {
                        this.SpanRightCover[index] = 0;
                    }
                }
                else
                {
                    if (this.SpanLeftCover[index] < this.GetMaximalCoverPlateSup1(index, c1)
                        || this.SpanLeftCover[index] > this.Get_xLengthLeft(index, c1))

                    {
                        // On later spans, the start slot belongs to the support shared with the
                        // previous span, so its default is based on the previous span's value.
                        this.SpanLeftCover[index] = BeamDesignData.MinimumRatio * num3;
                    }
                    if (this.SpanRightCover[index] < this.GetMaximalPocketOffsetRight(index, c1)
                        || this.SpanRightCover[index] > this.GetMaximalPocketOffsetLeft(index, c1, geomAnchorage))
                    {
                        this.SpanRightCover[index] = BeamDesignData.MinimumRatio * num4;
                    }
                    if (this.SpanLeftCover[index] < 0)
                    {
                        this.SpanLeftCover[index] = 0;
                    }
                    if (this.SpanRightCover[index] < 0)
                    {
                        this.SpanRightCover[index] = 0;
                    }
                }
                // The middle-slot covers are checked on every span against twice the cover and the
                // half-span lengths, with defaults based on the current span.
                if (this.SideLeftCover[index] < this.Get_minMaxOffsetSupportPlateSup1(index, c1)
                    || this.SideLeftCover[index] > this.Get_xMinimalLengthLeft(index, c1))
                {
                    this.SideLeftCover[index] = BeamDesignData.MinimumRatio * num4;
                }
                if (this.SideRightCover[index] < this.GetMinOffsetSupportPlateSup2(index, c1)
                    || this.SideRightCover[index] > this.Get_xLengthRight(index, c1))
                {
                    this.SideRightCover[index] = BeamDesignData.MinimumRatio * num4;
                }
                // On the last span, the end slot falls back to the clear height. On other spans it
                // falls back to a share of the next span's value.
                if (index == owner.SpanGeometry.GeomNumberSpan - 1)
                {
                    if (this.BottomLeftCover[index] < this.GetMaxOffsetPlateSup1(index, c1)
                        || this.BottomLeftCover[index] > this.Get_xLengthSpan(index, c1))
                    {
                        this.BottomLeftCover[index] = BeamDesignData.MinimumRatio * num4;
                    }
                    if (this.BottomRightCover[index] < this.GetMaxOffsetPocketSup2(index, c1)
                        || this.BottomRightCover[index] > this.Get_xMinimalLengthRight(index, c1, geomAnchorage))
                    {
                        this.BottomRightCover[index] = num2;
                    }
                    if (this.BottomLeftCover[index] < 0)
                    {
                        this.BottomLeftCover[index] = 0;
                    }
                    if (this.BottomRightCover[index] < 0)
                    {
                        this.BottomRightCover[index] = 0;
                        // Only exits early; nothing follows this branch either way.
                        return;
                    }
                }
                else
                {
                    if (this.BottomLeftCover[index] < this.GetMaxOffsetPlateSup1(index, c1)
                        || this.BottomLeftCover[index] > this.Get_xLengthSpan(index, c1))
                    {
                        this.BottomLeftCover[index] = BeamDesignData.MinimumRatio * num4;
                    }
                    if (this.BottomRightCover[index] < this.GetMaxOffsetPocketSup2(index, c1)
                        || this.BottomRightCover[index] > this.Get_xMinimalLengthRight(index, c1, geomAnchorage))
                    {
                        this.BottomRightCover[index] = BeamDesignData.MinimumRatio * num5;
                    }
                    if (this.BottomLeftCover[index] < 0)
                    {
                        this.BottomLeftCover[index] = 0;
                    }
                    if (this.BottomRightCover[index] < 0)
                    {
                        this.BottomRightCover[index] = 0;
                    }
                }
            }

 
            /// <summary>
            /// Stores a bar key, spec and group key for a flat item number resolved by
            /// TryGetPosition, and returns false when the number matches no item. Indexes, styles
            /// and resolved objects are not touched, and ReCalculate rebuilds objects from these
            /// keys.
            /// </summary>
            public bool SetBarDesDesignBarDescription(int mkData, bool bCheckSuportData, string barKey, string barSpec, string groupKey)
            {
                int index = -1;
                int position = -1;
                if (this.TryGetPosition(mkData, bCheckSuportData, out index, out position))
                {
                    switch (position)
                    {
                        case 0:
                            this.SpanBarKeys[index] = barKey;
                            this.SpanBarSpecs[index] = barSpec;
                            this.TopBarKeys[index] = groupKey;
                            // The start support of span index is also the end support of span
                            // index - 1, so that span's end slot gets the same keys.
                            if (index > 0)
                            {
                                this.BottomBarKeys[index - 1] = barKey;
                                this.BottomBarSpecs[index - 1] = barSpec;
                                this.MiddleBarKeys[index - 1] = groupKey;
                            }
                            break;

                        case 1:
                            this.SideBarKeys[index] = barKey;
                            this.SideBarSpecs[index] = barSpec;
                            this.LinkKeys[index] = groupKey;
                            break;

                        case 2:
                            this.BottomBarKeys[index] = barKey;
                            this.BottomBarSpecs[index] = barSpec;
                            this.MiddleBarKeys[index] = groupKey;
                            // Mirrors the start-slot case: the next span's start slot, if any,
                            // sees the same support. With two spans, item 1 sets BottomBarKeys of
                            // span 0 and SpanBarKeys of span 1.
                            if (index < GetCount() - 1)
                            {
                                this.SpanBarKeys[index + 1] = barKey;
                                this.SpanBarSpecs[index + 1] = barSpec;
                                this.TopBarKeys[index + 1] = groupKey;
                            }
                            break;
                    }
                    return true;
                }
                return false;
            }

            /// <summary>
            /// Stores the bar, material and hook objects for a flat item number, with the same
            /// mirroring of shared supports as SetBarDesDesignBarDescription. Both slots of a
            /// shared support then hold the same object references, so a change made through one
            /// slot is seen through the other.
            /// </summary>
            public bool SetDesignGeometryReinfData(int mkData, bool bCheckSuportData, BarItem geomSup, MaterialItem results, HookItem designGeom)
            {
                int index = -1;
                int position = -1;
                if (this.TryGetPosition(mkData, bCheckSuportData, out index, out position))
                {
                    switch (position)
                    {
                        case 0:
                            this.SpanBarSets[index] = geomSup;
                            this.SpanStirrupSets[index] = results;
                            this.SpanBarGroups[index] = designGeom;
                            if (index > 0)
                            {
                                this.BottomBarSets[index - 1] = geomSup;
                                this.BottomStirrupSets[index - 1] = results;
                                this.BottomBarGroups[index - 1] = designGeom;
                            }
                            break;

                        case 1:
                            this.SideBarSets[index] = geomSup;
                            this.SideStirrupSets[index] = results;
                            this.SideBarGroups[index] = designGeom;
                            break;

                        case 2:
                            this.BottomBarSets[index] = geomSup;
                            this.BottomStirrupSets[index] = results;
                            this.BottomBarGroups[index] = designGeom;
                            if (index < GetCount() - 1)
                            {
                                this.SpanBarSets[index + 1] = geomSup;
                                this.SpanStirrupSets[index + 1] = results;
                                this.SpanBarGroups[index + 1] = designGeom;
                            }
                            break;
                    }
                    return true;
                }
                return false;
            }


            /// <summary>
            /// The outputs are set to null first, so a false return always leaves all three null.
            /// Only the slot found is read, since setting already mirrors shared supports.
            /// </summary>
            public bool GetDesignGeometryReinfData(int mkData, bool bCheckSuportData, out BarItem geomSup, out MaterialItem results, out HookItem designGeom)
            {
                int index = -1;
                int position = -1;
                geomSup = null;
                results = null;
                designGeom = null;
                if (this.TryGetPosition(mkData, bCheckSuportData, out index, out position))
                {
                    switch (position)
                    {
                        case 0:
                            geomSup = this.SpanBarSets[index];
                            results = this.SpanStirrupSets[index];
                            designGeom = this.SpanBarGroups[index];
                            break;

                        case 1:
                            geomSup = this.SideBarSets[index];
                            results = this.SideStirrupSets[index];
                            designGeom = this.SideBarGroups[index];
                            break;

                        case 2:
                            geomSup = this.BottomBarSets[index];
                            results = this.BottomStirrupSets[index];
                            designGeom = this.BottomBarGroups[index];
                            break;
                    }
                    return true;
                }
                return false;
            }

            /// <summary>
            /// Numbers supports first: span 0 gives items 0 and 1 in its start and end slots, and
            /// each later span adds one end-slot item. Unless supportsOnly is set, the middle slots
            /// of spans 0, 1, 2 and so on follow in order. With three spans, items 0 to 3 give
            /// (0,0), (0,2), (1,2), (2,2) and items 4 to 6 give (0,1), (1,1), (2,1). Any other
            /// number returns false with both outputs 0.
            /// </summary>
            private bool TryGetPosition(int itemIndex, bool supportsOnly, out int spanIndex, out int position)
            {
                int index;
                spanIndex = 0;
                position = 0;
                int counter = 0;
                for (index = 0; index < GetCount(); index++)
                {
                    // Only span 0 starts at slot 0, and the step of 2 skips the middle slot, so
                    // later spans give only slot 2.
                    int num4 = (index == 0) ? 0 : 2;
                    for (int i = num4; i < 3; i += 2)
                    {
                        if (counter == itemIndex)
                        {
                            spanIndex = index;
                            position = i;
                            return true;
                        }
                        counter++;
                    }
                }
                // Middle-slot numbering starts right after the last support item, because counter
                // carries over from the loop above.
                if (!supportsOnly)
                {
                    int j = 1;
                    for (index = 0; index < GetCount(); index++)
                    {
                        if (counter == itemIndex)
                        {
                            spanIndex = index;
                            position = j;
                            return true;
                        }
                        counter++;
                    }
                }
                return false;
            }
        }
  
        public partial class DataStore
        {
                #region Protected fields
                /// <summary>
                /// Starts enabled, and the constructor sets it to true again.
                /// </summary>
                protected bool IsEnabled = true;

                protected List<DetailInfo> Records;
                
                protected List<List<ExportItems.ContourSegments>> Grids;

                protected List<DetailInfo> ExtraRecords;

                protected List<List<ExportItems.ContourSegments>> ExtraGrids;

                protected List<List<CurvedRebarShape>> Groups;

                protected List<List<CurvedRebarShape>> SecondaryGroups;

                protected List<List<CurvedRebarShape>> Rows;

                protected List<List<CurvedRebarShape>> Columns;

                protected List<CurvedRebarShape> Singles;
                #endregion

    #region Class constructor

     /// <summary>
     /// InitializeLists is virtual, so an override in a derived class runs before that class's own
     /// constructor body has set any of its fields.
     /// </summary>
     public DataStore()
     {
      this.IsEnabled = true;
      this.InitializeLists();
     }


     #endregion

     #region Public methods
     /// <summary>
     /// Replaces every list with a new empty one, so calling it on a filled store drops all
     /// records, grids and shape groups rather than clearing them in place.
     /// </summary>
     public virtual void InitializeLists()
     {
      this.Records = new System.Collections.Generic.List<DetailInfo>();
      this.Grids = new System.Collections.Generic.List<System.Collections.Generic.List<ExportItems.ContourSegments>>();

      this.ExtraRecords = new System.Collections.Generic.List<DetailInfo>();
      this.ExtraGrids = new System.Collections.Generic.List<System.Collections.Generic.List<ExportItems.ContourSegments>>();

      this.Groups = new System.Collections.Generic.List<System.Collections.Generic.List<CurvedRebarShape>>();
      this.SecondaryGroups = new System.Collections.Generic.List<System.Collections.Generic.List<CurvedRebarShape>>();
      this.Rows = new System.Collections.Generic.List<System.Collections.Generic.List<CurvedRebarShape>>();
      this.Columns = new System.Collections.Generic.List<System.Collections.Generic.List<CurvedRebarShape>>();

      this.Singles = new System.Collections.Generic.List<CurvedRebarShape>();
     }
     
     #endregion
    }
    }
}
