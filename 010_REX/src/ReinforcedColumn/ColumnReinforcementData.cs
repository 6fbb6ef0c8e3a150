/*
 * Holds the whole editable state of one column's reinforcement and moves it to and from a
 * versioned binary stream. OnSave writes the scalar fields and each data block in a fixed order,
 * and OnLoad reads them back in the same order behind version checks; streams older than version 6
 * go through LoadLegacy instead. The static DataVersion and LengthScale are set at the start of
 * OnLoad and read by the nested blocks' loaders and equality operators, so they apply to every
 * instance at once. The Find and IndexOf methods resolve stored names and indices against the
 * catalogues in TopBarSet and BottomBarSet, falling back to a default index and then to 0. The
 * Validate methods of ColumnBarParams and BarLayoutParams use those finders to clamp values and
 * reattach objects, and LoadResultsTables turns the secondary reinforcement into rows of
 * ResultSet.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Windows.Forms;

using Autodesk.REX.Common;
using Autodesk.REX.Controls;

using REX.Common;
using REX.Common.Geometry;
using REX.DReinfColumn;
using REX.Reinforcement.ReinfAreas.CalculationPoints;

using App.Zoning;
using CoverModel;
using FamilyCache;
using GroupedUnitModel;
using PlainUnitModel;
using Primitives;
using RebarModel;
using Sections;
using Stirrups;

namespace ReinforcedColumn
{
	/// <summary>
	/// Reinforcement data of a column.
	/// </summary>
	internal partial class ColumnReinforcementData : REX.Common.REXData
	{
		/// <summary>
		/// Returned unchanged by GetRatio; nothing else in the class reads it.
		/// </summary>
		private const double DefaultRatio = 0.25;

		/// <summary>
		/// Shared by all instances. It is 1 except while a stream older than version 6 is loaded;
		/// then OnLoad sets another factor, which LoadLegacy divides lengths by and the block
		/// loaders multiply by.
		/// </summary>
		public static double LengthScale;
		/// <summary>
		/// Version of the stream last loaded, or 23 after construction, shared by all instances.
		/// The nested Load2 and Load3 methods and the equality operators read it, so it must be set
		/// before they run.
		/// </summary>
		public static double DataVersion;

		public bool UseSymmetry;
		public EmptyState StateBlock;
		public ColumnBarParams SectionParams;
		public BarLayoutParams BarLayout;
		public ReinfAreaList AreaList;
		public MountingPartList MountingList;
		public DataGeometry Geometry;
		public DataIdent IdentData;
		public ElementLists TopBarSet;
		public ElementLists BottomBarSet;
		public ResultTable ResultSet;
		public AddedReinforcement AddedBars;
		public ReinforcementSet SecondaryReinf;
		public bool DefaultsApplied;
		/// <summary>
		/// Counts successful loads of this instance. OnLoad compares the newly read blocks with the
		/// current ones only when this is above zero, and a file-mode load resets it to zero first.
		/// </summary>
		public int LoadCount;
		/// <summary>
		/// Base length step that BarLayoutParams uses for its limits and defaults. Only
		/// OnSetDefaults and SetUnitFactor set it, and it stays zero until one of them runs.
		/// </summary>
		private double unitFactor;
		/// <summary>
		/// Stored in the stream only from version 9 on. ApplyInterfaceType can turn it on but never
		/// off.
		/// </summary>
		private bool extended;
		public string SectionName;
		public string SourceName;
		public eSourceProgram SourceProgram;
		public string MaterialName;
		public bool HasExtraData;
		public string Comment = "";

		public ColumnReinforcementData(REX.Common.REXExtension extension)
			: base(extension)
		{
			// OnSave passes VersionCurrent to the versioned block writers. DataVersion starts at
			// the same value, so equality checks made before any load use the current layout.
			VersionCurrent = 23L;
			DataVersion = 23d;
			UseSymmetry = false;
			// Each block gets this instance so that its Validate can read Geometry, the unit
			// factor and the bar catalogues.
			StateBlock = new EmptyState(this);
			SectionParams = new ColumnBarParams(this);
			BarLayout = new BarLayoutParams(this);
			AreaList = new ReinfAreaList(this);
			MountingList = new MountingPartList(this);
			Geometry = new DataGeometry();
			IdentData = new DataIdent();
			TopBarSet = new ElementLists();
			BottomBarSet = new ElementLists();
			ResultSet = new ResultTable();
			AddedBars = new AddedReinforcement();
			SecondaryReinf = new ReinforcementSet();
			LoadCount = 0;
			extended = false;
			SectionName = "";
			SourceName = "";
			MaterialName = "";
			HasExtraData = false;
			SourceProgram = eSourceProgram.NotSet;
		}

		static ColumnReinforcementData()
		{
			// Starts at 1 so that lengths pass through the block loaders unscaled until OnLoad
			// sets another value.
			LengthScale = 1d;
		}

		public double GetUnitFactor()
		{
			return unitFactor;
		}

		public void SetUnitFactor(double value)
		{
			unitFactor = value;
		}

		/// <summary>
		/// Resets every sub-object and empties ResultSet. The scalar fields (names, flags,
		/// LoadCount, unitFactor) keep their values; ResetState is the narrower variant.
		/// </summary>
		public void ResetAll()
		{
			StateBlock.Reset();
			SectionParams.Reset();
			BarLayout.Reset();
			AreaList.Reset();
			MountingList.Reset();
			Geometry.Clear();
			IdentData.Clear();
			TopBarSet.Reset();
			BottomBarSet.Reset();
			ResultSet.Rows.Clear();
			AddedBars.Reset();
			SecondaryReinf.Reset();
		}

		/// <summary>
		/// Chooses the unit factor by units system. For any other system the previous value stays,
		/// which is zero on a new instance, and the minimum limits in BarLayoutParams then become
		/// zero.
		/// </summary>
		protected override void OnSetDefaults(REXUnitsSystemType unitsSystem)
		{
			DefaultsApplied = true;
			if (unitsSystem == REXUnitsSystemType.Imperial)
			{
				unitFactor = 0.010668;
				return;
			}
			if (unitsSystem == REXUnitsSystemType.Metric)
			{
				unitFactor = 0.01;
			}
		}

		public void ApplyInterfaceType(REXInterfaceType interfaceType, REXUnitsSystemType unitsSystem)
		{
			// The two add-in kinds may share one value, so they are tested with == rather than as
			// two case labels.
			if (interfaceType == REXInterfaceType.Revit2010Addin || interfaceType == REXInterfaceType.Revit2011Addin)
			{
				extended = true;
			}
		}

		/// <summary>
		/// The write order is the stream contract: OnLoad reads the same fields in the same order,
		/// so any new field needs a matching version guard on the load side.
		/// </summary>
		protected override bool OnSave(ref BinaryWriter writer)
		{
			writer.Write(Comment);
			writer.Write(extended);
			writer.Write(SectionName);
			writer.Write(UseSymmetry);
			// These two blocks also write their versioned tail, because VersionCurrent is above 7.
			StateBlock.Save2(writer);
			SectionParams.SaveVersioned(writer, VersionCurrent);
			BarLayout.SaveVersioned(writer, VersionCurrent);
			AreaList.Save2(writer);
			MountingList.Save2(writer);
			Geometry.Save(writer, (double)VersionCurrent);
			IdentData.Save(writer, (double)VersionCurrent);
			AddedBars.Save(writer);
			SecondaryReinf.Save(writer);
			// The bar-set index lists go into the stream only outside file mode. OnLoad makes the
			// same test, so save and load must run in the same mode.
			if (Mode != REX.Common.REXExtensionData.DataMode.ModeFile)
			{
				TopBarSet.Save3(writer);
				BottomBarSet.Save3(writer);
			}
			writer.Write(SourceName);
			writer.Write((int)SourceProgram);
			writer.Write(HasExtraData);
			writer.Write(MaterialName);
			return true;
		}

		/// <summary>
		/// Reads into fresh block objects and commits them only after the optional consistency
		/// check, so a rejected stream leaves the live blocks untouched. Comment, extended,
		/// SectionName and UseSymmetry are overwritten before that check. The top and bottom index
		/// lists and the trailing scalars are read after the commit.
		/// </summary>
		protected override bool OnLoad(ref BinaryReader reader)
		{
			DefaultsApplied = true;
			// This must come before every block load, because the nested Load2 and Load3 methods
			// test the static DataVersion instead of taking a parameter.
			DataVersion = VersionLoaded;
			// From version 6 on the factor is 1, so the multiplications in the block loaders leave
			// values unchanged; only LoadLegacy works with the other factor.
			LengthScale = VersionLoaded < 6L ? 3.280839895013123 : 1d;
			// A file-mode load starts a fresh count, so the consistency check below is skipped for
			// it.
			if (Mode == REX.Common.REXExtensionData.DataMode.ModeFile)
			{
				LoadCount = 0;
			}
			// Streams before version 9 carry no flag, so the flag is cleared rather than kept from
			// earlier state.
			if (VersionLoaded < 9L)
			{
				extended = false;
			}
			// The stream is read into new objects so that a failed comparison can return before
			// any live block changes.
			if (VersionLoaded >= 6L)
			{
				EmptyState state = new EmptyState(this);
				ColumnBarParams sectionParams = new ColumnBarParams(this);
				BarLayoutParams barLayout = new BarLayoutParams(this);
				ReinfAreaList areaList = new ReinfAreaList(this);
				MountingPartList mountingList = new MountingPartList(this);
				DataGeometry geometry = new DataGeometry();
				DataIdent ident = new DataIdent();
				AddedReinforcement addedBars = new AddedReinforcement();
				ReinforcementSet secondaryReinf = new ReinforcementSet();

				Comment = reader.ReadString();
				// Each guarded read mirrors a field that OnSave writes. A stream from before that
				// field's version lacks it, and the current value is kept.
				if (VersionLoaded >= 9L)
				{
					extended = reader.ReadBoolean();
				}
				if (VersionLoaded >= 12L)
				{
					SectionName = reader.ReadString();
				}
				if (VersionLoaded >= 11L)
				{
					UseSymmetry = reader.ReadBoolean();
				}
				state.Load2(reader);
				sectionParams.LoadVersioned(reader, VersionLoaded);
				barLayout.LoadVersioned(reader, VersionLoaded);
				// These two tests use DataVersion, which equals VersionLoaded at this point.
				if (DataVersion >= 19d)
				{
					areaList.Load2(reader);
				}
				if (DataVersion >= 22d)
				{
					mountingList.Load2(reader);
				}
				geometry.Load(reader, (double)VersionLoaded);
				if (VersionLoaded >= 9L)
				{
					ident.Load(reader, (double)VersionLoaded);
				}
				// Added and secondary reinforcement exist only in streams after version 13. For
				// older streams the empty objects created above still replace the current ones at
				// the commit.
				if (VersionLoaded > 13L)
				{
					addedBars.Load(reader);
					secondaryReinf.Load(reader);
				}

				// Runs only on a reload: a block that differs by its == operator rejects the
				// stream with a status naming the kind of difference. EmptyState's == tests only
				// for null, so that first test passes for any two instances. AreaList,
				// MountingList and the reinforcement sets are not compared.
				if (LoadCount > 0)
				{
					if (StateBlock != state)
					{
						Status = REX.Common.REXExtensionData.OperationStatus.OperationStatusDiffrentGeometry;
						return false;
					}
					if (SectionParams != sectionParams)
					{
						Status = REX.Common.REXExtensionData.OperationStatus.OperationStatusDiffrentParams;
						return false;
					}
					if (BarLayout != barLayout)
					{
						Status = REX.Common.REXExtensionData.OperationStatus.OperationStatusDiffrentParams;
						return false;
					}
					if (Geometry != geometry)
					{
						Status = REX.Common.REXExtensionData.OperationStatus.OperationStatusDiffrentParams;
						return false;
					}
					if (IdentData != ident)
					{
						Status = REX.Common.REXExtensionData.OperationStatus.OperationStatusErrorData;
						return false;
					}
				}

				// Commit: from here on the live blocks are the ones just read.
				StateBlock = state;
				SectionParams = sectionParams;
				BarLayout = barLayout;
				AreaList = areaList;
				MountingList = mountingList;
				Geometry = geometry;
				AddedBars = addedBars;
				SecondaryReinf = secondaryReinf;
				// When the stream has no identity data, IdentData is kept and the fresh object is
				// dropped.
				if (VersionLoaded >= 9L)
				{
					IdentData = ident;
				}
				if (Mode != REX.Common.REXExtensionData.DataMode.ModeFile)
				{
					// Load3 appends, so the old index lists are cleared first to keep them from
					// mixing with the stream's lists.
					TopBarSet.ClearStartIndices();
					TopBarSet.ClearEndIndices();
					TopBarSet.Load3(reader);
					// Streams up to version 13 hold only the top list.
					if (VersionLoaded > 13L)
					{
						BottomBarSet.ClearStartIndices();
						BottomBarSet.ClearEndIndices();
						BottomBarSet.Load3(reader);
					}
				}
				if (VersionLoaded >= 15L)
				{
					SourceName = reader.ReadString();
				}
				// Before version 17 the source program is not stored, so it is reset to NotSet
				// rather than kept.
				if (VersionLoaded >= 17L)
				{
					SourceProgram = (eSourceProgram)reader.ReadInt32();
				}
				else
				{
					SourceProgram = eSourceProgram.NotSet;
				}
				if (VersionLoaded >= 18L)
				{
					HasExtraData = reader.ReadBoolean();
				}
				if (VersionLoaded >= 21L)
				{
					MaterialName = reader.ReadString();
				}
				// Counted only on success; a rejected stream leaves the count as it was.
				LoadCount++;
				return true;
			}
			// Streams before version 6 use the flat legacy layout.
			return LoadLegacy(ref reader);
		}

		/// <summary>
		/// Reads the flat field list of versions 1 to 5 straight into the live blocks, without the
		/// comparison that OnLoad makes. Lengths are divided by LengthScale, which OnLoad has
		/// already set for these versions.
		/// </summary>
		private bool LoadLegacy(ref BinaryReader reader)
		{
			if (VersionLoaded >= 1L)
			{
				// The stream starts with a count-prefixed list of doubles, which is read only to
				// move past it.
				int count = reader.ReadInt32();
				if (count > 0)
				{
					for (int i = 0; i < count; i++)
					{
						reader.ReadDouble();
					}
				}
				Geometry.SectType = reader.ReadInt32();
				SectionParams.TopBarCount = reader.ReadInt32();
				SectionParams.TopDiameterIndex = reader.ReadInt32();
				SectionParams.BottomBarCount = reader.ReadInt32();
				SectionParams.BottomDiameterIndex = reader.ReadInt32();
				SectionParams.StirrupIndex = reader.ReadInt32();
				SectionParams.MountIndex = reader.ReadInt32();
				SectionParams.CoverIndex = reader.ReadInt32();
				SectionParams.CoverSide = reader.ReadDouble();
				SectionParams.CoverTop = reader.ReadDouble();
				SectionParams.CoverBottom = reader.ReadDouble();
				SectionParams.CoverEnd = reader.ReadDouble();
				BarLayout.TopBarIndex = reader.ReadInt32();
				// Default for version-1 streams; version 2 and later overwrite it from the stream
				// below.
				BarLayout.BottomBarIndex = BarLayout.TopBarIndex + 1;
				BarLayout.TopCount = reader.ReadInt32();
				BarLayout.StirrupCount = reader.ReadInt32();
				BarLayout.TieCount = reader.ReadInt32();
				BarLayout.DenseSpacing = reader.ReadDouble() / LengthScale;
				BarLayout.RegularSpacing = reader.ReadDouble() / LengthScale;
				BarLayout.DenseZoneLength = reader.ReadDouble() / LengthScale;
				BarLayout.TieOffset = reader.ReadDouble() / LengthScale;
				BarLayout.EdgeDistance = reader.ReadDouble() / LengthScale;
			}
			if (VersionLoaded >= 2L)
			{
				// This integer is read to keep the stream position, and its value is discarded.
				reader.ReadInt32();
				BarLayout.BottomBarIndex = reader.ReadInt32();
				BarLayout.FirstStirrupName = reader.ReadString();
				BarLayout.FirstTieName = reader.ReadString();
				BarLayout.MainBarSetName = reader.ReadString();
				SectionParams.TopBarName = reader.ReadString();
				SectionParams.TopDiameterName = reader.ReadString();
				SectionParams.BottomBarName = reader.ReadString();
				SectionParams.BottomDiameterName = reader.ReadString();
				SectionParams.StirrupName = reader.ReadString();
				SectionParams.MountName = reader.ReadString();
			}
			if (VersionLoaded >= 3L)
			{
				Comment = reader.ReadString();
			}
			// Old streams number section types differently. The 2-to-7 step must run before the
			// 1-to-2 step, or a stored 1 would become 2 and then 7. A nonzero stirrup count is
			// raised by one, so 4 becomes 5, while 0 stays 0.
			if (VersionLoaded < 4L)
			{
				if (BarLayout.StirrupCount != 0)
				{
					BarLayout.StirrupCount++;
				}
				if (Geometry.SectType == 2)
				{
					Geometry.SectType = 7;
				}
				if (Geometry.SectType == 1)
				{
					Geometry.SectType = 2;
				}
			}
			// Start indices are appended to whatever TopBarSet already holds.
			if (VersionLoaded >= 5L)
			{
				int count = reader.ReadInt32();
				for (int i = 0; i < count; i++)
				{
					TopBarSet.AddStartIndex(reader.ReadInt32());
				}
			}
			if (VersionLoaded >= 14L)
			{
				int count = reader.ReadInt32();
				for (int i = 0; i < count; i++)
				{
					BottomBarSet.AddStartIndex(reader.ReadInt32());
				}
			}
			return true;
		}

		/// <summary>
		/// Narrower than ResetAll: clears the defaults flag and symmetry and resets the first five
		/// blocks. Geometry, identity, bar sets, results and reinforcement sets are left as they
		/// are.
		/// </summary>
		public void ResetState()
		{
			DefaultsApplied = false;
			UseSymmetry = false;
			StateBlock.Reset();
			SectionParams.Reset();
			BarLayout.Reset();
			AreaList.Reset();
			MountingList.Reset();
		}

		/// <summary>
		/// Returns the first item whose ToString equals text exactly, case included. Returns -1
		/// when no item matches or the combo is empty.
		/// </summary>
		public int FindComboIndex(string text, ComboBox combo)
		{
			for (int i = 0; i < combo.Items.Count; i++)
			{
				if (text == combo.Items[i].ToString())
				{
					return i;
				}
			}
			return -1;
		}

		/// <summary>
		/// Walks the top catalogue by index and uses FindBarSet to resolve setName, with that index
		/// as the fallback. The first bar in the resolved set whose material name equals
		/// materialName ends the search, and the bar is then looked up by barName with its position
		/// as the fallback. Both ref arguments are overwritten on every pass, so with a non-empty
		/// catalogue barSet holds the last set tried even when the result is false.
		/// </summary>
		public bool FindSectionByName(ref BarSet barSet, string setName, ref RebarBend bar, string barName, string materialName)
		{
			for (int i = 0; i < TopBarSet.SectionCount(); i++)
			{
				barSet = FindBarSet(setName, i);
				for (int j = 0; j < barSet.Bars().Count; j++)
				{
					if (barSet.Bars()[j].GetMaterial().GetName() == materialName)
					{
						bar = FindBarInSet(barSet, barName, j);
						return true;
					}
				}
			}
			return false;
		}

		/// <summary>
		/// Resolves a name through IndexOfTopBar, then falls back to defaultIndex, and any index
		/// outside the catalogue becomes 0. With an empty catalogue GetSection returns a new empty
		/// BarSet, so the result is never null.
		/// </summary>
		public BarSet FindBarSet(string name, int defaultIndex)
		{
			int index = IndexOfTopBar(name);
			index = -1 == index ? defaultIndex : index;
			if (index >= TopBarSet.SectionCount() || index < 0)
			{
				index = 0;
			}
			return TopBarSet.GetSection(index);
		}

		/// <summary>
		/// Same resolution as FindBarSet but against BottomBarSet and IndexOfBottomBar, which does
		/// not cut the name at '-'.
		/// </summary>
		public BarSet FindTopBarSet(string name, int defaultIndex)
		{
			int index = IndexOfBottomBar(name);
			index = -1 == index ? defaultIndex : index;
			if (index >= BottomBarSet.SectionCount() || index < 0)
			{
				index = 0;
			}
			return BottomBarSet.GetSection(index);
		}

		/// <summary>
		/// Matches on the bar's material name, and the first hit wins. Without a hit defaultIndex
		/// is used, and an out-of-range index becomes 0: with three bars, no match and defaultIndex
		/// 5, bar 0 is returned. A null set gives null.
		/// </summary>
		public RebarBend FindBarInSet(BarSet barSet, string barName, int defaultIndex)
		{
			int index = -1;
			if (barSet != null)
			{
				for (int i = 0; i < barSet.Count(); i++)
				{
					if (barSet.GetBar(i).GetMaterial().GetName() == barName)
					{
						index = i;
						break;
					}
				}
				index = -1 == index ? defaultIndex : index;
				if (index >= barSet.Count() || index < 0)
				{
					index = 0;
				}
				return barSet.GetBar(index);
			}
			return null;
		}

		/// <summary>
		/// Like FindBarInSet, with a second search that rewrites the caller's values. If barName is
		/// non-empty and matches no bar, the set is scanned from the end for a bar whose material
		/// name occurs inside setName; a hit updates barIndex, barName and setName. If barName is
		/// empty, barIndex is the fallback. If the second scan finds nothing, index stays -1 and
		/// bar 0 is returned.
		/// </summary>
		public RebarBend FindBarByNameOrIndex(BarSet barSet, ref string barName, ref int barIndex, ref string setName)
		{
			int index = -1;
			if (barSet != null)
			{
				for (int i = 0; i < barSet.Count(); i++)
				{
					if (barSet.GetBar(i).GetMaterial().GetName() == barName)
					{
						index = i;
						break;
					}
				}
				if (barName.Length > 0 && index == -1)
				{
					for (int i = barSet.Count() - 1; i >= 0; i--)
					{
						if (setName.Contains(barSet.GetBar(i).GetMaterial().GetName()))
						{
							index = i;
							barIndex = i;
							barName = barSet.GetBar(i).GetMaterial().GetName();
							// setName becomes the set's own value, so the next lookup matches it
							// exactly.
							setName = barSet.GetValue();
							break;
						}
					}
				}
				else
				{
					index = -1 == index ? barIndex : index;
				}
				if (index >= barSet.Count() || index < 0)
				{
					index = 0;
				}
				return barSet.GetBar(index);
			}
			return null;
		}

		/// <summary>
		/// Looks up a hook by its value text. Failing that, for a non-empty name, it returns the
		/// first hook whose angle is within 1e-5 of the angle ParseAngle reads from the name; "hook
		/// 135" finds the first hook near 2.3562. When neither search matches, hook 0 is returned,
		/// not defaultIndex. defaultIndex applies only when the name is empty.
		/// </summary>
		public RebarHook FindTopDiameter(string name, int defaultIndex)
		{
			int index = IndexOfTopDiameter(name);
			if (name.Length > 0 && index == -1)
			{
				double angle = ParseAngle(name);
				for (int i = 0; i < TopBarSet.PointCount(); i++)
				{
					if (Math.Abs(angle - TopBarSet.GetPoint(i).GetAngle()) < 1e-05)
					{
						return TopBarSet.GetPoint(i);
					}
				}
			}
			else
			{
				index = -1 == index ? defaultIndex : index;
			}
			if (index >= TopBarSet.PointCount() || index < 0)
			{
				index = 0;
			}
			return TopBarSet.GetPoint(index);
		}

		/// <summary>
		/// Mirror of FindTopDiameter over BottomBarSet.
		/// </summary>
		public RebarHook FindBottomDiameter(string name, int defaultIndex)
		{
			int index = IndexOfBottomDiameter(name);
			if (name.Length > 0 && index == -1)
			{
				double angle = ParseAngle(name);
				for (int i = 0; i < BottomBarSet.PointCount(); i++)
				{
					if (Math.Abs(angle - BottomBarSet.GetPoint(i).GetAngle()) < 1e-05)
					{
						return BottomBarSet.GetPoint(i);
					}
				}
			}
			else
			{
				index = -1 == index ? defaultIndex : index;
			}
			if (index >= BottomBarSet.PointCount() || index < 0)
			{
				index = 0;
			}
			return BottomBarSet.GetPoint(index);
		}

		/// <summary>
		/// Same lookup as FindTopDiameter, but when nothing matches it does not go straight to hook
		/// 0: it tries defaultIndex, then a preferred hook, then 0.
		/// </summary>
		public RebarHook FindStirrupDiameter(string name, int defaultIndex)
		{
			int index = IndexOfTopDiameter(name);
			if (name.Length > 0 && index == -1)
			{
				double angle = ParseAngle(name);
				for (int i = 0; i < TopBarSet.PointCount(); i++)
				{
					if (Math.Abs(angle - TopBarSet.GetPoint(i).GetAngle()) < 1e-05)
					{
						return TopBarSet.GetPoint(i);
					}
				}
			}

			// The preferred hook starts as the first hook with a nonzero angle. It is replaced by
			// the first hook within 1e-5 of ParseAngle's 135 value, provided that hook also lies
			// in the range π/2 to π, ends included. Example: with angles 0, π/2 and 2.3562, the
			// first choice is hook 1 and the final choice is hook 2.
			int preferred = -1;
			double angleMin = Math.PI / 2.0;
			double angleMax = Math.PI;
			double anglePreferred = 2.3561944960828307;
			for (int i = 0; i < TopBarSet.PointCount(); i++)
			{
				double hookAngle = TopBarSet.GetPoint(i).GetAngle();
				if (preferred == -1 && hookAngle != 0d)
				{
					preferred = i;
				}
				if (angleMin < hookAngle && hookAngle < angleMax || (Math.Abs(angleMin - hookAngle) < 1e-05 || Math.Abs(angleMax - hookAngle) < 1e-05))
				{
					if (Math.Abs(anglePreferred - hookAngle) < 1e-05)
					{
						preferred = i;
						break;
					}
				}
			}

			// A negative defaultIndex, such as the initial -1 in BarLayoutParams, is what lets the
			// preferred hook through. An index past the end reaches GetPoint, which returns a new
			// empty hook.
			int result = IndexOfTopDiameter(name);
			result = -1 == result ? defaultIndex : result;
			if (result < 0)
			{
				result = preferred;
			}
			if (result < 0)
			{
				result = 0;
			}
			return TopBarSet.GetPoint(result);
		}

		/// <summary>
		/// Bottom-catalogue counterpart of FindStirrupDiameter.
		/// </summary>
		public RebarHook FindBottomStirrup(string name, int defaultIndex)
		{
			int index = IndexOfBottomDiameter(name);
			if (name.Length > 0 && index == -1)
			{
				double angle = ParseAngle(name);
				for (int i = 0; i < BottomBarSet.PointCount(); i++)
				{
					if (Math.Abs(angle - BottomBarSet.GetPoint(i).GetAngle()) < 1e-05)
					{
						return BottomBarSet.GetPoint(i);
					}
				}
			}

			int preferred = -1;
			double angleMin = Math.PI / 2.0;
			double angleMax = Math.PI;
			double anglePreferred = 2.3561944960828307;
			for (int i = 0; i < BottomBarSet.PointCount(); i++)
			{
				double hookAngle = BottomBarSet.GetPoint(i).GetAngle();
				if (preferred == -1 && hookAngle != 0d)
				{
					preferred = i;
				}
				if (angleMin < hookAngle && hookAngle < angleMax || (Math.Abs(angleMin - hookAngle) < 1e-05 || Math.Abs(angleMax - hookAngle) < 1e-05))
				{
					if (Math.Abs(anglePreferred - hookAngle) < 1e-05)
					{
						preferred = i;
						break;
					}
				}
			}

			int result = IndexOfBottomDiameter(name);
			result = -1 == result ? defaultIndex : result;
			if (result < 0)
			{
				result = preferred;
			}
			if (result < 0)
			{
				result = 0;
			}
			return BottomBarSet.GetPoint(result);
		}

		/// <summary>
		/// Maps text to an angle by substring: text containing "90" gives π/2, otherwise "135"
		/// gives about 2.3562, otherwise "180" gives π, otherwise 0. Because of this order, "190"
		/// yields π/2 and "1350" yields the 135 value. A result of 0 makes the callers' angle
		/// search match hooks whose angle is 0.
		/// </summary>
		public double ParseAngle(string text)
		{
			string trimmed = text.Trim();
			if (trimmed.Contains("90"))
			{
				return Math.PI / 2.0;
			}
			if (trimmed.Contains("135"))
			{
				return 2.356194490192345;
			}
			if (trimmed.Contains("180"))
			{
				return Math.PI;
			}
			return 0d;
		}

		/// <summary>
		/// Unlike the other finders, an index outside the area list gives null rather than entry 0,
		/// so callers must allow for null.
		/// </summary>
		public CoverDistance FindMountingPart(string name, int defaultIndex)
		{
			int index = IndexOfMountingPart(name);
			index = -1 == index ? defaultIndex : index;
			if (index >= TopBarSet.AreaCount() || index < 0)
			{
				return null;
			}
			return TopBarSet.GetArea(index);
		}

		/// <summary>
		/// A name longer than seven characters that contains '-' is cut before the first '-':
		/// "ABCDEFG-1" becomes "ABCDEFG", while "AB-1" stays whole. An exact value match is tried
		/// front to back, then a containment match back to front, so the last section whose value
		/// occurs in the name wins. In that second pass, a section with an empty value matches any
		/// name.
		/// </summary>
		public int IndexOfTopBar(string name)
		{
			if (name.Length > 7 && name.Contains("-"))
			{
				name = name.Substring(0, name.IndexOf("-"));
			}
			for (int i = 0; i < TopBarSet.SectionCount(); i++)
			{
				BarSet barSet = TopBarSet.GetSection(i);
				if (name == barSet.GetValue())
				{
					return i;
				}
			}
			for (int i = TopBarSet.SectionCount() - 1; i >= 0; i--)
			{
				BarSet barSet = TopBarSet.GetSection(i);
				if (name.Contains(barSet.GetValue()))
				{
					return i;
				}
			}
			return -1;
		}

		/// <summary>
		/// Exact text match only; this method has no angle fallback.
		/// </summary>
		public int IndexOfTopDiameter(string name)
		{
			for (int i = 0; i < TopBarSet.PointCount(); i++)
			{
				RebarHook hook = TopBarSet.GetPoint(i);
				if (name == hook.GetValue())
				{
					return i;
				}
			}
			return -1;
		}

		/// <summary>
		/// Same two-pass match as IndexOfTopBar, but over BottomBarSet and without cutting the
		/// name.
		/// </summary>
		public int IndexOfBottomBar(string name)
		{
			for (int i = 0; i < BottomBarSet.SectionCount(); i++)
			{
				BarSet barSet = BottomBarSet.GetSection(i);
				if (name == barSet.GetValue())
				{
					return i;
				}
			}
			for (int i = BottomBarSet.SectionCount() - 1; i >= 0; i--)
			{
				BarSet barSet = BottomBarSet.GetSection(i);
				if (name.Contains(barSet.GetValue()))
				{
					return i;
				}
			}
			return -1;
		}

		public int IndexOfBottomDiameter(string name)
		{
			for (int i = 0; i < BottomBarSet.PointCount(); i++)
			{
				RebarHook hook = BottomBarSet.GetPoint(i);
				if (name == hook.GetValue())
				{
					return i;
				}
			}
			return -1;
		}

		/// <summary>
		/// Searches only the areas held by TopBarSet.
		/// </summary>
		public int IndexOfMountingPart(string name)
		{
			for (int i = 0; i < TopBarSet.AreaCount(); i++)
			{
				CoverDistance cover = TopBarSet.GetArea(i);
				if (name == cover.GetValue())
				{
					return i;
				}
			}
			return -1;
		}

		public double GetRatio()
		{
			return DefaultRatio;
		}

		public bool IsExtended()
		{
			return extended;
		}

		public void SetExtended(bool value)
		{
			extended = value;
		}

		/// <summary>
		/// Lists the covers whose Distance lies in the combo's range, after converting that range
		/// from display units to base units. Returns true when selected matched a listed cover by
		/// both exact distance and value. With a null covers or combo, nothing changes and the
		/// result is false.
		/// </summary>
		public bool FillBarCombo(REXComboBox combo, ReadOnlyCollection<CoverDistance> covers, CoverDistance selected)
		{
			bool found = false;
			if (covers != null && combo != null)
			{
				// The combo is cleared before the count check, so an empty cover list leaves it
				// empty.
				combo.Items.Clear();
				if (covers.Count > 0)
				{
					// Counts only the items actually added, so it always equals the combo index of
					// the item just added. Example: for covers at 10, 60 and 25 with a base range
					// of 20 to 50, only 25 is listed, at index 0.
					int index = -1;
					double min = ThisExtension.Units.Base(combo.RangeMin, REX.Common.REXUnits.EnumUnits.Dimensions_CoverChar);
					double max = ThisExtension.Units.Base(combo.RangeMax, REX.Common.REXUnits.EnumUnits.Dimensions_CoverChar);
					for (int i = 0; i < covers.Count; i++)
					{
						if (!(covers[i].Distance < min) && !(covers[i].Distance > max))
						{
							string text = ThisExtension.Units.DisplayTextFromBase(covers[i].Distance, REX.Common.REXUnits.EnumUnits.Dimensions_CoverChar, 1, true);
							combo.Items.Add(covers[i].GetValue() + " <" + text + ">");
							index++;
							if (selected != null && selected.Distance == covers[i].Distance && selected.GetValue() == covers[i].GetValue())
							{
								combo.SelectedIndex = index;
								found = true;
							}
						}
					}
				}
			}
			return found;
		}

		/// <summary>
		/// Appends one row per secondary bar and one per secondary stirrup to ResultSet without
		/// clearing earlier rows. Returns false and adds nothing when the secondary set is null or
		/// disabled.
		/// </summary>
		public bool LoadResultsTables(string barSource, string stirrupSource)
		{
			if (ResultSet == null)
			{
				ResultSet = new ResultTable();
			}
			if (SecondaryReinf != null && SecondaryReinf.IsEnabled())
			{
				if (SecondaryReinf.Bars().Count > 0)
				{
					for (int c = 0; c < SecondaryReinf.Bars().Count; c++)
					{
						RebarBars.RebarBar bar = SecondaryReinf.Bars()[c];
						BarRecord record = new BarRecord();
						record.RowSource = bar.Label;
						record.RowId = barSource;
						record.RowDiameter = bar.GetShapeData().Radius;
						// The row name defaults to the value times 1000 as text, so 0.5 gives
						// "500". It is replaced by a catalogue set's value when that set's
						// diameter is within 0.001 of the value and the set holds a bar whose
						// material name equals the shape label. The break leaves only the inner
						// loop, so the last such set wins.
						double value = bar.GetShapeData().Radius * 1000d;
						record.RowName = value.ToString();
						string material = bar.GetShapeData().Label;
						value = bar.GetShapeData().Radius;
						foreach (BarSet barSet in TopBarSet.Sections())
						{
							if (Math.Abs(barSet.Diameter() - value) < 0.001)
							{
								foreach (RebarBend bend in barSet.Bars())
								{
									if (bend.GetMaterial().GetName() == material)
									{
										record.RowName = barSet.GetValue();
										break;
									}
								}
							}
						}
						record.RowGroup = material;
						// Zones pair with bars by index. With zones present, the count is the sum
						// of the zones' Kind values and the length is the first zone's Z; Kind
						// values 3 and 5 give a count of 8. Without zones, one bar of length 0 is
						// recorded.
						if (c < SecondaryReinf.BarZones().Count && SecondaryReinf.BarZones()[c] != null && SecondaryReinf.BarZones()[c].GetZoneCount() > 0)
						{
							ProfilePoint[] points = SecondaryReinf.BarZones()[c].GetZones();
							for (int p = 0; p < SecondaryReinf.BarZones()[c].GetZoneCount(); p++)
							{
								record.RowCount += points[p].Kind;
							}
							record.RowLength = points[0].Z;
						}
						else
						{
							record.RowCount = 1;
							record.RowLength = 0d;
						}
						ResultSet.Rows.Add(record);
					}
				}

				// Stirrups pair with Zones() by index and are handled the same way as the bars.
				if (SecondaryReinf.Stirrups().Count > 0)
				{
					for (int u = 0; u < SecondaryReinf.Stirrups().Count; u++)
					{
						StirrupShape stirrup = SecondaryReinf.Stirrups()[u];
						BarRecord record = new BarRecord();
						record.RowSource = stirrup.Mark;
						record.RowId = stirrupSource;
						record.RowDiameter = stirrup.GetGeometryState().OriginX;
						double value = stirrup.GetGeometryState().OriginX * 1000d;
						record.RowName = value.ToString();
						string material = stirrup.GetGeometryState().Label;
						value = stirrup.GetGeometryState().OriginX;
						foreach (BarSet barSet in TopBarSet.Sections())
						{
							if (Math.Abs(barSet.Diameter() - value) < 0.001)
							{
								foreach (RebarBend bend in barSet.Bars())
								{
									if (bend.GetMaterial().GetName() == material)
									{
										record.RowName = barSet.GetValue();
										break;
									}
								}
							}
						}
						record.RowGroup = material;
						if (u < SecondaryReinf.Zones().Count && SecondaryReinf.Zones()[u] != null && SecondaryReinf.Zones()[u].GetZoneCount() > 0)
						{
							ProfilePoint[] points = SecondaryReinf.Zones()[u].GetZones();
							for (int p = 0; p < SecondaryReinf.Zones()[u].GetZoneCount(); p++)
							{
								record.RowCount += points[p].Kind;
							}
							record.RowLength = points[0].Z;
						}
						else
						{
							record.RowCount = 1;
							record.RowLength = 0d;
						}
						ResultSet.Rows.Add(record);
					}
				}
				return true;
			}
			return false;
		}

		/// <summary>
		/// Sets Geometry.BottomRefPt in the extension's data, which is reached through extension
		/// rather than this instance. For a circular section the new point is copied from
		/// ThermalExpansion; otherwise it is the point GetXYZ returns at position 0 of the bounding
		/// box of StrainValues. If move is set and the old point has three entries, the added and
		/// secondary reinforcement are first shifted by a transform built from the old and new
		/// points. Always returns true.
		/// </summary>
		public bool ApplyBottomReference(ColumnReinforcement.Calculation.ColumnReinforcementExtension extension, SectionData section, bool move)
		{
			double[] point = new double[3];
			if (section.SectionType == REXSectionType.Circle)
			{
				section.ThermalExpansion.CopyTo(point, 0);
			}
			else
			{
				double[] box = REXGeomUtilityBase.GetBoundaryBox(section.StrainValues);
				point = REXGeomUtilityBase.GetXYZ(box, 0);
			}
			// Without an earlier point of length 3, nothing is moved even when move is set.
			if (extension.GetExtensionData().Geometry.BottomRefPt.GetLength(0) == 3)
			{
				if (move)
				{
					double[] oldPoint = extension.GetExtensionData().Geometry.BottomRefPt;
					TransformDbl transform = new TransformDbl();
					transform.Origin = REXGeomUtilityBase.SubXYZ(oldPoint, point);
					extension.GetExtensionData().AddedBars.Transform(transform);
					extension.GetExtensionData().SecondaryReinf.Transform(transform);
				}
			}
			// The point is copied into a fresh array, so the stored reference shares no array with
			// the section.
			extension.GetExtensionData().Geometry.BottomRefPt = new double[3];
			point.CopyTo(extension.GetExtensionData().Geometry.BottomRefPt, 0);
			return true;
		}

		#region ColumnBarParams
		/// <summary>
		/// Cross-section bar choices: counts and indices, the names that identify catalogue
		/// entries, covers, three spacings, and the object references that Validate resolves from
		/// the names. Only the plain fields are streamed; the references are rebuilt after a load.
		/// </summary>
		public class ColumnBarParams : ColumnReinforcementData.IDataBlock
		{
			private const double Tolerance = 1e-05;
			/// <summary>The steel of the section's bars, taken over from an analysis-program import.</summary>
			public SteelData.SteelMaterial Steel = new SteelData.SteelMaterial();

			public int TopBarCount;
			public int TopDiameterIndex;
			public int TopDiameterCount;
			public int BottomBarCount;
			public int BottomDiameterIndex;
			public int BottomDiameterCount;
			public int StirrupIndex;
			public int MountIndex;
			public int CoverIndex;
			public string TopBarName;
			public string TopDiameterName;
			public string TopDiameterSelection;
			public string BottomBarName;
			public string BottomDiameterName;
			public string BottomDiameterSelection;
			public string StirrupName;
			public string MountName;
			public RebarBend TopBarSelected;
			public RebarBend BottomBarSelected;
			public BarSet TopDiameter;
			public BarSet BottomDiameter;
			public RebarHook TopBarPreset;
			public RebarHook StirrupPreset;
			public RebarHook MountPreset;
			public RebarHook TiePreset;
			public int BarShape;
			public double CoverTop;
			public double CoverSide;
			public double CoverBottom;
			public double CoverEnd;
			public double SpacingStart;
			public double SpacingEnd;
			public double SpacingMiddle;
			/// <summary>
			/// Validate and the geometry getters read it, so it must be set before they run; the
			/// parameterless constructor leaves it null.
			/// </summary>
			private ColumnReinforcementData data;

			public ColumnBarParams()
			{
				Reset();
				data = null;
			}

			public ColumnBarParams(ColumnReinforcementData Data)
			{
				Reset();
				data = Data;
			}

			static ColumnBarParams()
			{
			}

			public void Reset()
			{
				TopBarCount = 0;
				TopDiameterIndex = 0;
				TopDiameterCount = 0;
				BottomBarCount = 0;
				BottomDiameterIndex = 0;
				BottomDiameterCount = 0;
				StirrupIndex = 0;
				MountIndex = 0;
				CoverIndex = 0;
				TopBarName = "";
				TopDiameterName = "";
				TopDiameterSelection = "";
				BottomBarName = "";
				BottomDiameterName = "";
				BottomDiameterSelection = "";
				StirrupName = "";
				MountName = "";
				BottomDiameter = null;
				TopDiameter = null;
				TopBarPreset = null;
				StirrupPreset = null;
				MountPreset = null;
				TiePreset = null;
				TopBarSelected = null;
				BottomBarSelected = null;
				CoverTop = 0d;
				CoverSide = 0d;
				CoverBottom = 0d;
				CoverEnd = 0d;
				// Also the value Validate falls back to for an unknown shape.
				BarShape = 2;
				SpacingStart = 0d;
				SpacingEnd = 0d;
				SpacingMiddle = 0d;
			}

			/// <summary>
			/// Validate already resolves the references. For the two add-in interfaces,
			/// FindSectionByName then looks up the diameter sets and their selected bars again and
			/// may change them.
			/// </summary>
			public void ApplyUnits(REXInterfaceType interfaceType, REXUnitsSystemType unitsSystem, string materialName)
			{
				Validate();
				if (interfaceType == REXInterfaceType.Revit2010Addin || interfaceType == REXInterfaceType.Revit2011Addin)
				{
					data.FindSectionByName(ref TopDiameter, TopDiameterName, ref TopBarSelected, TopDiameterSelection, materialName);
					data.FindSectionByName(ref BottomDiameter, BottomDiameterName, ref BottomBarSelected, BottomDiameterSelection, materialName);
				}
			}

			/// <summary>
			/// Order matters: covers first, then spacings, whose limits read Geometry, and last the
			/// reference lookups, where each diameter set must be resolved before the bar chosen
			/// from it.
			/// </summary>
			public void Validate()
			{
				// Top and side covers below 2 are raised to 2. Bottom and end covers are set to
				// fixed defaults instead: an end cover of 5 becomes 40 because it is under
				// GetMinCover's 10.
				if (CoverTop < 2d)
				{
					CoverTop = 2d;
				}
				if (CoverSide < 2d)
				{
					CoverSide = 2d;
				}
				if (CoverBottom < 4d)
				{
					CoverBottom = 6d;
				}
				if (CoverEnd < GetMinCover())
				{
					CoverEnd = 40d;
				}
				double limit = data.Geometry.Height / 2d;
				if (SpacingStart <= -limit)
				{
					SpacingStart = limit;
				}
				// A start spacing below 0.001, including zero, defaults to 0.1.
				if (SpacingStart < 0.001)
				{
					SpacingStart = 0.1;
				}
				// A missing end spacing defaults to 0.2, or to 0.1 less than H_beam when H_beam is
				// set. It is then kept at least as large as the start spacing.
				if (SpacingEnd < 0.001)
				{
					if (data.Geometry.H_beam < 0.001)
					{
						SpacingEnd = 0.2;
					}
					else
					{
						SpacingEnd = data.Geometry.H_beam - 0.1;
					}
				}
				if (SpacingEnd <= SpacingStart)
				{
					SpacingEnd = SpacingStart;
				}
				// The middle spacing defaults to 0.1 and is then limited by section type: when it
				// exceeds the limit it drops to half the limit. For type 2 with B 0.4 and H 0.6
				// the limit is 0.2, so 0.3 becomes 0.1. Other types have no limit.
				if (SpacingMiddle < 0.001)
				{
					SpacingMiddle = 0.1;
				}
				switch (data.Geometry.SectType)
				{
					case 2:
						limit = 0.5 * Math.Min(data.Geometry.B, data.Geometry.H);
						if (SpacingMiddle > limit)
						{
							SpacingMiddle = 0.5 * limit;
						}
						break;
					case 7:
						limit = 0.5 * data.Geometry.Rad;
						if (SpacingMiddle > limit)
						{
							SpacingMiddle = 0.5 * limit;
						}
						break;
					case 4:
						limit = 0.5 * Math.Min(data.Geometry.H - data.Geometry.h1, data.Geometry.B - data.Geometry.l1 - data.Geometry.l2);
						if (SpacingMiddle > limit)
						{
							SpacingMiddle = 0.5 * limit;
						}
						break;
					case 3:
						limit = 0.5 * Math.Min(data.Geometry.H - data.Geometry.h1, data.Geometry.B - data.Geometry.l1);
						if (SpacingMiddle > limit)
						{
							SpacingMiddle = 0.5 * limit;
						}
						break;
				}
				// Only shapes 1 to 4 are accepted.
				if (BarShape != 3 && BarShape != 1 && BarShape != 2 && BarShape != 4)
				{
					BarShape = 2;
				}
				// Each reference is looked up by a stored name, with the integer field passed
				// beside it as the fallback index.
				TopDiameter = data.FindBarSet(TopDiameterName, TopDiameterIndex);
				BottomDiameter = data.FindBarSet(BottomDiameterName, BottomDiameterIndex);
				TopBarPreset = data.FindTopDiameter(TopBarName, TopBarCount);
				StirrupPreset = data.FindTopDiameter(StirrupName, StirrupIndex);
				MountPreset = data.FindTopDiameter(BottomBarName, BottomBarCount);
				TiePreset = data.FindTopDiameter(MountName, MountIndex);
				// May rewrite the selection, count and diameter name through the ref arguments
				// when the stored selection only partly matches.
				TopBarSelected = data.FindBarByNameOrIndex(TopDiameter, ref TopDiameterSelection, ref TopDiameterCount, ref TopDiameterName);
				BottomBarSelected = data.FindBarByNameOrIndex(BottomDiameter, ref BottomDiameterSelection, ref BottomDiameterCount, ref BottomDiameterName);
			}

			/// <summary>
			/// Field order is the stream layout that Load2 reads back; the resolved references are
			/// not written.
			/// </summary>
			public void Save2(BinaryWriter writer)
			{
				writer.Write(TopBarCount);
				writer.Write(TopDiameterIndex);
				writer.Write(TopDiameterCount);
				writer.Write(BottomBarCount);
				writer.Write(BottomDiameterIndex);
				writer.Write(BottomDiameterCount);
				writer.Write(StirrupIndex);
				writer.Write(MountIndex);
				writer.Write(CoverIndex);
				writer.Write(TopBarName);
				writer.Write(TopDiameterName);
				writer.Write(TopDiameterSelection);
				writer.Write(BottomBarName);
				writer.Write(BottomDiameterName);
				writer.Write(BottomDiameterSelection);
				writer.Write(StirrupName);
				writer.Write(MountName);
				writer.Write(BarShape);
				writer.Write(CoverTop);
				writer.Write(CoverSide);
				writer.Write(CoverBottom);
				writer.Write(CoverEnd);
			}

			/// <summary>
			/// Spacings are appended only for versions above 7, matching LoadVersioned.
			/// </summary>
			public void SaveVersioned(BinaryWriter writer, double version)
			{
				Save2(writer);
				if (version > 7d)
				{
					writer.Write(SpacingStart);
					writer.Write(SpacingEnd);
					writer.Write(SpacingMiddle);
				}
			}

			/// <summary>
			/// Reads in Save2's order into this object; OnLoad passes a fresh object, so partial
			/// reads never reach the live data.
			/// </summary>
			public void Load2(BinaryReader reader)
			{
				TopBarCount = reader.ReadInt32();
				TopDiameterIndex = reader.ReadInt32();
				TopDiameterCount = reader.ReadInt32();
				BottomBarCount = reader.ReadInt32();
				BottomDiameterIndex = reader.ReadInt32();
				BottomDiameterCount = reader.ReadInt32();
				StirrupIndex = reader.ReadInt32();
				MountIndex = reader.ReadInt32();
				CoverIndex = reader.ReadInt32();
				TopBarName = reader.ReadString();
				TopDiameterName = reader.ReadString();
				TopDiameterSelection = reader.ReadString();
				BottomBarName = reader.ReadString();
				BottomDiameterName = reader.ReadString();
				BottomDiameterSelection = reader.ReadString();
				StirrupName = reader.ReadString();
				MountName = reader.ReadString();
				BarShape = reader.ReadInt32();
				CoverTop = reader.ReadDouble();
				CoverSide = reader.ReadDouble();
				// Streams before version 13 store the top and side covers in the opposite order,
				// so the two values are swapped.
				if (ColumnReinforcementData.DataVersion < 13d)
				{
					double swap = CoverTop;
					CoverTop = CoverSide;
					CoverSide = swap;
				}
				CoverBottom = reader.ReadDouble();
				// In OnLoad this runs only for version 6 and up, where LengthScale is 1.
				CoverEnd = reader.ReadDouble() * ColumnReinforcementData.LengthScale;
			}

			public void LoadVersioned(BinaryReader reader, double version)
			{
				Load2(reader);
				// Streams of version 7 or less keep whatever spacings the object held, zero on a
				// fresh object, and Validate later fills in defaults.
				if (version > 7d)
				{
					SpacingStart = reader.ReadDouble() * ColumnReinforcementData.LengthScale;
					SpacingEnd = reader.ReadDouble() * ColumnReinforcementData.LengthScale;
					SpacingMiddle = reader.ReadDouble() * ColumnReinforcementData.LengthScale;
				}
			}

			/// <summary>
			/// Fixed values that do not depend on the units system.
			/// </summary>
			public double GetMaxSpacing()
			{
				return 1000d;
			}

			public double GetMinCover()
			{
				return 10d;
			}

			public double GetHalfHeight()
			{
				return 0.5 * data.Geometry.Height;
			}

			public double GetHalfHeightCopy()
			{
				return 0.5 * data.Geometry.Height;
			}

			/// <summary>
			/// Same per-type limits that Validate uses for the middle spacing, without the halving;
			/// 0 for other section types. Type 7 with Rad 0.3 gives 0.15.
			/// </summary>
			public double GetMaxCornerRadius()
			{
				double radius = 0d;
				switch (data.Geometry.SectType)
				{
					case 2:
						radius = 0.5 * Math.Min(data.Geometry.B, data.Geometry.H);
						break;
					case 7:
						radius = 0.5 * data.Geometry.Rad;
						break;
					case 4:
						radius = 0.5 * Math.Min(data.Geometry.H - data.Geometry.h1, data.Geometry.B - data.Geometry.l1 - data.Geometry.l2);
						break;
					case 3:
						radius = 0.5 * Math.Min(data.Geometry.H - data.Geometry.h1, data.Geometry.B - data.Geometry.l1);
						break;
				}
				return radius;
			}

			/// <summary>
			/// Value equality over the streamed integer, string and cover fields, with doubles
			/// equal within Tolerance. The selection strings, the diameter counts, Steel and the
			/// resolved references are not compared. The spacings are compared only when the static
			/// DataVersion is above 7. Two nulls are equal; a single null is not.
			/// </summary>
			public static bool operator ==(ColumnBarParams a, ColumnBarParams b)
			{
				if ((object)a != null && (object)b != null)
				{
					if (a.MountIndex != b.MountIndex)
						return false;
					if (a.BottomBarCount != b.BottomBarCount)
						return false;
					if (a.StirrupIndex != b.StirrupIndex)
						return false;
					if (a.TopBarCount != b.TopBarCount)
						return false;
					if (a.BottomDiameterIndex != b.BottomDiameterIndex)
						return false;
					if (a.TopDiameterIndex != b.TopDiameterIndex)
						return false;
					if (a.CoverIndex != b.CoverIndex)
						return false;
					if (a.MountName != b.MountName)
						return false;
					if (a.BottomBarName != b.BottomBarName)
						return false;
					if (a.StirrupName != b.StirrupName)
						return false;
					if (a.TopBarName != b.TopBarName)
						return false;
					if (a.BottomDiameterName != b.BottomDiameterName)
						return false;
					if (a.TopDiameterName != b.TopDiameterName)
						return false;
					if (a.BarShape != b.BarShape)
						return false;
					if (Math.Abs(a.CoverTop - b.CoverTop) > Tolerance)
						return false;
					if (Math.Abs(a.CoverSide - b.CoverSide) > Tolerance)
						return false;
					if (Math.Abs(a.CoverBottom - b.CoverBottom) > Tolerance)
						return false;
					if (Math.Abs(a.CoverEnd - b.CoverEnd) > Tolerance)
						return false;
					if (ColumnReinforcementData.DataVersion > 7d)
					{
						if (Math.Abs(a.SpacingStart - b.SpacingStart) > Tolerance)
							return false;
						if (Math.Abs(a.SpacingEnd - b.SpacingEnd) > Tolerance)
							return false;
						if (Math.Abs(a.SpacingMiddle - b.SpacingMiddle) > Tolerance)
							return false;
					}
				}
				if ((object)a != null && (object)b == null)
					return false;
				if ((object)b != null && (object)a == null)
					return false;
				return true;
			}

			public static bool operator !=(ColumnBarParams a, ColumnBarParams b)
			{
				if (a == b)
					return false;
				return true;
			}
		}
		#endregion

		#region MountingPartList
		/// <summary>
		/// Mounting parts, streamed as a count followed by each part's own data.
		/// </summary>
		public class MountingPartList : ColumnReinforcementData.IDataBlock
		{
			private const double Tolerance = 1e-05;

			public List<REX.Common.Revit.Concrete.MountingPart> Parts;
			private ColumnReinforcementData data;

			public MountingPartList(ColumnReinforcementData data)
			{
				Reset();
				this.data = data;
			}

			static MountingPartList()
			{
			}

			/// <summary>
			/// Replaces the list instead of clearing it, so a list obtained earlier through Parts
			/// keeps its old items.
			/// </summary>
			public void Reset()
			{
				Parts = new List<REX.Common.Revit.Concrete.MountingPart>();
			}

			public void Validate()
			{
			}

			public void Save2(BinaryWriter writer)
			{
				writer.Write(Parts.Count);
				foreach (REX.Common.Revit.Concrete.MountingPart part in Parts)
				{
					part.Save(ref writer);
				}
			}

			/// <summary>
			/// Replaces the list with the parts read; each part reads its own data from the stream.
			/// </summary>
			public void Load2(BinaryReader reader)
			{
				int count = reader.ReadInt32();
				Parts = new List<REX.Common.Revit.Concrete.MountingPart>();
				for (int i = 0; i < count; i++)
				{
					REX.Common.Revit.Concrete.MountingPart part = new REX.Common.Revit.Concrete.MountingPart();
					part.Load(ref reader);
					Parts.Add(part);
				}
			}

			/// <summary>
			/// Order-sensitive: parts are compared pairwise by position, with names and face type
			/// exact and X, Y and Angle within Tolerance. The same parts in a different order are
			/// unequal.
			/// </summary>
			public static bool operator ==(MountingPartList a, MountingPartList b)
			{
				if ((object)a != null && (object)b != null)
				{
					if (a.Parts.Count != b.Parts.Count)
						return false;
					for (int i = 0; i < a.Parts.Count; i++)
					{
						if (a.Parts[i].FamilyName != b.Parts[i].FamilyName)
							return false;
						if (a.Parts[i].TypeName != b.Parts[i].TypeName)
							return false;
						if (a.Parts[i].FaceType != b.Parts[i].FaceType)
							return false;
						if (Math.Abs(a.Parts[i].X - b.Parts[i].X) > Tolerance)
							return false;
						if (Math.Abs(a.Parts[i].Y - b.Parts[i].Y) > Tolerance)
							return false;
						if (Math.Abs(a.Parts[i].Angle - b.Parts[i].Angle) > Tolerance)
							return false;
					}
				}
				if ((object)a != null && (object)b == null)
					return false;
				if ((object)b != null && (object)a == null)
					return false;
				return true;
			}

			public static bool operator !=(MountingPartList a, MountingPartList b)
			{
				if (a == b)
					return false;
				return true;
			}
		}
		#endregion

		#region ResultTable
		/// <summary>
		/// Rows of the bar result table
		/// </summary>
		public class ResultTable
		{
			/// <summary>
			/// Filled by LoadResultsTables and emptied by ResetAll.
			/// </summary>
			public List<BarRecord> Rows = new List<BarRecord>();

			public ResultTable()
			{
			}

			static ResultTable()
			{
			}
		}
		#endregion

		#region BarLayoutParams
		/// <summary>
		/// Layout choices along the column: counts, indices and names for the main bar set, the
		/// stirrup and tie hooks and a cover entry, plus the dense and regular zone lengths.
		/// Validate keeps the lengths inside limits derived from geometry and the unit factor, and
		/// resolves the references.
		/// </summary>
		public class BarLayoutParams : ColumnReinforcementData.IDataBlock
		{
			private const double Tolerance = 0.000010;

			/// <summary>
			/// Several of these integers are fallback indices in Validate: TopCount for the main
			/// bar set, BottomCount for the main bar, and TopBarIndex, BottomBarIndex, SideBarIndex
			/// and SideBarCount for the four hooks.
			/// </summary>
			public int TopBarIndex;
			public int BottomBarIndex;
			public int SideBarIndex;
			public int SideBarCount;
			public int TopCount;
			public int BottomCount;
			public int StirrupCount;
			public int TieCount;
			public int LayoutType;
			public int SurfaceType;
			public BarSet MainBarSet;
			public RebarHook FirstStirrupHook;
			public RebarHook FirstTieHook;
			public RebarHook SecondStirrupHook;
			public RebarHook SecondTieHook;
			public RebarBend MainBar;
			public double DenseSpacing;
			public double RegularSpacing;
			public double DenseZoneLength;
			public double EdgeDistance;
			public double TieOffset;
			public string FirstStirrupName;
			public string FirstTieName;
			public string SecondStirrupName;
			public string SecondTieName;
			public string MainBarSetName;
			public string MainBarName;
			public bool UseBeamDepth;
			public bool SecondaryOption;
			public CoverDistance Cover;
			public int CoverIndex;
			public string CoverName;
			private ColumnReinforcementData data;

			#region Constructor
			public BarLayoutParams()
			{
				Reset();
				data = null;
			}

			public BarLayoutParams(ColumnReinforcementData Data)
			{
				Reset();
				data = Data;
			}

			static BarLayoutParams()
			{
			}

			public void Reset()
			{
				// -1 for the stirrup-hook fallbacks lets FindStirrupDiameter pick its preferred
				// hook.
				this.TopBarIndex = -1;
				this.BottomBarIndex = 0;
				this.SideBarIndex = -1;
				this.SideBarCount = 0;
				this.TopCount = 0;
				this.BottomCount = 0;
				this.StirrupCount = 0;
				this.TieCount = 0;
				this.FirstStirrupName = "";
				this.FirstTieName = "";
				this.SecondStirrupName = "";
				this.SecondTieName = "";
				this.MainBarSetName = "";
				this.MainBarName = "";
				this.MainBarSet = null;
				this.FirstStirrupHook = null;
				this.FirstTieHook = null;
				this.SecondStirrupHook = null;
				this.SecondTieHook = null;
				this.MainBar = null;

				// 1 is also the fallback Validate uses for an unknown layout or surface type.
				this.LayoutType = 1;
				this.SurfaceType = 1;
				this.DenseSpacing = 0.0;
				this.RegularSpacing = 0.0;
				this.DenseZoneLength = 0.0;
				this.EdgeDistance = 0.0;
				this.TieOffset = 0.0;

				this.UseBeamDepth = true;
				this.SecondaryOption = false;

				this.Cover = null;
				this.CoverIndex = 0;
				this.CoverName = "";
			}
			#endregion

			#region Methods
			/// <summary>
			/// Validates first; for the two add-in interfaces FindSectionByName then looks up the
			/// main bar set and bar again.
			/// </summary>
			public void ApplyUnits(REXInterfaceType interfaceType, REXUnitsSystemType unitsSystem, string materialName)
			{
				Validate();

				if (interfaceType == REXInterfaceType.Revit2010Addin || interfaceType == REXInterfaceType.Revit2011Addin)
				{
					data.FindSectionByName(ref MainBarSet, MainBarSetName, ref MainBar, MainBarName, materialName);
				}
			}

			/// <summary>
			/// Does nothing without an owner. Each length outside its window is replaced by a
			/// default derived from geometry. The minimums scale with the unit factor, and most
			/// maximums with the clear height from GetClearHeight.
			/// </summary>
			public void Validate()
			{
				if (data != null)
				{
					double thl;
					double h = data.Geometry.B;
					double b = data.Geometry.H;
					double hAll = data.Geometry.Height;
					// thl is the smaller section dimension.
					if (h <= b)
						thl = h;
					else
						thl = b;

					// With B 0.4, H 0.6 and unit factor 0.01, the edge distance may range from
					// 0.01 to 0.2; outside that range it becomes 0.02.
					if (EdgeDistance < GetMinEdgeDistance() || EdgeDistance > GetMaxEdgeDistance())
						EdgeDistance = data.GetUnitFactor() * 2.0;
					if (TieOffset < GetMinTieOffset() || TieOffset > GetMaxTieOffset())
						TieOffset = thl / 4.0;
					// The dense zone is fixed before the regular spacing, because the regular
					// spacing's default and cap both use it. Height 3 with an out-of-range zone
					// gives a zone of 1, and an out-of-range regular spacing then becomes (3 - 1)
					// / 20 = 0.1.
					if (DenseZoneLength < GetMinDenseZoneLength() || DenseZoneLength > GetMaxDenseZoneLength())
						DenseZoneLength = hAll / 3.0;
					if (DenseSpacing < GetMinDenseSpacing() || DenseSpacing > GetMaxDenseSpacing())
						DenseSpacing = hAll / 20.0;
					if (RegularSpacing < GetMinRegularSpacing() || RegularSpacing > GetMaxRegularSpacing())
						RegularSpacing = (hAll - DenseZoneLength) / 20.0;
					// The regular spacing never exceeds the dense zone length.
					if (RegularSpacing > DenseZoneLength)
						RegularSpacing = DenseZoneLength;

					if (LayoutType != 1 && LayoutType != 2 && LayoutType != 4 && LayoutType != 3)
						LayoutType = 1;
					if (SurfaceType != 3 && SurfaceType != 2 && SurfaceType != 1)
						SurfaceType = 1;

					// The main bar set must be resolved before the bar chosen from it.
					// FindBarByNameOrIndex may rewrite MainBarName, BottomCount and
					// MainBarSetName.
					MainBarSet = data.FindBarSet(MainBarSetName, TopCount);
					MainBar = data.FindBarByNameOrIndex(MainBarSet, ref MainBarName, ref BottomCount, ref MainBarSetName);

					// Stirrup hooks use the preferred-hook search, and tie hooks use the plain
					// one.
					FirstStirrupHook = data.FindStirrupDiameter(FirstStirrupName, TopBarIndex);
					FirstTieHook = data.FindTopDiameter(FirstTieName, BottomBarIndex);
					SecondStirrupHook = data.FindStirrupDiameter(SecondStirrupName, SideBarIndex);
					SecondTieHook = data.FindTopDiameter(SecondTieName, SideBarCount);

					// An existing cover reference is kept; FindMountingPart may still leave it
					// null.
					if (Cover == null)
						Cover = data.FindMountingPart(CoverName, CoverIndex);
				}
			}

			/// <summary>
			/// Stream order shared with Load2. The side-bar, second-hook and cover fields belong to
			/// the versioned tail instead.
			/// </summary>
			public void Save2(BinaryWriter a)
			{
				a.Write(this.TopBarIndex);
				a.Write(this.BottomBarIndex);
				a.Write(this.TopCount);
				a.Write(this.BottomCount);
				a.Write(this.StirrupCount);
				a.Write(this.TieCount);

				a.Write(this.FirstStirrupName);
				a.Write(this.FirstTieName);
				a.Write(this.MainBarSetName);
				a.Write(this.MainBarName);

				a.Write(this.LayoutType);
				a.Write(this.SurfaceType);
				a.Write(this.DenseSpacing);
				a.Write(this.RegularSpacing);
				a.Write(this.DenseZoneLength);
				a.Write(this.EdgeDistance);
				a.Write(this.TieOffset);
			}

			/// <summary>
			/// The tail exists only for versions above 7 and must stay in step with LoadVersioned.
			/// </summary>
			public void SaveVersioned(BinaryWriter a, double version)
			{
				Save2(a);
				if (version > 7)
				{
					a.Write(this.UseBeamDepth);
					a.Write(this.SecondaryOption);

					a.Write(this.SideBarIndex);
					a.Write(this.SideBarCount);
					a.Write(this.SecondStirrupName);
					a.Write(this.SecondTieName);

					a.Write(this.CoverIndex);
					a.Write(this.CoverName);
				}
			}

			public void Load2(BinaryReader a)
			{
				this.TopBarIndex = a.ReadInt32();
				this.BottomBarIndex = a.ReadInt32();
				this.TopCount = a.ReadInt32();
				this.BottomCount = a.ReadInt32();
				this.StirrupCount = a.ReadInt32();
				this.TieCount = a.ReadInt32();

				this.FirstStirrupName = a.ReadString();
				this.FirstTieName = a.ReadString();
				this.MainBarSetName = a.ReadString();
				this.MainBarName = a.ReadString();

				this.LayoutType = a.ReadInt32();
				this.SurfaceType = a.ReadInt32();
				// Lengths are multiplied by LengthScale, which is 1 for every version that OnLoad
				// passes here.
				this.DenseSpacing = a.ReadDouble() * ColumnReinforcementData.LengthScale;
				this.RegularSpacing = a.ReadDouble() * ColumnReinforcementData.LengthScale;
				this.DenseZoneLength = a.ReadDouble() * ColumnReinforcementData.LengthScale;
				this.EdgeDistance = a.ReadDouble() * ColumnReinforcementData.LengthScale;
				this.TieOffset = a.ReadDouble() * ColumnReinforcementData.LengthScale;
			}

			public void LoadVersioned(BinaryReader a, double version)
			{
				Load2(a);
				if (version > 7)
				{
					this.UseBeamDepth = a.ReadBoolean();
					this.SecondaryOption = a.ReadBoolean();

					this.SideBarIndex = a.ReadInt32();
					this.SideBarCount = a.ReadInt32();
					this.SecondStirrupName = a.ReadString();
					this.SecondTieName = a.ReadString();

					this.CoverIndex = a.ReadInt32();
					this.CoverName = a.ReadString();
				}
				else
				{
					// Streams without a tail clear the two flags; the other tail fields keep their
					// values.
					this.UseBeamDepth = false;
					this.SecondaryOption = false;
				}
			}

			/// <summary>
			/// All minimums are multiples of the unit factor, except the dense zone minimum, which
			/// is a tenth of the clear height.
			/// </summary>
			public double GetMinEdgeDistance()
			{
				return data.GetUnitFactor();
			}

			public double GetMinDenseSpacing()
			{
				return data.GetUnitFactor() * 2.0;
			}

			public double GetMinRegularSpacing()
			{
				return data.GetUnitFactor() * 2.0;
			}

			/// <summary>
			/// Returns 0 without an owner.
			/// </summary>
			public double GetMinDenseZoneLength()
			{
				double dist = 0.0;
				if (data != null)
				{
					double thl = GetClearHeight();
					dist = thl * 0.1;
				}
				return dist;
			}

			public double GetMinTieOffset()
			{
				return data.GetUnitFactor();
			}

			/// <summary>
			/// Half the smaller section dimension: 0.2 for B 0.4 and H 0.6.
			/// </summary>
			public double GetMaxEdgeDistance()
			{
				double dist = 0.0;
				if (data != null)
				{
					double thl;
					double h = data.Geometry.B;
					double th = data.Geometry.H;
					if (h <= th)
						thl = h;
					else
						thl = th;
					dist = thl / 2.0;
				}
				return dist;
			}

			/// <summary>
			/// Clear height minus two unit steps: a clear height of 2.5 and unit factor 0.01 give
			/// 2.48.
			/// </summary>
			public double GetMaxDenseSpacing()
			{
				double dist = 0.0;
				if (data != null)
				{
					double thl = GetClearHeight();
					dist = thl - 2.0 * data.GetUnitFactor();
				}
				return dist;
			}

			public double GetMaxRegularSpacing()
			{
				return GetMaxDenseSpacing();
			}

			/// <summary>
			/// Surface type 3 allows 40% of the clear height and any other type 90%, so a clear
			/// height of 2.5 gives 1.0 or 2.25.
			/// </summary>
			public double GetMaxDenseZoneLength()
			{
				double dist = 0.0;
				if (data != null)
				{
					double thl = GetClearHeight();

					if (SurfaceType == 3)
						dist = thl * 0.4;
					else
						dist = thl * 0.9;
				}
				return dist;
			}

			/// <summary>
			/// Uses the full Height, not the clear height.
			/// </summary>
			public double GetMaxTieOffset()
			{
				double dist = 0.0;
				if (data != null)
					dist = data.Geometry.Height - 2.0 * data.GetUnitFactor();
				return dist;
			}

			/// <summary>
			/// For layout type 3 the first and second hook accessors use the tie hooks; for every
			/// other type they use the stirrup hooks.
			/// </summary>
			public RebarHook GetFirstHook()
			{
				if (this.LayoutType == 3)
					return this.FirstTieHook;
				return this.FirstStirrupHook;
			}

			public void SetFirstHook(RebarHook value)
			{
				if (this.LayoutType == 3)
				{
					this.FirstTieHook = value;
					return;
				}
				this.FirstStirrupHook = value;
			}

			public RebarHook GetSecondHook()
			{
				if (this.LayoutType == 3)
					return this.SecondTieHook;
				return this.SecondStirrupHook;
			}

			public void SetSecondHook(RebarHook value)
			{
				if (this.LayoutType == 3)
				{
					this.SecondTieHook = value;
					return;
				}
				this.SecondStirrupHook = value;
			}
			#endregion

			#region Operators
			/// <summary>
			/// Compares the counts, names and lengths that identify a layout, with lengths equal
			/// within Tolerance. BottomCount, MainBarName, LayoutType, SurfaceType and the resolved
			/// references are not compared. The side-bar and second-hook fields count only when
			/// DataVersion is above 7, and the cover fields only from 10.
			/// </summary>
			public static bool operator ==(BarLayoutParams a, BarLayoutParams b)
			{
				if ((object)a != null && (object)b != null)
				{
					if (a.TieCount != b.TieCount)
						return false;
					if (a.TopBarIndex != b.TopBarIndex)
						return false;
					if (a.BottomBarIndex != b.BottomBarIndex)
						return false;
					if (a.TopCount != b.TopCount)
						return false;
					if (a.StirrupCount != b.StirrupCount)
						return false;

					if (a.FirstStirrupName != b.FirstStirrupName)
						return false;
					if (a.FirstTieName != b.FirstTieName)
						return false;
					if (a.MainBarSetName != b.MainBarSetName)
						return false;

					if (Math.Abs(a.EdgeDistance - b.EdgeDistance) > Tolerance)
						return false;
					if (Math.Abs(a.DenseSpacing - b.DenseSpacing) > Tolerance)
						return false;
					if (Math.Abs(a.RegularSpacing - b.RegularSpacing) > Tolerance)
						return false;
					if (Math.Abs(a.TieOffset - b.TieOffset) > Tolerance)
						return false;
					if (Math.Abs(a.DenseZoneLength - b.DenseZoneLength) > Tolerance)
						return false;
					if (Math.Abs(a.DenseZoneLength - b.DenseZoneLength) > Tolerance)
						return false;

					if (ColumnReinforcementData.DataVersion > 7)
					{
						if (a.UseBeamDepth != b.UseBeamDepth)
							return false;
						if (a.SecondaryOption != b.SecondaryOption)
							return false;

						if (a.SideBarIndex != b.SideBarIndex)
							return false;
						if (a.SideBarCount != b.SideBarCount)
							return false;
						if (a.SecondStirrupName != b.SecondStirrupName)
							return false;
						if (a.SecondTieName != b.SecondTieName)
							return false;
					}

					if (ColumnReinforcementData.DataVersion >= 10)
					{
						if (a.CoverIndex != b.CoverIndex)
							return false;
						if (a.CoverName != b.CoverName)
							return false;
					}
				}
				if ((object)a != null && (object)b == null)
					return false;
				if ((object)b != null && (object)a == null)
					return false;

				return true;
			}

			public static bool operator !=(BarLayoutParams a, BarLayoutParams b)
			{
				if (a == b)
					return false;
				return true;
			}

			/// <summary>
			/// Height of the column available for the layout.
			/// </summary>
			private double GetClearHeight()
			{
				// Takes the smallest of three heights: the full height; the height less the beam
				// depth, or less the slab depth when UseBeamDepth is off; and, for bar shape 4,
				// the height less SectionParams.SpacingEnd. Height 3, H_beam 0.5 and shape 2 give
				// 2.5.
				double H = data.Geometry.Height;
				double th = H;
				double thl2 = H;
				if (UseBeamDepth)
					th = data.Geometry.Height - data.Geometry.H_beam;
				else
					th = data.Geometry.Height - data.Geometry.H_slab;

				if (data.SectionParams.BarShape == 4)
					thl2 = data.Geometry.Height - data.SectionParams.SpacingEnd;

				if (th < H)
					H = th;
				if (thl2 < H)
					H = thl2;
				return H;
			}
			#endregion
		}
		#endregion

		#region AddedReinforcement
		public partial class AddedReinforcement
		{
			/// <summary>
			/// Starts true in the constructor, and Reset leaves it alone.
			/// </summary>
			protected bool enabled;
			protected List<StirrupShape> stirrups;
			protected List<ZoneLayout> zones;
			protected List<RebarBars.RebarBar> bars;
			protected List<RebarBars.RebarBar> extraBars;

			#region Constructor
			public AddedReinforcement()
			{
				this.enabled = true;
				Reset();
			}

			static AddedReinforcement()
			{
			}
			#endregion

			#region Methods
			/// <summary>
			/// Replaces all four lists; lists handed out earlier keep their contents.
			/// </summary>
			public virtual void Reset()
			{
				this.stirrups = new List<StirrupShape>();
				this.zones = new List<ZoneLayout>();
				this.bars = new List<RebarBars.RebarBar>();
				this.extraBars = new List<RebarBars.RebarBar>();
			}

			/// <summary>
			/// Moves stirrups, bars and extra bars; the zone layouts are not transformed.
			/// </summary>
			public virtual void Transform(TransformDbl transf)
			{
				foreach (StirrupShape a in this.stirrups)
				{
					a.Transform(transf);
				}
				foreach (RebarBars.RebarBar a in this.bars)
				{
					a.Transform(transf);
				}
				foreach (RebarBars.RebarBar a in this.extraBars)
				{
					a.Transform(transf);
				}
			}

			public void Validate()
			{
				throw new Exception("The method or operation is not implemented.");
			}

			/// <summary>
			/// Writes the flag and then four count-prefixed lists, in the fixed order that Load
			/// reads back.
			/// </summary>
			public void Save(BinaryWriter a)
			{
				a.Write(this.enabled);
				a.Write(this.stirrups.Count);
				foreach (StirrupShape _prc in this.stirrups)
				{
					_prc.Save(ref a);
				}
				a.Write(this.zones.Count);
				foreach (ZoneLayout _prp in this.zones)
				{
					_prp.Save(ref a);
				}
				a.Write(this.bars.Count);
				foreach (RebarBars.RebarBar _prl in this.bars)
				{
					_prl.Save(ref a);
				}
				a.Write(this.extraBars.Count);
				foreach (RebarBars.RebarBar _prl in this.extraBars)
				{
					_prl.Save(ref a);
				}
			}

			/// <summary>
			/// Appends to the current lists without resetting them, so it expects a fresh object,
			/// as OnLoad supplies. Any item whose own Load reports false is dropped, so a list can
			/// end up shorter than its stored count.
			/// </summary>
			public void Load(BinaryReader a)
			{
				this.enabled = a.ReadBoolean();
				int iCount = a.ReadInt32();
				for (int cnt = 0; cnt < iCount; cnt++)
				{
					StirrupShape prc = new StirrupShape();
					if (prc.Load(ref a))
						this.stirrups.Add(prc);
				}
				iCount = a.ReadInt32();
				for (int cnt = 0; cnt < iCount; cnt++)
				{
					ZoneLayout prp = new ZoneLayout();
					if (prp.Load(ref a))
						this.zones.Add(prp);
				}
				iCount = a.ReadInt32();
				for (int cnt = 0; cnt < iCount; cnt++)
				{
					RebarBars.RebarBar prl = new RebarBars.RebarBar();
					if (prl.Load(ref a))
						this.bars.Add(prl);
				}
				iCount = a.ReadInt32();
				for (int cnt = 0; cnt < iCount; cnt++)
				{
					RebarBars.RebarBar prl = new RebarBars.RebarBar();
					if (prl.Load(ref a))
						this.extraBars.Add(prl);
				}
			}
			#endregion

			#region Properties
			public bool IsEnabled()
			{
				return this.enabled;
			}

			public void SetEnabled(bool value)
			{
				this.enabled = value;
			}

			public List<StirrupShape> Stirrups()
			{
				return this.stirrups;
			}

			public List<ZoneLayout> Zones()
			{
				return this.zones;
			}

			public List<RebarBars.RebarBar> Bars()
			{
				return this.bars;
			}

			public List<RebarBars.RebarBar> ExtraBars()
			{
				return this.extraBars;
			}
			#endregion
		}
		#endregion

		#region BarRecord
		/// <summary>
		/// One row of the result table. RowCount starts at 0 and LoadResultsTables adds zone Kind
		/// values to it.
		/// </summary>
		public class BarRecord
		{
			public string RowId;
			public string RowName;
			public string RowGroup;
			public string RowSource;
			public int RowCount;
			public double RowLength;
			public double RowDiameter;

			public BarRecord()
			{
			}

			static BarRecord()
			{
			}
		}
		#endregion

		#region CopiedBarSet
		public class CopiedBarSet : ColumnReinforcementData.ElementLists
		{
			public CopiedBarSet()
			{
				Reset();
			}

			static CopiedBarSet()
			{
			}

			public override void Reset()
			{
				base.Reset();
			}

			/// <summary>
			/// Resets, then copies all five lists entry by entry, plus IsClosed. The copies hold
			/// the source's own element objects, so a change to an element shows in both, while
			/// adding or removing entries affects only one of them.
			/// </summary>
			public void CopyFrom(ColumnReinforcementData.ElementLists source)
			{
				Reset();
				for (int i = 0; i < source.StartIndexCount(); i++)
				{
					AddStartIndex(source.GetStartIndex(i));
				}
				for (int i = 0; i < source.EndIndexCount(); i++)
				{
					AddEndIndex(source.GetEndIndex(i));
				}
				for (int i = 0; i < source.SectionCount(); i++)
				{
					AddSection(source.GetSection(i));
				}
				for (int i = 0; i < source.PointCount(); i++)
				{
					AddPoint(source.GetPoint(i));
				}
				for (int i = 0; i < source.AreaCount(); i++)
				{
					AddArea(source.GetArea(i));
				}
				this.IsClosed = source.IsClosed;
			}
		}
		#endregion

		#region ExtendedSection
		public partial class ExtendedSection : ColumnReinforcementData.ElementLists
		{
			public int Number;
			public string ClassName;
			public string DiameterName;
			public string SecondClassName;
			public string SecondDiameterName;
			public double EdgeDistance;
			public double PlaneDistance;
			public bool CalculateDistance;
			public bool CreateConstraint;
			public double AnchorPoint;
			public double Offset;
			public double ExtensionAfter;
			public double ExtensionBefore;
			public FamilySymbolCache SymbolCache;

			#region Constructor
			public ExtendedSection()
			{
				Reset();
			}

			static ExtendedSection()
			{
			}

			/// <summary>
			/// Also resets the base lists; SymbolCache is not cleared.
			/// </summary>
			public override void Reset()
			{
				base.Reset();

				Number = 0;
				ClassName = "";
				DiameterName = "";
				SecondClassName = "";
				SecondDiameterName = "";
				EdgeDistance = 0;
				PlaneDistance = 0;
				CalculateDistance = false;
				CreateConstraint = false;
				AnchorPoint = 0;
				Offset = 0;
				ExtensionAfter = 0;
				ExtensionBefore = 0;
			}
			#endregion

			#region Method
			/// <summary>
			/// Because this starts with Reset, Number, the names and the distances return to their
			/// defaults instead of being copied; only the base lists and IsClosed come from the
			/// source.
			/// </summary>
			public void CopyFrom(ColumnReinforcementData.ElementLists source)
			{
				Reset();
				for (int i = 0; i < source.StartIndexCount(); i++)
				{
					AddStartIndex(source.GetStartIndex(i));
				}
				for (int i = 0; i < source.EndIndexCount(); i++)
				{
					AddEndIndex(source.GetEndIndex(i));
				}
				for (int i = 0; i < source.SectionCount(); i++)
				{
					AddSection(source.GetSection(i));
				}
				for (int i = 0; i < source.PointCount(); i++)
				{
					AddPoint(source.GetPoint(i));
				}
				for (int i = 0; i < source.AreaCount(); i++)
				{
					AddArea(source.GetArea(i));
				}
				this.IsClosed = source.IsClosed;
			}

			public void SetSymbolCache(FamilySymbolCache cache)
			{
				SymbolCache = new FamilySymbolCache();
				SymbolCache = cache;
			}
			#endregion
		}
		#endregion

		#region ReinforcementSet
		public partial class ReinforcementSet
		{
			/// <summary>
			/// False for a new set, and Reset does not change it. LoadResultsTables produces rows
			/// only when it is true.
			/// </summary>
			protected bool enabled;
			/// <summary>
			/// LoadResultsTables pairs zones with stirrups and barZones with bars, both by index.
			/// </summary>
			protected List<StirrupShape> stirrups;
			protected List<ZoneLayout> zones;
			protected List<RebarBars.RebarBar> bars;
			protected List<ZoneLayout> barZones;

			public ReinforcementSet()
			{
				Reset();
			}

			static ReinforcementSet()
			{
			}

			public virtual void Reset()
			{
				this.stirrups = new List<StirrupShape>();
				this.zones = new List<ZoneLayout>();
				this.bars = new List<RebarBars.RebarBar>();
				this.barZones = new List<ZoneLayout>();
			}

			/// <summary>
			/// Moves stirrups and bars only; neither zone list is transformed.
			/// </summary>
			public virtual void Transform(TransformDbl transf)
			{
				foreach (StirrupShape a in this.stirrups)
				{
					a.Transform(transf);
				}
				foreach (RebarBars.RebarBar a in this.bars)
				{
					a.Transform(transf);
				}
			}

			public void Validate()
			{
				throw new Exception("The method or operation is not implemented.");
			}

			public void Save(BinaryWriter a)
			{
				a.Write(this.enabled);
				a.Write(this.stirrups.Count);
				foreach (StirrupShape _prc in this.stirrups)
				{
					_prc.Save(ref a);
				}
				a.Write(this.zones.Count);
				foreach (ZoneLayout _prp in this.zones)
				{
					_prp.Save(ref a);
				}
				a.Write(this.bars.Count);
				foreach (RebarBars.RebarBar _prl in this.bars)
				{
					_prl.Save(ref a);
				}
				a.Write(this.barZones.Count);
				foreach (ZoneLayout _prp in this.barZones)
				{
					_prp.Save(ref a);
				}
			}

			/// <summary>
			/// Unlike AddedReinforcement.Load this resets first, so loading into a used object
			/// replaces its contents instead of appending. Items whose Load reports false are
			/// dropped.
			/// </summary>
			public void Load(BinaryReader a)
			{
				Reset();
				this.enabled = a.ReadBoolean();
				int iCount = a.ReadInt32();
				for (int cnt = 0; cnt < iCount; cnt++)
				{
					StirrupShape prc = new StirrupShape();
					if (prc.Load(ref a))
						this.stirrups.Add(prc);
				}
				iCount = a.ReadInt32();
				for (int cnt = 0; cnt < iCount; cnt++)
				{
					ZoneLayout prp = new ZoneLayout();
					if (prp.Load(ref a))
						this.zones.Add(prp);
				}
				iCount = a.ReadInt32();
				for (int cnt = 0; cnt < iCount; cnt++)
				{
					RebarBars.RebarBar prl = new RebarBars.RebarBar();
					if (prl.Load(ref a))
						this.bars.Add(prl);
				}
				iCount = a.ReadInt32();
				for (int cnt = 0; cnt < iCount; cnt++)
				{
					ZoneLayout prp = new ZoneLayout();
					if (prp.Load(ref a))
						this.barZones.Add(prp);
				}
			}

			public bool IsEnabled()
			{
				return this.enabled;
			}

			public void SetEnabled(bool value)
			{
				this.enabled = value;
			}

			public List<StirrupShape> Stirrups()
			{
				return this.stirrups;
			}

			public List<ZoneLayout> Zones()
			{
				return this.zones;
			}

			public List<RebarBars.RebarBar> Bars()
			{
				return this.bars;
			}

			public List<ZoneLayout> BarZones()
			{
				return this.barZones;
			}
		}
		#endregion

		#region ElementLists
		public partial class ElementLists
		{
			/// <summary>
			/// Holds catalogues of sections, hook points and cover areas, plus start and end index
			/// lists. Only the index lists and IsClosed go into the stream; this class does not
			/// save the catalogues.
			/// </summary>
			public bool IsClosed;
			private List<BarSet> sections;
			private List<RebarHook> points;
			private List<CoverDistance> areas;
			private List<int> startIndices;
			private List<int> endIndices;

			public ElementLists()
			{
				Reset();
			}

			static ElementLists()
			{
			}

			public virtual void Reset()
			{
				sections = new List<BarSet>();
				points = new List<RebarHook>();
				areas = new List<CoverDistance>();
				startIndices = new List<int>();
				endIndices = new List<int>();
				IsClosed = false;
			}

			public void Validate()
			{
				throw new Exception("The method or operation is not implemented.");
			}

			/// <summary>
			/// Writes the start indices, the end indices and IsClosed, with each list prefixed by
			/// its count.
			/// </summary>
			public void Save3(BinaryWriter writer)
			{
				writer.Write(startIndices.Count);
				for (int i = 0; i < startIndices.Count; i++)
				{
					writer.Write(startIndices[i]);
				}
				writer.Write(endIndices.Count);
				for (int i = 0; i < endIndices.Count; i++)
				{
					writer.Write(endIndices[i]);
				}
				writer.Write(IsClosed);
			}

			/// <summary>
			/// Appends rather than replaces. End indices are read only from version 22 and IsClosed
			/// only from version 7, judged by the static DataVersion; a version-20 stream yields
			/// start indices and IsClosed and leaves the end indices untouched.
			/// </summary>
			public void Load3(BinaryReader reader)
			{
				int count = reader.ReadInt32();
				for (int i = 0; i < count; i++)
				{
					startIndices.Add(reader.ReadInt32());
				}
				if (ColumnReinforcementData.DataVersion >= 22d)
				{
					count = reader.ReadInt32();
					for (int i = 0; i < count; i++)
					{
						endIndices.Add(reader.ReadInt32());
					}
				}
				if (ColumnReinforcementData.DataVersion >= 7d)
				{
					IsClosed = reader.ReadBoolean();
				}
			}

			public void AddSection(BarSet section)
			{
				sections.Add(section);
			}

			public void AddPoint(RebarHook point)
			{
				points.Add(point);
			}

			public void AddArea(CoverDistance area)
			{
				areas.Add(area);
			}

			public void AddStartIndex(int index)
			{
				startIndices.Add(index);
			}

			public void AddEndIndex(int index)
			{
				endIndices.Add(index);
			}

			public void ClearSections()
			{
				sections.Clear();
			}

			public void ClearPoints()
			{
				points.Clear();
			}

			public void ClearAreas()
			{
				areas.Clear();
			}

			public void ClearStartIndices()
			{
				startIndices.Clear();
			}

			public void ClearEndIndices()
			{
				endIndices.Clear();
			}

			/// <summary>
			/// Read-only view over the live list: later additions show through it, but callers
			/// cannot change it.
			/// </summary>
			public ReadOnlyCollection<BarSet> Sections()
			{
				return new ReadOnlyCollection<BarSet>(sections);
			}

			public ReadOnlyCollection<RebarHook> Points()
			{
				return new ReadOnlyCollection<RebarHook>(points);
			}

			/// <summary>
			/// Returns the hooks whose angle lies between π/2 and π, ends included within 1e-5.
			/// When none qualifies, it returns all hooks rather than an empty list.
			/// </summary>
			public ReadOnlyCollection<RebarHook> BendPoints()
			{
				List<RebarHook> result = new List<RebarHook>();
				double angleMin = Math.PI / 2.0;
				double angleMax = Math.PI;
				foreach (RebarHook point in points)
				{
					double angle = point.GetAngle();
					if (angleMin < angle && angle < angleMax || (Math.Abs(angleMin - angle) < 1e-05 || Math.Abs(angleMax - angle) < 1e-05))
					{
						result.Add(point);
					}
				}
				if (result.Count != 0)
				{
					return new ReadOnlyCollection<RebarHook>(result);
				}
				return Points();
			}

			public ReadOnlyCollection<CoverDistance> Areas()
			{
				return new ReadOnlyCollection<CoverDistance>(areas);
			}

			/// <summary>
			/// An out-of-range index yields a new empty BarSet instead of an exception, so the
			/// finders never get null from here.
			/// </summary>
			public BarSet GetSection(int index)
			{
				if (index >= 0 && index < sections.Count)
				{
					return sections[index];
				}
				return new BarSet();
			}

			/// <summary>
			/// Uses BarSet's == operator, which is reference equality unless BarSet overloads it.
			/// </summary>
			public int IndexOfSection(BarSet section)
			{
				for (int i = 0; i < sections.Count; i++)
				{
					if (sections[i] == section)
					{
						return i;
					}
				}
				return -1;
			}

			public RebarHook GetPoint(int index)
			{
				if (index >= 0 && index < points.Count)
				{
					return points[index];
				}
				return new RebarHook();
			}

			public int IndexOfPoint(RebarHook point)
			{
				for (int i = 0; i < points.Count; i++)
				{
					if (points[i] == point)
					{
						return i;
					}
				}
				return -1;
			}

			public CoverDistance GetArea(int index)
			{
				if (index >= 0 && index < areas.Count)
				{
					return areas[index];
				}
				return new CoverDistance();
			}

			public int IndexOfArea(CoverDistance area)
			{
				for (int i = 0; i < areas.Count; i++)
				{
					if (areas[i] == area)
					{
						return i;
					}
				}
				return -1;
			}

			/// <summary>
			/// Out of range returns 0, the same value as a stored 0.
			/// </summary>
			public int GetStartIndex(int index)
			{
				if (index >= 0 && index < startIndices.Count)
				{
					return startIndices[index];
				}
				return 0;
			}

			public int GetEndIndex(int index)
			{
				if (index >= 0 && index < endIndices.Count)
				{
					return endIndices[index];
				}
				return 0;
			}

			public int SectionCount()
			{
				return sections.Count;
			}

			public int PointCount()
			{
				return points.Count;
			}

			public int AreaCount()
			{
				return areas.Count;
			}

			public int StartIndexCount()
			{
				return startIndices.Count;
			}

			public int EndIndexCount()
			{
				return endIndices.Count;
			}
		}
		#endregion

		#region EmptyState
		/// <summary>
		/// Block without data: its methods do nothing, and it writes nothing to the stream.
		/// </summary>
		public class EmptyState : ColumnReinforcementData.IDataBlock
		{
			private const double Tolerance = 1e-05;
			private ColumnReinforcementData data;

			public EmptyState()
			{
				Reset();
				data = null;
			}

			public EmptyState(ColumnReinforcementData Data)
			{
				Reset();
				data = Data;
			}

			static EmptyState()
			{
			}

			public void Reset()
			{
			}

			public void Validate()
			{
			}

			public void Save2(BinaryWriter writer)
			{
			}

			public void Load2(BinaryReader reader)
			{
			}

			/// <summary>
			/// Two non-null instances are always equal, so OnLoad rejects a stream at this block
			/// only when one side is null.
			/// </summary>
			public static bool operator ==(EmptyState a, EmptyState b)
			{
				if ((object)a != null && (object)b == null)
					return false;
				if ((object)b != null && (object)a == null)
					return false;
				return true;
			}

			public static bool operator !=(EmptyState a, EmptyState b)
			{
				if (a == b)
					return false;
				return true;
			}
		}
		#endregion

		#region ReinfAreaList
		/// <summary>
		/// Reinforcement areas created through a factory. The factory exists only after Validate or
		/// Load2 has run, so FindArea and CreateUniformAreas need one of those first.
		/// </summary>
		public class ReinfAreaList : ColumnReinforcementData.IDataBlock
		{
			/// <summary>
			/// Reinforcement areas
			/// </summary>
			public List<ReinfArea> Areas;

			private ColumnReinforcementData data;

			private int pointCount;
			private ReinfAreaList.ReinfAreaFactory factory;

			public ReinfAreaList(ColumnReinforcementData Data)
			{
				this.Reset();
				data = Data;
			}

			static ReinfAreaList()
			{
			}

			public int Count()
			{
				return Areas.Count;
			}

			/// <summary>
			/// Replaces the list with an empty one.
			/// </summary>
			public void Reset()
			{
				CreateAreas(0);
			}

			public void CreateAreas(int cntPoints)
			{
				this.Areas = new List<ReinfArea>();
			}

			private void CreateFactory()
			{
				factory = new ReinfAreaList.ColumnAreaFactory();
			}

			public void Validate()
			{
				CreateFactory();
			}

			public void Save2(BinaryWriter a)
			{
				a.Write(Count());
				for (int i = 0; i < Count(); i++)
				{
					Areas[i].Save(ref a);
				}
			}

			/// <summary>
			/// Creates the factory, empties the list and reads count-prefixed areas; the factory
			/// creates each area, which then loads itself using the static DataVersion.
			/// </summary>
			public void Load2(BinaryReader a)
			{
				CreateFactory();
				Reset();
				int leaCount = a.ReadInt32();
				for (int i = 0; i < leaCount; i++)
				{
					Areas.Add(factory.CreateArea());
					Areas[i].Load(ref a, ColumnReinforcementData.DataVersion);
				}
			}

			#region Operators
			/// <summary>
			/// Checks only for null, so any two non-null lists are equal and area differences never
			/// reject a reload.
			/// </summary>
			public static bool operator ==(ReinfAreaList a, ReinfAreaList b)
			{
				if ((object)a != null && (object)b == null)
					return false;
				else if ((object)b != null && (object)a == null)
					return false;

				return true;
			}

			public static bool operator !=(ReinfAreaList a, ReinfAreaList b)
			{
				if (a == b)
					return false;
				return true;
			}
			#endregion

			#region Method
			/// <summary>
			/// Returns the first area the factory calls equal, or null if there is none.
			/// </summary>
			public ReinfArea FindArea(ReinfArea area)
			{
				ReinfArea isNullArea = null;
				foreach (ReinfArea a in Areas)
				{
					if (factory.AreaEquals(a, area))
					{
						isNullArea = a;
						break;
					}
				}
				return isNullArea;
			}

			/// <summary>
			/// Replaces the areas with cunt areas centred in equal bands, at i times the band plus
			/// half a band: 3 areas with band 1.0 sit at 0.5, 1.5 and 2.5. A zero or negative count
			/// leaves the list empty.
			/// </summary>
			public void CreateUniformAreas(int cunt, double height_ConnectionArea1)
			{
				Reset();
				for (int i = 0; i < cunt; i++)
				{
					Areas.Add(factory.CreateArea(i * height_ConnectionArea1 + 0.5 * height_ConnectionArea1));
				}
			}
			#endregion

			#region NestedClass
			public class ColumnAreaFactory : ReinfAreaList.ReinfAreaFactory
			{
				public ColumnAreaFactory()
				{
				}

				static ColumnAreaFactory()
				{
				}

				public override ReinfArea CreateArea()
				{
					ReinfAreaColumn legArea = new ReinfAreaColumn();
					return legArea;
				}

				public override ReinfArea CreateArea(double position)
				{
					ReinfAreaColumn ra = new ReinfAreaColumn(position, double.NaN, double.NaN);
					return ra;
				}

				/// <summary>
				/// Equal only when both are column areas and their positions differ by less than
				/// 1e-5; anything else, null included, is unequal.
				/// </summary>
				public override bool AreaEquals(ReinfArea a, ReinfArea b)
				{
					bool isNull = false;
					ReinfAreaColumn aArea = a as ReinfAreaColumn;
					ReinfAreaColumn bArea = b as ReinfAreaColumn;
					if (aArea != null && bArea != null && Math.Abs(aArea.Position - bArea.Position) < 0.000010)
					{
						isNull = true;
					}
					return isNull;
				}
			}

			/// <summary>
			/// Creation and comparison methods that ReinfAreaList calls, so the concrete area type
			/// is chosen in one place.
			/// </summary>
			public abstract class ReinfAreaFactory
			{
				public abstract ReinfArea CreateArea();
				public abstract ReinfArea CreateArea(double position);
				public abstract bool AreaEquals(ReinfArea a, ReinfArea b);

				protected ReinfAreaFactory()
				{
				}

				static ReinfAreaFactory()
				{
				}
			}
			#endregion
		}
		#endregion

		#region IDataBlock
		/// <summary>
		/// Contract for the blocks held by ColumnReinforcementData; each block's Save2 and Load2
		/// must write and read the same fields in the same order.
		/// </summary>
		public interface IDataBlock
		{
			void Reset();
			void Validate();
			void Save2(BinaryWriter writer);
			void Load2(BinaryReader reader);
		}
		#endregion
	}
}
