/*
 * Stores the beam's reinforcement choices. ConcreteMaterial holds one set of bar, hook, stirrup
 * and link selections with their spacings, and SpanArrays holds the same kind of choices as
 * parallel arrays with one slot per span. Each selection is kept as a key string plus an index.
 * Reset turns these back into live BarItem, HookItem, MaterialItem and CoverTypeInfo objects
 * through the owning BeamDesignData. It also clamps spacings, counts and covers into ranges taken
 * from the span geometry. ApplyInterface always runs Reset first and then re-matches layers
 * through FindLayerForBar. Serialize and Deserialize must keep the same field order, and
 * Deserialize skips fields absent before file versions 10, 11 and 12.
 */
using System;
#region Namespaces
using System.IO;
using Autodesk.REX.Common;
using BarItems;
using CoverTypes;
using DesignModes;
using RebarHooks;
using RebarMaterials;
#endregion
namespace BeamDesign
{
	internal partial class BeamDesignData : REX.Common.REXData
	{
		public class ConcreteMaterial : IBeamModel
		{
			/// <summary>
			/// Largest gap at which two spacings still count as equal in operator ==; with it,
			/// 0.150001 and 0.150009 compare equal.
			/// </summary>
			private const double Tolerance=0.00001;
			public int BarOption;
			public int TopGroupIndex;
			public int BottomGroupIndex;
			public int SpanBarIndex;
			public int SideGroupIndex;
			public int BottomSideIndex;
			public int SpanBarStyle;
			public int MiddleBarIndex;
			public int MiddleBarStyle;
			public int EndBarIndex;
			public int EndBarStyle;
			public int TopBarIndex;
			public int LinkIndex;
			public string TopGroupKey;

			public string BottomGroupKey;

			public string SpanBarKey;

			public string SideGroupKey;

			public string BottomSideKey;

			public string SpanBarSpec;

			public string MiddleBarKey;

			public string MiddleBarSpec;

			public string EndBarKey;

			public string EndBarSpec;

			public string TopBarKey;

			public string LinkKey;

			public DesignMode LayoutKind;

			public BarItem SpanBarSet;

			public BarItem EndBarSet;

			public BarItem MiddleBarSet;

			public HookItem TopGroup;

			public HookItem SideGroup;

			public HookItem BottomGroup;

			public HookItem BottomSideGroup;

			public HookItem TopBarGroup;

			public MaterialItem SpanStirrups;

			public MaterialItem MiddleStirrups;

			public MaterialItem EndStirrups;

			public CoverTypeInfo LinkSet;

			public int SpanNumber;

			public double EndSpacing;

			public double MiddleSpacing;

			public bool IsLocked;

			public bool HasSecondLayer;

			public double LinkSpacing;

			/// <summary>
			/// Back-reference that supplies span geometry, the DefaultUnitFactor and every
			/// key-to-object lookup; Reset and the spacing limits read it, so it must be set before
			/// either runs.
			/// </summary>
			private BeamDesignData owner;
			public ConcreteMaterial(BeamDesignData Data) : base()
			{
				// Setup does not touch owner, so calling it before owner is assigned is harmless.
				// It leaves TopGroupIndex, TopBarIndex and SideGroupIndex at -1 and the other
				// indexes at 0.
				Setup(1);
				owner=Data;
			}

			public void Setup(int a)
			{
				TopGroupIndex=-1;
				BottomGroupIndex=0;
				EndBarStyle=0;
				TopBarIndex=-1;
				SpanBarIndex=0;
				SideGroupIndex=-1;
				BottomSideIndex=0;
				SpanBarStyle=0;
				MiddleBarIndex=0;
				MiddleBarStyle=0;
				EndBarIndex=0;
				LinkIndex=0;
				BarOption=0;
				TopGroupKey="";
				BottomGroupKey="";
				TopBarKey="";
				SpanBarKey="";
				SideGroupKey="";
				BottomSideKey="";
				SpanBarSpec="";
				MiddleBarKey="";
				MiddleBarSpec="";
				EndBarKey="";
				EndBarSpec="";
				LinkKey="";
				LayoutKind=DesignMode.Default;
				SpanBarSet=null;
				EndBarSet=null;
				MiddleBarSet=null;
				TopGroup=null;
				BottomGroup=null;
				SideGroup=null;
				BottomSideGroup=null;
				TopBarGroup=null;
				SpanStirrups=null;
				MiddleStirrups=null;
				EndStirrups=null;
				LinkSet=null;
				SpanNumber=0;
				MiddleSpacing=0.0;
				EndSpacing=0.0;
				IsLocked=false;
				HasSecondLayer=false;
				LinkSpacing=0.0;
			}

			/// <summary>
			/// The hook of the main stirrups: a free-shape layout (Default2) keeps it in BottomGroup,
			/// every other layout in TopGroup, the groups the start hook is taken from when the stirrups
			/// are written.
			/// </summary>
			public HookItem GetStirrupHook()
			{
				if (LayoutKind==DesignMode.Default2)
				{
					return BottomGroup;
				}
				return TopGroup;
			}

			public void ApplyInterface(REXInterfaceType a, REXUnitsSystemType b, string c, string d)
			{
				Reset();
				// Reset has just resolved the sets, so here only the begin and end interface types
				// re-match them. The middle zone uses c and the span and end zones use d.
				if (a==REXInterfaceType.REX_RBV_INTERFACE_TYPE_BEGIN || a==REXInterfaceType.REX_RBV_INTERFACE_TYPE_END)
				{
					owner.FindLayerForBar(ref SpanBarSet, SpanBarKey, ref SpanStirrups, SpanBarSpec, d);
					owner.FindLayerForBar(ref MiddleBarSet, MiddleBarKey, ref MiddleStirrups, MiddleBarSpec, c);
					owner.FindLayerForBar(ref EndBarSet, EndBarKey, ref EndStirrups, EndBarSpec, d);
				}
			}

			public void Reset()
			{
				// num becomes the smaller of beam width and height, and when they are equal either
				// branch gives the same value. With width 0.3 and height 0.5, num is 0.3.
				double num=0.0;
				double geomBBeam=owner.SpanGeometry.GeomBBeam;
				double geomHBeam=owner.SpanGeometry.GeomHBeam;
				if (geomBBeam<=geomHBeam)
				{
					num=geomBBeam;
				}
				if (geomBBeam>=geomHBeam)
				{
					num=geomHBeam;
				}
				if (SpanNumber<1 || SpanNumber>owner.SpanGeometry.GeomNumberSpan)
				{
					SpanNumber=1;
				}
				// A value outside the range is replaced by a default; the later checks then cap
				// the default at the maximum. With a DefaultUnitFactor of 0.01 and a 0.3 by 0.5
				// section, MiddleSpacing defaults to 0.02 and EndSpacing to 0.3/8 = 0.0375, both
				// inside their ranges.
				if (MiddleSpacing<GetMinMiddleSpacing() || MiddleSpacing>GetMaxMiddleSpacing())
				{
					MiddleSpacing=owner.DefaultUnitFactor*2.0;
				}
				if (EndSpacing<GetMinEndSpacing() || EndSpacing>GetMaxEndSpacing())
				{
					EndSpacing=num/8.0;
				}
				// The default can exceed the maximum on a tiny section. A 0.03 wide beam gives a
				// middle maximum of max(0.015, 0.01) = 0.015, so the 0.02 default is cut to 0.015.
				if (MiddleSpacing>GetMaxMiddleSpacing())
				{
					MiddleSpacing=GetMaxMiddleSpacing();
				}
				if (EndSpacing>GetMaxEndSpacing())
				{
					EndSpacing=GetMaxEndSpacing();
				}
				// Any stored layout value outside the four known modes, for example from a damaged
				// file, falls back to Default.
				if (LayoutKind!=DesignMode.Default && LayoutKind!=DesignMode.Standard && LayoutKind!=DesignMode.Alternative && LayoutKind!=DesignMode.Default2)
				{
					LayoutKind=DesignMode.Default;
				}
				// Bar sets come back from key and index first, and ResolveLayer then takes each
				// set and may rewrite its spec, style and key through the ref arguments. This
				// order keeps the stirrup lookup working on the freshly resolved set.
				SpanBarSet=owner.GetSectionByName(SpanBarKey, SpanBarIndex);
				MiddleBarSet=owner.GetSectionByName(MiddleBarKey, MiddleBarIndex);
				EndBarSet=owner.GetSectionByName(EndBarKey, EndBarIndex);
				SpanStirrups=owner.ResolveLayer(SpanBarSet, ref SpanBarSpec, ref SpanBarStyle, ref SpanBarKey);
				MiddleStirrups=owner.ResolveLayer(MiddleBarSet, ref MiddleBarSpec, ref MiddleBarStyle, ref MiddleBarKey);
				EndStirrups=owner.ResolveLayer(EndBarSet, ref EndBarSpec, ref EndBarStyle, ref EndBarKey);
				TopBarGroup=owner.FindSection(TopBarKey, TopBarIndex);
				TopGroup=owner.FindSection(TopGroupKey, TopGroupIndex);
				BottomGroup=owner.FindRebarDiameter(BottomGroupKey, BottomGroupIndex);
				SideGroup=owner.FindSection(SideGroupKey, SideGroupIndex);
				BottomSideGroup=owner.FindRebarDiameter(BottomSideKey, BottomSideIndex);
				// An existing LinkSet is kept across resets, and the lookup runs only while it is
				// still null.
				if (LinkSet==null)
				{
					LinkSet=owner.FindLayerByName(LinkKey, LinkIndex);
				}
				// num2 ends as the longest span, or 0 when the geometry has no spans.
				double num2=0.0;
				int num3=0;
				while (num3<owner.SpanGeometry.GeomNumberSpan)
				{
					if (owner.SpanGeometry.GeomSpan[num3]>num2)
					{
						num2=owner.SpanGeometry.GeomSpan[num3];
					}
					num3++;
				}
				// LinkSpacing must lie between the end bar set's minimum spacing and the longest
				// span, otherwise it becomes a twentieth of that span. With spans of 4.0 and 6.0
				// this gives 0.3.
				if (LinkSpacing<EndBarSet.GetMinimumSpacing() || LinkSpacing>num2)
				{
					LinkSpacing=num2/20.0;
				}
			}

			public void Serialize(BinaryWriter a)
			{
				// Deserialize reads in exactly this order, so a reorder here must be mirrored
				// there. EndBarSpec sits between BottomGroupKey and TopBarKey in both methods.
				a.Write(TopGroupIndex);
				a.Write(BottomGroupIndex);
				a.Write(SpanBarIndex);
				a.Write(SideGroupIndex);
				a.Write(BottomSideIndex);
				a.Write(SpanBarStyle);
				a.Write(MiddleBarIndex);
				a.Write(MiddleBarStyle);
				a.Write(EndBarIndex);
				a.Write(EndBarStyle);
				a.Write(TopBarIndex);
				a.Write(BarOption);
				a.Write(TopGroupKey);
				a.Write(BottomGroupKey);
				a.Write(EndBarSpec);
				a.Write(TopBarKey);
				a.Write(SpanBarKey);
				a.Write(SideGroupKey);
				a.Write(BottomSideKey);
				a.Write(SpanBarSpec);
				a.Write(MiddleBarKey);
				a.Write(MiddleBarSpec);
				a.Write(EndBarKey);
				a.Write(LinkIndex);
				a.Write(LinkKey);
				a.Write((int)LayoutKind);
				a.Write(SpanNumber);
				a.Write(MiddleSpacing);
				a.Write(EndSpacing);
				a.Write(IsLocked);
				a.Write(HasSecondLayer);
				a.Write(LinkSpacing);
			}

			public void Deserialize(BinaryReader a)
			{
				TopGroupIndex=a.ReadInt32();
				// Files older than version 10 lack the bottom, side and bottom-side selections.
				// Those fields keep whatever value they held before the read.
				if (BeamDesignData.FileVersion>=10.0)
				{
					BottomGroupIndex=a.ReadInt32();
				}
				SpanBarIndex=a.ReadInt32();
				if (BeamDesignData.FileVersion>=10.0)
				{
					SideGroupIndex=a.ReadInt32();
					BottomSideIndex=a.ReadInt32();
				}
				SpanBarStyle=a.ReadInt32();
				MiddleBarIndex=a.ReadInt32();
				MiddleBarStyle=a.ReadInt32();
				EndBarIndex=a.ReadInt32();
				EndBarStyle=a.ReadInt32();
				TopBarIndex=a.ReadInt32();
				BarOption=a.ReadInt32();
				TopGroupKey=a.ReadString();
				BottomGroupKey=a.ReadString();
				EndBarSpec=a.ReadString();
				TopBarKey=a.ReadString();
				SpanBarKey=a.ReadString();
				if (BeamDesignData.FileVersion>=10.0)
				{
					SideGroupKey=a.ReadString();
					BottomSideKey=a.ReadString();
				}
				SpanBarSpec=a.ReadString();
				MiddleBarKey=a.ReadString();
				MiddleBarSpec=a.ReadString();
				EndBarKey=a.ReadString();
				// The link index and key were added at version 12, and HasSecondLayer and
				// LinkSpacing at version 11. Reads stop short of them in older files.
				if (BeamDesignData.FileVersion>=12.0)
				{
					LinkIndex=a.ReadInt32();
					LinkKey=a.ReadString();
				}
				LayoutKind=(DesignMode)a.ReadInt32();
				SpanNumber=a.ReadInt32();
				// Every stored length is multiplied by LegacyLengthScale on the way in, while
				// Serialize writes the values unscaled.
				MiddleSpacing=a.ReadDouble()*LegacyLengthScale;
				EndSpacing=a.ReadDouble()*LegacyLengthScale;
				IsLocked=a.ReadBoolean();
				if (BeamDesignData.FileVersion>=11.0)
				{
					HasSecondLayer=a.ReadBoolean();
					LinkSpacing=a.ReadDouble()*LegacyLengthScale;
				}
			}

			public double GetMaxMiddleSpacing()
			{
				double num=0.0;
				double geomBBeam=owner.SpanGeometry.GeomBBeam;
				double geomHBeam=owner.SpanGeometry.GeomHBeam;
				if (geomBBeam<=geomHBeam)
				{
					num=geomBBeam;
				}
				if (geomBBeam>=geomHBeam)
				{
					num=geomHBeam;
				}
				// The upper limit is half the smaller section dimension, but never below
				// DefaultUnitFactor. A 0.3 by 0.5 section with a factor of 0.01 allows 0.15.
				double num2=num/2.0;
				if (num2<owner.DefaultUnitFactor)
				{
					num2=owner.DefaultUnitFactor;
				}
				return num2;
			}

			public double GetMaxEndSpacing()
			{
				// The upper limit is the beam height minus twice the factor, floored at twice the
				// factor. A height of 0.5 with a factor of 0.01 gives 0.48, and a height of 0.03
				// gives 0.02.
				double num=owner.SpanGeometry.GeomHBeam-2.0*owner.DefaultUnitFactor;
				if (num<2.0*owner.DefaultUnitFactor)
				{
					num=2.0*owner.DefaultUnitFactor;
				}
				return num;
			}

			public double GetMinMiddleSpacing()
			{
				return owner.DefaultUnitFactor;
			}

			public double GetMinEndSpacing()
			{
				// Reset replaces any EndSpacing below this value, and the minimum for the middle
				// zone is half of it.
				return owner.DefaultUnitFactor*2.0;
			}

			/// <summary>
			/// Splits a stirrup zone label into its groups: "3*0.10+5*0.20" gives the counts 3, 5 and
			/// the spacings 0.10, 0.20; a group without a count ("0.15") counts once. A label that
			/// does not read gives empty lists.
			/// </summary>
			public void ExpandSpacing(string label, out System.Collections.Generic.List<int> counts, out System.Collections.Generic.List<double> spacings)
			{
				counts = new System.Collections.Generic.List<int>();
				spacings = new System.Collections.Generic.List<double>();
				if (string.IsNullOrEmpty(label))
					return;
				// RemoveEmptyEntries drops empty groups, so a doubled or trailing add operator
				// adds no entry.
				foreach (string group in label.Split(new string[] { BeamResultSet.AddOperator }, StringSplitOptions.RemoveEmptyEntries))
				{
					string[] parts = group.Split(new string[] { BeamResultSet.MultiplyOperator }, StringSplitOptions.None);
					// A group with no multiply operator gives a single part, so its count stays 1
					// and that part is read as the spacing.
					int count = 1;
					double spacing;
					// Parsing is all or nothing. A group with more than one multiply operator, a
					// count that is not an integer, or a spacing that does not read clears both
					// lists, so "2*abc" yields no entries at all. A parsed count of zero or below
					// is kept as it is.
					if (parts.Length > 2 || (parts.Length == 2 && !int.TryParse(parts[0].Trim(), out count)) || !ReadNumber(parts[parts.Length - 1], out spacing))
					{
						counts.Clear();
						spacings.Clear();
						return;
					}
					counts.Add(count);
					spacings.Add(spacing);
				}
			}

			private static bool ReadNumber(string text, out double value)
			{
				// Invariant culture is tried first, so "0.15" always reads. The current culture is
				// the fallback, so "0,15" also reads where the comma is the decimal separator.
				text = text.Trim();
				return double.TryParse(text, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out value)
					|| double.TryParse(text, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.CurrentCulture, out value);
			}

			/// <summary>
			/// Returns the same group GetStirrupHook picks, and SetActiveGroup writes to the same
			/// group. Changing the Default2 rule in one of the three means changing it in all.
			/// </summary>
			public HookItem GetActiveGroup()
			{
				if (LayoutKind==DesignMode.Default2)
				{
					return BottomGroup;
				}
				return TopGroup;
			}

			public void SetActiveGroup(HookItem a)
			{
				if (LayoutKind==DesignMode.Default2)
				{
					BottomGroup=a;
				}
				else
				{
					TopGroup=a;
				}
			}

			public static bool operator == (ConcreteMaterial a, ConcreteMaterial b)
			{
				// Compares selections as indexes, keys and flags, and doubles within Tolerance.
				// Resolved objects, styles and specs play no part in the result.
				if ((object)a!=null && (object)b!=null)
				{
					if (a.BarOption!=b.BarOption)
					{
						return false;
					}
					if (a.TopGroupIndex!=b.TopGroupIndex)
					{
						return false;
					}
					if (a.BottomGroupIndex!=b.BottomGroupIndex)
					{
						return false;
					}
					if (a.TopBarIndex!=b.TopBarIndex)
					{
						return false;
					}
					if (a.SpanBarIndex!=b.SpanBarIndex)
					{
						return false;
					}
					if (a.MiddleBarIndex!=b.MiddleBarIndex)
					{
						return false;
					}
					if (a.EndBarIndex!=b.EndBarIndex)
					{
						return false;
					}
					if (a.TopGroupKey!=b.TopGroupKey)
					{
						return false;
					}
					if (a.BottomGroupKey!=b.BottomGroupKey)
					{
						return false;
					}
					if (a.TopBarKey!=b.TopBarKey)
					{
						return false;
					}
					if (a.SpanBarKey!=b.SpanBarKey)
					{
						return false;
					}
					if (a.MiddleBarKey!=b.MiddleBarKey)
					{
						return false;
					}
					if (a.EndBarKey!=b.EndBarKey)
					{
						return false;
					}
					if (a.IsLocked!=b.IsLocked)
					{
						return false;
					}
					if (a.SpanNumber!=b.SpanNumber)
					{
						return false;
					}
					if (Math.Abs(a.MiddleSpacing-b.MiddleSpacing)>Tolerance)
					{
						return false;
					}
					if (Math.Abs(a.EndSpacing-b.EndSpacing)>Tolerance)
					{
						return false;
					}
					if (a.HasSecondLayer!=b.HasSecondLayer)
					{
						return false;
					}
					if (Math.Abs(a.LinkSpacing-b.LinkSpacing)>Tolerance)
					{
						return false;
					}
					// The link fields count only when the current file version is 10 or higher
					// than 12, that is 12 or later. Under older versions, two records that differ
					// only in link choice compare equal.
					if (BeamDesignData.FileVersion>=12.0)
					{
						if (a.LinkIndex!=b.LinkIndex)
						{
							return false;
						}
						if (a.LinkKey!=b.LinkKey)
						{
							return false;
						}
					}
				}
				// Two null records compare equal and a null against a non-null record compares
				// unequal. Both non-null with all compared fields equal falls through to true.
				if ((object)a!=null && (object)b==null)
				{
					return false;
				}
				if ((object)b!=null && (object)a==null)
				{
					return false;
				}
				return true;
			}

			public static bool operator != (ConcreteMaterial a, ConcreteMaterial b)
			{
				// This uses the overloaded == above, so the null rules and tolerances are the
				// same.
				if (a==b)
				{
					return false;
				}
				return true;
			}
		}
		public partial class SpanArrays : IBeamModel
		{
			/// <summary>
			/// Same spacing tolerance as ConcreteMaterial. Each array below holds one slot per
			/// span, and all of them are sized together by Setup.
			/// </summary>
			private const double Tolerance=0.00001;
			public int SelectedSpan;
			public int[] TopBarIndexes;

			public int[] SpanBarIndexes;
			public int[] SpanBarStyles;
			public int[] SideBarStyles;
			public int[] SideBarIndexes;
			public int[] LinkIndexes;
			public int[] LinkStyles;
			public int[] BottomBarIndexes;
			public int[] MiddleBarIndexes;
			public string[] TopBarKeys;
			public string[] SpanBarKeys;
			public string[] SpanBarSpecs;
			public string[] SideBarSpecs;
			public string[] SideBarKeys;
			public string[] LinkKeys;
			public string[] BottomBarSpecs;
			public string[] BottomBarKeys;
			public string[] MiddleBarKeys;
			public BarItem[] SpanBarSets;
			public BarItem[] SideBarSets;
			public BarItem[] BottomBarSets;
			public HookItem[] SpanBarGroups;
			public HookItem[] SideBarGroups;
			public HookItem[] BottomBarGroups;
			public MaterialItem[] SpanStirrupSets;
			public MaterialItem[] SideStirrupSets;
			public MaterialItem[] BottomStirrupSets;
			public int[] SpanBarCounts;
			public int[] SideBarCounts;
			public int[] BottomBarCounts;
			public bool[] SpanHasBars;
			public bool[] SideHasBars;
			public bool[] BottomHasBars;
			public double[] SpanLeftCover;
			public double[] SpanRightCover;
			public double[] SideLeftCover;
			public double[] SideRightCover;
			public double[] BottomLeftCover;
			public double[] BottomRightCover;
			private BeamDesignData owner;
			public SpanArrays(BeamDesignData Data)
			{
				Setup(1);
				owner=Data;
			}

			public SpanArrays(SpanArrays source)
			{
				// The arrays are sized to the source count before copying, so CopyTo, which uses
				// this object's count, copies every slot.
				Setup(source.GetCount());
				owner=source.owner;
				source.CopyTo(this);
			}

			public void CopyTo(SpanArrays a)
			{
				CopyRange(a, a.GetCount());
			}

			public void CopyRange(SpanArrays a, int b)
			{
				// Copies only the first min(b, both span counts) entries, and the target
				// recomputes each copied span through ReCalculate.
				int num=Math.Min(b, Math.Min(a.GetCount(), GetCount()));
				// Indexes, keys, specs, counts, flags and covers are copied. The resolved BarItem,
				// HookItem and MaterialItem arrays are not copied; ReCalculate is run on the
				// target for each copied slot instead.
				int i=0;
				while (i<num)
				{
					a.TopBarIndexes[i]=TopBarIndexes[i];
					a.BottomBarIndexes[i]=BottomBarIndexes[i];
					a.MiddleBarIndexes[i]=MiddleBarIndexes[i];
					a.SpanBarIndexes[i]=SpanBarIndexes[i];
					a.SpanBarStyles[i]=SpanBarStyles[i];
					a.SideBarStyles[i]=SideBarStyles[i];
					a.SideBarIndexes[i]=SideBarIndexes[i];
					a.LinkIndexes[i]=LinkIndexes[i];
					a.LinkStyles[i]=LinkStyles[i];
					a.TopBarKeys[i]=TopBarKeys[i];
					a.BottomBarKeys[i]=BottomBarKeys[i];
					a.MiddleBarKeys[i]=MiddleBarKeys[i];
					a.SpanBarKeys[i]=SpanBarKeys[i];
					a.SpanBarSpecs[i]=SpanBarSpecs[i];
					a.SideBarSpecs[i]=SideBarSpecs[i];
					a.SideBarKeys[i]=SideBarKeys[i];
					a.LinkKeys[i]=LinkKeys[i];
					a.BottomBarSpecs[i]=BottomBarSpecs[i];
					a.SpanBarCounts[i]=SpanBarCounts[i];
					a.SideBarCounts[i]=SideBarCounts[i];
					a.BottomBarCounts[i]=BottomBarCounts[i];
					a.SpanHasBars[i]=SpanHasBars[i];
					a.SideHasBars[i]=SideHasBars[i];
					a.BottomHasBars[i]=BottomHasBars[i];
					a.SpanLeftCover[i]=SpanLeftCover[i];
					a.SideLeftCover[i]=SideLeftCover[i];
					a.BottomLeftCover[i]=BottomLeftCover[i];
					a.SpanRightCover[i]=SpanRightCover[i];
					a.SideRightCover[i]=SideRightCover[i];
					a.BottomRightCover[i]=BottomRightCover[i];
					a.ReCalculate(i);
					i++;
				}
				if (a.GetCount()>GetCount())
				{
					a.SpanHasBars[b-1]=a.BottomHasBars[b-2];
				}
			}

			/// <summary>
			/// Replaces every array with new arrays of length a, so earlier per-span data is
			/// discarded; a must be at least 1.
			/// </summary>
			public void Setup(int a)
			{
				TopBarIndexes=new int[a];
				BottomBarIndexes=new int[a];
				MiddleBarIndexes=new int[a];
				SpanBarIndexes=new int[a];
				SpanBarStyles=new int[a];
				SideBarStyles=new int[a];
				SideBarIndexes=new int[a];
				LinkIndexes=new int[a];
				LinkStyles=new int[a];
				TopBarKeys=new string[a];
				BottomBarKeys=new string[a];
				MiddleBarKeys=new string[a];
				SpanBarKeys=new string[a];
				SpanBarSpecs=new string[a];
				SideBarSpecs=new string[a];
				SideBarKeys=new string[a];
				LinkKeys=new string[a];
				BottomBarSpecs=new string[a];
				SpanBarSets=new BarItem[a];
				SideBarSets=new BarItem[a];
				BottomBarSets=new BarItem[a];
				SpanBarGroups=new HookItem[a];
				SideBarGroups=new HookItem[a];
				BottomBarGroups=new HookItem[a];
				SpanStirrupSets=new MaterialItem[a];
				SideStirrupSets=new MaterialItem[a];
				BottomStirrupSets=new MaterialItem[a];
				SpanBarCounts=new int[a];
				SideBarCounts=new int[a];
				BottomBarCounts=new int[a];
				SpanHasBars=new bool[a];
				SideHasBars=new bool[a];
				BottomHasBars=new bool[a];
				SpanLeftCover=new double[a];
				SideLeftCover=new double[a];
				BottomLeftCover=new double[a];
				SpanRightCover=new double[a];
				SideRightCover=new double[a];
				BottomRightCover=new double[a];
				int b=0;
				while (b<a)
				{
					TopBarIndexes[b]=0;
					BottomBarIndexes[b]=0;
					MiddleBarIndexes[b]=0;
					SpanBarIndexes[b]=0;
					SpanBarStyles[b]=0;
					SideBarStyles[b]=0;
					SideBarIndexes[b]=0;
					LinkIndexes[b]=0;
					LinkStyles[b]=0;
					TopBarKeys[b]="";
					BottomBarKeys[b]="";
					MiddleBarKeys[b]="";
					SpanBarKeys[b]="";
					SpanBarSpecs[b]="";
					SideBarSpecs[b]="";
					SideBarKeys[b]="";
					LinkKeys[b]="";
					BottomBarSpecs[b]="";
					SpanBarSets[b]=null;
					SideBarSets[b]=null;
					BottomBarSets[b]=null;
					SpanBarGroups[b]=null;
					SideBarGroups[b]=null;
					BottomBarGroups[b]=null;
					SpanStirrupSets[b]=null;
					SideStirrupSets[b]=null;
					BottomStirrupSets[b]=null;
					SpanBarCounts[b]=0;
					SideBarCounts[b]=0;
					BottomBarCounts[b]=0;
					SpanHasBars[b]=false;
					SideHasBars[b]=false;
					BottomHasBars[b]=false;
					SpanLeftCover[b]=0.0;
					SideLeftCover[b]=0.0;
					BottomLeftCover[b]=0.0;
					// Only the first span's SpanRightCover and the last span's BottomRightCover
					// start at -0.00001. Reset keeps that exact value while forcing other negative
					// covers to 0.
					SpanRightCover[b]=((b==0) ? -0.00001 : 0.0);
					SideRightCover[b]=0.0;
					BottomRightCover[b]=((b==a-1) ? -0.00001 : 0.0);
					b++;
				}
			}

			public void ApplyInterface(REXInterfaceType a, REXUnitsSystemType b, string c)
			{
				Reset();
				if (a==REXInterfaceType.REX_RBV_INTERFACE_TYPE_BEGIN || a==REXInterfaceType.REX_RBV_INTERFACE_TYPE_END)
				{
					int i=0;
					while (i<GetCount())
					{
						// Reset has run just before, so each span's sets are re-matched here only
						// for the begin and end interface types. All three zones use the same
						// string c.
						owner.FindLayerForBar(ref SpanBarSets[i], SpanBarKeys[i], ref SpanStirrupSets[i], SpanBarSpecs[i], c);
						owner.FindLayerForBar(ref SideBarSets[i], SideBarKeys[i], ref SideStirrupSets[i], SideBarSpecs[i], c);
						owner.FindLayerForBar(ref BottomBarSets[i], BottomBarKeys[i], ref BottomStirrupSets[i], BottomBarSpecs[i], c);
						i++;
					}
				}
			}

			public void Reset()
			{
				if (SelectedSpan<1 || SelectedSpan>owner.SpanGeometry.GeomNumberSpan)
				{
					SelectedSpan=1;
				}
				int i=0;
				while (i<GetCount())
				{
					// Negative covers are forced to 0, except the exact -0.00001 value set by
					// Setup, which is kept.
					if (SpanLeftCover[i]<0.0 && SpanLeftCover[i]!=-0.00001)
					{
						SpanLeftCover[i]=0.0;
					}
					if (SpanRightCover[i]<0.0 && SpanRightCover[i]!=-0.00001)
					{
						SpanRightCover[i]=0.0;
					}
					// A zone whose left and right covers add up to less than twice the factor
					// loses its bars. For example, covers of 0.005 and 0.01 against a factor of
					// 0.01 turn SpanHasBars off.
					if (SpanLeftCover[i]+SpanRightCover[i]<2.0*owner.DefaultUnitFactor)
					{
						SpanHasBars[i]=false;
					}
					if (SideLeftCover[i]+SideRightCover[i]<2.0*owner.DefaultUnitFactor)
					{
						SideHasBars[i]=false;
					}
					if (BottomLeftCover[i]+BottomRightCover[i]<2.0*owner.DefaultUnitFactor)
					{
						BottomHasBars[i]=false;
					}
					// Counts must lie in 1 to 50. Any other value, including 0 from Setup, becomes
					// 1.
					if (SpanBarCounts[i]<1 || SpanBarCounts[i]>50)
					{
						SpanBarCounts[i]=1;
					}
					if (SideBarCounts[i]<1 || SideBarCounts[i]>50)
					{
						SideBarCounts[i]=1;
					}
					if (BottomBarCounts[i]<1 || BottomBarCounts[i]>50)
					{
						BottomBarCounts[i]=1;
					}
					// Each lookup returns -1 for an unknown key. The support lookups serve the
					// span, side and bottom keys, and the section lookups serve the top, link and
					// middle keys.
					int num=owner.FindSupportIndex(SpanBarKeys[i]);
					int num2=owner.FindSupportIndex(SideBarKeys[i]);
					int num3=owner.FindSupportIndex(BottomBarKeys[i]);
					int num4=owner.FindSectionIndex(TopBarKeys[i]);
					int num5=owner.FindSectionIndex(LinkKeys[i]);
					int num6=owner.FindSectionIndex(MiddleBarKeys[i]);
					// A found key replaces the stored index, and -1 keeps the old one. The checks
					// below then raise any index still negative to 0.
					TopBarIndexes[i]=((-1==num4) ? TopBarIndexes[i] : num4);
					BottomBarIndexes[i]=((-1==num3) ? BottomBarIndexes[i] : num3);
					MiddleBarIndexes[i]=((-1==num6) ? MiddleBarIndexes[i] : num6);
					SpanBarIndexes[i]=((-1==num) ? SpanBarIndexes[i] : num);
					SideBarIndexes[i]=((-1==num2) ? SideBarIndexes[i] : num2);
					LinkIndexes[i]=((-1==num5) ? LinkIndexes[i] : num5);
					if (TopBarIndexes[i]<0)
					{
						TopBarIndexes[i]=0;
					}
					if (BottomBarIndexes[i]<0)
					{
						BottomBarIndexes[i]=0;
					}
					if (MiddleBarIndexes[i]<0)
					{
						MiddleBarIndexes[i]=0;
					}
					if (SpanBarIndexes[i]<0)
					{
						SpanBarIndexes[i]=0;
					}
					if (SideBarIndexes[i]<0)
					{
						SideBarIndexes[i]=0;
					}
					if (LinkIndexes[i]<0)
					{
						LinkIndexes[i]=0;
					}
					// Every span takes the concrete record's middle spacing and span bar set,
					// which its own Reset resolves, before ReCalculate rebuilds that span.
					SetDesignSettingValues(i, owner.Concrete.MiddleSpacing, owner.Concrete.SpanBarSet);
					ReCalculate(i);
					i++;
				}
			}
		}

	}
}
