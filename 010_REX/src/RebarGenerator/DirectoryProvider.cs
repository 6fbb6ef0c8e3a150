using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.UI;
using REX.Common;
using REX.Common.Geometry;
using REX.Common.Revit.Geometry;
using REX.ContentGenerator.Families;
using REX.ContentGenerator.Converters;
using RebarModel;
using Diagnostics;
using BarGeometry;
using App.RevitGeometry;
using GroupedUnitModel;
using App.Views;
using App.Toggles;
using App.States;
using PlainUnitModel;
using Helpers;
using SteelData;
using App.ItemKinds;
using RebarShapes;

namespace RebarGenerator
{
	/// <summary>
	/// Members used here but not declared, such as ThisExtension and ThisContext, come from
	/// REXExtensionObject because the class is not partial. ThisContext is handed to every
	/// RebarMaterialHelper unit conversion, so all Interface* and Base* results depend on the
	/// extension's current context.
	/// </summary>
	internal class DirectoryProvider : REXExtensionObject
	{
		/// <summary>
		/// Tolerance for point equality in CheckPtEquality and for diameter and bend comparisons in
		/// GetOrCreateBarType. Each axis is compared on its own with a strict less-than, so offsets
		/// of 0.004 count as equal and offsets of 0.005 do not.
		/// </summary>
		private const double Eps = 0.005;
		/// <summary>
		/// Used in GetOrCreateBarType as a factor on a bar's diameter. A stored bend diameter
		/// within Eps of 1.5 times the diameter passes the bend checks; for example, a diameter of
		/// 0.02 gives 0.03.
		/// </summary>
		private const double GeneratorAngleEps = 1.5;

		/// <summary>
		/// Filled by CheckLibraryFile, emptied by ClearCaches and exposed through Errors. Any entry
		/// left here makes CheckLibraryFile return false, even an entry from an earlier call, so
		/// CheckAll clears it first.
		/// </summary>
		protected List<TypedException> mErrorList;

		// Common data
		private List<RebarBase> mRebarInfoList;
		private List<RebarBase> mRebarInfoList2;
		/// <summary>
		/// Filled only by the AddSimple*Paths methods and indexed only by AddSimpleBarSeries*.
		/// mRebarInfoList is filled by the other Add*Paths methods and indexed by AddBarSeries*.
		/// The two lists have separate index spaces, so an index returned for one list must not be
		/// used with the other.
		/// </summary>
		private List<RebarBase> mRebarMeshInfoList;

		/// <summary>
		/// Default names that the constructor replaces when the regional rebar catalogue provides a
		/// database. This one names the database behind mREXRebarBarTypeDescription.
		/// </summary>
		protected string mBarDatabaseName;
		/// <summary>
		/// Name passed to every mREXFamilyConverter.GetRebar call. When the selected database has a
		/// related database, the constructor replaces this name with that database's name.
		/// </summary>
		protected string mBarDatabaseNameBasic;

		/// <summary>
		/// Builds REXFamilyType_Rebar descriptions through GetRebar, GetRoundRebar and
		/// GetSpiralRebar. mRVTFamilyConverter then turns each description into a Revit Rebar.
		/// </summary>
		protected REXFamilyConverter mREXFamilyConverter;
		/// <summary>
		/// Maps Revit bar and hook types to REX family types through GetFamily and creates Rebar
		/// elements from REX descriptions. CloseEditors closes both converters.
		/// </summary>
		protected RVTFamilyConverter mRVTFamilyConverter;

		/// <summary>
		/// Stays null when no rebar catalogue exists or when its constructor throws. HookAngles
		/// checks for null before reading Directory.
		/// </summary>
		protected REXRebarBarTypeDescription mREXRebarBarTypeDescription;

		/// <summary>
		/// Caches refilled by CheckLibraryFile. GetOrCreateHookType, GetOrCreateBarType and
		/// GetOrCreateSteelMaterial append the types and materials they create. The first bar type
		/// and the first hook type are the templates duplicated for new types.
		/// </summary>
		protected List<RebarBarType>		mRebarBarTypeList;
		protected List<RebarHookType>		mRebarHookTypeList;
		protected List<RebarShape>			mRebarShapeList;
		protected List<MaterialSteel>		mSteelMaterialList;
		/// <summary>
		/// These two lists collect every element the builders create during a run. ClearCaches and
		/// ClearRebars only forget the elements; they do not delete them from the document.
		/// </summary>
		protected List<Rebar>				mRebarList;
		protected List<AreaReinforcement>	mRebarFloorList;

		/// <summary>
		/// Captured once in the constructor from the UI document that is active at that moment.
		/// Later calls keep working on that document even if another document becomes active.
		/// </summary>
		protected Document mDoc;
		protected ExternalCommandData mCommandData;
		protected Autodesk.Revit.Creation.Application mCreApp;
		protected Autodesk.Revit.Creation.Document    mCreDoc;

		/// <summary>
		/// Works through the steps below in order. If a catalogue lookup finds nothing, the default
		/// database names stay in place. If the description or its directory cannot be set, the
		/// error is logged and the extension is marked as failed, but the constructor still
		/// finishes.
		/// </summary>
		public DirectoryProvider( REX.Common.REXExtension Extension )
			: base( Extension )
		{
			// Every list is created here, so ClearCaches, the getters and the Add* methods work
			// before CheckAll has run.
			mRebarInfoList = new List<RebarBase>();
			mRebarInfoList2 = new List<RebarBase>();
			mRebarMeshInfoList = new List<RebarBase>();
			mRebarShapeList = new List<RebarShape>();
			mRebarBarTypeList = new List<RebarBarType>();
			mRebarHookTypeList = new List<RebarHookType>();
			mSteelMaterialList = new List<MaterialSteel>();
			mRebarList = new List<Rebar>();
			mRebarFloorList = new List<AreaReinforcement>();

			mCommandData = Extension.Revit.CommandData();
			mCreApp = mCommandData.Application.Application.Create;

			mDoc = mCommandData.Application.ActiveUIDocument.Document;
			mCreDoc = mDoc.Create;

			mErrorList = new List<TypedException>();

			mREXFamilyConverter = new REXFamilyConverter();
			// The converter reads databases with the DB_Preference access mode and does not
			// analyse mirrored shapes.
			mREXFamilyConverter.Settings.DatabaseAccess = EDBAccess.DB_Preference;
			mREXFamilyConverter.Settings.MirroredShapeAnalysis = false;
			mRVTFamilyConverter = new RVTFamilyConverter( mCommandData, true );

			// These defaults apply when the regions have no rebar catalogue or the selected region
			// has no database.
			mBarDatabaseName = "bar_PN 2002_#";
			mBarDatabaseNameBasic = "barlib7_iso";
			Autodesk.REX.Common.REXCatalogue tmpCatalogues = ThisExtension.Preferences.PreferencesBase2.RegionalSettings.Catalogues.GetOne( Autodesk.REX.Common.REXCatalogues.KnownNames.REBARS );
			if ( tmpCatalogues != null )
			{
				// Picks the catalogue's database for the selected region; its Name becomes the
				// main database name.
				Autodesk.REX.Common.REXDatabase tmpDatabase = tmpCatalogues.Databases.GetSelectedByRegionOne( ThisExtension.Preferences.PreferencesBase2.RegionalSettings.Selected );
				if ( tmpDatabase != null )
				{
					mBarDatabaseName = tmpDatabase.Name;
					// Repeats the regional lookup and takes its Related database, if any, as the
					// basic name used for GetRebar.
					Autodesk.REX.Common.REXDatabase tmpDatabaseRelated = tmpCatalogues.Databases.GetSelectedByRegionOne( ThisExtension.Preferences.PreferencesBase2.RegionalSettings.Selected ).Related;
					if ( tmpDatabaseRelated != null )
						mBarDatabaseNameBasic = tmpDatabaseRelated.Name;
				}

				// The description is created only inside the catalogue branch. Without a catalogue
				// it stays null and HookAngles returns an empty string.
				try
				{
					// A name the description cannot open makes this constructor throw. The
					// exception is caught below, logged, and reported through SetCreateFail.
					mREXRebarBarTypeDescription = new REXRebarBarTypeDescription( mBarDatabaseName );
				}
				catch ( Exception eExc )
				{
					Logging.Logger.Log( Logging.Logger.LogSeverity.Error, "Wrong database name for Content Generator!", eExc );
					ThisExtension.SetCreateFail();
				}

				try
				{
					// Directory is FullPath cut at its last backslash, so "dir\sub\file" becomes
					// "dir\sub". A path with no backslash, or only a leading one, is kept whole.
					// If the description is null after the earlier failure, the assignment throws
					// and lands in the catch below.
					if ( tmpDatabase != null )
					{
						string tmpDirectory = tmpDatabase.FullPath;
						int i = tmpDirectory.LastIndexOf( "\\" );
						if ( i > 0 )
							tmpDirectory = tmpDirectory.Substring( 0, i );
						mREXRebarBarTypeDescription.Directory = tmpDirectory;
					}
				}
				catch ( Exception eExc )
				{
					Logging.Logger.Log( Logging.Logger.LogSeverity.Error, "Wrong database path for Content Generator!", eExc );
					ThisExtension.SetCreateFail();
				}
			}

		} // DirectoryProvider

		/// <summary>
		/// ClearCaches must run first: it empties the error list and the type caches before
		/// CheckLibraryFile reloads them from the document. The result is false when hook types or
		/// bar types are missing, and the reasons are then in Errors. Created-element lists are
		/// cleared too, so a new run starts with no rebars recorded.
		/// </summary>
		public bool CheckAll()
		{

			ClearCaches();

			return CheckFormCommon() && CheckLibraryFile();

		} // CheckAll

		/// <summary>
		/// Null checks let this run even if construction stopped early. Both converters are closed
		/// whatever happened before.
		/// </summary>
		public void CloseEditors()
		{
			if ( mRVTFamilyConverter != null )
				mRVTFamilyConverter.Close();

			if ( mREXFamilyConverter != null )
				mREXFamilyConverter.Close();

		} // CloseEditors

		/// <summary>
		/// Virtual so that subclasses can clear their own state. Each list is null-checked and
		/// cleared in memory only; document elements stay untouched.
		/// </summary>
		public virtual void ClearCaches()
		{
			if ( mErrorList != null )
				mErrorList.Clear();

			if ( mRebarList != null )
				mRebarList.Clear();

			if ( mRebarFloorList != null )
				mRebarFloorList.Clear();

			if ( mRebarInfoList != null )
				mRebarInfoList.Clear();

			if ( mRebarInfoList2 != null )
				mRebarInfoList2.Clear();

			if ( mRebarMeshInfoList != null )
				mRebarMeshInfoList.Clear();

			if ( mRebarBarTypeList != null )
				mRebarBarTypeList.Clear();

			if ( mRebarShapeList != null )
				mRebarShapeList.Clear();

			if ( mRebarHookTypeList != null )
				mRebarHookTypeList.Clear();

			if ( mSteelMaterialList != null )
				mSteelMaterialList.Clear();

		} // ClearCaches

		/// <summary>
		/// Reads the bar data of the type through RebarMaterialHelper, then converts its diameter,
		/// each bend's diameters and the steel values to base units in place. The result is null
		/// for a null type or when the helper returns nothing.
		/// </summary>
		public BarSet GetBarSet( RebarBarType eBarType )
		{

			if ( eBarType != null )
			{
				BarSet tmpSample = RebarMaterialHelper.ReadRebarBarData( eBarType );
				if ( null != tmpSample )
				{
					ConvertBarSetToBase( tmpSample );
					return tmpSample;
				}
			}
			return null;

		} // GetBarSet

		public RebarHook GetHook( RebarHookType eHookType )
		{
			if ( eHookType != null )
			{
				RebarHook tmpSample = RebarMaterialHelper.ReadRebarHookData( eHookType );
				if ( null != tmpSample )
				{
					// Converts the hook angle from the type's stored value to base units before
					// returning it.
					tmpSample.SetAngle( RebarMaterialHelper.BaseAngle( ThisContext, tmpSample.GetAngle() ) );
					return tmpSample;
				}
			}
			return null;
		} // GetHook

		public SteelMaterial GetSteelMaterial( RebarBarType eBarType )
		{
			if ( eBarType != null )
			{
				// The 'as' cast yields null when the helper returns a material that is not a
				// SteelMaterial, and the method then returns null.
				SteelMaterial tmpSample = RebarMaterialHelper.ReadMaterialParams( mDoc, eBarType ) as SteelMaterial;
				if ( null != tmpSample )
				{
					ConvertSteelToBase( tmpSample );
					return tmpSample;
				}
			}
			return null;
		} // GetSteelMaterial

		public List<TypedException> Errors
		{
			get { return mErrorList; }
		} // Errors

		/// <summary>
		/// A null description returns null without searching. Otherwise the hook type is looked up,
		/// and created when no standard-style match exists.
		/// </summary>
		public RebarHookType CreateHookType( RebarHook eBasicHookTypeDescription, RebarStyle eStyle )
		{

			if ( null != eBasicHookTypeDescription )
				return GetOrCreateHookType( eBasicHookTypeDescription, eStyle, true );
			return null;

		} // CreateHookType

		public RebarBarType CreateBarType( BarSet eBasicBarTypeDescriptionByGeometry )
		{

			// GetOrCreateBarType reads GetBar(0) of the description, so at least one bar entry is
			// required; an empty set returns null here.
			if ( ( null != eBasicBarTypeDescriptionByGeometry ) && ( eBasicBarTypeDescriptionByGeometry.Count() >= 1 ) )
				return GetOrCreateBarType( eBasicBarTypeDescriptionByGeometry, true );
			return null;

		} // CreateBarType

		/// <summary>
		/// Finds or creates a document steel material that matches the description and assigns it
		/// to the bar type. Null is returned when the assignment fails, even if a new material was
		/// just created and cached.
		/// </summary>
		public MaterialSteel AssignSteelMaterial( RebarBarType eBarType, SteelMaterial eBasicBarSharedParameters )
		{

			if ( ( null != eBasicBarSharedParameters ) && ( eBarType != null ) )
			{
				MaterialSteel tmpMaterial = GetOrCreateSteelMaterial( eBasicBarSharedParameters, true );
				if ( RebarMaterialHelper.AssignMaterial( eBarType, tmpMaterial ) )
					return tmpMaterial;
			}
			return null;

		} // AssignSteelMaterial

		/// <summary>
		/// ReadOnlyCollection wraps the live list rather than a snapshot, so materials created
		/// later appear in a view already handed out. BarTypes, Rebars and AreaReinforcements
		/// behave the same way.
		/// </summary>
		public ReadOnlyCollection<MaterialSteel> SteelMaterials
		{
			get { return new ReadOnlyCollection<MaterialSteel>( mSteelMaterialList ); }
		} // SteelMaterials

		public ReadOnlyCollection<RebarBarType> BarTypes
		{
			get { return new ReadOnlyCollection<RebarBarType>( mRebarBarTypeList ); }
		} // BarTypes

		/// <summary>
		/// Unlike the other views, this one builds a new filtered list on each read, so it is a
		/// snapshot. A hook whose style parameter is anything other than 1 counts as standard.
		/// </summary>
		public ReadOnlyCollection<RebarHookType> StandardHookTypes
		{
			get
			{
				List<RebarHookType> tmpHooksList = new List<RebarHookType>();

				foreach ( RebarHookType tmpHook in mRebarHookTypeList )
					if ( GetHookStyle( tmpHook ) == RebarStyle.Standard )
						tmpHooksList.Add( tmpHook );

				return new ReadOnlyCollection<RebarHookType>( tmpHooksList );
			}
		} // StandardHookTypes

		public RebarBarType GetBarType( int eIndex )
		{
			// Any index outside 0 to Count-1 returns null instead of throwing. GetHookType below
			// behaves the same way.
			if ( ( mRebarBarTypeList.Count > eIndex ) && ( eIndex >= 0 ) )
				return mRebarBarTypeList[ eIndex ];
			return null;
		} // GetBarType

		/// <summary>
		/// Searches only, without creating. The description must still hold at least one bar entry,
		/// because the search reads GetBar(0).
		/// </summary>
		public RebarBarType FindBarType( BarSet eBasicBarTypeDescriptionByGeometry )
		{

			if ( null != eBasicBarTypeDescriptionByGeometry )
				return GetOrCreateBarType( eBasicBarTypeDescriptionByGeometry, false );

			return null;

		} // FindBarType

		public RebarHookType GetHookType( int eIndex )
		{

			if ( ( mRebarHookTypeList.Count > eIndex ) && ( eIndex >= 0 ) )
				return mRebarHookTypeList[ eIndex ];
			return null;
		} // GetHookType

		public RebarHookType FindHookType( RebarHook eBasicHookTypeDescription, RebarStyle eStyle )
		{
			// Passes the create flag as false, so the result is an existing standard-style hook
			// type or null.
			return GetOrCreateHookType( eBasicHookTypeDescription, eStyle, false );
		} // FindHookType

		public MaterialSteel GetBarMaterial( RebarBarType eBarType )
		{
			if ( eBarType != null )
			{
				// The material is resolved through the type's MATERIAL_ID_PARAM element id. Null
				// is returned when that id names no element or names a material that is not
				// MaterialSteel.
				Parameter tmpParam = eBarType.get_Parameter( BuiltInParameter.MATERIAL_ID_PARAM );
				ElementId tmpParamValue = tmpParam.AsElementId();
				Element tmpSample = mDoc.get_Element( tmpParamValue );
				if ( tmpSample != null )
					return tmpSample as MaterialSteel;
			}
			return null;
		} // GetBarMaterial

		public ReadOnlyCollection<Rebar> Rebars
		{
			get { return new ReadOnlyCollection<Rebar>( mRebarList ); }
		} // Rebars

		public ReadOnlyCollection<AreaReinforcement> AreaReinforcements
		{
			get { return new ReadOnlyCollection<AreaReinforcement>( mRebarFloorList ); }
		} // AreaReinforcements

		public double GetBarDiameter( RebarBarType eBarType )
		{

			if ( eBarType != null )
			{
				// Returns the diameter in base units, or 0 when the type or parameter is missing.
				// GetHookLengthFactor treats 0 as no diameter.
				Parameter tmpParam = eBarType.get_Parameter( BuiltInParameter.REBAR_BAR_DIAMETER );
				if ( tmpParam != null )
					return RebarMaterialHelper.BaseSectionDiameter( ThisContext, tmpParam.AsDouble() );
			}
			return 0;

		} // GetBarDiameter

		public double GetBendDiameter( RebarBarType eBarType )
		{

			if ( eBarType != null )
			{
				Parameter tmpParam;
				// GetBarStyle decides which parameter is read: the stirrup bend diameter for
				// StirrupTie and the standard bend diameter otherwise.
				if ( GetBarStyle( eBarType ) == RebarStyle.StirrupTie )
					tmpParam = eBarType.get_Parameter( BuiltInParameter.REBAR_BAR_STIRRUP_BEND_DIAMETER );
				else
					tmpParam = eBarType.get_Parameter( BuiltInParameter.REBAR_STANDARD_BEND_DIAMETER );

				if ( tmpParam != null )
					return RebarMaterialHelper.BaseSectionDiameter( ThisContext, tmpParam.AsDouble() );
			}
			return 0;

		} // GetBendDiameter

		/// <summary>
		/// The caller's style picks the parameter instead of the bar's own style parameter. The
		/// builders call this with the style they are working with. The result is in base units, or
		/// 0 when the type or parameter is missing.
		/// </summary>
		public double GetBendDiameterByStyle( RebarBarType eBarType, RebarStyle eStyle )
		{

			if ( eBarType != null )
			{
				Parameter tmpParam;
				if ( eStyle == RebarStyle.StirrupTie )
					tmpParam = eBarType.get_Parameter( BuiltInParameter.REBAR_BAR_STIRRUP_BEND_DIAMETER );
				else
					tmpParam = eBarType.get_Parameter( BuiltInParameter.REBAR_STANDARD_BEND_DIAMETER );

				if ( tmpParam != null )
					return RebarMaterialHelper.BaseSectionDiameter( ThisContext, tmpParam.AsDouble() );
			}
			return 0;

		} // GetBendDiameterByStyle

		public RebarStyle GetBarStyle( RebarBarType eBarType )
		{

			if ( eBarType != null )
			{
				Parameter tmpParam = eBarType.get_Parameter( BuiltInParameter.REBAR_BAR_STYLE );
				ElementId tmpId = tmpParam.AsElementId();
				if ( tmpId.IntegerValue == (int)BuiltInCategory.OST_Rebar )
					return RebarStyle.Standard;
			}
			return RebarStyle.Standard;

		} // GetBarStyle

		public double GetHookAngle( RebarHookType eHookType )
		{

			if ( eHookType != null )
			{
				// The angle is converted to base units with BaseAngle. A null type or a missing
				// parameter gives 0, which GetOrCreateHookType treats as no hook.
				Parameter tmpParam = eHookType.get_Parameter( BuiltInParameter.REBAR_HOOK_ANGLE );
				if ( tmpParam != null )
					return RebarMaterialHelper.BaseAngle( ThisContext, tmpParam.AsDouble() );
			}
			return 0;

		} // GetHookAngle

		public double GetHookMultiplier( RebarHookType eHookType )
		{

			if ( eHookType != null )
			{
				// The line length factor is returned as stored, with no unit conversion, because
				// it multiplies a diameter.
				Parameter tmpParam = eHookType.get_Parameter( BuiltInParameter.REBAR_HOOK_LINE_LEN_FACTOR );
				if ( tmpParam != null )
					return tmpParam.AsDouble();
			}
			return 0;

		} // GetHookMultiplier

		/// <summary>
		/// Subtracts the arc length of a 90-degree bend from the hook length and divides the rest
		/// by the bar diameter. The bend circumference is pi times the bend diameter, and a quarter
		/// of it is removed. For a bar diameter of 0.02, a bend diameter of 0.08 and a hook length
		/// of 0.3, the quarter arc is 0.0628 and the factor is (0.3 - 0.0628) / 0.02 ≈ 11.86. A
		/// zero diameter returns 0.
		/// </summary>
		public double GetHookLengthFactor( RebarBarType eBarType, RebarHookType eHookType )
		{

			double tmp_BarDiam = GetBarDiameter( eBarType );
			double tmp_DiamHook = 2 * Math.PI * GetBendDiameter( eBarType ) / 2.0;
			double tmp_BarRadius = 0.25 * tmp_DiamHook;

			if ( tmp_BarDiam != 0 )
			{
				// The hook length stored on the bar type is converted with BaseSectionDiameter, so
				// every term is in base units before the division.
				double tmpRes = ( RebarMaterialHelper.BaseSectionDiameter( ThisContext, eBarType.GetHookLength( eHookType.Id ) ) - tmp_BarRadius ) / tmp_BarDiam;
				return tmpRes;
			}
			return 0;
		} // GetHookLengthFactor

		public RebarStyle GetHookStyle( RebarHookType eHookType )
		{

			if ( eHookType != null )
			{
				// The hook style parameter value 1 maps to StirrupTie. Any other value, a missing
				// parameter or a null type gives Standard.
				Parameter tmpParam = eHookType.get_Parameter( BuiltInParameter.REBAR_HOOK_STYLE );
				if ( tmpParam != null )
					if ( tmpParam.AsInteger() == 1 )
						return RebarStyle.StirrupTie;
			}
			return RebarStyle.Standard;

		} // GetHookStyle

		public string GetBarMaterialName( RebarBarType eBarType )
		{

			if ( eBarType != null )
			{
				// An empty string means the material id did not resolve to an element. This reads
				// the type's own material; GetCategoryMaterialName reads the category's material
				// instead.
				Parameter tmpParam = eBarType.get_Parameter( BuiltInParameter.MATERIAL_ID_PARAM );
				ElementId tmpParamValue = tmpParam.AsElementId();
				Element tmpMaterial = mDoc.get_Element( tmpParamValue );
				if ( tmpMaterial != null )
					return tmpMaterial.Name;
			}
			return "";
		} // GetBarMaterialName

		public string GetCategoryMaterialName( RebarBarType eBarType )
		{
			if ( eBarType != null )
			{
				// Reads the material of the bar type's category rather than the type's material
				// parameter, and returns an empty string when the category has none.
				Material tmpMaterial = eBarType.Category.Material;
				if ( tmpMaterial != null )
					return tmpMaterial.Name;
			}
			return "";
		} // GetCategoryMaterialName

		public double GetBarSpacing( Rebar eRebar )
		{

			if ( eRebar != null )
			{
				// The spacing is returned as stored, with no unit conversion, unlike the diameter
				// getters; 0 means there is no rebar or no parameter.
				Parameter tmpParam = eRebar.get_Parameter( BuiltInParameter.REBAR_ELEM_BAR_SPACING );
				if ( tmpParam != null )
					return tmpParam.AsDouble();
			}
			return 0;
		} // GetBarSpacing

		/// <summary>
		/// Returns the Directory set on the bar type description in the constructor, or an empty
		/// string when the description was never built.
		/// </summary>
		public string HookAngles()
		{

			if ( mREXRebarBarTypeDescription != null )
				return mREXRebarBarTypeDescription.Directory;

			return "";

		} // HookAngles

		/// <summary>
		/// Forgets only the recorded Rebar elements; area reinforcements and the Revit elements
		/// themselves remain.
		/// </summary>
		public void ClearRebars()
		{
			mRebarList.Clear();
		} // ClearRebars

		/// <summary>
		/// Empties the records added by the non-simple Add*Paths methods, so every index those
		/// methods returned earlier becomes invalid for AddBarSeries*.
		/// </summary>
		public void DatabaseName()
		{

			if ( mRebarInfoList != null )
				mRebarInfoList.Clear();

		} // DatabaseName

		public void ClearRebarInfoList2()
		{

			if ( mRebarInfoList2 != null )
				mRebarInfoList2.Clear();

		} // ClearRebarInfoList2

		public void ClearRebarMeshInfoList()
		{

			if ( mRebarMeshInfoList != null )
				mRebarMeshInfoList.Clear();
		} // ClearRebarMeshInfoList

		/// <summary>
		/// Stores a straight-segment record for a later AddBarSeries or AddBarSeriesAt call. The
		/// coordinates in eBarDirection become the contour Points, and the first point of eLocation
		/// becomes StartPoint. The returned value is the record's index in mRebarInfoList.
		/// </summary>
		public virtual int AddArrayPaths ( double[] eBarDirection,
										double[] eLocation,
										RebarBarType eBarType,
										RebarHookType eHook1Type,
										RebarHookType eHook2Type,
										ItemKind eHook1Orientation,
										ItemKind eHook2Orientation )
		{

			// Each record holds one bar type and two hook slots; index 0 is the start hook and
			// index 1 the end hook. The builders read the slots in that order.
			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 1 ] { eBarType };
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			ItemKind[] tmpHooksOrientationList = new ItemKind[ 2 ] { eHook1Orientation, eHook2Orientation };

			XYZArray tmpSampleBarXYZ = REXGeomUtility.XYZArrayConvert( eLocation );

			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Linear;

			tmpInfoForRebar.StartPoint = tmpSampleBarXYZ[ 0 ];
			tmpInfoForRebar.Points = REXGeomUtility.XYZArrayConvert( eBarDirection );
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.HookStyles = tmpHooksOrientationList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			// EndPoint copies StartPoint, so the record has no tail. BuiltRebarMeshBarSet later
			// compares the two to choose the layout side.
			tmpInfoForRebar.EndPoint = XyzExtensions.Copy( tmpInfoForRebar.StartPoint );

			// The extensions and bend radius keep the RebarBase defaults, but they still pass
			// through the interface conversions. Every record therefore holds these fields in the
			// same units, whichever Add method created it.
			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			// Only Points goes through ConvertAISettingsType. StartPoint and EndPoint are stored
			// as given.
			tmpInfoForRebar.Points = ConvertAISettingsType( tmpInfoForRebar.Points );
			mRebarInfoList.Add( tmpInfoForRebar );

			return mRebarInfoList.Count - 1;

		} // AddArrayPaths

		/// <summary>
		/// Same as AddArrayPaths, except that EndPoint comes from the first point of eFreeLocation
		/// instead of a copy of StartPoint. When the two differ, BuiltRebarMeshBarSet uses EndPoint
		/// as the offset direction and lays the bars out with the inverted flag cleared.
		/// </summary>
		public virtual int AddArrayPathsWithTail ( double[] eBarDirection,
										double[] eLocation,
										RebarBarType eBarType,
										RebarHookType eHook1Type,
										RebarHookType eHook2Type,
										ItemKind eHook1Orientation,
										ItemKind eHook2Orientation,
										double[] eFreeLocation )
		{

			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 1 ] { eBarType };
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			ItemKind[] tmpHooksOrientationList = new ItemKind[ 2 ] { eHook1Orientation, eHook2Orientation };

			XYZArray tmpSampleBarXYZ = REXGeomUtility.XYZArrayConvert( eLocation );

			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Linear;

			tmpInfoForRebar.StartPoint = tmpSampleBarXYZ[ 0 ];
			tmpInfoForRebar.Points = REXGeomUtility.XYZArrayConvert( eBarDirection );
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.HookStyles = tmpHooksOrientationList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			XYZArray tmpSampleFreeXYZ = REXGeomUtility.XYZArrayConvert( eFreeLocation );
			tmpInfoForRebar.EndPoint = tmpSampleFreeXYZ[ 0 ];

			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			tmpInfoForRebar.Points = ConvertAISettingsType( tmpInfoForRebar.Points );
			mRebarInfoList.Add( tmpInfoForRebar );

			return mRebarInfoList.Count - 1;

		} // AddArrayPathsWithTail

		/// <summary>
		/// XYZ form of AddArrayPaths: eBarDirection is stored directly as StartPoint and eContour
		/// as the point list, before the same conversion of Points.
		/// </summary>
		public virtual int AddXyzPaths ( XYZArray eContour,
										XYZ eBarDirection,
										RebarBarType eBarType,
										RebarHookType eHook1Type,
										RebarHookType eHook2Type,
										ItemKind eHook1Orientation,
										ItemKind eHook2Orientation )
		{

			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 1 ] { eBarType };
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			ItemKind[] tmpHooksOrientationList = new ItemKind[ 2 ] { eHook1Orientation, eHook2Orientation };

			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Linear;

			tmpInfoForRebar.StartPoint = eBarDirection;
			tmpInfoForRebar.Points = eContour;
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.HookStyles = tmpHooksOrientationList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			tmpInfoForRebar.EndPoint = XyzExtensions.Copy( tmpInfoForRebar.StartPoint );

			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			tmpInfoForRebar.Points = ConvertAISettingsType( tmpInfoForRebar.Points );
			mRebarInfoList.Add( tmpInfoForRebar );

			return mRebarInfoList.Count - 1;

		} // AddXyzPaths

		/// <summary>
		/// XYZ form of AddArrayPathsWithTail; eFreeLocation is stored directly as EndPoint.
		/// </summary>
		public virtual int AddXyzPathsWithTail ( XYZArray eContour,
										XYZ eBarDirection,
										RebarBarType eBarType,
										RebarHookType eHook1Type,
										RebarHookType eHook2Type,
										ItemKind eHook1Orientation,
										ItemKind eHook2Orientation,
										XYZ eFreeLocation )
		{

			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 1 ] { eBarType };
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			ItemKind[] tmpHooksOrientationList = new ItemKind[ 2 ] { eHook1Orientation, eHook2Orientation };

			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Linear;

			tmpInfoForRebar.StartPoint = eBarDirection;
			tmpInfoForRebar.Points = eContour;
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.HookStyles = tmpHooksOrientationList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			tmpInfoForRebar.EndPoint = eFreeLocation;

			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			tmpInfoForRebar.Points = ConvertAISettingsType( tmpInfoForRebar.Points );
			mRebarInfoList.Add( tmpInfoForRebar );

			return mRebarInfoList.Count - 1;

		} // AddXyzPathsWithTail

		/// <summary>
		/// Stores a curved record. The builders read Points[0] as the arc centre, LeftExtension and
		/// RightExtension as the start and end angles, and BendRadius as the arc radius. The two
		/// lengths and eSlopeValue are therefore set first and converted with InterfaceAngle and
		/// InterfaceSectionChar below.
		/// </summary>
		public virtual int AddArcArrayPaths ( double[] eContour,
										 double eHookStartLength,
										 double eHookEndLength,
										 double eSlopeValue,
										 double[] eBarDirection,
										 RebarBarType eBarType,
										 RebarHookType eHook1Type,
										 RebarHookType eHook2Type,
										 ItemKind eHook1Orientation,
										 ItemKind eHook2Orientation )
		{

			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 1 ] { eBarType };
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			ItemKind[] tmpHooksOrientationList = new ItemKind[ 2 ] { eHook1Orientation, eHook2Orientation };

			XYZArray tmpBarDirection = REXGeomUtility.XYZArrayConvert( eBarDirection );

			RebarBase tmpInfoForRebar = new RebarBase();
			// Curved makes BuiltRebarMeshBarSet take its arc branch. That branch ignores every
			// point except Points[0].
			tmpInfoForRebar.Side = StateKind.Curved;

			tmpInfoForRebar.StartPoint = tmpBarDirection[ 0 ];
			tmpInfoForRebar.Points = REXGeomUtility.XYZArrayConvert( eContour );
			tmpInfoForRebar.LeftExtension = eHookStartLength;
			tmpInfoForRebar.RightExtension = eHookEndLength;
			tmpInfoForRebar.BendRadius = eSlopeValue;
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.HookStyles = tmpHooksOrientationList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			tmpInfoForRebar.EndPoint = XyzExtensions.Copy( tmpInfoForRebar.StartPoint );

			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			tmpInfoForRebar.Points = ConvertAISettingsType( tmpInfoForRebar.Points );
			mRebarInfoList.Add( tmpInfoForRebar );

			return mRebarInfoList.Count - 1;
		} // AddArcArrayPaths

		/// <summary>
		/// Curved record with a tail: same as AddArcArrayPaths, except that EndPoint is the first
		/// point of eFreeLocation.
		/// </summary>
		public virtual int AddArcArrayPathsWithTail ( double[] eContour,
										double eHookStartLength,
										double eHookEndLength,
										double eSlopeValue,
										double[] eBarDirection,
										RebarBarType eBarType,
										RebarHookType eHook1Type,
										RebarHookType eHook2Type,
										ItemKind eHook1Orientation,
										ItemKind eHook2Orientation,
										double[] eFreeLocation )
		{
			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 1 ] { eBarType };
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			ItemKind[] tmpHooksOrientationList = new ItemKind[ 2 ] { eHook1Orientation, eHook2Orientation };

			XYZArray tmpBarDirection = REXGeomUtility.XYZArrayConvert( eBarDirection );

			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Curved;

			tmpInfoForRebar.StartPoint = tmpBarDirection[ 0 ];
			tmpInfoForRebar.Points = REXGeomUtility.XYZArrayConvert( eContour );
			tmpInfoForRebar.LeftExtension = eHookStartLength;
			tmpInfoForRebar.RightExtension = eHookEndLength;
			tmpInfoForRebar.BendRadius = eSlopeValue;
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.HookStyles = tmpHooksOrientationList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			tmpInfoForRebar.EndPoint = REXGeomUtility.XYZArrayConvert( eFreeLocation )[ 0 ];

			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			tmpInfoForRebar.Points = ConvertAISettingsType( tmpInfoForRebar.Points );
			mRebarInfoList.Add( tmpInfoForRebar );

			return mRebarInfoList.Count - 1;
		} // AddArcArrayPathsWithTail

		/// <summary>
		/// Curved record whose contour is the single point eContourLocation, which the builders use
		/// as the arc centre.
		/// </summary>
		public virtual int AddArcXyzPaths ( XYZ eContourLocation,
										double eHookStartLength,
										double eHookEndLength,
										double eSlopeValue,
										XYZ eBarDirection,
										RebarBarType eBarType,
										RebarHookType eHook1Type,
										RebarHookType eHook2Type,
										ItemKind eHook1Orientation,
										ItemKind eHook2Orientation )
		{
			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 1 ] { eBarType };
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			ItemKind[] tmpHooksOrientationList = new ItemKind[ 2 ] { eHook1Orientation, eHook2Orientation };

			// The one-point array satisfies the builders' Points[0] read for the centre.
			XYZArray tmpContourXYZArray = new XYZArray();
			tmpContourXYZArray.Append( eContourLocation );

			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Curved;

			tmpInfoForRebar.StartPoint = eBarDirection;
			tmpInfoForRebar.Points = tmpContourXYZArray;
			tmpInfoForRebar.LeftExtension = eHookStartLength;
			tmpInfoForRebar.RightExtension = eHookEndLength;
			tmpInfoForRebar.BendRadius = eSlopeValue;
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.HookStyles = tmpHooksOrientationList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			tmpInfoForRebar.EndPoint = XyzExtensions.Copy( tmpInfoForRebar.StartPoint );

			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			tmpInfoForRebar.Points = ConvertAISettingsType( tmpInfoForRebar.Points );
			mRebarInfoList.Add( tmpInfoForRebar );

			return mRebarInfoList.Count - 1;

		} // AddArcXyzPaths

		/// <summary>
		/// Tail form of AddArcXyzPaths; eFreeLocation becomes EndPoint directly.
		/// </summary>
		public virtual int AddArcXyzPathsWithTail ( XYZ eContourLocation,
										double eHookStartLength,
										double eHookEndLength,
										double eSlopeValue,
										XYZ eBarDirection,
										RebarBarType eBarType,
										RebarHookType eHook1Type,
										RebarHookType eHook2Type,
										ItemKind eHook1Orientation,
										ItemKind eHook2Orientation,
										XYZ eFreeLocation )
		{
			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 1 ] { eBarType };
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			ItemKind[] tmpHooksOrientationList = new ItemKind[ 2 ] { eHook1Orientation, eHook2Orientation };

			XYZArray tmpContourXYZArray = new XYZArray();
			tmpContourXYZArray.Append( eContourLocation );

			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Curved;

			tmpInfoForRebar.StartPoint = eBarDirection;
			tmpInfoForRebar.Points = tmpContourXYZArray;
			tmpInfoForRebar.LeftExtension = eHookStartLength;
			tmpInfoForRebar.RightExtension = eHookEndLength;
			tmpInfoForRebar.BendRadius = eSlopeValue;
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.HookStyles = tmpHooksOrientationList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			tmpInfoForRebar.EndPoint = eFreeLocation;

			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			tmpInfoForRebar.Points = ConvertAISettingsType( tmpInfoForRebar.Points );
			mRebarInfoList.Add( tmpInfoForRebar );

			return mRebarInfoList.Count - 1;

		} // AddArcXyzPathsWithTail

		/// <summary>
		/// Same record as AddArrayPaths, but stored in mRebarMeshInfoList. The returned index is
		/// valid only for AddSimpleBarSeries and AddSimpleBarSeriesAt.
		/// </summary>
		public virtual int AddSimpleArrayPaths ( double[] eBarDirection,
										double[] eLocation,
										RebarBarType eBarType,
										RebarHookType eHook1Type,
										RebarHookType eHook2Type,
										ItemKind eHook1Orientation,
										ItemKind eHook2Orientation )
		{

			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 1 ] { eBarType };
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			ItemKind[] tmpHooksOrientationList = new ItemKind[ 2 ] { eHook1Orientation, eHook2Orientation };

			XYZArray tmpSampleBarXYZ = REXGeomUtility.XYZArrayConvert( eLocation );

			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Linear;

			tmpInfoForRebar.StartPoint = tmpSampleBarXYZ[ 0 ];
			tmpInfoForRebar.Points = REXGeomUtility.XYZArrayConvert( eBarDirection );
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.HookStyles = tmpHooksOrientationList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			tmpInfoForRebar.EndPoint = XyzExtensions.Copy( tmpInfoForRebar.StartPoint );

			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			tmpInfoForRebar.Points = ConvertAISettingsType( tmpInfoForRebar.Points );
			// The index returned below is the count minus one, taken right after the append, so it
			// addresses this new record.
			mRebarMeshInfoList.Add( tmpInfoForRebar );

			return mRebarMeshInfoList.Count - 1;

		} // AddSimpleArrayPaths

		/// <summary>
		/// Simple-list form of AddArrayPathsWithTail; the tail point is the first point of
		/// eFreeLocation.
		/// </summary>
		public virtual int AddSimpleArrayPathsWithTail ( double[] eBarDirection,
										double[] eLocation,
										RebarBarType eBarType,
										RebarHookType eHook1Type,
										RebarHookType eHook2Type,
										ItemKind eHook1Orientation,
										ItemKind eHook2Orientation,
										double[] eFreeLocation )
		{

			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 1 ] { eBarType };
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			ItemKind[] tmpHooksOrientationList = new ItemKind[ 2 ] { eHook1Orientation, eHook2Orientation };

			XYZArray tmpSampleBarXYZ = REXGeomUtility.XYZArrayConvert( eLocation );

			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Linear;

			tmpInfoForRebar.StartPoint = tmpSampleBarXYZ[ 0 ];
			tmpInfoForRebar.Points = REXGeomUtility.XYZArrayConvert( eBarDirection );
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.HookStyles = tmpHooksOrientationList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			tmpInfoForRebar.EndPoint = REXGeomUtility.XYZArrayConvert( eFreeLocation )[ 0 ];

			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			tmpInfoForRebar.Points = ConvertAISettingsType( tmpInfoForRebar.Points );
			mRebarMeshInfoList.Add( tmpInfoForRebar );

			return mRebarMeshInfoList.Count - 1;

		} // AddSimpleArrayPathsWithTail

		/// <summary>
		/// Simple-list form of AddXyzPaths, storing eContour and eBarDirection directly before
		/// converting Points.
		/// </summary>
		public virtual int AddSimpleXyzPaths ( XYZArray eContour,
										XYZ eBarDirection,
										RebarBarType eBarType,
										RebarHookType eHook1Type,
										RebarHookType eHook2Type,
										ItemKind eHook1Orientation,
										ItemKind eHook2Orientation )
		{

			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 1 ] { eBarType };
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			ItemKind[] tmpHooksOrientationList = new ItemKind[ 2 ] { eHook1Orientation, eHook2Orientation };

			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Linear;

			tmpInfoForRebar.StartPoint = eBarDirection;
			tmpInfoForRebar.Points = eContour;
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.HookStyles = tmpHooksOrientationList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			tmpInfoForRebar.EndPoint = XyzExtensions.Copy( tmpInfoForRebar.StartPoint );

			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			tmpInfoForRebar.Points = ConvertAISettingsType( tmpInfoForRebar.Points );
			mRebarMeshInfoList.Add( tmpInfoForRebar );

			return mRebarMeshInfoList.Count - 1;

		} // AddSimpleXyzPaths

		/// <summary>
		/// Simple-list form of AddXyzPathsWithTail.
		/// </summary>
		public virtual int AddSimpleXyzPathsWithTail ( XYZArray eContour,
										XYZ eBarDirection,
										RebarBarType eBarType,
										RebarHookType eHook1Type,
										RebarHookType eHook2Type,
										ItemKind eHook1Orientation,
										ItemKind eHook2Orientation,
										XYZ eFreeLocation )
		{

			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 1 ] { eBarType };
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			ItemKind[] tmpHooksOrientationList = new ItemKind[ 2 ] { eHook1Orientation, eHook2Orientation };

			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Linear;

			tmpInfoForRebar.StartPoint = eBarDirection;
			tmpInfoForRebar.Points = eContour;
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.HookStyles = tmpHooksOrientationList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			tmpInfoForRebar.EndPoint = eFreeLocation;

			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			tmpInfoForRebar.Points = ConvertAISettingsType( tmpInfoForRebar.Points );
			mRebarMeshInfoList.Add( tmpInfoForRebar );

			return mRebarMeshInfoList.Count - 1;

		} // AddSimpleXyzPathsWithTail

		/// <summary>
		/// Builds one Rebar from the stored record, laid out as a number of bars at a fixed
		/// spacing. eMeshRebarsCount is the bar count, eOverhangFromEndPoint the spacing, and
		/// eOverhangFromBeginPoint the distance the whole contour moves along the record's EndPoint
		/// vector. A count of zero or less, or an index past the list end, returns false without
		/// building.
		/// </summary>
		public virtual bool AddBarSeries ( int MainId,
												Element eRevitHost,
												double eOverhangFromBeginPoint,
												double eOverhangFromEndPoint,
												int eMeshRebarsCount )
		{
			if ( ( eMeshRebarsCount > 0 ) && ( MainId < mRebarInfoList.Count ) )
			{
				BarSegmentData tmpInfoForRebar = new BarSegmentData();
				tmpInfoForRebar.StartOffset = eOverhangFromBeginPoint;
				tmpInfoForRebar.EndOffset = eOverhangFromEndPoint;
				tmpInfoForRebar.Index = eMeshRebarsCount;
				// The host is written into the stored record, so a later series on the same index
				// replaces it.
				mRebarInfoList[ MainId ].HostElement = eRevitHost;

				// Width, Rotation, Depth and Origin keep the BarSegmentData defaults here. Only
				// the two offsets carry caller values into the conversions.
				tmpInfoForRebar.Width = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.Width );
				tmpInfoForRebar.EndOffset = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.EndOffset );
				tmpInfoForRebar.StartOffset = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.StartOffset );
				tmpInfoForRebar.Rotation = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.Rotation );
				tmpInfoForRebar.Depth = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.Depth );
				tmpInfoForRebar.Origin = ConvertAISettingsType( tmpInfoForRebar.Origin );
				return BuiltRebarMeshBarSet( tmpInfoForRebar, mRebarInfoList[ MainId ] );
			}
			return false;
		} // AddBarSeries

		/// <summary>
		/// Builds eBarCount separate Rebars, each a copy of the stored contour turned about a
		/// centre point. The first point of eLocation is that centre, and eMeshBarForkangRotAngle
		/// is stored as Width and read as the turning radius. The begin and end overhangs are chord
		/// lengths on that radius, which BuildBarSeriesAt turns into the first angle and the step
		/// angle.
		/// </summary>
		public virtual bool AddBarSeriesAt ( int MainId,
										Element eRevitHost,
										double[] eLocation,
										double eMeshBarForkangRotAngle,
										double eOverhangFromBeginPoint,
										double eOverhangFromEndPoint,
										int eBarCount,
										ToggleState eSpacingType )
		{
			if ( ( eBarCount > 0 ) && ( MainId < mRebarInfoList.Count ) )
			{
				XYZArray tmpSampleBarXYZ = REXGeomUtility.XYZArrayConvert( eLocation );

				BarSegmentData tmpInfoForRebar = new BarSegmentData();
				tmpInfoForRebar.StartOffset = eOverhangFromBeginPoint;
				tmpInfoForRebar.EndOffset = eOverhangFromEndPoint;
				tmpInfoForRebar.Index = eBarCount;
				tmpInfoForRebar.Origin = tmpSampleBarXYZ[ 0 ];
				tmpInfoForRebar.Width = eMeshBarForkangRotAngle;
				// Shape carries the spacing toggle. BuildBarSeriesAt turns the default ToggleState
				// value into a negative turning direction and any other value into a positive one.
				tmpInfoForRebar.Shape = eSpacingType;
				mRebarInfoList[ MainId ].HostElement = eRevitHost;

				tmpInfoForRebar.Width = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.Width );
				tmpInfoForRebar.EndOffset = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.EndOffset );
				tmpInfoForRebar.StartOffset = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.StartOffset );
				tmpInfoForRebar.Rotation = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.Rotation );
				tmpInfoForRebar.Depth = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.Depth );
				tmpInfoForRebar.Origin = ConvertAISettingsType( tmpInfoForRebar.Origin );
				return BuildBarSeriesAt( tmpInfoForRebar, mRebarInfoList[ MainId ] );
			}
			return false;
		} // AddBarSeriesAt

		/// <summary>
		/// XYZ form of the method above, with eLocation used directly as the turning centre.
		/// </summary>
		public virtual bool AddBarSeriesAt ( int MainId,
										Element eRevitHost,
										XYZ eLocation,
										double eMeshBarForkangRotAngle,
										double eOverhangFromBeginPoint,
										double eOverhangFromEndPoint,
										int eBarCount,
										ToggleState eSpacingType )
		{
			if ( ( eBarCount > 0 ) && ( MainId < mRebarInfoList.Count ) )
			{
				BarSegmentData tmpInfoForRebar = new BarSegmentData();
				tmpInfoForRebar.StartOffset = eOverhangFromBeginPoint;
				tmpInfoForRebar.EndOffset = eOverhangFromEndPoint;
				tmpInfoForRebar.Index = eBarCount;
				tmpInfoForRebar.Origin = eLocation;
				tmpInfoForRebar.Width = eMeshBarForkangRotAngle;
				tmpInfoForRebar.Shape = eSpacingType;
				mRebarInfoList[ MainId ].HostElement = eRevitHost;

				tmpInfoForRebar.Width = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.Width );
				tmpInfoForRebar.EndOffset = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.EndOffset );
				tmpInfoForRebar.StartOffset = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.StartOffset );
				tmpInfoForRebar.Rotation = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.Rotation );
				tmpInfoForRebar.Depth = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.Depth );
				tmpInfoForRebar.Origin = ConvertAISettingsType( tmpInfoForRebar.Origin );
				return BuildBarSeriesAt( tmpInfoForRebar, mRebarInfoList[ MainId ] );
			}
			return false;
		} // AddBarSeriesAt

		/// <summary>
		/// Simple-list form of AddBarSeries: the same single laid-out Rebar, built from a record in
		/// mRebarMeshInfoList.
		/// </summary>
		public virtual bool AddSimpleBarSeries ( int MainId,
												Element eRevitHost,
												double eOverhangFromBeginPoint,
												double eOverhangFromEndPoint,
												int eMeshRebarsCount )
		{
			if ( ( eMeshRebarsCount > 0 ) && ( MainId < mRebarMeshInfoList.Count ) )
			{
				BarSegmentData tmpInfoForRebar = new BarSegmentData();
				tmpInfoForRebar.StartOffset = eOverhangFromBeginPoint;
				tmpInfoForRebar.EndOffset = eOverhangFromEndPoint;
				tmpInfoForRebar.Index = eMeshRebarsCount;
				mRebarMeshInfoList[ MainId ].HostElement = eRevitHost;

				tmpInfoForRebar.Width = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.Width );
				tmpInfoForRebar.EndOffset = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.EndOffset );
				tmpInfoForRebar.StartOffset = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.StartOffset );
				tmpInfoForRebar.Rotation = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.Rotation );
				tmpInfoForRebar.Depth = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.Depth );
				tmpInfoForRebar.Origin = ConvertAISettingsType( tmpInfoForRebar.Origin );
				return BuiltRebarMeshBarSet( tmpInfoForRebar, mRebarMeshInfoList[ MainId ] );
			}
			return false;
		} // AddSimpleBarSeries

		/// <summary>
		/// Simple-list form of AddBarSeriesAt, reading the record from mRebarMeshInfoList.
		/// </summary>
		public virtual bool AddSimpleBarSeriesAt ( int MainId,
										Element eRevitHost,
										double[] eLocation,
										double eMeshBarForkangRotAngle,
										double eOverhangFromBeginPoint,
										double eOverhangFromEndPoint,
										int eBarCount,
										ToggleState eSpacingType )
		{
			if ( ( eBarCount > 0 ) && ( MainId < mRebarMeshInfoList.Count ) )
			{
				XYZArray tmpSampleBarXYZ = REXGeomUtility.XYZArrayConvert( eLocation );

				BarSegmentData tmpInfoForRebar = new BarSegmentData();
				tmpInfoForRebar.StartOffset = eOverhangFromBeginPoint;
				tmpInfoForRebar.EndOffset = eOverhangFromEndPoint;
				tmpInfoForRebar.Index = eBarCount;
				tmpInfoForRebar.Origin = tmpSampleBarXYZ[ 0 ];
				tmpInfoForRebar.Width = eMeshBarForkangRotAngle;
				tmpInfoForRebar.Shape = eSpacingType;
				mRebarMeshInfoList[ MainId ].HostElement = eRevitHost;

				tmpInfoForRebar.Width = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.Width );
				tmpInfoForRebar.EndOffset = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.EndOffset );
				tmpInfoForRebar.StartOffset = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.StartOffset );
				tmpInfoForRebar.Rotation = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.Rotation );
				tmpInfoForRebar.Depth = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.Depth );
				tmpInfoForRebar.Origin = ConvertAISettingsType( tmpInfoForRebar.Origin );
				return BuildBarSeriesAt( tmpInfoForRebar, mRebarMeshInfoList[ MainId ] );
			}
			return false;
		} // AddSimpleBarSeriesAt

		/// <summary>
		/// XYZ form of AddSimpleBarSeriesAt.
		/// </summary>
		public virtual bool AddSimpleBarSeriesAt ( int MainId,
										Element eRevitHost,
										XYZ eLocation,
										double eMeshBarForkangRotAngle,
										double eOverhangFromBeginPoint,
										double eOverhangFromEndPoint,
										int eBarCount,
										ToggleState eSpacingType )
		{
			if ( ( eBarCount > 0 ) && ( MainId < mRebarMeshInfoList.Count ) )
			{
				BarSegmentData tmpInfoForRebar = new BarSegmentData();
				tmpInfoForRebar.StartOffset = eOverhangFromBeginPoint;
				tmpInfoForRebar.EndOffset = eOverhangFromEndPoint;
				tmpInfoForRebar.Index = eBarCount;
				tmpInfoForRebar.Origin = eLocation;
				tmpInfoForRebar.Width = eMeshBarForkangRotAngle;
				tmpInfoForRebar.Shape = eSpacingType;
				mRebarMeshInfoList[ MainId ].HostElement = eRevitHost;

				tmpInfoForRebar.Width = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.Width );
				tmpInfoForRebar.EndOffset = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.EndOffset );
				tmpInfoForRebar.StartOffset = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.StartOffset );
				tmpInfoForRebar.Rotation = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.Rotation );
				tmpInfoForRebar.Depth = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.Depth );
				tmpInfoForRebar.Origin = ConvertAISettingsType( tmpInfoForRebar.Origin );
				return BuildBarSeriesAt( tmpInfoForRebar, mRebarMeshInfoList[ MainId ] );
			}
			return false;
		} // AddSimpleBarSeriesAt

		/// <summary>
		/// Builds one Rebar at once without storing a record. The host is set on the temporary
		/// record, and BuildRebar adds the result to mRebarList.
		/// </summary>
		public virtual bool CreateRebar	(	Element eRevitHost,
											double[] eBarDirection,
											double[] eLocation,
											RebarBarType eBarType,
											RebarHookType eHook1Type,
											RebarHookType eHook2Type,
											ItemKind eHook1Orientation,
											ItemKind eHook2Orientation )
		{
			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 1 ] { eBarType };
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			ItemKind[] tmpHooksOrientationList = new ItemKind[ 2 ] { eHook1Orientation, eHook2Orientation };

			XYZArray tmpSampleBarXYZ = REXGeomUtility.XYZArrayConvert( eLocation );

			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Linear;

			tmpInfoForRebar.Points = REXGeomUtility.XYZArrayConvert( eBarDirection );
			tmpInfoForRebar.StartPoint = tmpSampleBarXYZ[ 0 ];
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.HookStyles = tmpHooksOrientationList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			tmpInfoForRebar.HostElement = eRevitHost;
			tmpInfoForRebar.EndPoint = XyzExtensions.Copy( tmpInfoForRebar.StartPoint );

			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			tmpInfoForRebar.Points = ConvertAISettingsType( tmpInfoForRebar.Points );
			return BuildRebar( tmpInfoForRebar );

		} // CreateRebar

		/// <summary>
		/// XYZ form of the straight CreateRebar, with the contour and StartPoint used directly.
		/// </summary>
		public virtual bool CreateRebar	(	Element eRevitHost,
											XYZArray eBarDirection,
											XYZ eLocation,
											RebarBarType eBarType,
											RebarHookType eHook1Type,
											RebarHookType eHook2Type,
											ItemKind eHook1Orientation,
											ItemKind eHook2Orientation )
		{

			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 1 ] { eBarType };
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			ItemKind[] tmpHooksOrientationList = new ItemKind[ 2 ] { eHook1Orientation, eHook2Orientation };

			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Linear;

			tmpInfoForRebar.Points = eBarDirection;
			tmpInfoForRebar.StartPoint = eLocation;
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.HookStyles = tmpHooksOrientationList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			tmpInfoForRebar.HostElement = eRevitHost;
			tmpInfoForRebar.EndPoint = XyzExtensions.Copy( tmpInfoForRebar.StartPoint );

			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			tmpInfoForRebar.Points = ConvertAISettingsType( tmpInfoForRebar.Points );
			return BuildRebar( tmpInfoForRebar );
		} // CreateRebar

		/// <summary>
		/// Curved single bar. BuildRebar reads Points[0] as the arc centre and eRadius as the
		/// radius, while the arc angles keep the RebarBase defaults after conversion.
		/// </summary>
		public virtual bool CreateRebar	(	Element eRevitHost,
											double[] eBarDirection,
											double eRadius,
											double[] eLocation,
											RebarBarType eBarType,
											RebarHookType eHook1Type,
											RebarHookType eHook2Type,
											ItemKind eHook1Orientation,
											ItemKind eHook2Orientation )
		{

			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 1 ] { eBarType };
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			ItemKind[] tmpHooksOrientationList = new ItemKind[ 2 ] { eHook1Orientation, eHook2Orientation };

			XYZArray tmpSampleBarXYZ = REXGeomUtility.XYZArrayConvert( eLocation );

			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Curved;

			tmpInfoForRebar.Points = REXGeomUtility.XYZArrayConvert( eBarDirection );
			tmpInfoForRebar.StartPoint = tmpSampleBarXYZ[ 0 ];
			tmpInfoForRebar.BendRadius = eRadius;
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.HookStyles = tmpHooksOrientationList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			tmpInfoForRebar.HostElement = eRevitHost;
			tmpInfoForRebar.EndPoint = XyzExtensions.Copy( tmpInfoForRebar.StartPoint );

			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			tmpInfoForRebar.Points = ConvertAISettingsType( tmpInfoForRebar.Points );
			return BuildRebar( tmpInfoForRebar );

		} // CreateRebar

		/// <summary>
		/// XYZ form of the curved CreateRebar; the single point eBarDirection becomes the centre
		/// array.
		/// </summary>
		public virtual bool CreateRebar ( Element eRevitHost,
											XYZ eBarDirection,
											double eRadius,
											XYZ eLocation,
											RebarBarType eBarType,
											RebarHookType eHook1Type,
											RebarHookType eHook2Type,
											ItemKind eHook1Orientation,
											ItemKind eHook2Orientation )
		{

			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 1 ] { eBarType };
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			ItemKind[] tmpHooksOrientationList = new ItemKind[ 2 ] { eHook1Orientation, eHook2Orientation };

			XYZArray tmpContourXYZArray = new XYZArray();
			tmpContourXYZArray.Append( eBarDirection );

			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Curved;

			tmpInfoForRebar.Points = tmpContourXYZArray;
			tmpInfoForRebar.StartPoint = eLocation;
			tmpInfoForRebar.BendRadius = eRadius;
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.HookStyles = tmpHooksOrientationList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			tmpInfoForRebar.HostElement = eRevitHost;
			tmpInfoForRebar.EndPoint = XyzExtensions.Copy( tmpInfoForRebar.StartPoint );

			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			tmpInfoForRebar.Points = ConvertAISettingsType( tmpInfoForRebar.Points );
			return BuildRebar( tmpInfoForRebar );

		} // CreateRebar

		/// <summary>
		/// Builds one circular-arc Rebar. The first point of eBarDirection is the arc centre and
		/// eDiam the radius handed to NewArc. eLength and eSpirStep are the start and end angles
		/// after InterfaceAngle conversion. The first point of eLocation becomes the StartPoint
		/// passed to NewRebar.
		/// </summary>
		public virtual bool CreateCircularRebar	(	Element eRevitHost,
															double[] eBarDirection,
															double[] eLocation,
															double eDiam,
															double eLength,
															double eSpirStep,
															ToggleState eShowSpiralDir,
															RebarBarType eBarType,
															RebarHookType eHook1Type,
															RebarHookType eHook2Type,
															ItemKind eHook1Orientation,
															ItemKind eHook2Orientation )
		{
			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 1 ] { eBarType };
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			ItemKind[] tmpHooksOrientationList = new ItemKind[ 2 ] { eHook1Orientation, eHook2Orientation };

			XYZArray tmpSampleBarXYZ = REXGeomUtility.XYZArrayConvert( eLocation );
			XYZArray tmpSampleBarXYZDir = REXGeomUtility.XYZArrayConvert( eBarDirection );

			BarSegmentData tmpInfoForSpirRebar = new BarSegmentData();
			tmpInfoForSpirRebar.Width = eDiam;
			tmpInfoForSpirRebar.Shape = eShowSpiralDir;
			tmpInfoForSpirRebar.Origin = tmpSampleBarXYZDir[ 0 ];
			// The start angle goes into Depth and the end angle into Rotation; BuildCircularRebar
			// reads them in that order.
			tmpInfoForSpirRebar.Depth = eLength;
			tmpInfoForSpirRebar.Rotation = eSpirStep;

			tmpInfoForSpirRebar.Width = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForSpirRebar.Width );
			tmpInfoForSpirRebar.EndOffset = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForSpirRebar.EndOffset );
			tmpInfoForSpirRebar.StartOffset = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForSpirRebar.StartOffset );
			tmpInfoForSpirRebar.Rotation = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForSpirRebar.Rotation );
			tmpInfoForSpirRebar.Depth = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForSpirRebar.Depth );
			tmpInfoForSpirRebar.Origin = ConvertAISettingsType( tmpInfoForSpirRebar.Origin );

			// The record supplies host, bar and hook types and StartPoint. BuildCircularRebar does
			// not read its Points.
			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Linear;

			tmpInfoForRebar.StartPoint = tmpSampleBarXYZ[ 0 ];
			tmpInfoForRebar.Points = REXGeomUtility.XYZArrayConvert( eBarDirection );
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.HookStyles = tmpHooksOrientationList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			tmpInfoForRebar.HostElement = eRevitHost;
			tmpInfoForRebar.EndPoint = XyzExtensions.Copy( tmpInfoForRebar.StartPoint );

			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			tmpInfoForRebar.Points = ConvertAISettingsType( tmpInfoForRebar.Points );
			return BuildCircularRebar( tmpInfoForSpirRebar, tmpInfoForRebar );

		} // CreateCircularRebar

		/// <summary>
		/// XYZ form of CreateCircularRebar; eBarDirection is the arc centre before conversion with
		/// ConvertAISettingsType.
		/// </summary>
		public virtual bool CreateCircularRebar	(	Element eRevitHost,
															XYZ eBarDirection,
															XYZ eLocation,
															double eDiam,
															double eLength,
															double eSpirStep,
															ToggleState eShowSpiralDir,
															RebarBarType eBarType,
															RebarHookType eHook1Type,
															RebarHookType eHook2Type,
															ItemKind eHook1Orientation,
															ItemKind eHook2Orientation )
		{

			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 1 ] { eBarType };
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			ItemKind[] tmpHooksOrientationList = new ItemKind[ 2 ] { eHook1Orientation, eHook2Orientation };

			XYZArray tmpSampleBarXYZDir = new XYZArray();
			tmpSampleBarXYZDir.Append( eBarDirection );

			BarSegmentData tmpInfoForSpirRebar = new BarSegmentData();
			tmpInfoForSpirRebar.Width = eDiam;
			tmpInfoForSpirRebar.Shape = eShowSpiralDir;
			tmpInfoForSpirRebar.Origin = tmpSampleBarXYZDir[ 0 ];
			tmpInfoForSpirRebar.Depth = eLength;
			tmpInfoForSpirRebar.Rotation = eSpirStep;

			tmpInfoForSpirRebar.Width = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForSpirRebar.Width );
			tmpInfoForSpirRebar.EndOffset = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForSpirRebar.EndOffset );
			tmpInfoForSpirRebar.StartOffset = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForSpirRebar.StartOffset );
			tmpInfoForSpirRebar.Rotation = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForSpirRebar.Rotation );
			tmpInfoForSpirRebar.Depth = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForSpirRebar.Depth );
			tmpInfoForSpirRebar.Origin = ConvertAISettingsType( tmpInfoForSpirRebar.Origin );

			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Linear;

			tmpInfoForRebar.StartPoint = eLocation;
			tmpInfoForRebar.Points = tmpSampleBarXYZDir;
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.HookStyles = tmpHooksOrientationList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			tmpInfoForRebar.HostElement = eRevitHost;
			tmpInfoForRebar.EndPoint = XyzExtensions.Copy( tmpInfoForRebar.StartPoint );

			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			return BuildCircularRebar( tmpInfoForSpirRebar, tmpInfoForRebar );
		} // CreateCircularRebar

		/// <summary>
		/// Builds a spiral Rebar through the REX converter. eCenter is the spiral centre, eRadius
		/// the radius doubled into a diameter later, eLength the bar length and eSpirStep the value
		/// stored in Angle. Side Done keeps this record apart from the Linear and Curved records.
		/// </summary>
		public virtual bool CreateSpiralRebar	(	Element eRevitHost,
											XYZ eCenter,
											double eRadius,
											double eLength,
											double eSpirStep,
											XYZ eBarDirection,
											RebarBarType eBarType,
											RebarHookType eHook1Type,
											RebarHookType eHook2Type,
											ItemKind eHook1Orientation,
											ItemKind eHook2Orientation )
		{
			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 1 ] { eBarType };
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			ItemKind[] tmpHooksOrientationList = new ItemKind[ 2 ] { eHook1Orientation, eHook2Orientation };

			XYZArray tmpCenterXYZArray = new XYZArray();
			tmpCenterXYZArray.Append( eCenter );

			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Done;

			tmpInfoForRebar.Points = tmpCenterXYZArray;
			tmpInfoForRebar.StartPoint = eBarDirection;
			tmpInfoForRebar.BendRadius = eRadius;
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.HookStyles = tmpHooksOrientationList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			tmpInfoForRebar.HostElement = eRevitHost;
			tmpInfoForRebar.EndPoint = XyzExtensions.Copy( tmpInfoForRebar.StartPoint );
			tmpInfoForRebar.BarLength = eLength;
			// BarLength and Angle are filled only here; BuildSpiralRebar hands both to
			// GetSpiralRebar.
			tmpInfoForRebar.Angle = eSpirStep;

			return BuildSpiralRebar( tmpInfoForRebar );
		} // CreateSpiralRebar

		/// <summary>
		/// Creates one AreaReinforcement from a closed boundary. eBarType with eHook1Type forms the
		/// top layers and eBarTypeInside with eHook2Type the bottom layers. eBarOffset and
		/// eBarOffset1 are their spacings, and eDistType 2 also fills the second direction. A null
		/// bar type switches its layers off.
		/// </summary>
		public virtual bool CreateAreaReinforcement	(	Element eRevitHost,
											double[] eBarDirection,
											double[] eLocation,
											double eBarOffset,
											double eBarOffset1,
											RebarBarType eBarType,
											RebarBarType eBarTypeInside,
											RebarHookType eHook1Type,
											RebarHookType eHook2Type,
											int eDistType )
		{
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 2 ] { eBarType, eBarTypeInside };

			XYZArray tmpSampleBarXYZ = REXGeomUtility.XYZArrayConvert( eLocation );

			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Linear;

			tmpInfoForRebar.StartPoint = tmpSampleBarXYZ[ 0 ];
			tmpInfoForRebar.Points = REXGeomUtility.XYZArrayConvert( eBarDirection );
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			tmpInfoForRebar.HostElement = eRevitHost;

			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			tmpInfoForRebar.Points = ConvertAISettingsType( tmpInfoForRebar.Points );
			// The spacing arguments are converted here because BuildAreaReinforcement writes them
			// into parameters unchanged.
			eBarOffset = RebarMaterialHelper.InterfaceSectionChar( ThisContext, eBarOffset );
			eBarOffset1 = RebarMaterialHelper.InterfaceSectionChar( ThisContext, eBarOffset1 );
			return BuildAreaReinforcement( tmpInfoForRebar, eBarOffset, eBarOffset1, eDistType );
		} // CreateAreaReinforcement

		/// <summary>
		/// XYZ form of CreateAreaReinforcement, using eBarDirection as the boundary points and
		/// eLocation as StartPoint.
		/// </summary>
		public virtual bool CreateAreaReinforcement	(	Element eRevitHost,
											XYZArray eBarDirection,
											XYZ eLocation,
											double eBarOffset,
											double eBarOffset1,
											RebarBarType eBarType,
											RebarBarType eBarTypeInside,
											RebarHookType eHook1Type,
											RebarHookType eHook2Type,
											int eDistType )
		{
			RebarHookType[] tmpHooksTypeList = new RebarHookType[ 2 ] { eHook1Type, eHook2Type };
			RebarBarType[] tmpBarsTypeList = new RebarBarType[ 2 ] { eBarType, eBarTypeInside };

			RebarBase tmpInfoForRebar = new RebarBase();
			tmpInfoForRebar.Side = StateKind.Linear;

			tmpInfoForRebar.StartPoint = eLocation;
			tmpInfoForRebar.Points = eBarDirection;
			tmpInfoForRebar.HookTypes = tmpHooksTypeList;
			tmpInfoForRebar.BarTypes = tmpBarsTypeList;
			tmpInfoForRebar.HostElement = eRevitHost;

			tmpInfoForRebar.RightExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.RightExtension );
			tmpInfoForRebar.LeftExtension = RebarMaterialHelper.InterfaceAngle( ThisContext, tmpInfoForRebar.LeftExtension );
			tmpInfoForRebar.BendRadius = RebarMaterialHelper.InterfaceSectionChar( ThisContext, tmpInfoForRebar.BendRadius );

			tmpInfoForRebar.Points = ConvertAISettingsType( tmpInfoForRebar.Points );
			eBarOffset = RebarMaterialHelper.InterfaceSectionChar( ThisContext, eBarOffset );
			eBarOffset1 = RebarMaterialHelper.InterfaceSectionChar( ThisContext, eBarOffset1 );
			return BuildAreaReinforcement( tmpInfoForRebar, eBarOffset, eBarOffset1, eDistType );
		} // CreateAreaReinforcement

		/// <summary>
		/// Returns false only when the Revit converter is missing, with all three outputs set to
		/// null. Otherwise the bar family may still be null, but each hook output is non-null. A
		/// missing hook gets a fresh REXFamilyType_RebarHook without the 90-degree angle that the
		/// builders set.
		/// </summary>
		public bool GetREXFamilyTypes	( RebarBarType eBarType,
								  RebarHookType eHook1Type,
								  RebarHookType eHook2Type,
								  out REXFamilyType_RebarBarType oFT_Bar,
								  out REXFamilyType_RebarHook oFT_H1,
								  out REXFamilyType_RebarHook oFT_H2 )
		{
			oFT_Bar = null;
			oFT_H1 = null;
			oFT_H2 = null;

			if ( mRVTFamilyConverter == null )
				return false;

			oFT_Bar = (REXFamilyType_RebarBarType)mRVTFamilyConverter.GetFamily( eBarType, ECategoryType.CT_REBAR );
			if ( oFT_Bar != null )
				oFT_Bar.Element = eBarType;

			oFT_H1 = (REXFamilyType_RebarHook)mRVTFamilyConverter.GetFamily( eHook1Type, ECategoryType.CT_REBARHOOK );
			if ( oFT_H1 != null )
			{
				// A new REXFamilyType_RebarHook is built from the converter's result before
				// Element is assigned. The builders do the same.
				oFT_H1 = new REXFamilyType_RebarHook( oFT_H1 );
				oFT_H1.Element = eHook1Type;
			}
			else
				oFT_H1 = new REXFamilyType_RebarHook();

			oFT_H2 = (REXFamilyType_RebarHook)mRVTFamilyConverter.GetFamily( eHook2Type, ECategoryType.CT_REBARHOOK );
			if ( oFT_H2 != null )
			{
				oFT_H2 = new REXFamilyType_RebarHook( oFT_H2 );
				oFT_H2.Element = eHook2Type;
			}
			else
				oFT_H2 = new REXFamilyType_RebarHook();

			return true;

		} // GetREXFamilyTypes

		#region classesBuilder

		/// <summary>
		/// Builds a single Rebar for a stored record and lays it out as a number of bars with
		/// spacing. Linear records become a point list scaled by 0.3048 and sent to GetRebar.
		/// Curved records become a centre, an arc length and a diameter sent to GetRoundRebar. The
		/// REX description is then created in the host and the bar positions are set. Any failed
		/// step returns false before the bar reaches mRebarList.
		/// </summary>
		private bool BuiltRebarMeshBarSet( BarSegmentData MeshSetInfoData, RebarBase MainBarInfoData )
		{
			XYZ tmpPoint1;
			XYZ tmpPoint2;
			CurveArray tmpBaseSketchContur = new CurveArray();

			Element tmpHost = MainBarInfoData.HostElement;
			RebarStyle tmpStyle = RebarStyle.Standard;

			// The cover distance is the bar diameter converted back to interface units, the same
			// units as the stored points.
			double tmpCoverDistFromEdge = RebarMaterialHelper.InterfaceSectionChar( ThisContext, GetBarDiameter( MainBarInfoData.BarTypes[ 0 ] ) );
			double tmpBarDiameter = RebarMaterialHelper.InterfaceSectionChar( ThisContext, GetBendDiameterByStyle( MainBarInfoData.BarTypes[ 0 ], tmpStyle ) );

			// When both hooks are present and their styles differ, the end hook is replaced by the
			// start hook. This changes the stored record, so later series built from it see the
			// replacement. With one hook, that hook's style wins.
			if ( MainBarInfoData.HookTypes[ 0 ] != null && MainBarInfoData.HookTypes[ 1 ] != null )
			{
				RebarStyle tmpBeginStyle = GetHookStyle( MainBarInfoData.HookTypes[ 0 ] );
				RebarStyle tmpEndStyle = GetHookStyle( MainBarInfoData.HookTypes[ 1 ] );
				tmpStyle = tmpBeginStyle;
				if ( tmpBeginStyle != tmpEndStyle )
				{
					MainBarInfoData.HookTypes[ 1 ] = MainBarInfoData.HookTypes[ 0 ];
				}
			}
			else if ( MainBarInfoData.HookTypes[ 0 ] != null )
				tmpStyle = GetHookStyle( MainBarInfoData.HookTypes[ 0 ] );
			else if ( MainBarInfoData.HookTypes[ 1 ] != null )
				tmpStyle = GetHookStyle( MainBarInfoData.HookTypes[ 1 ] );

			List<REXxyz> tmpBarList = new List<REXxyz>();
			REXxyz tmpCenter = new REXxyz();
			double tmpBarsTotalLength = 0;

			bool tmpIsUps = false;

			if ( MainBarInfoData.Side == StateKind.Linear )
			{
				// A closed contour, whose first and last points lie within Eps of each other,
				// moves its hooked ends outward by half the cover. An open contour passes an
				// offset of 0, so its ends stay where they are.
				bool tmpCheckClosedContour = CheckConturClosure( MainBarInfoData.Points );
				int i;
				for ( i = 0; i < MainBarInfoData.Points.Size - 1; i++ )
				{
					int tmpSecondId = i + 1;
					tmpPoint1 = MainBarInfoData.Points[ i ];
					tmpPoint2 = MainBarInfoData.Points[ tmpSecondId ];

					if ( i == 0 )
					{
						tmpPoint1 = MoveCont( tmpPoint1, tmpPoint2, MainBarInfoData.HookTypes[ 0 ], tmpCheckClosedContour ? -tmpCoverDistFromEdge : 0 );
					}
					if ( i == MainBarInfoData.Points.Size - 2 )
					{
						tmpPoint2 = MoveCont( tmpPoint2, tmpPoint1, MainBarInfoData.HookTypes[ 1 ], tmpCheckClosedContour ? -tmpCoverDistFromEdge : 0 );
					}

					// Segments whose ends fall within Eps of each other add no line to the sketch.
					// An all-degenerate contour leaves the sketch empty and makes the method
					// return false.
					if ( !CheckPtEquality( tmpPoint1, tmpPoint2 ) )
					{
						// Both ends are moved by EndPoint times StartOffset. With EndPoint (0,0,1)
						// and an offset of 0.5, a point (2,0,0) becomes (2,0,0.5).
						tmpPoint1 = OffsetPoint( MainBarInfoData.EndPoint, tmpPoint1, MeshSetInfoData.StartOffset );
						tmpPoint2 = OffsetPoint( MainBarInfoData.EndPoint, tmpPoint2, MeshSetInfoData.StartOffset );
						Line tmpLine = mCreApp.NewLineBound( tmpPoint1, tmpPoint2 );
						tmpBaseSketchContur.Append( tmpLine );
					}

					// The first segment adds both of its points and each later segment adds only
					// its end point, so n contour points give an n-point bar list.
					if ( tmpBarList.Count == 0 )
					{
						tmpBarList.Add( new REXxyz( tmpPoint1.X * 0.3048, tmpPoint1.Y * 0.3048, tmpPoint1.Z * 0.3048 ) );
						tmpBarList.Add( new REXxyz( tmpPoint2.X * 0.3048, tmpPoint2.Y * 0.3048, tmpPoint2.Z * 0.3048 ) );
					}
					else
						tmpBarList.Add( new REXxyz( tmpPoint2.X * 0.3048, tmpPoint2.Y * 0.3048, tmpPoint2.Z * 0.3048 ) );
				}

				if ( tmpBaseSketchContur.Size == 0 )
					return false;
			}
			else
			{
				tmpIsUps = true;

				// The arc centre is Points[0], moved along EndPoint by StartOffset like the linear
				// points.
				XYZ tmpCenterLoc = MainBarInfoData.Points[ 0 ];
				tmpCenterLoc = OffsetPoint( MainBarInfoData.EndPoint, tmpCenterLoc, MeshSetInfoData.StartOffset );
				double tmp_HalfDiamWithCover = tmpBarDiameter / 2 + tmpCoverDistFromEdge;
				// half angle of the arc
				double tmpArcAngle = 0;
				double tmpAngleBeginAng = MainBarInfoData.LeftExtension;
				double tmpAngleEndAng = MainBarInfoData.RightExtension;
				if ( tmpAngleBeginAng > tmpAngleEndAng )
				{
					tmpAngleEndAng = MainBarInfoData.LeftExtension;
					tmpAngleBeginAng = MainBarInfoData.RightExtension;
				}
				// Each hooked end is extended by twice the arcsine of (half bend diameter plus
				// cover) / 2 / radius. A bend diameter of 0.1, a cover of 0.02 and a radius of 1
				// give 2·asin(0.035) ≈ 0.070. The ratio must not exceed 1, or Math.Asin returns
				// NaN.
				if ( MainBarInfoData.BendRadius != 0 )
					tmpArcAngle = Math.Asin( tmp_HalfDiamWithCover / 2 / MainBarInfoData.BendRadius ) * 2;
				if ( MainBarInfoData.HookTypes[ 0 ] != null )
					tmpAngleBeginAng -= tmpArcAngle;
				if ( MainBarInfoData.HookTypes[ 1 ] != null )
					tmpAngleEndAng += tmpArcAngle;

				// Negative angles are lifted by 2π, and the end is lifted again when it still
				// precedes the start. The difference is then the swept angle, so a start of 1.5π
				// and an end of 0.5π give a sweep of π.
				if ( tmpAngleBeginAng < 0 )
					tmpAngleBeginAng = tmpAngleBeginAng + Math.PI * 2;
				if ( tmpAngleEndAng < 0 )
					tmpAngleEndAng = tmpAngleEndAng + Math.PI * 2;
				if ( tmpAngleBeginAng > tmpAngleEndAng )
					tmpAngleEndAng = tmpAngleEndAng + Math.PI * 2;

				double tmpHalfRadAngle = tmpAngleEndAng - tmpAngleBeginAng;
				// Arc length is the sweep times the radius, scaled by 0.3048 like the centre and
				// the diameter passed to GetRoundRebar.
				tmpBarsTotalLength = tmpHalfRadAngle * MainBarInfoData.BendRadius * 0.3048;
				tmpCenter = new REXxyz( tmpCenterLoc.X * 0.3048, tmpCenterLoc.Y * 0.3048, tmpCenterLoc.Z * 0.3048 );
			}

			Rebar tmpBar = null;
			RebarBarType tmpSampleBar = MainBarInfoData.BarTypes[ 0 ];
			// The bar type is mapped to its REX family; a null result ends the method with false
			// once the hooks are prepared.
			REXFamilyType_RebarBarType tmpRSampleBar = (REXFamilyType_RebarBarType)mRVTFamilyConverter.GetFamily( tmpSampleBar, ECategoryType.CT_REBAR );
			if ( tmpRSampleBar != null )
				tmpRSampleBar.Element = tmpSampleBar;

			RebarHookType[] tmpSampleHooksType = new RebarHookType[ 2 ] { MainBarInfoData.HookTypes[ 0 ], MainBarInfoData.HookTypes[ 1 ] };
			REXFamilyType_RebarHook[] tmpHook = new REXFamilyType_RebarHook[ 2 ];
			tmpHook[ 0 ] = (REXFamilyType_RebarHook)mRVTFamilyConverter.GetFamily( tmpSampleHooksType[ 0 ], ECategoryType.CT_REBARHOOK );
			tmpHook[ 1 ] = (REXFamilyType_RebarHook)mRVTFamilyConverter.GetFamily( tmpSampleHooksType[ 1 ], ECategoryType.CT_REBARHOOK );
			if ( tmpHook[ 0 ] != null )
			{
				tmpHook[ 0 ] = new REXFamilyType_RebarHook( tmpHook[ 0 ] );
				tmpHook[ 0 ].Element = tmpSampleHooksType[ 0 ];
			}
			else
			{
				// A missing hook is represented by an empty REX hook with a 90-degree angle, so
				// the converter always receives two hook objects.
				tmpHook[ 0 ] = new REXFamilyType_RebarHook();
				tmpHook[ 0 ].Parameters.Angle = EHookAngles.HA_90;
			}
			// Orientation is mirrored at the start: Left becomes HO_RIGHT and anything else
			// HO_LEFT. The end hook below maps Left to HO_LEFT.
			tmpHook[ 0 ].Parameters.HookOrient = MainBarInfoData.GetHookOrientation( 0 ) == RebarHookOrientation.Left ? EHookOrient.HO_RIGHT : EHookOrient.HO_LEFT;
			if ( tmpHook[ 1 ] != null )
			{
				tmpHook[ 1 ] = new REXFamilyType_RebarHook( tmpHook[ 1 ] );
				tmpHook[ 1 ].Element = tmpSampleHooksType[ 1 ];
			}
			else
			{
				tmpHook[ 1 ] = new REXFamilyType_RebarHook();
				tmpHook[ 1 ].Parameters.Angle = EHookAngles.HA_90;
			}
			tmpHook[ 1 ].Parameters.HookOrient = MainBarInfoData.GetHookOrientation( 1 ) == RebarHookOrientation.Left ? EHookOrient.HO_LEFT : EHookOrient.HO_RIGHT;

			if ( tmpRSampleBar == null )
				return false;

			REXxyz tmpLoc = new REXxyz( MainBarInfoData.StartPoint.X, MainBarInfoData.StartPoint.Y, MainBarInfoData.StartPoint.Z );
			if ( !tmpIsUps )
			{
				// A linear record needs at least two points. Otherwise no bar is created and the
				// method returns false below.
				if ( tmpBarList.Count > 1 )
				{
					REXFamilyType_Rebar tmpRCreatedBar = mREXFamilyConverter.GetRebar( tmpBarList, tmpLoc, tmpRSampleBar, false, tmpHook[ 0 ], tmpHook[ 1 ], mBarDatabaseNameBasic );
					if ( tmpRCreatedBar == null )
						return false;

					// When the converter reports an inverted bar, StartPoint is negated. The
					// inversion check below then sees it differ from EndPoint.
					if ( tmpRCreatedBar.Inversed )
						MainBarInfoData.StartPoint = REXGeomUtility.MultiplyVector( MainBarInfoData.StartPoint, -1 );

					tmpBar = mRVTFamilyConverter.CreateRebar( tmpRCreatedBar, tmpHost );
				}
			}
			else
			{
				REXFamilyType_Rebar tmpRCreatedBar = mREXFamilyConverter.GetRoundRebar( tmpCenter, tmpLoc, 2 * MainBarInfoData.BendRadius * 0.3048, tmpBarsTotalLength, tmpRSampleBar, false, tmpHook[ 0 ], tmpHook[ 1 ] );

				if ( tmpRCreatedBar == null )
					return false;

				if ( tmpRCreatedBar.Inversed )
					MainBarInfoData.StartPoint = REXGeomUtility.MultiplyVector( MainBarInfoData.StartPoint, -1 );

				tmpBar = mRVTFamilyConverter.CreateRebar( tmpRCreatedBar, tmpHost );

			}

			if ( tmpBar == null )
				return false;

			// inversion check
			bool tmpCheckInversed = true;
			// The bars are placed with the inverted flag set only while StartPoint still matches
			// EndPoint. A tail point or an inverted result clears the flag.
			if ( !REXGeomUtility.CheckTheSamePoint( MainBarInfoData.StartPoint, MainBarInfoData.EndPoint ) )
			{
				tmpCheckInversed = false;
			}

			SetAsNumWithSpacing( tmpBar, MeshSetInfoData.Index, MeshSetInfoData.EndOffset, tmpCheckInversed );
			mRebarList.Add( tmpBar );

			return true;

		} // BuiltRebarMeshBarSet

		/// <summary>
		/// Builds one Rebar per count. Each copy of the contour is turned about Origin by an angle
		/// that begins at the chord angle of StartOffset and grows by the chord angle of EndOffset,
		/// with Width as the radius. With StartOffset 0, EndOffset 1, radius 1 and three bars, the
		/// angles are 0, π/3 and 2π/3, all negated when Shape is the default toggle.
		/// </summary>
		private bool BuildBarSeriesAt( BarSegmentData MeshSetInfoData, RebarBase MainBarInfoData )
		{
			XYZ tmpLocation;
			Element tmpHost = MainBarInfoData.HostElement;
			CurveArray tmpBaseSketch = new CurveArray();

			bool tmpCheckClosedContour = CheckConturClosure( MainBarInfoData.Points );
			// Cover here is the bar diameter in interface units. It shortens hooked ends only on
			// open contours, by half its value.
			double tmpCoverDistFromEdge = RebarMaterialHelper.InterfaceSectionChar( ThisContext, GetBarDiameter( MainBarInfoData.BarTypes[ 0 ] ) );
			int tmpSide = MeshSetInfoData.Shape == default( ToggleState ) ? -1 : 1;
			double tmpRadius = MeshSetInfoData.Width;
			double tmpStepAngle = GetChordAngle( MeshSetInfoData.EndOffset, tmpRadius );
			double tmpAngle = GetChordAngle( MeshSetInfoData.StartOffset, tmpRadius );
			XYZ tmpOrigin = MeshSetInfoData.Origin;

			for ( int j = 0; j < MeshSetInfoData.Index; j++ )
			{
				// The bar's StartPoint is passed through the same transform with the current
				// angle, so each copy gets its own location.
				tmpLocation = REXGeomUtility.TransofrmSinglePtFlat2Global( MainBarInfoData.StartPoint, tmpSide * tmpAngle );
				List<REXxyz> tmpBarList = new List<REXxyz>();
				// The sketch is reset for each bar. It only decides whether the copy has any
				// segment; the bar itself is built from tmpBarList.
				tmpBaseSketch.Clear();

				for ( int i = 0; i < MainBarInfoData.Points.Size - 1; i++ )
				{
					int tmpSecondId = i + 1;
					// Copies keep the stored record's points unchanged from one bar to the next.
					XYZ tmpPoint1 = XyzExtensions.Copy( MainBarInfoData.Points[ i ] );
					XYZ tmpPoint2 = XyzExtensions.Copy( MainBarInfoData.Points[ tmpSecondId ] );

					// rotate the segment around the origin
					tmpPoint1 = REXGeomUtility.SubXYZ( tmpPoint1, tmpOrigin );
					tmpPoint2 = REXGeomUtility.SubXYZ( tmpPoint2, tmpOrigin );
					tmpPoint1 = REXGeomUtility.TransofrmSinglePtFlat2Global( tmpPoint1, tmpSide * tmpAngle );
					tmpPoint2 = REXGeomUtility.TransofrmSinglePtFlat2Global( tmpPoint2, tmpSide * tmpAngle );
					tmpPoint1 = REXGeomUtility.AddXYZ( tmpPoint1, tmpOrigin );
					tmpPoint2 = REXGeomUtility.AddXYZ( tmpPoint2, tmpOrigin );

					// A positive offset pulls a hooked end toward its neighbour. For example, an
					// end at (0,0,0) with a neighbour at (1,0,0) and a cover of 0.02 moves to
					// (0.01,0,0).
					if ( i == 0 && !tmpCheckClosedContour )
					{
						tmpPoint1 = MoveCont( tmpPoint1, tmpPoint2, MainBarInfoData.HookTypes[ 0 ], tmpCoverDistFromEdge );
					}
					if ( i == MainBarInfoData.Points.Size - 2 && !tmpCheckClosedContour )
					{
						tmpPoint2 = MoveCont( tmpPoint2, tmpPoint1, MainBarInfoData.HookTypes[ 1 ], tmpCoverDistFromEdge );
					}

					if ( !CheckPtEquality( tmpPoint1, tmpPoint2 ) )
					{
						// Coordinates are rounded to nine decimals before the line and the REX
						// points are made; the location below is rounded the same way.
						tmpPoint1 = new XYZ( Math.Round( tmpPoint1.X, 9 ), Math.Round( tmpPoint1.Y, 9 ), Math.Round( tmpPoint1.Z, 9 ) );
						tmpPoint2 = new XYZ( Math.Round( tmpPoint2.X, 9 ), Math.Round( tmpPoint2.Y, 9 ), Math.Round( tmpPoint2.Z, 9 ) );
						Line tmpLine = mCreApp.NewLineBound( tmpPoint1, tmpPoint2 );
						tmpBaseSketch.Append( tmpLine );

						if ( tmpBarList.Count == 0 )
						{
							tmpBarList.Add( new REXxyz( tmpPoint1.X * 0.3048, tmpPoint1.Y * 0.3048, tmpPoint1.Z * 0.3048 ) );
							tmpBarList.Add( new REXxyz( tmpPoint2.X * 0.3048, tmpPoint2.Y * 0.3048, tmpPoint2.Z * 0.3048 ) );
						}
						else
							tmpBarList.Add( new REXxyz( tmpPoint2.X * 0.3048, tmpPoint2.Y * 0.3048, tmpPoint2.Z * 0.3048 ) );
					}
				}
				// A copy whose segments all collapse ends the whole series with false. Bars built
				// in earlier passes stay in the document and in mRebarList.
				if ( tmpBaseSketch.Size == 0 )
					return false;

				// Runs on every pass, but once the end hook is replaced the styles match and later
				// passes change nothing.
				if ( MainBarInfoData.HookTypes[ 0 ] != null && MainBarInfoData.HookTypes[ 1 ] != null )
				{
					RebarStyle tmpBeginStyle = GetHookStyle( MainBarInfoData.HookTypes[ 0 ] );
					RebarStyle tmpEndStyle = GetHookStyle( MainBarInfoData.HookTypes[ 1 ] );
					if ( tmpBeginStyle != tmpEndStyle )
					{
						MainBarInfoData.HookTypes[ 1 ] = MainBarInfoData.HookTypes[ 0 ];
					}
				}

				Rebar tmpBar = null;
				RebarBarType tmpSampleBar = MainBarInfoData.BarTypes[ 0 ];
				REXFamilyType_RebarBarType tmpRSampleBar = (REXFamilyType_RebarBarType)mRVTFamilyConverter.GetFamily( tmpSampleBar, ECategoryType.CT_REBAR );
				if ( tmpRSampleBar != null )
					tmpRSampleBar.Element = tmpSampleBar;

				RebarHookType[] tmpSampleHooksType = new RebarHookType[ 2 ] { MainBarInfoData.HookTypes[ 0 ], MainBarInfoData.HookTypes[ 1 ] };
				REXFamilyType_RebarHook[] tmpHook = new REXFamilyType_RebarHook[ 2 ];
				tmpHook[ 0 ] = (REXFamilyType_RebarHook)mRVTFamilyConverter.GetFamily( tmpSampleHooksType[ 0 ], ECategoryType.CT_REBARHOOK );
				tmpHook[ 1 ] = (REXFamilyType_RebarHook)mRVTFamilyConverter.GetFamily( tmpSampleHooksType[ 1 ], ECategoryType.CT_REBARHOOK );
				if ( tmpHook[ 0 ] != null )
				{
					tmpHook[ 0 ] = new REXFamilyType_RebarHook( tmpHook[ 0 ] );
					tmpHook[ 0 ].Element = tmpSampleHooksType[ 0 ];
				}
				else
				{
					tmpHook[ 0 ] = new REXFamilyType_RebarHook();
					tmpHook[ 0 ].Parameters.Angle = EHookAngles.HA_90;
				}
				tmpHook[ 0 ].Parameters.HookOrient = MainBarInfoData.GetHookOrientation( 0 ) == RebarHookOrientation.Left ? EHookOrient.HO_RIGHT : EHookOrient.HO_LEFT;
				if ( tmpHook[ 1 ] != null )
				{
					tmpHook[ 1 ] = new REXFamilyType_RebarHook( tmpHook[ 1 ] );
					tmpHook[ 1 ].Element = tmpSampleHooksType[ 1 ];
				}
				else
				{
					tmpHook[ 1 ] = new REXFamilyType_RebarHook();
					tmpHook[ 1 ].Parameters.Angle = EHookAngles.HA_90;
				}
				tmpHook[ 1 ].Parameters.HookOrient = MainBarInfoData.GetHookOrientation( 1 ) == RebarHookOrientation.Left ? EHookOrient.HO_LEFT : EHookOrient.HO_RIGHT;

				if ( tmpRSampleBar == null )
					return false;

				// Fewer than two kept points leaves tmpBar null, and the series stops with false.
				if ( tmpBarList.Count > 1 )
				{
					REXxyz tmpLoc = new REXxyz( Math.Round( tmpLocation.X, 9 ), Math.Round( tmpLocation.Y, 9 ), Math.Round( tmpLocation.Z, 9 ) );
					REXFamilyType_Rebar tmpRCreatedBar = mREXFamilyConverter.GetRebar( tmpBarList, tmpLoc, tmpRSampleBar, false, tmpHook[ 0 ], tmpHook[ 1 ], mBarDatabaseNameBasic );
					if ( tmpRCreatedBar == null )
						return false;
					tmpBar = mRVTFamilyConverter.CreateRebar( tmpRCreatedBar, tmpHost );
				}

				if ( tmpBar == null )
					return false;

				mRebarList.Add( tmpBar );
				// Each created bar gets a layout rule of 0 before the angle advances to the next
				// copy.
				REXGeomUtility.SetParameter( tmpBar, BuiltInParameter.REBAR_ELEM_LAYOUT_RULE, 0 );

				tmpAngle += tmpStepAngle;
			}

			return true;
		} // BuildBarSeriesAt

		/// <summary>
		/// Builds a single Rebar with no layout spacing. Linear records pass a point list scaled by
		/// 0.3048 to the REX converter. Curved records become two arcs that go straight to Revit's
		/// NewRebar with the style found from the hooks. The result is appended to mRebarList.
		/// </summary>
		private bool BuildRebar( RebarBase InfoData )
		{
			CurveArray tmpBaseSketch = new CurveArray();

			Element tmpHost = InfoData.HostElement;
			RebarStyle tmpStyle = RebarStyle.Standard;

			// Cover and bend diameter are read before the hooks are examined, and both are
			// returned to interface units for use with the stored geometry.
			double tmpCoverDistFromEdge = RebarMaterialHelper.InterfaceSectionChar( ThisContext, GetBarDiameter( InfoData.BarTypes[ 0 ] ) );
			double tmpBarDiameter = RebarMaterialHelper.InterfaceSectionChar( ThisContext, GetBendDiameterByStyle( InfoData.BarTypes[ 0 ], tmpStyle ) );

			if ( InfoData.HookTypes[ 0 ] != null && InfoData.HookTypes[ 1 ] != null )
			{
				RebarStyle tmpBeginStyle = GetHookStyle( InfoData.HookTypes[ 0 ] );
				RebarStyle tmpEndStyle = GetHookStyle( InfoData.HookTypes[ 1 ] );
				tmpStyle = tmpBeginStyle;
				if ( tmpBeginStyle != tmpEndStyle )
				{
					InfoData.HookTypes[ 1 ] = InfoData.HookTypes[ 0 ];
				}
			}
			else if ( InfoData.HookTypes[ 0 ] != null )
				tmpStyle = GetHookStyle( InfoData.HookTypes[ 0 ] );
			else if ( InfoData.HookTypes[ 1 ] != null )
				tmpStyle = GetHookStyle( InfoData.HookTypes[ 1 ] );

			List<REXxyz> tmpBarList = new List<REXxyz>();
			bool tmpIsUps = false;
			if ( InfoData.Side == StateKind.Linear )
			{
				// Closed contours move their hooked ends outward by half the cover; open contours
				// leave them as given.
				bool tmpCheckClosedContour = CheckConturClosure( InfoData.Points );

				int i;
				for ( i = 0; i < InfoData.Points.Size - 1; i++ )
				{
					int tmpSecondId = i + 1;
					XYZ tmpPoint1 = InfoData.Points[ i ];
					XYZ tmpPoint2 = InfoData.Points[ tmpSecondId ];

					if ( i == 0 )
					{
						tmpPoint1 = MoveCont( tmpPoint1, tmpPoint2, InfoData.HookTypes[ 0 ], tmpCheckClosedContour ? -tmpCoverDistFromEdge : 0 );
					}
					if ( i == InfoData.Points.Size - 2 )
					{
						tmpPoint2 = MoveCont( tmpPoint2, tmpPoint1, InfoData.HookTypes[ 1 ], tmpCheckClosedContour ? -tmpCoverDistFromEdge : 0 );
					}

					// Unlike BuiltRebarMeshBarSet, this path adds points to tmpBarList only for
					// segments that are long enough.
					if ( !CheckPtEquality( tmpPoint1, tmpPoint2 ) )
					{
						Line tmpLine = mCreApp.NewLineBound( tmpPoint1, tmpPoint2 );
						tmpBaseSketch.Append( tmpLine );

						if ( tmpBarList.Count == 0 )
						{
							tmpBarList.Add( new REXxyz( tmpPoint1.X * 0.3048, tmpPoint1.Y * 0.3048, tmpPoint1.Z * 0.3048 ) );
							tmpBarList.Add( new REXxyz( tmpPoint2.X * 0.3048, tmpPoint2.Y * 0.3048, tmpPoint2.Z * 0.3048 ) );
						}
						else
							tmpBarList.Add( new REXxyz( tmpPoint2.X * 0.3048, tmpPoint2.Y * 0.3048, tmpPoint2.Z * 0.3048 ) );
					}
				}
			}
			else
			{
				tmpIsUps = true;
				// The arcs lie in the plane spanned by the global X and Y axes, whatever the
				// host's orientation.
				XYZ tmpDirF = new XYZ( 1, 0, 0 );
				XYZ tmpDirU = new XYZ( 0, 1, 0 );

				XYZ tmpCenterLoc = InfoData.Points[ 0 ];
				double tmp_HalfDiamWithCover = tmpBarDiameter / 2 + tmpCoverDistFromEdge;
				// half angle of the arc
				double tmpArcAngle = 0;
				double tmpAngleBeginAng = InfoData.LeftExtension;
				double tmpAngleEndAng = InfoData.RightExtension;
				// The two angles are swapped when needed, so the begin angle is the smaller one
				// before the hook extensions.
				if ( tmpAngleBeginAng > tmpAngleEndAng )
				{
					tmpAngleBeginAng = InfoData.RightExtension;
					tmpAngleEndAng = InfoData.LeftExtension;
				}
				if ( InfoData.BendRadius != 0 )
					tmpArcAngle = Math.Asin( tmp_HalfDiamWithCover / 2 / InfoData.BendRadius ) * 2;
				if ( InfoData.HookTypes[ 0 ] != null )
					tmpAngleBeginAng -= tmpArcAngle;
				if ( InfoData.HookTypes[ 1 ] != null )
					tmpAngleEndAng += tmpArcAngle;

				if ( tmpAngleBeginAng < 0 )
					tmpAngleBeginAng = tmpAngleBeginAng + Math.PI * 2;
				if ( tmpAngleEndAng < 0 )
					tmpAngleEndAng = tmpAngleEndAng + Math.PI * 2;
				if ( tmpAngleBeginAng > tmpAngleEndAng )
					tmpAngleEndAng = tmpAngleEndAng + Math.PI * 2;

				// The middle angle is the midpoint of the range plus π, and the end becomes the
				// middle plus its distance from the begin angle. A begin of 0 and an end of π/2
				// give a middle of 5π/4 and an end of 5π/2, and the two arcs run 0 to 5π/4 and
				// 5π/4 to 5π/2.
				double tmpMiddleAngle = tmpAngleBeginAng + ( tmpAngleEndAng - tmpAngleBeginAng ) / 2 + Math.PI;
				tmpAngleEndAng = tmpMiddleAngle + ( tmpMiddleAngle - tmpAngleBeginAng );

				Arc tmpArc = mCreApp.NewArc( tmpCenterLoc, InfoData.BendRadius, tmpAngleBeginAng, tmpMiddleAngle, tmpDirF, tmpDirU );
				tmpBaseSketch.Append( tmpArc );
				tmpArc = mCreApp.NewArc( tmpCenterLoc, InfoData.BendRadius, tmpMiddleAngle, tmpAngleEndAng, tmpDirF, tmpDirU );
				tmpBaseSketch.Append( tmpArc );

				// Curved bars always get a Left start hook and a Right end hook, whatever the
				// caller passed. GetHookOrientation is read after this.
				InfoData.HookStyles[ 0 ] = ItemKind.Left;
				InfoData.HookStyles[ 1 ] = ItemKind.Right;
			}
			// An empty sketch, from a fully degenerate linear contour, returns false before any
			// conversion or creation.
			if ( tmpBaseSketch.Size == 0 )
				return false;

			Rebar tmpBar = null;
			RebarBarType tmpSampleBar = InfoData.BarTypes[ 0 ];
			REXFamilyType_RebarBarType tmpRSampleBar = (REXFamilyType_RebarBarType)mRVTFamilyConverter.GetFamily( tmpSampleBar, ECategoryType.CT_REBAR );
			if ( tmpRSampleBar != null )
				tmpRSampleBar.Element = tmpSampleBar;

			RebarHookType[] tmpSampleHooksType = new RebarHookType[ 2 ] { InfoData.HookTypes[ 0 ], InfoData.HookTypes[ 1 ] };
			REXFamilyType_RebarHook[] tmpHook = new REXFamilyType_RebarHook[ 2 ];
			tmpHook[ 0 ] = (REXFamilyType_RebarHook)mRVTFamilyConverter.GetFamily( tmpSampleHooksType[ 0 ], ECategoryType.CT_REBARHOOK );
			tmpHook[ 1 ] = (REXFamilyType_RebarHook)mRVTFamilyConverter.GetFamily( tmpSampleHooksType[ 1 ], ECategoryType.CT_REBARHOOK );
			if ( tmpHook[ 0 ] != null )
			{
				tmpHook[ 0 ] = new REXFamilyType_RebarHook( tmpHook[ 0 ] );
				tmpHook[ 0 ].Element = tmpSampleHooksType[ 0 ];
			}
			else
			{
				tmpHook[ 0 ] = new REXFamilyType_RebarHook();
				tmpHook[ 0 ].Parameters.Angle = EHookAngles.HA_90;
			}
			tmpHook[ 0 ].Parameters.HookOrient = InfoData.GetHookOrientation( 0 ) == RebarHookOrientation.Left ? EHookOrient.HO_RIGHT : EHookOrient.HO_LEFT;
			if ( tmpHook[ 1 ] != null )
			{
				tmpHook[ 1 ] = new REXFamilyType_RebarHook( tmpHook[ 1 ] );
				tmpHook[ 1 ].Element = tmpSampleHooksType[ 1 ];
			}
			else
			{
				tmpHook[ 1 ] = new REXFamilyType_RebarHook();
				tmpHook[ 1 ].Parameters.Angle = EHookAngles.HA_90;
			}
			tmpHook[ 1 ].Parameters.HookOrient = InfoData.GetHookOrientation( 1 ) == RebarHookOrientation.Left ? EHookOrient.HO_LEFT : EHookOrient.HO_RIGHT;

			if ( tmpRSampleBar == null )
				return false;

			if ( !tmpIsUps )
			{
				// The REX converter builds the linear bar from at least two points; with fewer,
				// tmpBar stays null and the method returns false.
				if ( tmpBarList.Count > 1 )
				{
					REXxyz tmpLoc = new REXxyz( InfoData.StartPoint.X, InfoData.StartPoint.Y, InfoData.StartPoint.Z );
					REXFamilyType_Rebar tmpRCreatedBar = mREXFamilyConverter.GetRebar( tmpBarList, tmpLoc, tmpRSampleBar, false, tmpHook[ 0 ], tmpHook[ 1 ], mBarDatabaseNameBasic );
					if ( tmpRCreatedBar == null )
						return false;
					tmpBar = mRVTFamilyConverter.CreateRebar( tmpRCreatedBar, tmpHost );

				}
			}
			else
			{
				// Curved bars skip the REX converter and use the arc sketch, the hook style found
				// above and StartPoint as the normal passed to NewRebar.
				tmpBar = mCreDoc.NewRebar( tmpStyle, InfoData.BarTypes[ 0 ], InfoData.HookTypes[ 0 ], InfoData.HookTypes[ 1 ], tmpHost, InfoData.StartPoint, tmpBaseSketch, InfoData.GetHookOrientation( 0 ), InfoData.GetHookOrientation( 1 ), true, true );
			}

			if ( tmpBar == null )
				return false;

			mRebarList.Add( tmpBar );
			REXGeomUtility.SetParameter( tmpBar, BuiltInParameter.REBAR_ELEM_LAYOUT_RULE, 0 );

			return true;
		} // BuildRebar

		/// <summary>
		/// Builds one arc Rebar through NewRebar. Origin is the centre, Width the radius, Depth the
		/// start angle and Rotation the end angle. The hook style logic matches BuildRebar.
		/// </summary>
		private bool BuildCircularRebar( BarSegmentData SpiralParamsInfoData, RebarBase MainBarInfoData )
		{
			CurveArray tmpBaseSketch = new CurveArray();

			XYZ tmpCenter = SpiralParamsInfoData.Origin;
			XYZ tmpDirF = new XYZ( 1, 0, 0 );
			XYZ tmpDirU = new XYZ( 0, 1, 0 );

			// Both angles are brought into [0, 2π), and the sweep is taken modulo 2π and added
			// back to the start. A start of -π/2 and an end of π/2 become 3π/2 and 5π/2, a half
			// circle.
			double tmpAngleToStart = SpiralParamsInfoData.Depth;
			double tmpAngleToEnd = SpiralParamsInfoData.Rotation;
			if ( tmpAngleToStart < 0 )
				tmpAngleToStart = tmpAngleToStart + Math.PI * 2;
			if ( tmpAngleToEnd < 0 )
				tmpAngleToEnd = tmpAngleToEnd + Math.PI * 2;
			tmpAngleToEnd = tmpAngleToEnd - tmpAngleToStart;
			if ( tmpAngleToEnd < 0 )
				tmpAngleToEnd = tmpAngleToEnd + Math.PI * 2;
			tmpAngleToEnd = tmpAngleToEnd + tmpAngleToStart;

			Arc tmpArc = mCreApp.NewArc( tmpCenter, SpiralParamsInfoData.Width, tmpAngleToStart, tmpAngleToEnd, tmpDirF, tmpDirU );
			tmpBaseSketch.Append( tmpArc );

			Element tmpHost = MainBarInfoData.HostElement;
			RebarStyle tmpStyle = RebarStyle.Standard;
			if ( MainBarInfoData.HookTypes[ 0 ] != null && MainBarInfoData.HookTypes[ 1 ] != null )
			{
				RebarStyle tmpBeginStyle = GetHookStyle( MainBarInfoData.HookTypes[ 0 ] );
				RebarStyle tmpEndStyle = GetHookStyle( MainBarInfoData.HookTypes[ 1 ] );
				tmpStyle = tmpBeginStyle;
				if ( tmpBeginStyle != tmpEndStyle )
				{
					MainBarInfoData.HookTypes[ 1 ] = MainBarInfoData.HookTypes[ 0 ];
				}
			}
			else if ( MainBarInfoData.HookTypes[ 0 ] != null )
				tmpStyle = GetHookStyle( MainBarInfoData.HookTypes[ 0 ] );
			else if ( MainBarInfoData.HookTypes[ 1 ] != null )
				tmpStyle = GetHookStyle( MainBarInfoData.HookTypes[ 1 ] );

			Rebar tmpBar = mCreDoc.NewRebar( tmpStyle, MainBarInfoData.BarTypes[ 0 ], MainBarInfoData.HookTypes[ 0 ], MainBarInfoData.HookTypes[ 1 ], tmpHost, MainBarInfoData.StartPoint, tmpBaseSketch, MainBarInfoData.GetHookOrientation( 0 ), MainBarInfoData.GetHookOrientation( 1 ), true, true );

			if ( tmpBar == null )
				return false;

			mRebarList.Add( tmpBar );
			REXGeomUtility.SetParameter( tmpBar, BuiltInParameter.REBAR_ELEM_LAYOUT_RULE, 0 );

			return true;
		} // BuildCircularRebar

		/// <summary>
		/// Builds a spiral through GetSpiralRebar and creates it in the host. Points[0] is the
		/// centre, StartPoint the location, twice BendRadius the diameter, and BarLength and Angle
		/// the remaining spiral values.
		/// </summary>
		private bool BuildSpiralRebar( RebarBase MainBarInfoData )
		{
			Element tmpHost = MainBarInfoData.HostElement;

			if ( MainBarInfoData.HookTypes[ 0 ] != null && MainBarInfoData.HookTypes[ 1 ] != null )
			{
				RebarStyle tmpBeginStyle = GetHookStyle( MainBarInfoData.HookTypes[ 0 ] );
				RebarStyle tmpEndStyle = GetHookStyle( MainBarInfoData.HookTypes[ 1 ] );
				if ( tmpBeginStyle != tmpEndStyle )
				{
					MainBarInfoData.HookTypes[ 1 ] = MainBarInfoData.HookTypes[ 0 ];
				}
			}

			// Both hook styles are forced to Right before the orientations are read. Both hooks
			// below map Left to HO_RIGHT, unlike the other builders.
			MainBarInfoData.HookStyles[ 0 ] = ItemKind.Right;
			MainBarInfoData.HookStyles[ 1 ] = ItemKind.Right;

			Rebar tmpBar = null;
			RebarBarType tmpSampleBar = MainBarInfoData.BarTypes[ 0 ];
			REXFamilyType_RebarBarType tmpRSampleBar = (REXFamilyType_RebarBarType)mRVTFamilyConverter.GetFamily( tmpSampleBar, ECategoryType.CT_REBAR );
			if ( tmpRSampleBar != null )
				tmpRSampleBar.Element = tmpSampleBar;

			RebarHookType[] tmpSampleHooksType = new RebarHookType[ 2 ] { MainBarInfoData.HookTypes[ 0 ], MainBarInfoData.HookTypes[ 1 ] };
			REXFamilyType_RebarHook[] tmpHook = new REXFamilyType_RebarHook[ 2 ];
			tmpHook[ 0 ] = (REXFamilyType_RebarHook)mRVTFamilyConverter.GetFamily( tmpSampleHooksType[ 0 ], ECategoryType.CT_REBARHOOK );
			tmpHook[ 1 ] = (REXFamilyType_RebarHook)mRVTFamilyConverter.GetFamily( tmpSampleHooksType[ 1 ], ECategoryType.CT_REBARHOOK );
			if ( tmpHook[ 0 ] != null )
			{
				tmpHook[ 0 ] = new REXFamilyType_RebarHook( tmpHook[ 0 ] );
				tmpHook[ 0 ].Element = tmpSampleHooksType[ 0 ];
			}
			else
			{
				tmpHook[ 0 ] = new REXFamilyType_RebarHook();
				tmpHook[ 0 ].Parameters.Angle = EHookAngles.HA_90;
			}
			tmpHook[ 0 ].Parameters.HookOrient = MainBarInfoData.GetHookOrientation( 0 ) == RebarHookOrientation.Left ? EHookOrient.HO_RIGHT : EHookOrient.HO_LEFT;
			if ( tmpHook[ 1 ] != null )
			{
				tmpHook[ 1 ] = new REXFamilyType_RebarHook( tmpHook[ 1 ] );
				tmpHook[ 1 ].Element = tmpSampleHooksType[ 1 ];
			}
			else
			{
				tmpHook[ 1 ] = new REXFamilyType_RebarHook();
				tmpHook[ 1 ].Parameters.Angle = EHookAngles.HA_90;
			}
			tmpHook[ 1 ].Parameters.HookOrient = MainBarInfoData.GetHookOrientation( 1 ) == RebarHookOrientation.Left ? EHookOrient.HO_RIGHT : EHookOrient.HO_LEFT;

			if ( tmpRSampleBar == null )
				return false;

			REXxyz tmpLoc = new REXxyz( MainBarInfoData.StartPoint.X, MainBarInfoData.StartPoint.Y, MainBarInfoData.StartPoint.Z );
			REXxyz tmpCenterLoc = new REXxyz( MainBarInfoData.Points[ 0 ].X, MainBarInfoData.Points[ 0 ].Y, MainBarInfoData.Points[ 0 ].Z );
			REXFamilyType_Rebar tmpRCreatedBar = mREXFamilyConverter.GetSpiralRebar( tmpCenterLoc, tmpLoc, 2 * MainBarInfoData.BendRadius, MainBarInfoData.BarLength, MainBarInfoData.Angle, tmpRSampleBar, false, tmpHook[ 0 ], tmpHook[ 1 ] );

			if ( tmpRCreatedBar == null )
				return false;

			tmpBar = mRVTFamilyConverter.CreateRebar( tmpRCreatedBar, tmpHost );

			if ( tmpBar == null )
				return false;

			mRebarList.Add( tmpBar );
			REXGeomUtility.SetParameter( tmpBar, BuiltInParameter.REBAR_ELEM_LAYOUT_RULE, 0 );

			return true;
		} // BuildSpiralRebar

		/// <summary>
		/// Creates one AreaReinforcement and sets its layer parameters. Top layers use BarTypes[0]
		/// and HookTypes[0] with eBarOffset, bottom layers use BarTypes[1] and HookTypes[1] with
		/// eBarOffset1. eDistType 2 repeats both layers for direction 2; any other value switches
		/// direction 2 off. The method returns true once the element exists.
		/// </summary>
		private bool BuildAreaReinforcement	( RebarBase InfoData,
										double eBarOffset,
										double eBarOffset1,
										int eDistType )
		{
			CurveArray tmpBaseSketch = new CurveArray();

			for ( int i = 0; i < InfoData.Points.Size; i++ )
			{
				// The boundary closes itself: the last point connects back to the first, and edges
				// shorter than Eps on every axis are dropped.
				int tmpSecondId = i == InfoData.Points.Size - 1 ? 0 : i + 1;
				XYZ tmpPoint1 = InfoData.Points[ i ];
				XYZ tmpPoint2 = InfoData.Points[ tmpSecondId ];

				if ( !CheckPtEquality( tmpPoint1, tmpPoint2 ) )
				{
					Line tmpLine = mCreApp.NewLineBound( tmpPoint1, tmpPoint2 );
					tmpBaseSketch.Append( tmpLine );
				}
			}

			// A fixed direction in the XY plane, normalized before it is passed to
			// NewAreaReinforcement.
			XYZ tmpNormalDir = new XYZ( 0.9999, 0.0111, 0 );

			tmpNormalDir = REXGeomUtility.UnitVector( tmpNormalDir );
			AreaReinforcement tmpBarRebarFloor = mCreDoc.NewAreaReinforcement( InfoData.HostElement, tmpBaseSketch, tmpNormalDir );
			// The element is recorded before any parameter is set, so it is listed even if a later
			// parameter write fails.
			mRebarFloorList.Add( tmpBarRebarFloor );

			// tmpHkType and tmpBarType are shared between layers. The hook id is set again for
			// each layer, so a layer with no hook of its own gets no hook id.
			ElementId tmpHkType = null;
			ElementId tmpBarType = null;

			// A layer with no bar type is switched off through its ACTIVE parameter instead of
			// receiving spacing and type ids.
			if ( InfoData.BarTypes[ 0 ] != null )
			{
				if ( InfoData.HookTypes[ 0 ] != null )
					tmpHkType = new ElementId( InfoData.HookTypes[ 0 ].Id.IntegerValue );
				if ( InfoData.BarTypes[ 0 ] != null )
					tmpBarType = new ElementId( InfoData.BarTypes[ 0 ].Id.IntegerValue );

				REXGeomUtility.SetParameter( tmpBarRebarFloor, BuiltInParameter.REBAR_SYSTEM_SPACING_TOP_DIR_1, eBarOffset );
				if ( tmpBarType != null )
					REXGeomUtility.SetParameter( tmpBarRebarFloor, BuiltInParameter.REBAR_SYSTEM_BAR_TYPE_TOP_DIR_1, tmpBarType );
				if ( tmpHkType != null )
					REXGeomUtility.SetParameter( tmpBarRebarFloor, BuiltInParameter.REBAR_SYSTEM_HOOK_TYPE_TOP_DIR_1, tmpHkType );
			}
			else
				REXGeomUtility.SetParameter( tmpBarRebarFloor, BuiltInParameter.REBAR_SYSTEM_ACTIVE_TOP_DIR_1, 0 );

			if ( InfoData.BarTypes[ 1 ] != null )
			{
				tmpHkType = InfoData.HookTypes[ 1 ] != null ? new ElementId( InfoData.HookTypes[ 1 ].Id.IntegerValue ) : null;
				if ( InfoData.BarTypes[ 1 ] != null )
					tmpBarType = new ElementId( InfoData.BarTypes[ 1 ].Id.IntegerValue );

				REXGeomUtility.SetParameter( tmpBarRebarFloor, BuiltInParameter.REBAR_SYSTEM_SPACING_BOTTOM_DIR_1, eBarOffset1 );
				if ( tmpBarType != null )
					REXGeomUtility.SetParameter( tmpBarRebarFloor, BuiltInParameter.REBAR_SYSTEM_BAR_TYPE_BOTTOM_DIR_1, tmpBarType );
				if ( tmpHkType != null )
					REXGeomUtility.SetParameter( tmpBarRebarFloor, BuiltInParameter.REBAR_SYSTEM_HOOK_TYPE_BOTTOM_DIR_1, tmpHkType );
			}
			else
				REXGeomUtility.SetParameter( tmpBarRebarFloor, BuiltInParameter.REBAR_SYSTEM_ACTIVE_BOTTOM_DIR_1, 0 );

			if ( eDistType == 2 )
			{
				if ( InfoData.BarTypes[ 0 ] != null )
				{
					tmpHkType = InfoData.HookTypes[ 0 ] != null ? new ElementId( InfoData.HookTypes[ 0 ].Id.IntegerValue ) : null;
					if ( InfoData.BarTypes[ 0 ] != null )
						tmpBarType = new ElementId( InfoData.BarTypes[ 0 ].Id.IntegerValue );

					REXGeomUtility.SetParameter( tmpBarRebarFloor, BuiltInParameter.REBAR_SYSTEM_SPACING_TOP_DIR_2, eBarOffset );
					if ( tmpBarType != null )
						REXGeomUtility.SetParameter( tmpBarRebarFloor, BuiltInParameter.REBAR_SYSTEM_BAR_TYPE_TOP_DIR_2, tmpBarType );
					if ( tmpHkType != null )
						REXGeomUtility.SetParameter( tmpBarRebarFloor, BuiltInParameter.REBAR_SYSTEM_HOOK_TYPE_TOP_DIR_2, tmpHkType );
				}
				else
					REXGeomUtility.SetParameter( tmpBarRebarFloor, BuiltInParameter.REBAR_SYSTEM_ACTIVE_TOP_DIR_2, 0 );

				if ( InfoData.BarTypes[ 1 ] != null )
				{
					tmpHkType = InfoData.HookTypes[ 1 ] != null ? new ElementId( InfoData.HookTypes[ 1 ].Id.IntegerValue ) : null;
					if ( InfoData.BarTypes[ 1 ] != null )
						tmpBarType = new ElementId( InfoData.BarTypes[ 1 ].Id.IntegerValue );

					REXGeomUtility.SetParameter( tmpBarRebarFloor, BuiltInParameter.REBAR_SYSTEM_SPACING_BOTTOM_DIR_2, eBarOffset1 );
					if ( tmpBarType != null )
						REXGeomUtility.SetParameter( tmpBarRebarFloor, BuiltInParameter.REBAR_SYSTEM_BAR_TYPE_BOTTOM_DIR_2, tmpBarType );
					if ( tmpHkType != null )
						REXGeomUtility.SetParameter( tmpBarRebarFloor, BuiltInParameter.REBAR_SYSTEM_HOOK_TYPE_BOTTOM_DIR_2, tmpHkType );
				}
				else
					REXGeomUtility.SetParameter( tmpBarRebarFloor, BuiltInParameter.REBAR_SYSTEM_ACTIVE_BOTTOM_DIR_2, 0 );
			}
			else
			{
				REXGeomUtility.SetParameter( tmpBarRebarFloor, BuiltInParameter.REBAR_SYSTEM_ACTIVE_TOP_DIR_2, 0 );
				REXGeomUtility.SetParameter( tmpBarRebarFloor, BuiltInParameter.REBAR_SYSTEM_ACTIVE_BOTTOM_DIR_2, 0 );
			}

			return true;
		} // BuildAreaReinforcement

		#endregion // class builder

		#region SupportFunctions

		/// <summary>
		/// Places DistAtr bars with eOffset spacing, with eInversed as the bar-side flag and both
		/// end bars included. An exception from the layout call is caught and discarded, so the
		/// caller still reports success with the bar's current layout.
		/// </summary>
		private void SetAsNumWithSpacing( Rebar EleRebar, int DistAtr, double eOffset, bool eInversed )
		{

			try
			{
				EleRebar.SetLayoutAsNumberWithSpacing( DistAtr, eOffset, eInversed, true, true );
			}
			catch ( Exception )
			{
			}

		} // SetAsNumWithSpacing

		protected bool CheckFormCommon()
		{

			return true;

		} // CheckFormCommon

		/// <summary>
		/// Reloads the four caches from the document's bar types, hook types, shapes and materials,
		/// keeping only non-null entries and MaterialSteel materials. It records NoHookTypes when
		/// there are no hook types or no standard-style ones, and NoBarTypes when there are no bar
		/// types. It does not clear mErrorList itself, so the result also reflects errors left from
		/// earlier.
		/// </summary>
		protected bool CheckLibraryFile()
		{

			int tmpNumberOfHooks = 0;
			Autodesk.Revit.DB.Materials tmpMaterials = mDoc.Settings.Materials;

			RebarBarTypeSet tmpBars = mDoc.RebarBarTypes;
			RebarHookTypeSet tmpHKs = mDoc.RebarHookTypes;
			RebarShapeSet tmpShapes = mDoc.RebarShapes;

			mRebarBarTypeList.Clear();
			mRebarHookTypeList.Clear();
			mRebarShapeList.Clear();
			mSteelMaterialList.Clear();

			foreach ( RebarBarType tmpBar in tmpBars )
				 if ( tmpBar != null )
					mRebarBarTypeList.Add( tmpBar );

			foreach ( RebarHookType tmpHK in tmpHKs )
				if ( tmpHK != null )
				{
					mRebarHookTypeList.Add( tmpHK );
					if ( GetHookStyle( tmpHK ) == RebarStyle.Standard )
						tmpNumberOfHooks ++;
				}

			foreach ( RebarShape tmpShape in tmpShapes )
				if ( tmpShape != null )
					mRebarShapeList.Add( tmpShape );

			foreach ( Material tmpMaterial in tmpMaterials )
			{
				MaterialSteel tmpMatSteel = tmpMaterial as MaterialSteel;
				if ( tmpMatSteel != null )
					mSteelMaterialList.Add( tmpMatSteel );
			}

			if ( ( mRebarHookTypeList.Count == 0 ) || ( tmpNumberOfHooks == 0 ) )
				mErrorList.Add( new TypedException( ViewKind.NoHookTypes ) );

			if ( mRebarBarTypeList.Count == 0 )
				mErrorList.Add( new TypedException( ViewKind.NoBarTypes ) );

			if ( mErrorList.Count != 0 )
				return false;

			return true;

		} // CheckLibraryFile

		/// <summary>
		/// Returns EleXYZ2 moved by EleXYZ1 times EleInt, so the first argument is the direction.
		/// For example, (1,0,0), (2,3,0) and 0.5 give (2.5,3,0).
		/// </summary>
		protected XYZ OffsetPoint( XYZ EleXYZ1, XYZ EleXYZ2, double EleInt )
		{

			return REXGeomUtility.AddXYZ( EleXYZ2, REXGeomUtility.MultiplyVector( EleXYZ1, EleInt ) );

		} // OffsetPoint

		/// <summary>
		/// A contour counts as closed when its first and last points lie within Eps. A single-point
		/// array compares the point with itself and counts as closed.
		/// </summary>
		protected virtual bool CheckConturClosure( XYZArray tmp_1 )
		{

			int tmp_Size = tmp_1.Size - 1;
			XYZ tmp_MinPoint = tmp_1[ 0 ];
			XYZ tmp_MaxPoint = tmp_1[ tmp_Size ];
			if ( !CheckPtEquality( tmp_MinPoint, tmp_MaxPoint ) )
				return false;

			return true;

		} // CheckConturClosure

		protected virtual bool CheckPtEquality( XYZ tmp_Pt1, XYZ tmp_Pt2 )
		{
			// Each axis is tested separately with a strict Eps bound, so the tolerance region is a
			// box rather than a sphere.
			if ( Math.Abs( tmp_Pt1.X - tmp_Pt2.X ) < Eps && Math.Abs( tmp_Pt1.Y - tmp_Pt2.Y ) < Eps && Math.Abs( tmp_Pt1.Z - tmp_Pt2.Z ) < Eps )
				return true;
			return false;

		} // CheckPtEquality

		/// <summary>
		/// Moves tmp_1 along the direction toward tmp_2 by half of eOffset, and only when a hook is
		/// given. With tmp_1 (0,0,0), tmp_2 (1,0,0) and an offset of -0.02, the result is
		/// (-0.01,0,0). A null hook returns tmp_1 unchanged.
		/// </summary>
		protected virtual XYZ MoveCont( XYZ tmp_1, XYZ tmp_2, RebarHookType eHook, double eOffset )
		{

			XYZ tmp_Vector = REXGeomUtility.SubXYZ( tmp_2, tmp_1 );
			tmp_Vector = REXGeomUtility.UnitVector( tmp_Vector );

			tmp_Vector = REXGeomUtility.MultiplyVector( tmp_Vector, eOffset / 2 );
			if ( eHook == null )
				return tmp_1;
			else
				return REXGeomUtility.AddXYZ( tmp_1, tmp_Vector );

		} // MoveCont

		/// <summary>
		/// Converts chord p1 on radius p2 to its central angle, 2·asin(p1/2/p2). A chord of 1 on a
		/// radius of 1 gives π/3. A zero radius gives 0, and a chord longer than the diameter gives
		/// NaN from Math.Asin.
		/// </summary>
		protected virtual double GetChordAngle( double p1, double p2 )
		{

			double tmp_GlobalReturnVal = 0;
			if ( p2 != 0 )
				tmp_GlobalReturnVal = p1 / 2 / p2;

			return Math.Asin( tmp_GlobalReturnVal ) * 2;

		} // GetChordAngle

		/// <summary>
		/// With a hook this returns -p1/2 + angle·p1/2 + multiplier·p2 + p2/2, where the angle term
		/// is the arc length on radius p1/2. For an angle of π/2, p1 0.1, a multiplier of 10 and p2
		/// 0.02, it gives -0.05 + 0.0785 + 0.2 + 0.01 ≈ 0.2385. Without a hook it returns 0.
		/// </summary>
		protected virtual double GetLittleSide( RebarHookType eHook, double p1, double p2 )
		{

			double tmp_GlobalReturnVal = 0;
			if ( eHook != null )
			{
				double tmpHookAngle = GetHookAngle( eHook );
				tmp_GlobalReturnVal -= p1 / 2;
				tmp_GlobalReturnVal += tmpHookAngle * 2 * Math.PI * ( p1 / 2 ) / 2 / Math.PI;
				tmp_GlobalReturnVal += GetHookMultiplier( eHook ) * p2;
				tmp_GlobalReturnVal += p2 / 2;
			}

			return tmp_GlobalReturnVal;

		} // GetLittleSide

		/// <summary>
		/// Tries StrName, then versions built by ConnectString from StrName, "(", a rising counter
		/// and ")". Each time a name is taken, the scan restarts from the first cached type. The
		/// do-while reads entry 0 before testing the count, so the list must not be empty;
		/// GetOrCreateBarType calls this only when bar types are cached.
		/// </summary>
		protected string UnicNameBar( string StrName )
		{

			int tmp_Number = 0;
			int tmp_SecondNumber = 0;
			string tmp_Res = StrName;
			do
			{
				if ( mRebarBarTypeList[ tmp_Number ].Name == tmp_Res )
				{
					tmp_SecondNumber++;
					tmp_Res = REXGeomUtilityBase.ConnectString( StrName, "(", tmp_SecondNumber.ToString(), ")" );
					tmp_Number = -1;
				}
				tmp_Number++;
			}
			while ( tmp_Number < mRebarBarTypeList.Count );

			return tmp_Res;

		} // UnicNameBar

		/// <summary>
		/// Same search over the hook type cache. GetOrCreateHookType calls it only when that cache
		/// holds at least one hook type, which the do-while requires.
		/// </summary>
		protected string UnicNameHook( string StrName )
		{

			int tmp_Number = 0;
			int tmp_SecondNumber = 0;
			string tmp_Res = StrName;
			do
			{
				if ( mRebarHookTypeList[ tmp_Number ].Name == tmp_Res )
				{
					tmp_SecondNumber++;
					tmp_Res = REXGeomUtilityBase.ConnectString( StrName, "(", tmp_SecondNumber.ToString(), ")" );
					tmp_Number = -1;
				}
				tmp_Number++;
			}
			while ( tmp_Number < mRebarHookTypeList.Count );

			return tmp_Res;

		} // UnicNameHook

		/// <summary>
		/// The while loop tests the count first, so an empty material cache returns StrName
		/// unchanged.
		/// </summary>
		protected string UnicMaterialName( string StrName )
		{

			int tmp_Number = 0;
			int tmp_SecondNumber = 0;
			string tmp_Res = StrName;
			while ( tmp_Number < mSteelMaterialList.Count )
			{
				if ( mSteelMaterialList[ tmp_Number ].Name == tmp_Res )
				{
					tmp_SecondNumber++;
					tmp_Res = REXGeomUtilityBase.ConnectString( StrName, "(", tmp_SecondNumber.ToString(), ")" );
					tmp_Number = -1;
				}
				tmp_Number++;
			}

			return tmp_Res;

		} // UnicMaterialName

		/// <summary>
		/// True when eAnotherName is a leading part of eMainName; an empty eAnotherName always
		/// matches. GetOrCreateBarType matches names and material names this way, so "B12" matches
		/// a stored "B12 steel".
		/// </summary>
		protected bool SubstrComparison( string eAnotherName, string eMainName )
		{

			int tmp_Length = eAnotherName.Length;
			int tmp_MainLength = eMainName.Length;
			if ( tmp_Length <= tmp_MainLength )
			{
				string tmp_Left = eMainName.Substring( 0, tmp_Length );
				return ( tmp_Left == eAnotherName );
			}

			return false;

		} // SubstrComparison

		/// <summary>
		/// Writes the description into an existing bar type: material id when given, bar diameter,
		/// standard bend diameter, stirrup bend diameter, and the bar style set to the rebar
		/// category id. It then allows every cached hook type and sets its length. Values are
		/// written as received; GetOrCreateBarType passes them in interface units.
		/// </summary>
		protected bool SetBasicBarToBarType( RebarBarType eBarType,
								  BarSet eBasicBarTypeDescriptionByGeometry,
								  RebarBend eBasicBarTypeDescriptionByGeometrySamp0,
								  MaterialSteel eMaterialType )
		{

			RebarBarType tmpNewBarType = eBarType;

			if ( tmpNewBarType != null )
			{
				ElementId tmpMaterialId = null;
				if ( eMaterialType != null )
					tmpMaterialId = new ElementId( eMaterialType.Id.IntegerValue );

				if ( tmpMaterialId != null )
					REXGeomUtility.SetParameter( tmpNewBarType, BuiltInParameter.MATERIAL_ID_PARAM, tmpMaterialId );

				// bar parameters
				REXGeomUtility.SetParameter( tmpNewBarType, BuiltInParameter.REBAR_BAR_DIAMETER, eBasicBarTypeDescriptionByGeometry.Diameter() );
				REXGeomUtility.SetParameter( tmpNewBarType, BuiltInParameter.REBAR_STANDARD_BEND_DIAMETER, eBasicBarTypeDescriptionByGeometrySamp0.GetBendDiameter() );
				REXGeomUtility.SetParameter( tmpNewBarType, BuiltInParameter.REBAR_BAR_STIRRUP_BEND_DIAMETER, eBasicBarTypeDescriptionByGeometrySamp0.GetBendHookDiameter() );
				tmpMaterialId = new ElementId( (int)BuiltInCategory.OST_Rebar );
				REXGeomUtility.SetParameter( tmpNewBarType, BuiltInParameter.REBAR_BAR_STYLE, tmpMaterialId );

				// hook permissions and lengths
				double tmpDiam = 2 * Math.PI * eBasicBarTypeDescriptionByGeometrySamp0.GetBendHookDiameter() / 2;
				for ( int i = 0; i < mRebarHookTypeList.Count; i++ )
				{
					tmpNewBarType.SetHookPermission( mRebarHookTypeList[ i ].Id, true );
					double tmpLength = GetHookAngle( mRebarHookTypeList[ i ] ) * tmpDiam / ( 2 * Math.PI );
					tmpNewBarType.SetHookLength( mRebarHookTypeList[ i ].Id, eBasicBarTypeDescriptionByGeometry.Diameter() * GetHookMultiplier( mRebarHookTypeList[ i ] ) + tmpLength );
				}

				return true;
			}
			return false;

		} // SetBasicBarToBarType

		/// <summary>
		/// Converts a copy of the description's angle to interface units, then compares it with
		/// each standard-style hook read back from the document. A zero angle skips both the search
		/// and creation and returns null. eStyle is used only when a new type is duplicated.
		/// </summary>
		protected RebarHookType GetOrCreateHookType ( RebarHook eBasicHookTypeDescription, RebarStyle eStyle, bool eCreateIfNeed )
		{

			RebarHook tmpBasicHookType = new RebarHook( eBasicHookTypeDescription );
			tmpBasicHookType.SetAngle( RebarMaterialHelper.InterfaceAngle( ThisContext, tmpBasicHookType.GetAngle() ) );

			if ( ( null != tmpBasicHookType ) && ( tmpBasicHookType.GetAngle() != 0 ) )
			{
				ReadOnlyCollection<RebarHookType> tmpHookArray = StandardHookTypes;
				foreach ( RebarHookType tmpType in tmpHookArray )
				{
					RebarHook tmpBasicSample = RebarMaterialHelper.ReadRebarHookData( tmpType );

					// A match is tested against the converted copy of the description. Only
					// standard-style hooks are searched.
					if ( tmpBasicSample == tmpBasicHookType )
						return tmpType;
				}

				// Creation requires at least one cached hook type, because the first one is the
				// template. The new type gets a unique name and is appended to the cache, so later
				// searches can find it.
				if ( eCreateIfNeed && ( mRebarHookTypeList.Count > 0 ) )
				{
					tmpBasicHookType.SetValue( UnicNameHook( tmpBasicHookType.GetValue() ) );

					RebarHookType tmpNewBarType = RebarMaterialHelper.DuplicateHookType( mRebarHookTypeList[ 0 ], tmpBasicHookType, eStyle );

					if ( tmpNewBarType != null )
					{
						mRebarHookTypeList.Add( tmpNewBarType );
						return tmpNewBarType;
					}
				}
			}

			return null;

		} // GetOrCreateHookType


		/// <summary>
		/// Returns null when no bar types are cached, even with eCreateIfNeed set. The description
		/// and its first bend are copied and converted to interface units before any comparison, so
		/// the caller's objects stay in their units.
		/// </summary>
		protected RebarBarType GetOrCreateBarType( BarSet eBasicBarTypeDescriptionByGeometry, bool eCreateIfNeed )
		{

			if ( mRebarBarTypeList.Count != 0 )
			{
				BarSet tmpBasicBarTypeDescriptionByGeometryCheck = new BarSet( eBasicBarTypeDescriptionByGeometry );
				RebarBend tmpBasicBarTypeDescriptionByGeometrysamp = new RebarBend( eBasicBarTypeDescriptionByGeometry.GetBar( 0 ) );
				ConvertBarSetToInterface( tmpBasicBarTypeDescriptionByGeometryCheck );
				ConvertBendToInterface( tmpBasicBarTypeDescriptionByGeometrysamp );

				SteelMaterial tmpSample0Check = tmpBasicBarTypeDescriptionByGeometrysamp.GetMaterial() as SteelMaterial;
				string tmpSample0Name = ( null != tmpSample0Check ) ? tmpSample0Check.GetName() : "";

				foreach ( RebarBarType tmpBarType in mRebarBarTypeList )
				{
					MaterialSteel tmpMaterial = GetBarMaterial( tmpBarType );
					BarSet tmpBasicBarTypeDescriptionByGeometrySamtmp = RebarMaterialHelper.ReadRebarBarDataWithMaterial( mDoc, tmpBarType );

					RebarBend tmpBasicBarTypeDescriptionByGeometrysampCheckFunc = tmpBasicBarTypeDescriptionByGeometrySamtmp.GetBar( 0 );
					SteelMaterial tmpSampleCheck = tmpBasicBarTypeDescriptionByGeometrysampCheckFunc.GetMaterial() as SteelMaterial;
					string tmpSampleName = ( null != tmpSampleCheck ) ? tmpSampleCheck.GetName() : "";

					// A candidate must pass three tests: the requested name is a leading part of
					// the stored name, the requested material name is a leading part of the stored
					// one, and the diameters differ by less than Eps.
					if (
							( SubstrComparison( tmpBasicBarTypeDescriptionByGeometryCheck.GetValue(), tmpBasicBarTypeDescriptionByGeometrySamtmp.GetValue() ) ) &&
							( SubstrComparison( tmpSample0Name, tmpSampleName ) ) &&
							( Math.Abs( tmpBasicBarTypeDescriptionByGeometrySamtmp.Diameter() - tmpBasicBarTypeDescriptionByGeometryCheck.Diameter() ) < Eps )
						)
					{

						// A bend diameter passes when it is within Eps of the request, or within
						// Eps of 1.5 times the stored diameter, or when the requested bend exceeds
						// the requested diameter. The hook bend test below has the same form. For
						// a requested diameter of 0.02, a stored bend of 0.03 passes through the
						// second test.
						if ( Math.Abs( tmpBasicBarTypeDescriptionByGeometrysampCheckFunc.GetBendDiameter() - tmpBasicBarTypeDescriptionByGeometrysamp.GetBendDiameter() ) < Eps ||
								Math.Abs( tmpBasicBarTypeDescriptionByGeometrysampCheckFunc.GetBendDiameter() - tmpBasicBarTypeDescriptionByGeometrySamtmp.Diameter() * GeneratorAngleEps ) < Eps ||
								tmpBasicBarTypeDescriptionByGeometrysamp.GetBendDiameter() > tmpBasicBarTypeDescriptionByGeometryCheck.Diameter() )
						{
							if ( Math.Abs( tmpBasicBarTypeDescriptionByGeometrysampCheckFunc.GetBendHookDiameter() - tmpBasicBarTypeDescriptionByGeometrysamp.GetBendHookDiameter() ) < Eps ||
									Math.Abs( tmpBasicBarTypeDescriptionByGeometrysampCheckFunc.GetBendHookDiameter() - tmpBasicBarTypeDescriptionByGeometrySamtmp.Diameter() * GeneratorAngleEps ) < Eps ||
									tmpBasicBarTypeDescriptionByGeometrysamp.GetBendHookDiameter() > tmpBasicBarTypeDescriptionByGeometryCheck.Diameter() )
							{
								// When a stored bend sits at 1.5 times the diameter and both
								// requested bends exceed the requested diameter, the matched
								// document type is rewritten in place with the requested values
								// and returned.
								if (
										( Math.Abs( tmpBasicBarTypeDescriptionByGeometrysampCheckFunc.GetBendHookDiameter() - tmpBasicBarTypeDescriptionByGeometrySamtmp.Diameter() * GeneratorAngleEps ) < Eps ) ||
										( Math.Abs( tmpBasicBarTypeDescriptionByGeometrysampCheckFunc.GetBendDiameter() - tmpBasicBarTypeDescriptionByGeometrySamtmp.Diameter() * GeneratorAngleEps ) < Eps )
									)
								{
									if ( tmpBasicBarTypeDescriptionByGeometrysamp.GetBendHookDiameter() > tmpBasicBarTypeDescriptionByGeometryCheck.Diameter() && tmpBasicBarTypeDescriptionByGeometrysamp.GetBendDiameter() > tmpBasicBarTypeDescriptionByGeometryCheck.Diameter() )
										if ( SetBasicBarToBarType( tmpBarType, tmpBasicBarTypeDescriptionByGeometryCheck, tmpBasicBarTypeDescriptionByGeometrysamp, tmpMaterial ) )
											return tmpBarType;
								}
								// Otherwise the candidate is returned only when its steel material
								// compares equal to the requested one; the scan goes on to the
								// next type when it does not.
								if ( tmpSample0Check == tmpSampleCheck )
									return tmpBarType;
							}
						}
					}
				}

				// The new type is a duplicate of the first cached type under a unique name. It
				// receives the same hook permissions and length formula as SetBasicBarToBarType
				// and is appended to the cache. A failed duplication returns null.
				if ( eCreateIfNeed )
				{
					double tmpDiam = 2 * Math.PI * tmpBasicBarTypeDescriptionByGeometrysamp.GetBendHookDiameter() / 2;
					tmpBasicBarTypeDescriptionByGeometryCheck.SetValue( UnicNameBar( tmpBasicBarTypeDescriptionByGeometryCheck.GetValue() ) );
					RebarBarType tmpNewBarType = RebarMaterialHelper.DuplicateBarType( mRebarBarTypeList[ 0 ], tmpBasicBarTypeDescriptionByGeometryCheck, tmpBasicBarTypeDescriptionByGeometrysamp );
					if ( tmpNewBarType != null )
					{
						for ( int i = 0; i < mRebarHookTypeList.Count; i++ )
						{
							tmpNewBarType.SetHookPermission( mRebarHookTypeList[ i ].Id, true );
							double tmpLength = GetHookAngle( mRebarHookTypeList[ i ] ) * tmpDiam / ( 2 * Math.PI );
							tmpNewBarType.SetHookLength( mRebarHookTypeList[ i ].Id, tmpBasicBarTypeDescriptionByGeometryCheck.Diameter() * GetHookMultiplier( mRebarHookTypeList[ i ] ) + tmpLength );
						}

						// The material comes from the caller's unconverted description;
						// GetOrCreateSteelMaterial converts its own copy to interface units before
						// matching.
						tmpSample0Check = eBasicBarTypeDescriptionByGeometry.GetBar( 0 ).GetMaterial() as SteelMaterial;
						AssignSteelMaterial( tmpNewBarType, tmpSample0Check );
						mRebarBarTypeList.Add( tmpNewBarType );
					}
					return tmpNewBarType;
				}
			}
			return null;

		} // GetOrCreateBarType

		/// <summary>
		/// Matches a converted copy of the description against each cached steel material read back
		/// through RebarMaterialHelper. When allowed, it creates a uniquely named material. A
		/// failed creation returns null and leaves the cache unchanged.
		/// </summary>
		protected MaterialSteel GetOrCreateSteelMaterial( SteelMaterial eBasicBarSharedParameters, bool eCreateIfNeed )
		{

			SteelMaterial tmpBasicBarSharedParameters = new SteelMaterial( eBasicBarSharedParameters );
			ConvertSteelToInterface( tmpBasicBarSharedParameters );

			foreach ( MaterialSteel tmpMaterial in mSteelMaterialList )
			{
				SteelMaterial tmpSample = RebarMaterialHelper.ReadMaterialParamsFromMaterial( tmpMaterial ) as SteelMaterial;
				if ( tmpSample == tmpBasicBarSharedParameters )
					return tmpMaterial;
			}


			if ( eCreateIfNeed )
			{

				tmpBasicBarSharedParameters.SetName( UnicMaterialName( tmpBasicBarSharedParameters.GetName() ) );
				MaterialSteel tmpNewMaterial = RebarMaterialHelper.CreateMaterial( mDoc, tmpBasicBarSharedParameters ) as MaterialSteel;
				if ( tmpNewMaterial != null )
					mSteelMaterialList.Add( tmpNewMaterial );
				return tmpNewMaterial;
			}

			return null;

		} // GetOrCreateSteelMaterial

		/// <summary>
		/// Returns a new array with each point converted; the input array is left as it was, and
		/// null passes through.
		/// </summary>
		protected XYZArray ConvertAISettingsType( XYZArray eArray )
		{
			if ( eArray != null )
			{
				XYZArray tmpNewArray = new XYZArray();
				for ( int i = 0; i <  eArray.Size; i++ )
				{
					tmpNewArray.Append( ConvertAISettingsType( eArray[ i ] ) );
				}
				return tmpNewArray;
			}
			return eArray;
		} // ConvertAISettingsType

		/// <summary>
		/// Each coordinate is converted separately with InterfaceSectionChar, the same conversion
		/// used for lengths and offsets elsewhere.
		/// </summary>
		protected XYZ ConvertAISettingsType( XYZ eXYZ )
		{
			if ( eXYZ != null )
			{
				XYZ tmpPoint = new XYZ(
										RebarMaterialHelper.InterfaceSectionChar( ThisContext, eXYZ.X ),
										RebarMaterialHelper.InterfaceSectionChar( ThisContext, eXYZ.Y ),
										RebarMaterialHelper.InterfaceSectionChar( ThisContext, eXYZ.Z )
									 );
				return tmpPoint;
			}
			return eXYZ;
		} // ConvertAISettingsType

		/// <summary>
		/// Mutates the set in place: the diameter and every bend entry. Callers that must keep the
		/// original pass a copy, as GetOrCreateBarType does.
		/// </summary>
		protected void ConvertBarSetToInterface( BarSet eBasicBarTypeDescriptionByGeometry )
		{
			if ( null != eBasicBarTypeDescriptionByGeometry )
			{
				eBasicBarTypeDescriptionByGeometry.Diameter( RebarMaterialHelper.InterfaceSectionDiameter( ThisContext, eBasicBarTypeDescriptionByGeometry.Diameter() ) );
				for ( int i = 0; i < eBasicBarTypeDescriptionByGeometry.Count(); i++ )
				{
					RebarBend tmpParam = eBasicBarTypeDescriptionByGeometry.GetBar( i );
					ConvertBendToInterface( tmpParam );
				}
			}
		} // ConvertBarSetToInterface

		/// <summary>
		/// Inverse direction of ConvertBarSetToInterface, used on data freshly read from the
		/// document in GetBarSet.
		/// </summary>
		protected void ConvertBarSetToBase( BarSet eBasicBarTypeDescriptionByGeometry )
		{
			if ( null != eBasicBarTypeDescriptionByGeometry )
			{
				eBasicBarTypeDescriptionByGeometry.Diameter( RebarMaterialHelper.BaseSectionDiameter( ThisContext, eBasicBarTypeDescriptionByGeometry.Diameter() ) );
				for ( int i = 0; i < eBasicBarTypeDescriptionByGeometry.Count(); i++ )
				{
					RebarBend tmpParam = eBasicBarTypeDescriptionByGeometry.GetBar( i );
					ConvertBendToBase( tmpParam );
				}
			}
		} // ConvertBarSetToBase

		/// <summary>
		/// Converts the three bend diameters and the attached steel material, then stores the
		/// converted material back on the bend; a null material is skipped.
		/// </summary>
		protected void ConvertBendToInterface( RebarBend eParam )
		{
			if ( null != eParam )
			{
				eParam.SetBendDiameter( RebarMaterialHelper.InterfaceSectionDiameter( ThisContext, eParam.GetBendDiameter() ) );
				eParam.SetBendHookDiameter( RebarMaterialHelper.InterfaceSectionDiameter( ThisContext, eParam.GetBendHookDiameter() ) );
				eParam.SetStirrupDiameter( RebarMaterialHelper.InterfaceSectionDiameter( ThisContext, eParam.GetStirrupDiameter() ) );
				SteelMaterial tmpParam = eParam.GetMaterial() as SteelMaterial;
				ConvertSteelToInterface( tmpParam );
				eParam.SetMaterial( tmpParam );
			}
		} // ConvertBendToInterface

		protected void ConvertBendToBase( RebarBend eParam )
		{
			if ( null != eParam )
			{
				eParam.SetBendDiameter( RebarMaterialHelper.BaseSectionDiameter( ThisContext, eParam.GetBendDiameter() ) );
				eParam.SetBendHookDiameter( RebarMaterialHelper.BaseSectionDiameter( ThisContext, eParam.GetBendHookDiameter() ) );
				eParam.SetStirrupDiameter( RebarMaterialHelper.BaseSectionDiameter( ThisContext, eParam.GetStirrupDiameter() ) );
				SteelMaterial tmpParam = eParam.GetMaterial() as SteelMaterial;
				ConvertSteelToBase( tmpParam );
				eParam.SetMaterial( tmpParam );
			}
		} // ConvertBendToBase

		/// <summary>
		/// Strengths and both moduli use the stress conversion, density the force per volume
		/// conversion, and thermal expansion the temperature conversion. ConvertSteelToBase mirrors
		/// each step with the Base* functions.
		/// </summary>
		protected void ConvertSteelToInterface( SteelMaterial eSParam )
		{
			if ( null != eSParam )
			{
				eSParam.MinimumYieldStress = RebarMaterialHelper.InterfaceStress( ThisContext, eSParam.MinimumYieldStress );
				eSParam.MinimumTensileStress = RebarMaterialHelper.InterfaceStress( ThisContext, eSParam.MinimumTensileStress );
				eSParam.ElasticModulus = RebarMaterialHelper.InterfaceStress( ThisContext, eSParam.ElasticModulus );
				eSParam.ShearModulus = RebarMaterialHelper.InterfaceStress( ThisContext, eSParam.ShearModulus );
				eSParam.SetDensity( RebarMaterialHelper.InterfaceForceDistVol( ThisContext, eSParam.GetDensity() ) );
				eSParam.SetThermalExpansion( RebarMaterialHelper.InterfaceTemperature( ThisContext, eSParam.GetThermalExpansion() ) );
			}
		} // ConvertSteelToInterface

		protected void ConvertSteelToBase( SteelMaterial eS2Param )
		{
			if ( null != eS2Param )
			{
				eS2Param.MinimumYieldStress = RebarMaterialHelper.BaseStress( ThisContext, eS2Param.MinimumYieldStress );
				eS2Param.MinimumTensileStress = RebarMaterialHelper.BaseStress( ThisContext, eS2Param.MinimumTensileStress );
				eS2Param.ElasticModulus = RebarMaterialHelper.BaseStress( ThisContext, eS2Param.ElasticModulus );
				eS2Param.ShearModulus = RebarMaterialHelper.BaseStress( ThisContext, eS2Param.ShearModulus );
				eS2Param.SetDensity( RebarMaterialHelper.BaseForceDistVol( ThisContext, eS2Param.GetDensity() ) );
				eS2Param.SetThermalExpansion( RebarMaterialHelper.BaseTemperature( ThisContext, eS2Param.GetThermalExpansion() ) );
			}
		} // ConvertSteelToBase

		#endregion // SupportFunctions
	}
}
