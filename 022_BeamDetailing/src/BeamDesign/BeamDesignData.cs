/*
 * Holds the state of a reinforced-beam design and writes it to and reads it from a binary stream
 * through OnSave and OnLoad, which must handle the same items in the same order. OnLoad reads
 * newer data into fresh objects, gating each item on the stored version. On a repeat load it
 * compares them with the live objects and fails on a mismatch; otherwise it swaps them in. Data
 * older than version 6 goes to a separate reader that fills the live fields directly. The
 * remaining methods reset per-span parts and look up spans, supports, sections, layers and
 * connections by index or name, each falling back to a default index.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using REX.DReinfBeam;
using REX.Reinforcement;
using BarItems;
using RebarHooks;
using RebarMaterials;
namespace BeamDesign
{
	internal partial class BeamDesignData : REX.Common.REXData
	{
		private const double MinimumRatio = 0.25;
		/// <summary>
		/// The length scale factor applied to legacy data (feet per metre before version 6), set in
		/// OnLoad.
		/// </summary>
		public static double LegacyLengthScale = 1f;
		/// <summary>
		/// Static, so every instance shares it: the constructor sets it to 20.0 and each OnLoad
		/// sets it to the loaded version. OnSave passes whatever value it holds at that moment to
		/// SpanGeometry and BarIdent.
		/// </summary>
		public static double FileVersion;
		public bool DefaultsApplied;
		/// <summary>
		/// Counts successful loads of version 6 or later. While it is above zero, OnLoad compares
		/// what it reads against the live parts. File-mode loads reset it to 0 first.
		/// </summary>
		public int LoadCount;
		public bool UseAltLayout;
		public BeamDesignData.DataHandler Geometry;
		public BeamDesignData.ConcreteMaterial Concrete;
		public BeamDesignData.SectionData Shear;
		public BeamDesignData.BeamResultSet ResultSet;
		public BeamDesignData.SpanArrays SpanData;
		public BeamDesignData.SpanArrays AuxSpanData;
		public BeamDesignData.ExtraSpanData ExtraSpans;
		public BeamDesignData.MountingPartsData Supports;
		public REX.DReinfBeam.DataGeometry SpanGeometry;
		public BeamDesignData.CrossSectionData CrossSection;
		public BeamDesignData.DesignResults Results;
		public REX.DReinfBeam.DataIdent BarIdent;
		public BeamDesignData.CalculationCache Calculations;
		public BeamDesignData.DataStore LoadCases;
		public BeamDesignData.AnchorageData Anchorage;
		public double DefaultUnitFactor;
		/// <summary>
		/// Set to true by ApplyInterfaceType for the transverse and anchorage interface types. It
		/// is saved, and it is read back only from version 10 data.
		/// </summary>
		private bool RequiresRecalc;
		public string DesignNote;
		public string SourceName;
		public REX.DReinfBeam.eSourceProgram SourceProgram;
		public string Remarks;
		public bool HasOverrides;
		public string UserComment = "";
		/// <summary>
		/// Calls Setup on seven per-span parts with indexes from GeomNumberSpan down to 0
		/// inclusive, so the last call each part receives is Setup(0). For 3 spans the calls are
		/// Setup(3), Setup(2), Setup(1), Setup(0). The loop bound is read before SpanGeometry.Clear
		/// runs.
		/// </summary>
		public void ClearCalculations()
		{
			for (int spanIndex = this.SpanGeometry.GeomNumberSpan; spanIndex >= 0; spanIndex--)
			{
				this.Concrete.Setup(spanIndex);
				this.Shear.Setup(spanIndex);
				this.ResultSet.Setup(spanIndex);
				this.SpanData.Setup(spanIndex);
				this.AuxSpanData.Setup(spanIndex);
				this.ExtraSpans.Setup(spanIndex);
				this.Supports.Setup(spanIndex);
			}
			this.SpanGeometry.Clear();
			this.CrossSection.ClearFlags();
			this.Results.InitializeCollections();
			this.BarIdent.Clear();
			this.Calculations.Entries.Clear();
			this.LoadCases.InitializeLists();
			this.Anchorage.InitializeLists();
		}
		/// <summary>
		/// Keeps VersionCurrent and the static FileVersion both at 20, so a save made right after
		/// construction stamps and gates data at the same version. Eight of the parts receive this
		/// instance as their owner; the others are built without it.
		/// </summary>
		public BeamDesignData(REX.Common.REXExtension Ext) : base(Ext)
		{
			base.VersionCurrent = 20L;
			BeamDesignData.FileVersion = 20.0;
			this.UseAltLayout = false;
			this.LoadCount = 0;
			this.Geometry = new BeamDesignData.DataHandler(this);
			this.Concrete = new BeamDesignData.ConcreteMaterial(this);
			this.Shear = new BeamDesignData.SectionData(this);
			this.ResultSet = new BeamDesignData.BeamResultSet(this);
			this.SpanData = new BeamDesignData.SpanArrays(this);
			this.AuxSpanData = new BeamDesignData.SpanArrays(this);
			this.ExtraSpans = new BeamDesignData.ExtraSpanData(this);
			this.Supports = new BeamDesignData.MountingPartsData(this);
			this.SpanGeometry = new REX.DReinfBeam.DataGeometry();
			this.CrossSection = new BeamDesignData.CrossSectionData(this);
			this.Results = new BeamDesignData.DesignResults();
			this.BarIdent = new REX.DReinfBeam.DataIdent();
			this.Calculations = new BeamDesignData.CalculationCache();
			this.LoadCases = new BeamDesignData.DataStore();
			this.Anchorage = new BeamDesignData.AnchorageData();
			this.RequiresRecalc = false;
			this.DesignNote = "";
			this.SourceName = "";
			this.Remarks = "";
			this.SourceProgram = REX.DReinfBeam.eSourceProgram.NotSet;
			this.HasOverrides = false;
		}
		/// <summary>
		/// Only the metric and imperial systems change DefaultUnitFactor; any other units type
		/// leaves its previous value in place.
		/// </summary>
		protected override void OnSetDefaults(Autodesk.REX.Common.REXUnitsSystemType unitsType)
		{
			this.DefaultsApplied = true;
			if (unitsType == Autodesk.REX.Common.REXUnitsSystemType.kREXMetricUnits)
			{
				this.DefaultUnitFactor = 0.01;
			}
			else if (unitsType == Autodesk.REX.Common.REXUnitsSystemType.kREXImperialUnits)
			{
				this.DefaultUnitFactor = 0.010668;
			}
		}
		/// <summary>
		/// Only the transverse and anchorage types raise RequiresRecalc. Layout, longitudinal and
		/// any other type leave it untouched, so in practice break and return behave the same here.
		/// </summary>
		public void ApplyInterfaceType(Autodesk.REX.Common.REXInterfaceType interfaceType, Autodesk.REX.Common.REXUnitsSystemType unitsType)
		{
			Autodesk.REX.Common.REXInterfaceType rEXInterfaceType = interfaceType;
			switch (rEXInterfaceType)
			{
			case Autodesk.REX.Common.REXInterfaceType.kREXInterfaceTypeLayout:
			case Autodesk.REX.Common.REXInterfaceType.kREXInterfaceTypeLong:
				break;
			case Autodesk.REX.Common.REXInterfaceType.kREXInterfaceTypeTrans:
				this.RequiresRecalc = true;
				return;
			case Autodesk.REX.Common.REXInterfaceType.kREXInterfaceTypeAnchages:
				this.RequiresRecalc = true;
				break;
			default:
				return;
			}
		}
		/// <summary>
		/// The write order here is the exact read order OnLoad expects, including the four plain
		/// fields written first. Reordering or inserting a value here without the matching gated
		/// read in OnLoad shifts every later read.
		/// </summary>
		protected override bool OnSave(ref System.IO.BinaryWriter Writer)
		{
			Writer.Write(this.UserComment);
			Writer.Write(this.RequiresRecalc);
			Writer.Write(this.DesignNote);
			Writer.Write(this.UseAltLayout);
			this.Geometry.Serialize(Writer);
			this.Concrete.Serialize(Writer);
			this.ResultSet.Serialize(Writer);
			this.Shear.Serialize(Writer);
			this.SpanData.Serialize(Writer);
			this.AuxSpanData.Serialize(Writer);
			this.ExtraSpans.Serialize(Writer);
			this.Supports.Serialize(Writer);
			this.SpanGeometry.Save(Writer, BeamDesignData.FileVersion);
			this.CrossSection.Serialize(Writer);
			this.BarIdent.Save(Writer, BeamDesignData.FileVersion);
			this.LoadCases.Save2(Writer);
			this.Anchorage.WriteData(Writer);
			Writer.Write(this.SourceName);
			Writer.Write((int)this.SourceProgram);
			Writer.Write(this.HasOverrides);
			Writer.Write(this.Remarks);
			// The results block is written only outside file mode; OnLoad reads it back under the
			// same condition, so the stream lengths stay aligned.
			if (base.Mode != REX.Common.REXExtensionData.DataMode.ModeFile)
			{
				this.Results.WriteTo(Writer);
			}
			return true;
		}
		protected override bool OnLoad(ref System.IO.BinaryReader Reader)
		{
			this.DefaultsApplied = true;
			// Both FileVersion and LegacyLengthScale are static, so loading here also changes them
			// for any other instance.
			BeamDesignData.FileVersion = base.VersionLoaded;
			BeamDesignData.LegacyLengthScale = ((base.VersionLoaded < 6L) ? 3.280839895013123 : 1.0);
			// Resetting the count in file mode skips the match checks below, so the file's data
			// replaces the live state unconditionally.
			if (base.Mode == REX.Common.REXExtensionData.DataMode.ModeFile)
			{
				this.LoadCount = 0;
			}
			// Data before version 10 carries no recalculation flag, so it is cleared rather than
			// left from an earlier state.
			if (base.VersionLoaded < 10L)
			{
				this.RequiresRecalc = false;
			}
			if (base.VersionLoaded >= 6L)
			{
				// Everything is read into locals so that, if a match check fails, the live objects
				// and LoadCount stay as they were. Results is the exception: it is read straight
				// into the live object after the commit.
				BeamDesignData.DataHandler geometry = new BeamDesignData.DataHandler(this);
				BeamDesignData.ConcreteMaterial concrete = new BeamDesignData.ConcreteMaterial(this);
				BeamDesignData.BeamResultSet resultSet = new BeamDesignData.BeamResultSet(this);
				BeamDesignData.SectionData shear = new BeamDesignData.SectionData(this);
				BeamDesignData.SpanArrays spanData = new BeamDesignData.SpanArrays(this);
				BeamDesignData.SpanArrays auxSpanData = new BeamDesignData.SpanArrays(this);
				BeamDesignData.ExtraSpanData extraSpans = new BeamDesignData.ExtraSpanData(this);
				BeamDesignData.MountingPartsData supports = new BeamDesignData.MountingPartsData(this);
				REX.DReinfBeam.DataGeometry dataGeometry = new REX.DReinfBeam.DataGeometry();
				BeamDesignData.CrossSectionData crossSection = new BeamDesignData.CrossSectionData(this);
				REX.DReinfBeam.DataIdent dataIdent = new REX.DReinfBeam.DataIdent();
				BeamDesignData.DataStore loadCases = new BeamDesignData.DataStore();
				BeamDesignData.AnchorageData anchorage = new BeamDesignData.AnchorageData();
				// DesignNote (from 14) precedes UseAltLayout (from 13) in the stream. A version 13
				// file therefore holds only the flag after the recalculation flag.
				this.UserComment = Reader.ReadString();
				if (base.VersionLoaded >= 10L)
				{
					this.RequiresRecalc = Reader.ReadBoolean();
				}
				if (base.VersionLoaded >= 14L)
				{
					this.DesignNote = Reader.ReadString();
				}
				if (base.VersionLoaded >= 13L)
				{
					this.UseAltLayout = Reader.ReadBoolean();
				}
				geometry.Deserialize(Reader);
				concrete.Deserialize(Reader);
				resultSet.Deserialize(Reader);
				shear.Deserialize(Reader);
				spanData.Deserialize(Reader);
				// Data of version 7 or older has no auxiliary span block. The auxiliary arrays are
				// instead copied from the primary ones, and that copy also clears SpanHasBars and
				// BottomHasBars in spanData.
				if (BeamDesignData.FileVersion > 7.0)
				{
					auxSpanData.Deserialize(Reader);
				}
				else
				{
					this.CopySpanArrays(spanData, auxSpanData);
				}
				if (BeamDesignData.FileVersion >= 18.0)
				{
					extraSpans.Deserialize(Reader);
				}
				if (BeamDesignData.FileVersion >= 20.0)
				{
					supports.Deserialize(Reader);
				}
				// FileVersion equals VersionLoaded here, so the double-based gates and the
				// long-based gates compare against the same number.
				dataGeometry.Load(Reader, BeamDesignData.FileVersion);
				if (BeamDesignData.FileVersion >= 12.0)
				{
					crossSection.Deserialize(Reader);
				}
				if (BeamDesignData.FileVersion >= 8.0)
				{
					dataIdent.Load(Reader, BeamDesignData.FileVersion);
				}
				if (base.VersionLoaded >= 15L)
				{
					loadCases.Load2(Reader);
					anchorage.ReadData(Reader);
				}
				if (base.VersionLoaded >= 16L)
				{
					this.SourceName = Reader.ReadString();
					this.SourceProgram = (REX.DReinfBeam.eSourceProgram)Reader.ReadInt32();
				}
				else
				{
					this.SourceName = "";
					this.SourceProgram = REX.DReinfBeam.eSourceProgram.NotSet;
				}
				if (base.VersionLoaded >= 17L)
				{
					this.HasOverrides = Reader.ReadBoolean();
				}
				if (base.VersionLoaded >= 19L)
				{
					this.Remarks = Reader.ReadString();
				}
				// Each check uses the type's != operator. The first mismatch sets Status and
				// returns false before anything is assigned. Geometry and SpanGeometry mismatches
				// report a geometry difference; every other mismatch reports a parameter
				// difference. ExtraSpans, Supports, LoadCases and Anchorage are not compared.
				if (this.LoadCount > 0)
				{
					if (this.Geometry != geometry)
					{
						base.Status = REX.Common.REXExtensionData.OperationStatus.OperationStatusDiffrentGeometry;
						return false;
					}
					if (this.Concrete != concrete)
					{
						base.Status = REX.Common.REXExtensionData.OperationStatus.OperationStatusDiffrentParams;
						return false;
					}
					if (this.ResultSet != resultSet)
					{
						base.Status = REX.Common.REXExtensionData.OperationStatus.OperationStatusDiffrentParams;
						return false;
					}
					if (this.Shear != shear)
					{
						base.Status = REX.Common.REXExtensionData.OperationStatus.OperationStatusDiffrentParams;
						return false;
					}
					if (this.SpanData != spanData)
					{
						base.Status = REX.Common.REXExtensionData.OperationStatus.OperationStatusDiffrentParams;
						return false;
					}
					if (this.SpanGeometry != dataGeometry)
					{
						base.Status = REX.Common.REXExtensionData.OperationStatus.OperationStatusDiffrentGeometry;
						return false;
					}
					if (BeamDesignData.FileVersion >= 12.0 && this.CrossSection != crossSection)
					{
						base.Status = REX.Common.REXExtensionData.OperationStatus.OperationStatusDiffrentParams;
						return false;
					}
					if (BeamDesignData.FileVersion >= 8.0 && this.BarIdent != dataIdent)
					{
						base.Status = REX.Common.REXExtensionData.OperationStatus.OperationStatusDiffrentParams;
						return false;
					}
					if (BeamDesignData.FileVersion >= 8.0 && this.AuxSpanData != auxSpanData)
					{
						base.Status = REX.Common.REXExtensionData.OperationStatus.OperationStatusDiffrentParams;
						return false;
					}
				}
				// The commit happens only after all checks pass. Every part read above, compared
				// or not, replaces the live one.
				this.Geometry = geometry;
				this.Concrete = concrete;
				this.ResultSet = resultSet;
				this.Shear = shear;
				this.SpanData = spanData;
				this.AuxSpanData = auxSpanData;
				this.ExtraSpans = extraSpans;
				this.Supports = supports;
				this.SpanGeometry = dataGeometry;
				this.CrossSection = crossSection;
				this.BarIdent = dataIdent;
				this.LoadCases = loadCases;
				this.Anchorage = anchorage;
				if (base.Mode != REX.Common.REXExtensionData.DataMode.ModeFile)
				{
					this.Results.ReadFrom(Reader);
				}
			}
			else
			{
				// The legacy path returns its own result and skips the LoadCount increment below.
				return this.ReadLegacyData(ref Reader);
			}
			this.LoadCount++;
			return true;
		}
		/// <summary>
		/// Reads the pre version 6 layout straight into the live fields, with no match checks and
		/// no change to LoadCount. Every length is scaled by LegacyLengthScale.
		/// </summary>
		private bool ReadLegacyData(ref System.IO.BinaryReader Reader)
		{
			if (base.VersionLoaded >= 1L)
			{
				// In this layout the span count comes first, followed by four ints that are read
				// and discarded to keep the stream position.
				this.SpanGeometry.GeomNumberSpan = Reader.ReadInt32();
				Reader.ReadInt32();
				Reader.ReadInt32();
				Reader.ReadInt32();
				Reader.ReadInt32();
				this.Concrete.IsLocked = Reader.ReadBoolean();
				this.Concrete.TopGroupIndex = Reader.ReadInt32();
				this.Concrete.SpanBarIndex = Reader.ReadInt32();
				this.Concrete.MiddleBarIndex = Reader.ReadInt32();
				this.Concrete.EndBarIndex = Reader.ReadInt32();
				this.Concrete.TopBarIndex = Reader.ReadInt32();
				this.Concrete.LinkIndex = Reader.ReadInt32();
				this.Concrete.MiddleSpacing = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
				this.Concrete.LinkSpacing = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
				this.ResultSet.StartDepth = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
				this.ResultSet.EndDepth = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
				this.ResultSet.MidDepth = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
				this.ResultSet.CoverAdjust = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
				this.Shear.Position = Reader.ReadInt32();
				this.Shear.BottomBarCount = Reader.ReadInt32();
				this.Shear.Kind = Reader.ReadInt32();
				this.Shear.Level = Reader.ReadInt32();
				this.Shear.Order = Reader.ReadInt32();
				this.Shear.Index = Reader.ReadInt32();
				// The arrays are allocated only for a positive span count. With zero spans, the
				// arrays keep whatever they held before, and the later per-span loops do not run.
				if (this.SpanGeometry.GeomNumberSpan > 0)
				{
					// There is one more support than spans, because spans lie between supports: 3
					// spans give 4 GeomSupp and GeomSuppConnect entries. GeomSpanSupp is sized
					// here, but no value from the stream fills it.
					this.SpanGeometry.GeomSpan = new double[this.SpanGeometry.GeomNumberSpan];
					this.SpanGeometry.GeomSpanSupp = new double[this.SpanGeometry.GeomNumberSpan];
					this.SpanGeometry.GeomSupp = new double[this.SpanGeometry.GeomNumberSpan + 1];
					this.SpanGeometry.GeomSuppConnect = new REX.DReinfBeam.TypeSupportConnect[this.SpanGeometry.GeomNumberSpan + 1];
					this.ResultSet.BarNumbers = new int[this.SpanGeometry.GeomNumberSpan];
					this.ResultSet.PrimaryArea = new double[this.SpanGeometry.GeomNumberSpan];
					this.ResultSet.Ratios = new double[this.SpanGeometry.GeomNumberSpan];
					this.ResultSet.ExtraArea = new double[this.SpanGeometry.GeomNumberSpan];
					this.ResultSet.Flanges = new double[this.SpanGeometry.GeomNumberSpan];
					this.ResultSet.Pitch = new double[this.SpanGeometry.GeomNumberSpan];
					this.ResultSet.Offsets = new double[this.SpanGeometry.GeomNumberSpan];
					this.ResultSet.BottomCoords = new double[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.TopBarIndexes = new int[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.SpanBarIndexes = new int[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.SideBarIndexes = new int[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.LinkIndexes = new int[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.BottomBarIndexes = new int[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.MiddleBarIndexes = new int[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.SpanHasBars = new bool[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.SideHasBars = new bool[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.BottomHasBars = new bool[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.SpanLeftCover = new double[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.SideLeftCover = new double[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.BottomLeftCover = new double[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.SpanRightCover = new double[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.SideRightCover = new double[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.BottomRightCover = new double[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.SpanBarCounts = new int[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.SideBarCounts = new int[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.BottomBarCounts = new int[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.TopBarKeys = new string[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.SpanBarKeys = new string[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.SideBarKeys = new string[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.LinkKeys = new string[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.BottomBarKeys = new string[this.SpanGeometry.GeomNumberSpan];
					this.SpanData.MiddleBarKeys = new string[this.SpanGeometry.GeomNumberSpan];
					for (int i = 0; i < this.SpanGeometry.GeomNumberSpan; i++)
					{
						// Each span's record is read field by field in this fixed order.
						// Length-type values are multiplied by LegacyLengthScale, while ints,
						// bools and keys are taken as stored.
						this.SpanGeometry.GeomSpan[i] = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
						this.ResultSet.BarNumbers[i] = Reader.ReadInt32();
						this.ResultSet.PrimaryArea[i] = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
						this.ResultSet.Ratios[i] = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
						this.ResultSet.ExtraArea[i] = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
						this.ResultSet.Flanges[i] = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
						this.ResultSet.Pitch[i] = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
						this.ResultSet.Offsets[i] = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
						this.ResultSet.BottomCoords[i] = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
						this.SpanData.TopBarIndexes[i] = Reader.ReadInt32();
						this.SpanData.SpanBarIndexes[i] = Reader.ReadInt32();
						this.SpanData.SideBarIndexes[i] = Reader.ReadInt32();
						this.SpanData.LinkIndexes[i] = Reader.ReadInt32();
						this.SpanData.BottomBarIndexes[i] = Reader.ReadInt32();
						this.SpanData.MiddleBarIndexes[i] = Reader.ReadInt32();
						this.SpanData.SpanHasBars[i] = Reader.ReadBoolean();
						this.SpanData.SideHasBars[i] = Reader.ReadBoolean();
						this.SpanData.BottomHasBars[i] = Reader.ReadBoolean();
						this.SpanData.SpanLeftCover[i] = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
						this.SpanData.SideLeftCover[i] = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
						this.SpanData.BottomLeftCover[i] = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
						this.SpanData.SpanBarCounts[i] = Reader.ReadInt32();
						this.SpanData.SideBarCounts[i] = Reader.ReadInt32();
						this.SpanData.BottomBarCounts[i] = Reader.ReadInt32();
					}
					for (int i = 0; i < this.SpanGeometry.GeomNumberSpan + 1; i++)
					{
						this.SpanGeometry.GeomSupp[i] = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
						// Legacy supports get no connection flags, so IsSupportSeparated returns
						// false for each of them.
						this.SpanGeometry.GeomSuppConnect[i] = REX.DReinfBeam.TypeSupportConnect.NULL;
					}
				}
			}
			if (base.VersionLoaded >= 2L)
			{
				// Version 2 adds a block starting with an int that is read and dropped, followed
				// by the flags, the shear offsets, the group and bar keys, and then the right
				// covers and keys for each span.
				Reader.ReadInt32();
				this.ResultSet.IsContinuous = Reader.ReadBoolean();
				this.ResultSet.IsCantilever = Reader.ReadBoolean();
				this.Shear.TopStartOffset = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
				this.Shear.Depth = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
				this.Concrete.BottomGroupIndex = Reader.ReadInt32();
				this.Concrete.TopGroupKey = Reader.ReadString();
				this.Concrete.BottomGroupKey = Reader.ReadString();
				this.Concrete.SpanBarKey = Reader.ReadString();
				this.Concrete.MiddleBarKey = Reader.ReadString();
				this.Concrete.EndBarKey = Reader.ReadString();
				this.Concrete.TopBarKey = Reader.ReadString();
				this.Shear.Name = Reader.ReadString();
				this.Shear.Material = Reader.ReadString();
				this.Shear.BottomMaterial = Reader.ReadString();
				this.Shear.Label = Reader.ReadString();
				for (int i = 0; i < this.SpanGeometry.GeomNumberSpan; i++)
				{
					this.SpanData.SpanRightCover[i] = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
					this.SpanData.SideRightCover[i] = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
					this.SpanData.BottomRightCover[i] = Reader.ReadDouble() * BeamDesignData.LegacyLengthScale;
					this.SpanData.TopBarKeys[i] = Reader.ReadString();
					this.SpanData.SpanBarKeys[i] = Reader.ReadString();
					this.SpanData.SideBarKeys[i] = Reader.ReadString();
					this.SpanData.LinkKeys[i] = Reader.ReadString();
					this.SpanData.BottomBarKeys[i] = Reader.ReadString();
					this.SpanData.MiddleBarKeys[i] = Reader.ReadString();
				}
			}
			else
			{
				this.ResultSet.IsContinuous = false;
				this.ResultSet.IsCantilever = false;
				this.Shear.TopStartOffset = 0.0;
				this.Shear.Depth = 0.0;
				for (int i = 0; i < this.SpanGeometry.GeomNumberSpan; i++)
				{
					this.SpanData.SpanLeftCover[i] /= 2.0;
					this.SpanData.SideLeftCover[i] /= 2.0;
					this.SpanData.BottomLeftCover[i] /= 2.0;
					this.SpanData.SpanRightCover[i] = this.SpanData.SpanLeftCover[i];
					this.SpanData.SideRightCover[i] = this.SpanData.SideLeftCover[i];
					this.SpanData.BottomRightCover[i] = this.SpanData.BottomLeftCover[i];
				}
			}
			if (base.VersionLoaded >= 3L)
			{
				this.UserComment = Reader.ReadString();
			}
			// Link indexes stored before version 4 are shifted up by one, except 0, which stays 0.
			// A stored 2 becomes 3.
			if (base.VersionLoaded < 4L && this.Concrete.LinkIndex != 0)
			{
				this.Concrete.LinkIndex++;
			}
			if (base.VersionLoaded >= 5L)
			{
				// A count is followed by that many span ids. A count of zero or less adds nothing.
				int num = Reader.ReadInt32();
				for (int i = 0; i < num; i++)
				{
					this.Results.AddSpanId(Reader.ReadInt32());
				}
			}
			return true;
		}
		/// <summary>
		/// Sizes target with Setup to the source's span count, then copies a subset of fields. The
		/// side arrays, LinkIndexes and LinkKeys are not among them, so target keeps what Setup
		/// left there.
		/// </summary>
		public void CopySpanArrays(BeamDesignData.SpanArrays source, BeamDesignData.SpanArrays target)
		{
			target.Setup(source.GetCount());
			for (int i = 0; i < source.GetCount(); i++)
			{
				target.SpanHasBars[i] = source.SpanHasBars[i];
				target.BottomHasBars[i] = source.BottomHasBars[i];
				target.SpanBarCounts[i] = source.SpanBarCounts[i];
				target.BottomBarCounts[i] = source.BottomBarCounts[i];
				target.TopBarKeys[i] = source.TopBarKeys[i];
				target.TopBarIndexes[i] = source.TopBarIndexes[i];
				target.MiddleBarKeys[i] = source.MiddleBarKeys[i];
				target.MiddleBarIndexes[i] = source.MiddleBarIndexes[i];
				target.SpanBarKeys[i] = source.SpanBarKeys[i];
				target.SpanBarIndexes[i] = source.SpanBarIndexes[i];
				target.BottomBarKeys[i] = source.BottomBarKeys[i];
				target.BottomBarIndexes[i] = source.BottomBarIndexes[i];
				target.SpanBarSpecs[i] = source.SpanBarSpecs[i];
				target.SpanBarStyles[i] = source.SpanBarStyles[i];
				target.BottomBarSpecs[i] = source.BottomBarSpecs[i];
				target.LinkStyles[i] = source.LinkStyles[i];
				target.SpanLeftCover[i] = source.SpanLeftCover[i];
				target.BottomLeftCover[i] = source.BottomLeftCover[i];
				target.SpanRightCover[i] = source.SpanRightCover[i];
				target.BottomRightCover[i] = source.BottomRightCover[i];
			}
			// Clearing the two bar flags in source leaves them set only in target, so the flags
			// move rather than being duplicated.
			for (int i = 0; i < source.GetCount(); i++)
			{
				source.SpanHasBars[i] = false;
				source.BottomHasBars[i] = false;
			}
		}
		/// <summary>
		/// Resets the per-span parts for spanIndex and marks the defaults as no longer applied.
		/// ExtraSpans is cleared whole, not per span, and SpanGeometry is not touched.
		/// </summary>
		public void DeleteSpan(int spanIndex)
		{
			this.DefaultsApplied = false;
			this.Geometry.Setup(spanIndex);
			this.SpanData.Setup(spanIndex);
			this.AuxSpanData.Setup(spanIndex);
			this.Shear.Setup(spanIndex);
			this.Concrete.Setup(spanIndex);
			this.ResultSet.Setup(spanIndex);
			this.ExtraSpans.Clear();
			this.Supports.Setup(spanIndex);
			this.CrossSection.Setup(spanIndex);
		}
		/// <summary>
		/// Returns the first item whose ToString text equals text exactly, case-sensitive, or -1
		/// when nothing matches.
		/// </summary>
		public int FindComboIndex(string text, ComboBox comboBox)
		{
			for (int i = 0; i < comboBox.Items.Count; i++)
			{
				if (text == comboBox.Items[i].ToString())
				{
					return i;
				}
			}
			return -1;
		}
		/// <summary>
		/// The bound comes from GeomNumberSpan, not from the array length. Any index outside 0 to
		/// GeomNumberSpan-1 gives 0.0 instead of throwing.
		/// </summary>
		public double GetSpanLength(int index)
		{
			if (index < 0 || index >= this.SpanGeometry.GeomNumberSpan)
			{
				return 0.0;
			}
			return this.SpanGeometry.GeomSpan[index];
		}
		public double GetSpanSupportValue(int index)
		{
			if (index < 0 || index >= this.SpanGeometry.GeomNumberSpan)
			{
				return 0.0;
			}
			return this.SpanGeometry.GeomSpanSupp[index];
		}
		/// <summary>
		/// Supports are bounded by GeomNumberSupp rather than GeomNumberSpan. Out-of-range indexes
		/// give 0.0.
		/// </summary>
		public double GetSupportPosition(int index)
		{
			if (index < 0 || index >= this.SpanGeometry.GeomNumberSupp)
			{
				return 0.0;
			}
			return this.SpanGeometry.GeomSupp[index];
		}
		/// <summary>
		/// Tests the DOWN_SEPERATE bit of the support's connection flags. Out-of-range indexes give
		/// false.
		/// </summary>
		public bool IsSupportSeparated(int index)
		{
			return index >= 0 && index < this.SpanGeometry.GeomNumberSupp && (this.SpanGeometry.GeomSuppConnect[index] & REX.DReinfBeam.TypeSupportConnect.DOWN_SEPERATE) != REX.DReinfBeam.TypeSupportConnect.NULL;
		}
		/// <summary>
		/// Falls back from the name match to defaultIndex, then to 0 when the index is outside the
		/// section list. With 4 sections and a default of 7, section 0 is returned.
		/// </summary>
		public BarItem GetSectionByName(string sectionName, int defaultIndex)
		{
			int num = this.FindSupportIndex(sectionName);
			num = ((-1 == num) ? defaultIndex : num);
			if (num >= this.Results.SectionCount() || num < 0)
			{
				num = 0;
			}
			return this.Results.GetSection(num);
		}
		/// <summary>
		/// i serves only as the fallback index for GetSectionByName; when sectionName matches,
		/// every pass fetches the same section. On the first layer whose bar name equals barName,
		/// layer is resolved by layerName with that layer's index k as the fallback. On false,
		/// section holds the last section fetched.
		/// </summary>
		public bool FindLayerForBar(ref BarItem section, string sectionName, ref MaterialItem layer, string layerName, string barName)
		{
			for (int i = 0; i < this.Results.SectionCount(); i++)
			{
				section = this.GetSectionByName(sectionName, i);
				for (int k = 0; k < section.Layers().Count; k++)
				{
					if (section.Layers()[k].GetBar().GetName() == barName)
					{
						layer = this.GetLayerByName(section, layerName, k);
						return true;
					}
				}
			}
			return false;
		}
		/// <summary>
		/// A null section gives null. Otherwise the result is the first layer whose bar name equals
		/// layerName, else defaultIndex, else layer 0 when that index is out of range.
		/// </summary>
		public MaterialItem GetLayerByName(BarItem section, string layerName, int defaultIndex)
		{
			int num = -1;
			if (null != section)
			{
				for (int i = 0; i < section.LayerCount(); i++)
				{
					if (section.GetLayer(i).GetBar().GetName() == layerName)
					{
						num = i;
						break;
					}
				}
				num = ((-1 == num) ? defaultIndex : num);
				if (num >= section.LayerCount() || num < 0)
				{
					num = 0;
				}
				return section.GetLayer(num);
			}
			return null;
		}
		/// <summary>
		/// When a non-empty name matches no layer, layers are scanned from last to first for one
		/// whose bar name appears as a substring of layerList. A hit rewrites all three ref
		/// arguments. With layers A and B, layerName "X" and layerList "A;B", layer B at index 1 is
		/// chosen.
		/// </summary>
		public MaterialItem ResolveLayer(BarItem section, ref string layerName, ref int layerIndex, ref string layerList)
		{
			int num = -1;
			if (null != section)
			{
				for (int i = 0; i < section.LayerCount(); i++)
				{
					if (section.GetLayer(i).GetBar().GetName() == layerName)
					{
						num = i;
						break;
					}
				}
				if (layerName.Length > 0 && num == -1)
				{
					for (int i = section.LayerCount() - 1; i >= 0; i--)
					{
						if (layerList.Contains(section.GetLayer(i).GetBar().GetName()))
						{
							num = i;
							layerIndex = i;
							layerName = section.GetLayer(i).GetBar().GetName();
							layerList = section.GetLayerList();
							break;
						}
					}
				}
				else
				{
					// Reached when the name matched, or when the name is empty; an empty unmatched
					// name falls back to the caller's layerIndex.
					num = ((-1 == num) ? layerIndex : num);
				}
				// If the substring scan found nothing, num is still -1 here, so layer 0 is
				// returned and the ref arguments keep their values.
				if (num >= section.LayerCount() || num < 0)
				{
					num = 0;
				}
				return section.GetLayer(num);
			}
			return null;
		}
		/// <summary>
		/// An unmatched non-empty name is parsed as a number and compared with each connection
		/// angle within 1E-05. If nothing is within that tolerance, it falls through with num
		/// still -1 and returns connection 0.
		/// </summary>
		public HookItem FindRebarDiameter(string name, int defaultIndex)
		{
			// An empty name, or one that matches a section index, takes this index directly, or
			// defaultIndex when there is no match. The numeric comparison is used only for
			// non-empty names that are not found.
			int num = this.FindSectionIndex(name);
			if (name.Length > 0 && num == -1)
			{
				double num2 = this.ParseAngle(name);
				for (int i = 0; i < this.Results.ConnectionCount(); i++)
				{
					if (System.Math.Abs(num2 - this.Results.GetConnection(i).GetAngle()) < 1E-05)
					{
						return this.Results.GetConnection(i);
					}
				}
			}
			else
			{
				num = ((-1 == num) ? defaultIndex : num);
			}
			if (num >= this.Results.ConnectionCount() || num < 0)
			{
				num = 0;
			}
			return this.Results.GetConnection(num);
		}
	}
}
