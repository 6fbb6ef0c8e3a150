/*
 * Turns bar descriptions handed in by callers into Revit reinforcement elements, using a rebar
 * family database to find bar types. Initialize reloads that database through the family converter
 * and fills the steel grades, bar sizes and hook angles that callers read through the read-only
 * properties and GetBarSizesForSteel. AddStandardRebar and AddContinuousRebar only stage a
 * RebarBarData in one of two lists and return its index. A later UpdateStandardRebar or
 * UpdateContinuousRebar call with that index attaches a host and spacing and creates the Rebar
 * elements, so each Add must come before the Update that uses its index. AddRebarToHost,
 * AddArcRebar and AddAreaRebar build their data and try to create elements in the same call. Each
 * Rebar or AreaReinforcement that gets created is appended to the shared mRebarList or
 * mRebarFloorList, and ClearRebarLists empties those lists together with the staged ones.
 */
using System.Collections.ObjectModel;
using System;
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using REX.ContentGenerator.Families;
using REX.Common.Geometry;
using REX.Common.Revit.Geometry;
using RebarModel;
using RebarData;
using BarGeometry;
using SteelData;
using PlainUnitModel;
using GroupedUnitModel;
using Helpers;
using Diagnostics;
using App.Views;
using App.Toggles;
using App.States;
using App.ItemKinds;
using App.RevitGeometry;

namespace RebarGenerator
{
  /// <summary>
  /// Besides its own fields, it reads and writes the bar type description, the two family
  /// converters, the creation objects and the error and result lists through the m-prefixed members
  /// it uses without declaring them here.
  /// </summary>
  internal class RebarContentGenerator : RebarGenerator.DirectoryProvider
  {
    const bool bTryArea = true;

    //
    // Member Variables

    // Hook angles
    private List<RebarHook> m_UserFriendlyBarList;

    // Bar type descriptions
    private List<REXRebarBarTypeDescription> m_RebarBarTypeDescriptionList;

    // List of bar sizes
    private List<BarSet> m_BarDescriptionShapeList;

    // List of steel descriptions
    private List<SteelMaterial> m_BarMaterialList;

    // Used bar sizes and steels
    private List<string> m_BarSizeList;
    /// <summary>
    /// Distinct steel names as plain strings, gathered by FillUpUserFriendlyBarList next to the
    /// SteelMaterial objects kept in m_BarMaterialList.
    /// </summary>
    private List<string> m_SteelList;

    // Currently generated bars
    private List<RebarBarData> m_aGeomBars;
    /// <summary>
    /// Emptied by ClearSecondaryRebars and ClearRebarLists; none of the Add or Update methods shown
    /// here write to it.
    /// </summary>
    private List<RebarBarData> m_aGeomRoundBars;
    /// <summary>
    /// Staging list for AddContinuousRebar; the index it returns is the position here that
    /// UpdateContinuousRebar and UpdateContinuousRebarCurve look up.
    /// </summary>
    private List<RebarBarData> m_aGeomAreaBars;

    // Bars and hosts of the last committed generation; ClearRebarLists empties them
    private List<RebarBarData> m_aCommittedRoundBars;
    /// <summary>
    /// The constructor does not create these three lists or m_aCommittedRoundBars, which is why
    /// ClearRebarLists tests each of them for null before clearing.
    /// </summary>
    private List<RebarBarData> m_aCommittedTrussBars;
    private List<Element> m_aCommittedElements;
    private List<Element> m_aCommittedHosts;

    /// <summary>
    /// Constructor
    /// </summary>
    public RebarContentGenerator(REX.Common.REXExtension Extension)
      : base(Extension)
    {
      // All catalogue and staging lists start empty, so Initialize and the Add methods can append
      // to them without checking for null.
      this.m_UserFriendlyBarList = new List<RebarHook>();
      this.m_RebarBarTypeDescriptionList = new List<REXRebarBarTypeDescription>();
      this.m_BarDescriptionShapeList = new List<BarSet>();
      this.m_BarMaterialList = new List<SteelMaterial>();
      this.m_BarSizeList = new List<string>();
      this.m_SteelList = new List<string>();

      // With an empty staging list, the first AddStandardRebar or AddContinuousRebar call returns
      // index 0.
      this.m_aGeomBars = new List<RebarBarData>();
      this.m_aGeomRoundBars = new List<RebarBarData>();
      this.m_aGeomAreaBars = new List<RebarBarData>();
    }

    /// <summary>
    /// Setup Content Generator DB Description and table
    /// </summary>
    public bool Initialize(bool bBarFam)
    {
      // Clearing first also empties the error list, so errors from an earlier run cannot make
      // FillUpUserFriendlyBarList report failure this time.
      ClearRebarLists();

      try
      {
        // The directory is read from the old description object and copied onto the new one, so
        // switching to another database name keeps the folder that FillUpUserFriendlyBarList later
        // passes to GetFamilies.
        string strDirectory = this.mREXRebarBarTypeDescription.Directory;
        this.mREXRebarBarTypeDescription = new REXRebarBarTypeDescription(this.mBarDatabaseName);
        this.mREXRebarBarTypeDescription.Directory = strDirectory;
      }
      catch (Exception ex)
      {
        // A failure is logged and the extension is flagged, but the method does not return here:
        // it still validates and fills the lists, using whatever description object is left in
        // place.
        Logging.Logger.Write(Logging.Logger.LogSeverity.Error,
          "Wrong database name for Content Generator!", ex);
        ThisExtension.SetCreateFail();
      }

      // Because of the short-circuit &&, the lists are filled only when validation passes, and the
      // result is true only when filling records no error.
      return ValidateContentGenerator() && FillUpUserFriendlyBarList(bBarFam);
    }

    /// <summary>
    /// Stores the chosen database name and maps it to the library name that CreateBarStoryHori and
    /// CreateBarStoryVert pass to GetRebar. Names are matched exactly, including the ".mdb" suffix
    /// on two of them. For example, "bar_ACI 318-08" gives "barlib7_aci", and any name not listed
    /// gives "barlib7_iso".
    /// </summary>
    public bool SelectBarLibrary(string strDatabase)
    {
      mBarDatabaseName = strDatabase;
      // Reset before the switch so that a stale library name cannot survive a new selection.
      mBarDatabaseNameBasic = "";

      switch (mBarDatabaseName)
      {
        case "bar_BAEL 99":
        case "bar_BAEL M":
        case "bar_BAEL M_modif":
        case "bar_NF A 35-027":
          mBarDatabaseNameBasic = "barlib7_nf";
          break;

        case "bar_BS 8666_2000":
        case "bar_BS 8666_2005":
        case "bar_IS_456_2000":
          mBarDatabaseNameBasic = "barlib7_bs";
          break;

        case "bar_ACI 318-08":
        case "bar_ACI 318-08_Metric":
          mBarDatabaseNameBasic = "barlib7_aci";
          break;

        case "bar_STAS 10107_090.mdb":
          mBarDatabaseNameBasic = "barlib7_gb";
          break;

        case "bar_NS 3473E 1999.mdb":
          mBarDatabaseNameBasic = "barlib_ns";
          break;

        default:
          mBarDatabaseNameBasic = "barlib7_iso";
          break;
      }

      // Every case, the default included, assigns a non-empty name, so this test passes for any
      // input string.
      if (mBarDatabaseNameBasic != "")
        return true;

      return false;
    }

    /// <summary>
    /// Drops errors, created elements and staged bars in one go; staged indices returned earlier by
    /// the Add methods become invalid after this call.
    /// </summary>
    public void ClearRebarLists()
    {
      // Each list is tested for null first because several are not created by this class's
      // constructor.
      if (null != mErrorList)
        mErrorList.Clear();
      if (null != mRebarList)
        mRebarList.Clear();
      if (null != mRebarFloorList)
        mRebarFloorList.Clear();
      if (null != m_aGeomBars)
        m_aGeomBars.Clear();
      if (null != m_aGeomRoundBars)
        m_aGeomRoundBars.Clear();
      if (null != m_aGeomAreaBars)
        m_aGeomAreaBars.Clear();
      if (null != m_aCommittedRoundBars)
        m_aCommittedRoundBars.Clear();
      if (null != m_aCommittedTrussBars)
        m_aCommittedTrussBars.Clear();
      if (null != m_aCommittedElements)
        m_aCommittedElements.Clear();
      if (null != m_aCommittedHosts)
        m_aCommittedHosts.Clear();
    }

    // Steel grades
    public ReadOnlyCollection<SteelMaterial> SteelGrades
    {
      // Each read wraps the live list in a new read-only view, so the view reflects later refills
      // by Initialize while callers cannot add or remove entries themselves.
      get { return new ReadOnlyCollection<SteelMaterial>(m_BarMaterialList); }
    }

    // Bar sizes
    public ReadOnlyCollection<BarSet> BarSizes
    {
      // The bar sets listed here are those built by FillUpUserFriendlyBarList: one per distinct
      // size string, with extra bend sets attached to entries of matching diameter.
      get { return new ReadOnlyCollection<BarSet>(m_BarDescriptionShapeList); }
    }

    // Hook angles
    public ReadOnlyCollection<RebarHook> HookAngles
    {
      // Always the four fixed hook entries that FillUpUserFriendlyBarList adds, once Initialize
      // has run.
      get { return new ReadOnlyCollection<RebarHook>(m_UserFriendlyBarList); }
    }

    /// <summary>
    /// get material from a bar shape description
    /// </summary>
    public SteelMaterial ResolveSteelGrade(BarSet barUsed)
    {
      if (null != barUsed)
      {
        // GetBar(0) expects the set to hold at least one bar.
        SteelMaterial barreq = barUsed.GetBar(0).GetMaterial() as SteelMaterial;
        if (null != barreq)
        {
          UpdateBarMaterialForContentGenerator(barreq);
          return barreq;
        }
      }
      return null;
    }

    /// <summary>
    /// Get bar descriptions with a special steel
    /// </summary>
    /// <summary>The content generator's bar type description takes the steel of the bar.</summary>
    private void UpdateBarMaterialForContentGenerator(SteelMaterial steel)
    {
      // CreateBarStoryHori, CreateBarStoryVert and GetHookLength each set Steel again before their
      // own lookups, so this value lasts only until the next of those calls.
      mREXRebarBarTypeDescription.Steel = steel.GetName();
    }

    /// <summary>
    /// True when the bar path runs along Z: its longest segment rises more than it moves in plan.
    /// </summary>
    private bool IsVertOrientation(XYZArray points)
    {
      double longest = -1.0;
      bool vertical = false;
      for (int i = 0; i < points.Size - 1; i++)
      {
        XYZ a = points[i];
        XYZ b = points[i + 1];
        double dx = b.X - a.X, dy = b.Y - a.Y, dz = b.Z - a.Z;
        double length = dx * dx + dy * dy + dz * dz;
        if (length > longest)
        {
          longest = length;
          // Vertical means the rise is larger than the horizontal run, so a segment at exactly 45
          // degrees counts as horizontal.
          vertical = Math.Abs(dz) > Math.Sqrt(dx * dx + dy * dy);
        }
      }
      return vertical;
    }

    /// <summary>An offset given as a part of the width, in the width's length.</summary>
    private static double ComputeOffset(double offset, double width)
    {
      return offset * width;
    }

    /// <summary>
    /// Scans all loaded type descriptions, compares steel names as strings, and builds a BarSet
    /// from each matching size and diameter. List.Contains relies on BarSet equality, so duplicates
    /// are removed only as far as that equality recognizes them. A steel with no matching
    /// description gives an empty list.
    /// </summary>
    public List<BarSet> GetBarSizesForSteel(SteelMaterial steel)
    {
      List<BarSet> barNames = new List<BarSet>();
      for (int i = 0; i < m_RebarBarTypeDescriptionList.Count; i++)
      {
        string steelname = m_RebarBarTypeDescriptionList[i].Steel;
        if (steel.GetName() == steelname)
        {
          BarSet currBarName = new BarSet(m_RebarBarTypeDescriptionList[i].BarSize, m_RebarBarTypeDescriptionList[i].BarDiameter);
          if (!barNames.Contains(currBarName))
          {
            barNames.Add(currBarName);
          }
        }
      }
      return barNames;
    }

    /// <summary>
    /// Get bend length related to the bar diameter
    /// </summary>
    public double CalculateBendLength(BarSet barUsed, RebarHook hookUsed)
    {
      double diameter = barUsed.Diameter();
      // This is pi times the bend diameter, the full circumference of the bend; a quarter of it is
      // the arc length of a 90-degree bend.
      double bend = 2.0 * Math.PI * barUsed.GetBar(0).GetBendDiameter() / 2.0;
      double bend_part = 0.25 * bend;

      if (diameter != 0.0)
      {
        // The result is a length in bar diameters: the helper's value for hook factor times
        // diameter, minus the quarter-bend arc, divided by the diameter. Example of the arc part:
        // a bend diameter of 0.1 gives a circumference of about 0.314, so about 0.0785 is
        // subtracted. A zero diameter returns 0 instead of dividing by zero.
        return (RebarMaterialHelper.BaseSectionDiameter(ThisContext, hookUsed.GetLengthFactor() * diameter) - bend_part) / diameter;
      }
      return 0.0;
    }

    /// <summary>
    /// Setting this only replaces the name; unlike SelectBarLibrary, it does not recompute the
    /// library name in BarLibraryName.
    /// </summary>
    public string DatabaseName
    {
      get { return this.mBarDatabaseName; }
      set { this.mBarDatabaseName = value; }
    }

    public string BarLibraryName
    {
      get { return this.mBarDatabaseNameBasic; }
      set { this.mBarDatabaseNameBasic = value; }
    }

    #region Public Methods
    /// <summary>
    /// Discards staged standard bars; indices returned by earlier AddStandardRebar calls no longer
    /// refer to anything.
    /// </summary>
    public void ClearStandardRebars()
    {
      if (null != this.m_aGeomBars)
        this.m_aGeomBars.Clear();
    }

    public void ClearSecondaryRebars()
    {
      if (null != this.m_aGeomRoundBars)
        this.m_aGeomRoundBars.Clear();
    }

    /// <summary>
    /// Discards staged continuous bars, invalidating indices returned by AddContinuousRebar.
    /// </summary>
    public void ClearContinuousRebars()
    {
      if (null != this.m_aGeomAreaBars)
        this.m_aGeomAreaBars.Clear();
    }

    /// <summary>
    /// Stages a polyline bar for a later UpdateStandardRebar call and returns its index. The first
    /// point converted from areaTopPts becomes the start point, and the end point is a copy of it,
    /// which later makes CreateBarStoryHori lay bars out on the normal side. Side Done selects the
    /// straight-segment path, and IsLocked true is passed on as the stirrup flag of both hooks.
    /// </summary>
    public virtual int AddStandardRebar(double[] roundTopPts, double[] areaTopPts, BarSet barUsed, RebarHook addr1, RebarHook addr2, ItemKind hs1, ItemKind hs2, RebarBend barType, String positionName)
    {
      BarSet[] barUsedAry = new BarSet[1] { barUsed };
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      ItemKind[] hookStateAry = new ItemKind[2] { hs1, hs2 };
      RebarBend[] hookTypeAry = new RebarBend[1] { barType };

      // The flat coordinate array is converted into points, but only the first of them is used.
      XYZArray pts = REXGeomUtility.XYZArrayConvert(areaTopPts);

      RebarBarData gBars = new RebarBarData();
      gBars.Side = StateKind.Done;
      gBars.StartPoint = pts[0];
      gBars.Points = REXGeomUtility.XYZArrayConvert(roundTopPts);
      gBars.Bars = diameterStirrupAry;
      gBars.HookKinds = hookStateAry;
      gBars.Segments = barUsedAry;
      gBars.Layouts = hookTypeAry;
      gBars.IsLocked = true;
      gBars.EndPoint = XyzExtensions.Copy(gBars.StartPoint);
      // The two extensions and the bend radius are converted in place through the helper even
      // though this overload never sets them, so they keep whatever RebarBarData starts with after
      // conversion.
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);
      // ConvertAISettingsType is applied after the raw points are stored, so the staged bar always
      // holds converted points.
      gBars.Points = ConvertAISettingsType(gBars.Points);
      gBars.Description = positionName;

      m_aGeomBars.Add(gBars);
      // The returned index is the bar's position in m_aGeomBars, and it stays valid only until a
      // clear call.
      return m_aGeomBars.Count - 1;
    }

    /// <summary>
    /// Same as the overload without a normal, except that the end point comes from the first point
    /// of the normal array. A different end point makes CreateBarStoryHori pass false for the
    /// normal side, and OffsetPoint works relative to it.
    /// </summary>
    public virtual int AddStandardRebar(double[] roundTopPts, double[] areaTopPts, BarSet barUsed, RebarHook addr1, RebarHook addr2, ItemKind hs1, ItemKind hs2, RebarBend barType, double[] normal, String positionName)
    {
      BarSet[] barUsedAry = new BarSet[1] { barUsed };
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      ItemKind[] hookStateAry = new ItemKind[2] { hs1, hs2 };
      RebarBend[] hookTypeAry = new RebarBend[1] { barType };

      XYZArray pts = REXGeomUtility.XYZArrayConvert(areaTopPts);

      RebarBarData gBars = new RebarBarData();
      gBars.Side = StateKind.Done;
      gBars.StartPoint = pts[0];
      gBars.Points = REXGeomUtility.XYZArrayConvert(roundTopPts);
      gBars.Bars = diameterStirrupAry;
      gBars.HookKinds = hookStateAry;
      gBars.Segments = barUsedAry;
      gBars.Layouts = hookTypeAry;
      gBars.IsLocked = true;
      gBars.EndPoint = REXGeomUtility.XYZArrayConvert(normal)[0];
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);
      gBars.Points = ConvertAISettingsType(gBars.Points);
      gBars.Description = positionName;

      m_aGeomBars.Add(gBars);
      return m_aGeomBars.Count - 1;
    }

    /// <summary>
    /// Point-object overload: the caller's array and start point are stored directly rather than
    /// converted from flat coordinates, before ConvertAISettingsType replaces Points.
    /// </summary>
    public virtual int AddStandardRebar(XYZArray roundTopPts, XYZ areaTopPt, BarSet barUsed, RebarHook addr1, RebarHook addr2, ItemKind hs1, ItemKind hs2, RebarBend barType, String positionName)
    {
      BarSet[] barUsedAry = new BarSet[1] { barUsed };
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      ItemKind[] hookStateAry = new ItemKind[2] { hs1, hs2 };
      RebarBend[] hookTypeAry = new RebarBend[1] { barType };

      RebarBarData gBars = new RebarBarData();
      gBars.Side = StateKind.Done;
      gBars.StartPoint = areaTopPt;
      gBars.Points = roundTopPts;
      gBars.Bars = diameterStirrupAry;
      gBars.HookKinds = hookStateAry;
      gBars.Segments = barUsedAry;
      gBars.Layouts = hookTypeAry;
      gBars.IsLocked = true;
      gBars.EndPoint = XyzExtensions.Copy(gBars.StartPoint);
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);
      gBars.Points = ConvertAISettingsType(gBars.Points);
      gBars.Description = positionName;

      m_aGeomBars.Add(gBars);
      return m_aGeomBars.Count - 1;
    }

    /// <summary>
    /// Point-object overload whose normal becomes the end point; as in the flat-array form, this
    /// decides the layout side in CreateBarStoryHori.
    /// </summary>
    public virtual int AddStandardRebar(XYZArray roundTopPts, XYZ areaTopPt, BarSet barUsed, RebarHook addr1, RebarHook addr2, ItemKind hs1, ItemKind hs2, RebarBend barType, XYZ normal, String positionName)
    {
      BarSet[] barUsedAry = new BarSet[1] { barUsed };
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      ItemKind[] hookStateAry = new ItemKind[2] { hs1, hs2 };
      RebarBend[] hookTypeAry = new RebarBend[1] { barType };

      RebarBarData gBars = new RebarBarData();
      gBars.Side = StateKind.Done;
      gBars.StartPoint = areaTopPt;
      gBars.Points = roundTopPts;
      gBars.Bars = diameterStirrupAry;
      gBars.HookKinds = hookStateAry;
      gBars.Segments = barUsedAry;
      gBars.Layouts = hookTypeAry;
      gBars.IsLocked = true;
      gBars.EndPoint = normal;
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);
      gBars.Points = ConvertAISettingsType(gBars.Points);
      gBars.Description = positionName;

      m_aGeomBars.Add(gBars);
      return m_aGeomBars.Count - 1;
    }

    /// <summary>
    /// Stages an arc-type bar: Side Active sends CreateBarStoryHori to its two-arc branch. There
    /// the first point is the centre, horifactor and vertfactor are the two bounding angles, and
    /// diameterRound is the arc radius.
    /// </summary>
    public virtual int AddStandardRebar(double[] roundTopPts, double horifactor, double vertfactor, double diameterRound, double[] areaTopPts, BarSet barUsed, RebarHook addr1, RebarHook addr2, ItemKind hs1, ItemKind hs2, RebarBend barType, String positionName)
    {
      BarSet[] barUsedAry = new BarSet[1] { barUsed };
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      ItemKind[] hookStateAry = new ItemKind[2] { hs1, hs2 };
      RebarBend[] hookTypeAry = new RebarBend[1] { barType };

      XYZArray pts = REXGeomUtility.XYZArrayConvert(areaTopPts);

      RebarBarData gBars = new RebarBarData();
      // Active, unlike Done in the polyline overloads, is the only switch between the arc and
      // straight-segment paths in CreateBarStoryHori.
      gBars.Side = StateKind.Active;
      gBars.StartPoint = pts[0];
      gBars.Points = REXGeomUtility.XYZArrayConvert(roundTopPts);
      gBars.LeftExtension = horifactor;
      gBars.RightExtension = vertfactor;
      gBars.BendRadius = diameterRound;
      gBars.Bars = diameterStirrupAry;
      gBars.HookKinds = hookStateAry;
      gBars.Segments = barUsedAry;
      gBars.Layouts = hookTypeAry;
      gBars.IsLocked = true;
      gBars.EndPoint = XyzExtensions.Copy(gBars.StartPoint);
      // The caller's angles go through the angle conversion and the radius through the section
      // conversion, in the same way the default values are handled in the polyline overloads.
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);
      gBars.Points = ConvertAISettingsType(gBars.Points);
      gBars.Description = positionName;

      m_aGeomBars.Add(gBars);
      return m_aGeomBars.Count - 1;
    }

    public virtual int AddStandardRebar(double[] roundTopPts, double horifactor, double vertfactor, double diameterRound, double[] areaTopPts, BarSet barUsed, RebarHook addr1, RebarHook addr2, ItemKind hs1, ItemKind hs2, RebarBend barType, double[] normal, String positionName)
    {
      BarSet[] barUsedAry = new BarSet[1] { barUsed };
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      ItemKind[] hookStateAry = new ItemKind[2] { hs1, hs2 };
      RebarBend[] hookTypeAry = new RebarBend[1] { barType };

      XYZArray pts = REXGeomUtility.XYZArrayConvert(areaTopPts);

      RebarBarData gBars = new RebarBarData();
      gBars.Side = StateKind.Active;
      gBars.StartPoint = pts[0];
      gBars.Points = REXGeomUtility.XYZArrayConvert(roundTopPts);
      gBars.LeftExtension = horifactor;
      gBars.RightExtension = vertfactor;
      gBars.BendRadius = diameterRound;
      gBars.Bars = diameterStirrupAry;
      gBars.HookKinds = hookStateAry;
      gBars.Segments = barUsedAry;
      gBars.Layouts = hookTypeAry;
      gBars.IsLocked = true;
      gBars.EndPoint = REXGeomUtility.XYZArrayConvert(normal)[0];
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);
      gBars.Points = ConvertAISettingsType(gBars.Points);
      gBars.Description = positionName;

      m_aGeomBars.Add(gBars);
      return m_aGeomBars.Count - 1;
    }

    /// <summary>
    /// A single centre point is wrapped in a one-point array, which is all the arc branch reads: it
    /// uses only Points[0].
    /// </summary>
    public virtual int AddStandardRebar(XYZ roundTopPts, double horifactor, double vertfactor, double diameterRound, XYZ areaTopPts, BarSet barUsed, RebarHook addr1, RebarHook addr2, ItemKind hs1, ItemKind hs2, RebarBend barType, String positionName)
    {
      BarSet[] barUsedAry = new BarSet[1] { barUsed };
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      ItemKind[] hookStateAry = new ItemKind[2] { hs1, hs2 };
      RebarBend[] hookTypeAry = new RebarBend[1] { barType };

      XYZArray aEndPt = new XYZArray();
      aEndPt.Append(roundTopPts);

      RebarBarData gBars = new RebarBarData();
      gBars.Side = StateKind.Active;
      gBars.StartPoint = areaTopPts;
      gBars.Points = aEndPt;
      gBars.LeftExtension = horifactor;
      gBars.RightExtension = vertfactor;
      gBars.BendRadius = diameterRound;
      gBars.Bars = diameterStirrupAry;
      gBars.HookKinds = hookStateAry;
      gBars.Segments = barUsedAry;
      gBars.Layouts = hookTypeAry;
      gBars.IsLocked = true;
      gBars.EndPoint = XyzExtensions.Copy(gBars.StartPoint);
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);
      gBars.Points = ConvertAISettingsType(gBars.Points);
      gBars.Description = positionName;

      m_aGeomBars.Add(gBars);
      return m_aGeomBars.Count - 1;
    }

    /// <summary>
    /// Arc-type staging with an explicit normal used as the end point, which affects the
    /// OffsetPoint centre shift and the layout side in CreateBarStoryHori.
    /// </summary>
    public virtual int AddStandardRebar(XYZ roundTopPts, double horifactor, double vertfactor, double diameterRound, XYZ areaTopPts, BarSet barUsed, RebarHook addr1, RebarHook addr2, ItemKind hs1, ItemKind hs2, RebarBend barType, XYZ normal, String positionName)
    {
      BarSet[] barUsedAry = new BarSet[1] { barUsed };
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      ItemKind[] hookStateAry = new ItemKind[2] { hs1, hs2 };
      RebarBend[] hookTypeAry = new RebarBend[1] { barType };

      XYZArray aEndPt = new XYZArray();
      aEndPt.Append(roundTopPts);

      RebarBarData gBars = new RebarBarData();
      gBars.Side = StateKind.Active;
      gBars.StartPoint = areaTopPts;
      gBars.Points = aEndPt;
      gBars.LeftExtension = horifactor;
      gBars.RightExtension = vertfactor;
      gBars.BendRadius = diameterRound;
      gBars.Bars = diameterStirrupAry;
      gBars.HookKinds = hookStateAry;
      gBars.Segments = barUsedAry;
      gBars.Layouts = hookTypeAry;
      gBars.IsLocked = true;
      gBars.EndPoint = normal;
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);
      gBars.Points = ConvertAISettingsType(gBars.Points);
      gBars.Description = positionName;

      m_aGeomBars.Add(gBars);
      return m_aGeomBars.Count - 1;
    }

    /// <summary>
    /// Same as AddStandardRebar but stored in m_aGeomAreaBars with IsLocked false, so the hooks and
    /// GetRebar receive a stirrup flag of false.
    /// </summary>
    public virtual int AddContinuousRebar(double[] roundTopPts, double[] areaTopPts, BarSet barUsed, RebarHook addr1, RebarHook addr2, ItemKind hs1, ItemKind hs2, RebarBend barType, String positionName)
    {
      BarSet[] barUsedAry = new BarSet[1] { barUsed };
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      ItemKind[] hookStateAry = new ItemKind[2] { hs1, hs2 };
      RebarBend[] hookTypeAry = new RebarBend[1] { barType };

      XYZArray pts = REXGeomUtility.XYZArrayConvert(areaTopPts);

      RebarBarData gBars = new RebarBarData();
      gBars.Side = StateKind.Done;
      gBars.StartPoint = pts[0];
      gBars.Points = REXGeomUtility.XYZArrayConvert(roundTopPts);
      gBars.Bars = diameterStirrupAry;
      gBars.HookKinds = hookStateAry;
      gBars.Segments = barUsedAry;
      gBars.Layouts = hookTypeAry;
      // IsLocked becomes both the Stirrup parameter of each hook type and an argument to GetRebar
      // when the bar is created.
      gBars.IsLocked = false;
      gBars.EndPoint = XyzExtensions.Copy(gBars.StartPoint);
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);
      gBars.Points = ConvertAISettingsType(gBars.Points);
      gBars.Description = positionName;

      m_aGeomAreaBars.Add(gBars);
      return m_aGeomAreaBars.Count - 1;
    }

    /// <summary>
    /// Continuous-bar staging whose end point comes from the first point of the normal array.
    /// </summary>
    public virtual int AddContinuousRebar(double[] roundTopPts, double[] areaTopPts, BarSet barUsed, RebarHook addr1, RebarHook addr2, ItemKind hs1, ItemKind hs2, RebarBend barType, double[] normal, String positionName)
    {
      BarSet[] barUsedAry = new BarSet[1] { barUsed };
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      ItemKind[] hookStateAry = new ItemKind[2] { hs1, hs2 };
      RebarBend[] hookTypeAry = new RebarBend[1] { barType };

      XYZArray pts = REXGeomUtility.XYZArrayConvert(areaTopPts);

      RebarBarData gBars = new RebarBarData();
      gBars.Side = StateKind.Done;
      gBars.StartPoint = pts[0];
      gBars.Points = REXGeomUtility.XYZArrayConvert(roundTopPts);
      gBars.Bars = diameterStirrupAry;
      gBars.HookKinds = hookStateAry;
      gBars.Segments = barUsedAry;
      gBars.Layouts = hookTypeAry;
      gBars.IsLocked = false;
      gBars.EndPoint = REXGeomUtility.XYZArrayConvert(normal)[0];
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);
      gBars.Points = ConvertAISettingsType(gBars.Points);
      gBars.Description = positionName;

      m_aGeomAreaBars.Add(gBars);
      return m_aGeomAreaBars.Count - 1;
    }

    /// <summary>
    /// Point-object continuous staging; the end point copies the start point, so bars later go on
    /// the normal side.
    /// </summary>
    public virtual int AddContinuousRebar(XYZArray roundTopPts, XYZ areaTopPt, BarSet barUsed, RebarHook addr1, RebarHook addr2, ItemKind hs1, ItemKind hs2, RebarBend barType, String positionName)
    {
      BarSet[] barUsedAry = new BarSet[1] { barUsed };
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      ItemKind[] hookStateAry = new ItemKind[2] { hs1, hs2 };
      RebarBend[] hookTypeAry = new RebarBend[1] { barType };

      RebarBarData gBars = new RebarBarData();
      gBars.Side = StateKind.Done;
      gBars.StartPoint = areaTopPt;
      gBars.Points = roundTopPts;
      gBars.Bars = diameterStirrupAry;
      gBars.HookKinds = hookStateAry;
      gBars.Segments = barUsedAry;
      gBars.Layouts = hookTypeAry;
      gBars.IsLocked = false;
      gBars.EndPoint = XyzExtensions.Copy(gBars.StartPoint);
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);
      gBars.Points = ConvertAISettingsType(gBars.Points);
      gBars.Description = positionName;

      m_aGeomAreaBars.Add(gBars);
      return m_aGeomAreaBars.Count - 1;
    }

    /// <summary>
    /// Point-object continuous staging with an explicit normal as the end point.
    /// </summary>
    public virtual int AddContinuousRebar(XYZArray roundTopPts, XYZ areaTopPt, BarSet barUsed, RebarHook addr1, RebarHook addr2, ItemKind hs1, ItemKind hs2, RebarBend barType, XYZ normal, String positionName)
    {
      BarSet[] barUsedAry = new BarSet[1] { barUsed };
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      ItemKind[] hookStateAry = new ItemKind[2] { hs1, hs2 };
      RebarBend[] hookTypeAry = new RebarBend[1] { barType };

      RebarBarData gBars = new RebarBarData();
      gBars.Side = StateKind.Done;
      gBars.StartPoint = areaTopPt;
      gBars.Points = roundTopPts;
      gBars.Bars = diameterStirrupAry;
      gBars.HookKinds = hookStateAry;
      gBars.Segments = barUsedAry;
      gBars.Layouts = hookTypeAry;
      gBars.IsLocked = false;
      gBars.EndPoint = normal;
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);
      gBars.Points = ConvertAISettingsType(gBars.Points);
      gBars.Description = positionName;

      m_aGeomAreaBars.Add(gBars);
      return m_aGeomAreaBars.Count - 1;
    }

    /// <summary>
    /// Creates the Rebar for a staged standard bar. spcAlg becomes the offset applied through
    /// OffsetPoint, spcNon the spacing between bars, and aryNumbers the bar count. A count of zero
    /// or less, or an index past the end, returns false without creating anything. A negative index
    /// is not caught by this test.
    /// </summary>
    public virtual bool UpdateStandardRebar(int nBarIdx, Element hostObj,
      double spcAlg, double spcNon, int aryNumbers)
    {
      if (aryNumbers > 0 && nBarIdx < m_aGeomBars.Count)
      {
        BarSegmentData vstoryparams = new BarSegmentData();
        vstoryparams.StartOffset = spcAlg;
        vstoryparams.EndOffset = spcNon;
        vstoryparams.Index = aryNumbers;

        // The host is written onto the staged bar itself, so it stays attached if the same index
        // is updated again.
        m_aGeomBars[nBarIdx].HostElement = hostObj;
        // Width, rotation, depth and origin are never set by this method; they are converted from
        // the values BarSegmentData starts with, and CreateBarStoryHori reads only the offsets and
        // the count.
        vstoryparams.Width = RebarMaterialHelper.InterfaceSectionChar(ThisContext, vstoryparams.Width);
        vstoryparams.EndOffset = RebarMaterialHelper.InterfaceSectionChar(ThisContext, vstoryparams.EndOffset);
        vstoryparams.StartOffset = RebarMaterialHelper.InterfaceSectionChar(ThisContext, vstoryparams.StartOffset);
        vstoryparams.Rotation = RebarMaterialHelper.InterfaceAngle(ThisContext, vstoryparams.Rotation);
        vstoryparams.Depth = RebarMaterialHelper.InterfaceAngle(ThisContext, vstoryparams.Depth);
        vstoryparams.Origin = ConvertAISettingsType(vstoryparams.Origin);
        // Layout is applied inside CreateBarStoryHori, so the returned flag reports whether the
        // element was created, not whether the layout succeeded.
        return CreateBarStoryHori(vstoryparams, m_aGeomBars[nBarIdx]);
      }
      return false;
    }

    /// <summary>
    /// Creates aryNumbers separate Rebar elements from one staged bar, each shifted by a growing
    /// offset in CreateBarStoryVert. cover_horz is the width that cover_vert (first offset) and
    /// cover_bar (step) are multiplied by. barOrient picks the sign of the shift. Only the first
    /// point of pt is used as the origin of the transform.
    /// </summary>
    public virtual bool UpdateStandardRebarCurve(int nBarIdx, Element hostObj, double[] pt, double cover_horz, double cover_vert, double cover_bar, int aryNumbers, ToggleState barOrient)
    {
      if (aryNumbers > 0 && nBarIdx < m_aGeomBars.Count)
      {
        XYZArray aGlobalPt = REXGeomUtility.XYZArrayConvert(pt);

        BarSegmentData vstoryparams = new BarSegmentData();
        vstoryparams.StartOffset = cover_vert;
        vstoryparams.EndOffset = cover_bar;
        vstoryparams.Index = aryNumbers;
        vstoryparams.Origin = aGlobalPt[0];
        vstoryparams.Width = cover_horz;
        // Shape is read in CreateBarStoryVert: Off makes every shift negative, and any other state
        // makes it positive.
        vstoryparams.Shape = barOrient;

        m_aGeomBars[nBarIdx].HostElement = hostObj;
        vstoryparams.Width = RebarMaterialHelper.InterfaceSectionChar(ThisContext, vstoryparams.Width);
        vstoryparams.EndOffset = RebarMaterialHelper.InterfaceSectionChar(ThisContext, vstoryparams.EndOffset);
        vstoryparams.StartOffset = RebarMaterialHelper.InterfaceSectionChar(ThisContext, vstoryparams.StartOffset);
        vstoryparams.Rotation = RebarMaterialHelper.InterfaceAngle(ThisContext, vstoryparams.Rotation);
        vstoryparams.Depth = RebarMaterialHelper.InterfaceAngle(ThisContext, vstoryparams.Depth);
        vstoryparams.Origin = ConvertAISettingsType(vstoryparams.Origin);
        return CreateBarStoryVert(vstoryparams, m_aGeomBars[nBarIdx]);
      }
      return false;
    }

    /// <summary>
    /// Same as the flat-array overload, with the origin point passed in directly.
    /// </summary>
    public virtual bool UpdateStandardRebarCurve(int nBarIdx, Element hostObj, XYZ pt, double cover_horz, double cover_vert, double cover_bar, int aryNumbers, ToggleState barOrient)
    {
      if (aryNumbers > 0 && nBarIdx < m_aGeomBars.Count)
      {
        BarSegmentData vstoryparams = new BarSegmentData();
        vstoryparams.StartOffset = cover_vert;
        vstoryparams.EndOffset = cover_bar;
        vstoryparams.Index = aryNumbers;
        vstoryparams.Origin = pt;
        vstoryparams.Width = cover_horz;
        vstoryparams.Shape = barOrient;

        m_aGeomBars[nBarIdx].HostElement = hostObj;
        vstoryparams.Width = RebarMaterialHelper.InterfaceSectionChar(ThisContext, vstoryparams.Width);
        vstoryparams.EndOffset = RebarMaterialHelper.InterfaceSectionChar(ThisContext, vstoryparams.EndOffset);
        vstoryparams.StartOffset = RebarMaterialHelper.InterfaceSectionChar(ThisContext, vstoryparams.StartOffset);
        vstoryparams.Rotation = RebarMaterialHelper.InterfaceAngle(ThisContext, vstoryparams.Rotation);
        vstoryparams.Depth = RebarMaterialHelper.InterfaceAngle(ThisContext, vstoryparams.Depth);
        vstoryparams.Origin = ConvertAISettingsType(vstoryparams.Origin);
        return CreateBarStoryVert(vstoryparams, m_aGeomBars[nBarIdx]);
      }
      return false;
    }

    /// <summary>
    /// Continuous-bar counterpart of UpdateStandardRebar, indexing m_aGeomAreaBars instead of
    /// m_aGeomBars.
    /// </summary>
    public virtual bool UpdateContinuousRebar(int nBarIdx, Element hostObj,
      double spcAlg, double spcNon, int aryNumbers)
    {
      if (aryNumbers > 0 && nBarIdx < m_aGeomAreaBars.Count)
      {
        BarSegmentData vstoryparams = new BarSegmentData();
        vstoryparams.StartOffset = spcAlg;
        vstoryparams.EndOffset = spcNon;
        vstoryparams.Index = aryNumbers;

        m_aGeomAreaBars[nBarIdx].HostElement = hostObj;
        vstoryparams.Width = RebarMaterialHelper.InterfaceSectionChar(ThisContext, vstoryparams.Width);
        vstoryparams.EndOffset = RebarMaterialHelper.InterfaceSectionChar(ThisContext, vstoryparams.EndOffset);
        vstoryparams.StartOffset = RebarMaterialHelper.InterfaceSectionChar(ThisContext, vstoryparams.StartOffset);
        vstoryparams.Rotation = RebarMaterialHelper.InterfaceAngle(ThisContext, vstoryparams.Rotation);
        vstoryparams.Depth = RebarMaterialHelper.InterfaceAngle(ThisContext, vstoryparams.Depth);
        vstoryparams.Origin = ConvertAISettingsType(vstoryparams.Origin);
        return CreateBarStoryHori(vstoryparams, m_aGeomAreaBars[nBarIdx]);
      }
      return false;
    }

    /// <summary>
    /// Continuous-bar counterpart of UpdateStandardRebarCurve, creating aryNumbers shifted copies
    /// from the staged entry in m_aGeomAreaBars.
    /// </summary>
    public virtual bool UpdateContinuousRebarCurve(int nBarIdx, Element hostObj, double[] pt, double cover_horz, double cover_vert, double cover_bar, int aryNumbers, ToggleState barOrient)
    {
      if (aryNumbers > 0 && nBarIdx < m_aGeomAreaBars.Count)
      {
        XYZArray aGlobalPt = REXGeomUtility.XYZArrayConvert(pt);

        BarSegmentData vstoryparams = new BarSegmentData();
        vstoryparams.StartOffset = cover_vert;
        vstoryparams.EndOffset = cover_bar;
        vstoryparams.Index = aryNumbers;
        vstoryparams.Origin = aGlobalPt[0];
        vstoryparams.Width = cover_horz;
        vstoryparams.Shape = barOrient;

        m_aGeomAreaBars[nBarIdx].HostElement = hostObj;
        vstoryparams.Width = RebarMaterialHelper.InterfaceSectionChar(ThisContext, vstoryparams.Width);
        vstoryparams.EndOffset = RebarMaterialHelper.InterfaceSectionChar(ThisContext, vstoryparams.EndOffset);
        vstoryparams.StartOffset = RebarMaterialHelper.InterfaceSectionChar(ThisContext, vstoryparams.StartOffset);
        vstoryparams.Rotation = RebarMaterialHelper.InterfaceAngle(ThisContext, vstoryparams.Rotation);
        vstoryparams.Depth = RebarMaterialHelper.InterfaceAngle(ThisContext, vstoryparams.Depth);
        vstoryparams.Origin = ConvertAISettingsType(vstoryparams.Origin);
        return CreateBarStoryVert(vstoryparams, m_aGeomAreaBars[nBarIdx]);
      }
      return false;
    }

    /// <summary>
    /// Continuous-bar counterpart with the origin point passed in directly.
    /// </summary>
    public virtual bool UpdateContinuousRebarCurve(int nBarIdx, Element hostObj, XYZ pt, double cover_horz, double cover_vert, double cover_bar, int aryNumbers, ToggleState barOrient)
    {
      if (aryNumbers > 0 && nBarIdx < m_aGeomAreaBars.Count)
      {
        BarSegmentData vstoryparams = new BarSegmentData();
        vstoryparams.StartOffset = cover_vert;
        vstoryparams.EndOffset = cover_bar;
        vstoryparams.Index = aryNumbers;
        vstoryparams.Origin = pt;
        vstoryparams.Width = cover_horz;
        vstoryparams.Shape = barOrient;

        m_aGeomAreaBars[nBarIdx].HostElement = hostObj;
        vstoryparams.Width = RebarMaterialHelper.InterfaceSectionChar(ThisContext, vstoryparams.Width);
        vstoryparams.EndOffset = RebarMaterialHelper.InterfaceSectionChar(ThisContext, vstoryparams.EndOffset);
        vstoryparams.StartOffset = RebarMaterialHelper.InterfaceSectionChar(ThisContext, vstoryparams.StartOffset);
        vstoryparams.Rotation = RebarMaterialHelper.InterfaceAngle(ThisContext, vstoryparams.Rotation);
        vstoryparams.Depth = RebarMaterialHelper.InterfaceAngle(ThisContext, vstoryparams.Depth);
        vstoryparams.Origin = ConvertAISettingsType(vstoryparams.Origin);
        return CreateBarStoryVert(vstoryparams, m_aGeomAreaBars[nBarIdx]);
      }
      return false;
    }

    /// <summary>
    /// Builds a polyline bar and creates it at once through the one-argument CreateBarStoryHori,
    /// without staging, offsets or a layout call, so exactly one Rebar results on success. The end
    /// point is not set here, and neither is IsLocked, so both keep the values RebarBarData starts
    /// with.
    /// </summary>
    public virtual bool AddRebarToHost(Element hostObj, double[] roundTopPts, double[] areaTopPts, BarSet barUsed, RebarHook addr1, RebarHook addr2, ItemKind hs1, ItemKind hs2, RebarBend barType, String positionName)
    {
      BarSet[] barUsedAry = new BarSet[1] { barUsed };
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      ItemKind[] hookStateAry = new ItemKind[2] { hs1, hs2 };
      RebarBend[] hookTypeAry = new RebarBend[1] { barType };

      XYZArray pts = REXGeomUtility.XYZArrayConvert(areaTopPts);

      RebarBarData gBars = new RebarBarData();
      gBars.Side = StateKind.Done;
      gBars.Points = REXGeomUtility.XYZArrayConvert(roundTopPts);
      gBars.StartPoint = pts[0];
      gBars.Bars = diameterStirrupAry;
      gBars.HookKinds = hookStateAry;
      gBars.Segments = barUsedAry;
      gBars.HostElement = hostObj;
      gBars.Layouts = hookTypeAry;
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);
      gBars.Points = ConvertAISettingsType(gBars.Points);
      gBars.Description = positionName;

      // The result is false when fewer than two distinct points remain or when no family type or
      // rebar can be obtained.
      return CreateBarStoryHori(gBars);
    }

    /// <summary>
    /// Point-object form of the immediate polyline creation, with IsLocked set to false.
    /// </summary>
    public virtual bool AddRebarToHost(Element hostObj, XYZArray roundTopPts, XYZ areaTopPt, BarSet barUsed, RebarHook addr1, RebarHook addr2, ItemKind hs1, ItemKind hs2, RebarBend barType, String positionName)
    {
      BarSet[] barUsedAry = new BarSet[1] { barUsed };
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      ItemKind[] hookStateAry = new ItemKind[2] { hs1, hs2 };
      RebarBend[] hookTypeAry = new RebarBend[1] { barType };

      RebarBarData gBars = new RebarBarData();
      gBars.Side = StateKind.Done;
      gBars.Points = roundTopPts;
      gBars.StartPoint = areaTopPt;
      gBars.Bars = diameterStirrupAry;
      gBars.HookKinds = hookStateAry;
      gBars.Segments = barUsedAry;
      gBars.HostElement = hostObj;
      gBars.Layouts = hookTypeAry;
      gBars.IsLocked = false;
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);
      gBars.Points = ConvertAISettingsType(gBars.Points);
      gBars.Description = positionName;

      return CreateBarStoryHori(gBars);
    }

    /// <summary>
    /// Side Active sends the one-argument CreateBarStoryHori to its arc branch, with diameterRound
    /// as the radius and the two extensions left at their converted start values.
    /// </summary>
    public virtual bool AddRebarToHost(Element hostObj, double[] roundTopPts, double diameterRound, double[] areaTopPts, BarSet barUsed, RebarHook addr1, RebarHook addr2, ItemKind hs1, ItemKind hs2, RebarBend barType, String positionName)
    {
      BarSet[] barUsedAry = new BarSet[1] { barUsed };
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      ItemKind[] hookStateAry = new ItemKind[2] { hs1, hs2 };
      RebarBend[] hookTypeAry = new RebarBend[1] { barType };

      XYZArray pts = REXGeomUtility.XYZArrayConvert(areaTopPts);

      RebarBarData gBars = new RebarBarData();
      gBars.Side = StateKind.Active;
      gBars.Points = REXGeomUtility.XYZArrayConvert(roundTopPts);
      gBars.StartPoint = pts[0];
      gBars.BendRadius = diameterRound;
      gBars.Bars = diameterStirrupAry;
      gBars.HookKinds = hookStateAry;
      gBars.Segments = barUsedAry;
      gBars.HostElement = hostObj;
      gBars.Layouts = hookTypeAry;
      gBars.IsLocked = false;
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);
      gBars.Points = ConvertAISettingsType(gBars.Points);
      gBars.Description = positionName;

      return CreateBarStoryHori(gBars);
    }

    /// <summary>
    /// Wraps the single centre point in an array, because the arc branch reads only Points[0].
    /// </summary>
    public virtual bool AddRebarToHost(Element hostObj, XYZ roundTopPts, double diameterRound, XYZ areaTopPts, BarSet barUsed, RebarHook addr1, RebarHook addr2, ItemKind hs1, ItemKind hs2, RebarBend barType, String positionName)
    {
      BarSet[] barUsedAry = new BarSet[1] { barUsed };
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      ItemKind[] hookStateAry = new ItemKind[2] { hs1, hs2 };
      RebarBend[] hookTypeAry = new RebarBend[1] { barType };

      XYZArray arrayPts = new XYZArray();
      arrayPts.Append(roundTopPts);

      RebarBarData gBars = new RebarBarData();
      gBars.Side = StateKind.Active;
      gBars.Points = arrayPts;
      gBars.StartPoint = areaTopPts;
      gBars.BendRadius = diameterRound;
      gBars.Bars = diameterStirrupAry;
      gBars.HookKinds = hookStateAry;
      gBars.Segments = barUsedAry;
      gBars.HostElement = hostObj;
      gBars.Layouts = hookTypeAry;
      gBars.IsLocked = false;
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);
      gBars.Points = ConvertAISettingsType(gBars.Points);
      gBars.Description = positionName;

      return CreateBarStoryHori(gBars);
    }

    /// <summary>
    /// Describes a single circular arc: radius goes to Width, startAngle to Depth and endAngle to
    /// Rotation, and the centre is the first point of roundTopPts. The bar data and the arc
    /// description are both passed to CreateBarStoryRound.
    /// </summary>
    public virtual bool AddArcRebar(Element hostObj, double[] roundTopPts, double[] areaTopPts, double radius, double startAngle, double endAngle, ToggleState barOrient, BarSet barUsed, RebarHook addr1, RebarHook addr2, ItemKind hs1, ItemKind hs2, RebarBend barType)
    {
      BarSet[] barUsedAry = new BarSet[1] { barUsed };
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      ItemKind[] hookStateAry = new ItemKind[2] { hs1, hs2 };
      RebarBend[] hookTypeAry = new RebarBend[1] { barType };

      XYZArray roundbarsPts = REXGeomUtility.XYZArrayConvert(areaTopPts);
      XYZArray outerpts = REXGeomUtility.XYZArrayConvert(roundTopPts);

      BarSegmentData gbarround = new BarSegmentData();
      gbarround.Width = radius;
      gbarround.Shape = barOrient;
      gbarround.Origin = outerpts[0];
      gbarround.Depth = startAngle;
      gbarround.Rotation = endAngle;
      // StartOffset and EndOffset are converted from their start values although this method never
      // sets them.
      gbarround.Width = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gbarround.Width);
      gbarround.EndOffset = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gbarround.EndOffset);
      gbarround.StartOffset = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gbarround.StartOffset);
      gbarround.Rotation = RebarMaterialHelper.InterfaceAngle(ThisContext, gbarround.Rotation);
      gbarround.Depth = RebarMaterialHelper.InterfaceAngle(ThisContext, gbarround.Depth);
      gbarround.Origin = ConvertAISettingsType(gbarround.Origin);

      RebarBarData gBars = new RebarBarData();
      gBars.Side = StateKind.Done;
      gBars.StartPoint = roundbarsPts[0];
      gBars.Points = REXGeomUtility.XYZArrayConvert(roundTopPts);
      gBars.Bars = diameterStirrupAry;
      gBars.HookKinds = hookStateAry;
      gBars.Segments = barUsedAry;
      gBars.Layouts = hookTypeAry;
      gBars.HostElement = hostObj;
      gBars.IsLocked = false;
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);
      gBars.Points = ConvertAISettingsType(gBars.Points);

      return CreateBarStoryRound(gbarround, gBars);
    }

    /// <summary>
    /// Point-object form of AddArcRebar, with the centre taken from roundTopPts and the start point
    /// from areaTopPts.
    /// </summary>
    public virtual bool AddArcRebar(Element hostObj, XYZ roundTopPts, XYZ areaTopPts, double radius, double startAngle, double endAngle, ToggleState barOrient, BarSet barUsed, RebarHook addr1, RebarHook addr2, ItemKind hs1, ItemKind hs2, RebarBend barType)
    {
      BarSet[] barUsedAry = new BarSet[1] { barUsed };
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      ItemKind[] hookStateAry = new ItemKind[2] { hs1, hs2 };
      RebarBend[] hookTypeAry = new RebarBend[1] { barType };

      XYZArray aryPts = new XYZArray();
      aryPts.Append(roundTopPts);

      BarSegmentData gbarround = new BarSegmentData();
      gbarround.Width = radius;
      gbarround.Shape = barOrient;
      gbarround.Origin = aryPts[0];
      gbarround.Depth = startAngle;
      gbarround.Rotation = endAngle;
      gbarround.Width = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gbarround.Width);
      gbarround.EndOffset = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gbarround.EndOffset);
      gbarround.StartOffset = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gbarround.StartOffset);
      gbarround.Rotation = RebarMaterialHelper.InterfaceAngle(ThisContext, gbarround.Rotation);
      gbarround.Depth = RebarMaterialHelper.InterfaceAngle(ThisContext, gbarround.Depth);
      gbarround.Origin = ConvertAISettingsType(gbarround.Origin);

      RebarBarData gBars = new RebarBarData();
      gBars.Side = StateKind.Done;
      gBars.StartPoint = areaTopPts;
      gBars.Points = aryPts;
      gBars.Bars = diameterStirrupAry;
      gBars.HookKinds = hookStateAry;
      gBars.Segments = barUsedAry;
      gBars.Layouts = hookTypeAry;
      gBars.HostElement = hostObj;
      gBars.IsLocked = false;
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);

      return CreateBarStoryRound(gbarround, gBars);
    }

    /// <summary>
    /// Builds one area reinforcement over the closed outline in roundTopPts. Index 0 of the bar and
    /// bend arrays describes the first layer direction and index 1 the second, and nDirection equal
    /// to 2 also enables the bottom layers. The two cover values, after conversion, are what
    /// CreateAreaReinforcement applies as the spacings of direction 1 and 2.
    /// </summary>
    public virtual bool AddAreaRebar(Element hostObj, double[] roundTopPts, double[] normal, double cover_horz, double cover_vert, BarSet barUsed, BarSet barUsed2, RebarHook addr1, RebarHook addr2, int nDirection, RebarBend barType1, RebarBend barType2)
    {
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      BarSet[] barUsedAry = new BarSet[2] { barUsed, barUsed2 };
      RebarBend[] hookTypeAry = new RebarBend[2] { barType1, barType2 };

      // Only the first point of the normal array is kept, as the start point.
      XYZArray pts = REXGeomUtility.XYZArrayConvert(normal);

      RebarBarData gBars = new RebarBarData();
      gBars.Side = StateKind.Done;
      gBars.StartPoint = pts[0];
      gBars.Points = REXGeomUtility.XYZArrayConvert(roundTopPts);
      gBars.Bars = diameterStirrupAry;
      gBars.Segments = barUsedAry;
      gBars.Layouts = hookTypeAry;
      gBars.HostElement = hostObj;
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);
      gBars.Points = ConvertAISettingsType(gBars.Points);
      cover_horz = RebarMaterialHelper.InterfaceSectionChar(ThisContext, cover_horz);
      cover_vert = RebarMaterialHelper.InterfaceSectionChar(ThisContext, cover_vert);

      // The result is true whenever the outline is processed, since CreateAreaReinforcement has no
      // false path.
      return CreateAreaReinforcement(gBars, cover_horz, cover_vert, nDirection);
    }

    /// <summary>
    /// Point-object form of AddAreaRebar, with the normal point stored as the start point.
    /// </summary>
    public virtual bool AddAreaRebar(Element hostObj, XYZArray roundTopPts, XYZ normal, double cover_horz, double cover_vert, BarSet barUsed, BarSet barUsed2, RebarHook addr1, RebarHook addr2, int nDirection, RebarBend barType1, RebarBend barType2)
    {
      RebarHook[] diameterStirrupAry = new RebarHook[2] { addr1, addr2 };
      BarSet[] barUsedAry = new BarSet[2] { barUsed, barUsed2 };
      RebarBend[] hookTypeAry = new RebarBend[2] { barType1, barType2 };

      RebarBarData gBars = new RebarBarData();
      gBars.Side = StateKind.Done;
      gBars.StartPoint = normal;
      gBars.Points = roundTopPts;
      gBars.Bars = diameterStirrupAry;
      gBars.Segments = barUsedAry;
      gBars.Layouts = hookTypeAry;
      gBars.HostElement = hostObj;
      gBars.RightExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.RightExtension);
      gBars.LeftExtension = RebarMaterialHelper.InterfaceAngle(ThisContext, gBars.LeftExtension);
      gBars.BendRadius = RebarMaterialHelper.InterfaceSectionChar(ThisContext, gBars.BendRadius);
      gBars.Points = ConvertAISettingsType(gBars.Points);
      cover_horz = RebarMaterialHelper.InterfaceSectionChar(ThisContext, cover_horz);
      cover_vert = RebarMaterialHelper.InterfaceSectionChar(ThisContext, cover_vert);

      return CreateAreaReinforcement(gBars, cover_horz, cover_vert, nDirection);
    }

    #endregion

    #region Private Methods

    /// <summary>
    /// Creates one Rebar from a staged bar and lays it out as a set. Side Done turns the point list
    /// into straight segments, moved by OffsetPoint using the start offset; any other side builds
    /// two arcs around Points[0] for a round bar. The bar type is then looked up from the current
    /// steel and size, hook types are classified from the hook angles, and the converter creates
    /// the element, which is laid out with Index bars at EndOffset spacing.
    /// </summary>
    private bool CreateBarStoryHori(BarSegmentData vstoryParams, RebarBarData barItem)
    {
      CurveArray arcs = new CurveArray();
      Element hostObj = barItem.HostElement;

      // lsB is the bar diameter and d1 the bend diameter of the first layout; the arc branch
      // combines them into its end clearance.
      double lsB = barItem.Segments[0].Diameter();
      double d1 = barItem.Layouts[0].GetBendDiameter();

      List<REXxyz> list = new List<REXxyz>();
      REXxyz refpt = new REXxyz();
      double dOffset = 0.0;

      bool lsJ = false;

      if (barItem.Side == StateKind.Done)
      {
        // Vertical bars have their hooked ends pushed outward by half a bar diameter; other
        // orientations leave the ends as given.
        bool vert_orient = IsVertOrientation(barItem.Points);

        for (int i = 0; i < barItem.Points.Size - 1; i++)
        {
          int n = i + 1;
          XYZ pk = barItem.Points[i];
          XYZ p0 = barItem.Points[n];
          if (i == 0)
          {
            // With cover set to -lsB, ExtendEndPoint moves the point away from its neighbour by
            // lsB/2 when a start hook exists. Example: lsB 0.02, a start at (0,0,0) and a next
            // point at (0,0,1) give (0,0,-0.01).
            pk = ExtendEndPoint(pk, p0, barItem.Bars[0], vert_orient ? -lsB : 0.0);
          }
          // With only two points, the single segment is both first and last, so both of its ends
          // can be moved.
          if (i == barItem.Points.Size - 2)
          {
            p0 = ExtendEndPoint(p0, pk, barItem.Bars[1], vert_orient ? -lsB : 0.0);
          }
          // Segments whose ends coincide are skipped, so repeated points add neither a line nor a
          // vertex.
          if (!CheckPtEquality(pk, p0))
          {
            pk = OffsetPoint(barItem.EndPoint, pk, vstoryParams.StartOffset);
            p0 = OffsetPoint(barItem.EndPoint, p0, vstoryParams.StartOffset);

            Line l = mCreApp.NewLineBound(pk, p0);
            arcs.Append(l);

            // The first kept segment contributes both ends and each later one only its end, so the
            // list is the chain of vertices multiplied by 0.3048, the feet-to-metre factor.
            if (list.Count == 0)
            {
              list.Add(new REXxyz(pk.X * 0.3048, pk.Y * 0.3048, pk.Z * 0.3048));
              list.Add(new REXxyz(p0.X * 0.3048, p0.Y * 0.3048, p0.Z * 0.3048));
            }
            else
              list.Add(new REXxyz(p0.X * 0.3048, p0.Y * 0.3048, p0.Z * 0.3048));
          }
        }
      }
      else
      {
        lsJ = true;
        // The X and Y unit axes passed to NewArc put the arcs in a plane parallel to XY through
        // the centre.
        XYZ vertex = new XYZ(1.0, 0.0, 0.0);
        XYZ b0 = new XYZ(0.0, 1.0, 0.0);

        XYZ center = barItem.Points[0];
        // The centre is moved by the same OffsetPoint step that the polyline branch applies to its
        // points, and is kept in metres as refpt for GetRoundRebar.
        center = OffsetPoint(barItem.EndPoint, center, vstoryParams.StartOffset);
        refpt = new REXxyz(center.X * 0.3048, center.Y * 0.3048, center.Z * 0.3048);

        // Clearance at each end: half the bend diameter plus the bar diameter.
        double diameter = d1 / 2.0 + lsB;
        double radius = 0.0;
        double cover = barItem.LeftExtension;
        double horiz_factor = barItem.RightExtension;
        // Swapped so that cover holds the smaller angle and horiz_factor the larger one.
        if (cover > horiz_factor)
        {
          horiz_factor = barItem.LeftExtension;
          cover = barItem.RightExtension;
        }

        // Arc length in metres between the original two angles. Example: angles 0 and pi/2 with a
        // radius of 1 give about 1.5708 times 0.3048, roughly 0.479.
        dOffset = Math.Abs(horiz_factor - cover) * barItem.BendRadius * 0.3048;
        // The angle that a chord of length diameter subtends on the bend circle. Example: diameter
        // 0.2 on radius 1 gives 2*asin(0.1), about 0.2003 rad. Half the diameter must not exceed
        // BendRadius, since Math.Asin returns NaN outside -1 to 1.
        if (barItem.BendRadius != 0.0)
          radius = Math.Asin((diameter / 2.0) / barItem.BendRadius) * 2.0;

        // Each end that has a hook is widened by that angle, the start backwards and the end
        // forwards.
        if (null != barItem.Bars[0])
          cover -= radius;
        if (null != barItem.Bars[1])
          horiz_factor += radius;

        // Negative angles are wrapped up by one turn, so both lie in 0 to 2pi before they are
        // compared.
        if (cover < 0.0)
          cover += 2.0 * Math.PI;
        if (horiz_factor < 0.0)
          horiz_factor += 2.0 * Math.PI;

        // When the wrapped start is past the end, the end moves one turn further, so the sweep
        // runs counter-clockwise from start to end.
        if (cover > horiz_factor)
          horiz_factor = horiz_factor + Math.PI * 2.0;

        // alpha lies opposite the midpoint of the span. Example with no hooks: cover 0 and
        // horiz_factor pi/2 give alpha = pi/4 + pi = 5pi/4.
        double alpha = cover + (horiz_factor - cover) / 2.0 + Math.PI;

        // The end becomes 2*alpha - cover, so the two arcs have equal sweeps whose sum is the span
        // plus a full turn. In the example the end is 5pi/2, and the arcs run 0 to 5pi/4 and 5pi/4
        // to 5pi/2, together 450 degrees.
        horiz_factor = alpha + (alpha - cover);

        Arc arc1 = mCreApp.NewArc(center, barItem.BendRadius, cover, alpha, vertex, b0);
        arcs.Append(arc1);
        Arc arc2 = mCreApp.NewArc(center, barItem.BendRadius, alpha, horiz_factor, vertex, b0);
        arcs.Append(arc2);
        // The hook kinds the caller passed are overwritten for arc bars: the start becomes Outer
        // and the end Inner.
        barItem.HookKinds[0] = ItemKind.Outer;
        barItem.HookKinds[1] = ItemKind.Inner;
      }

      // An empty curve array means no segment survived. The curves themselves are not handed on;
      // the converter receives list or refpt.
      if (arcs.Size == 0)
        return false;

      // generate bar and set parameters
      Rebar rebar = null;
      // The polyline path creates a bar only when at least two vertices were collected; otherwise
      // rebar stays null and the method returns false below.
      if (!lsJ)
      {
        // The shared description is set to this bar's steel and size right before the lookup,
        // because GetFamily reads whatever values it currently holds.
        mREXRebarBarTypeDescription.Steel = barItem.Layouts[0].GetMaterial().GetName();
        mREXRebarBarTypeDescription.BarSize = barItem.Segments[0].GetValue();
        REXFamilyType items = mREXFamilyConverter.GetFamily(mREXRebarBarTypeDescription,
                EElementType.Bar,
                EMaterial.Rebar,
                ECategoryType.Reinforcing_Bars);
        REXFamilyType_RebarBarType itemType = items as REXFamilyType_RebarBarType;
        if (list.Count > 1)
        {
          // Hook angles within 0.001 rad of 90, 135 or 180 degrees, sign ignored, map to those
          // types; anything else maps to 0, the same as having no hook. Example: -1.5705 differs
          // from pi/2 by about 0.0003 and gives EHA_90, while 60 degrees gives EHA_0.
          double bitunit = 0.001;
          REXFamilyType_RebarHook aStartRebarHookType = new REXFamilyType_RebarHook();
          aStartRebarHookType.Parameters.Stirrup = barItem.IsLocked;
          aStartRebarHookType.Parameters.Seismic = false;
          // Only an explicit Left orientation gives a left hook; every other orientation value
          // becomes Right.
          aStartRebarHookType.Parameters.HookOrient = barItem.GetHookOrientation(0) == RebarHookOrientation.Left ? EHookOrient.Left : EHookOrient.Right;
          if (barItem.Bars[0] == null)
            aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_0;
          else if (Math.Abs(Math.Abs(barItem.Bars[0].GetAngle()) - Math.PI / 2) < bitunit)
            aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_90;
          else if (Math.Abs(Math.Abs(barItem.Bars[0].GetAngle()) - 3 * Math.PI / 4) < bitunit)
            aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_135;
          else if (Math.Abs(Math.Abs(barItem.Bars[0].GetAngle()) - Math.PI) < bitunit)
            aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_180;
          else
            aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_0;

          REXFamilyType_RebarHook aEndRebarHookType = new REXFamilyType_RebarHook();
          aEndRebarHookType.Parameters.Stirrup = barItem.IsLocked;
          aEndRebarHookType.Parameters.Seismic = false;
          aEndRebarHookType.Parameters.HookOrient = barItem.GetHookOrientation(1) == RebarHookOrientation.Left ? EHookOrient.Left : EHookOrient.Right;
          if (barItem.Bars[1] == null)
            aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_0;
          else if (Math.Abs(Math.Abs(barItem.Bars[1].GetAngle()) - Math.PI / 2) < bitunit)
            aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_90;
          else if (Math.Abs(Math.Abs(barItem.Bars[1].GetAngle()) - 3 * Math.PI / 4) < bitunit)
            aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_135;
          else if (Math.Abs(Math.Abs(barItem.Bars[1].GetAngle()) - Math.PI) < bitunit)
            aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_180;
          else
            aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_0;

          // The start point is passed as it is, without the 0.3048 scaling applied to the vertex
          // list.
          REXxyz e332 = new REXxyz(barItem.StartPoint.X, barItem.StartPoint.Y, barItem.StartPoint.Z);
          REXFamilyType_Rebar bar = null;
          if (null != itemType)
          {
            bar = mREXFamilyConverter.GetRebar(list, e332,
              itemType, barItem.IsLocked, aStartRebarHookType,
              aEndRebarHookType, mBarDatabaseNameBasic,
              barItem.Description);
          }
          // A missing bar type or a refused conversion returns false before any element is
          // created.
          if (null == bar)
            return false;
          // When the converter reports the bar as inversed, the negated start point is written
          // back to the staged bar. This persists for later updates and also feeds the layout-side
          // test below.
          if (bar.Inversed)
          {
            barItem.StartPoint = REXGeomUtility.MultiplyVector(barItem.StartPoint, -1.0);
          }
          rebar = mRVTFamilyConverter.CreateRebar(bar, hostObj);
        }
      }
      else
      {
        mREXRebarBarTypeDescription.Steel = barItem.Layouts[0].GetMaterial().GetName();
        mREXRebarBarTypeDescription.BarSize = barItem.Segments[0].GetValue();
        REXFamilyType items = mREXFamilyConverter.GetFamily(mREXRebarBarTypeDescription,
                EElementType.Bar,
                EMaterial.Rebar,
                ECategoryType.Reinforcing_Bars);
        REXFamilyType_RebarBarType itemType = items as REXFamilyType_RebarBarType;
        // Same 0.001 rad tolerance for classifying hook angles as in the polyline branch.
        double edu = 0.001;
        REXFamilyType_RebarHook aStartRebarHookType = new REXFamilyType_RebarHook();
        aStartRebarHookType.Parameters.Stirrup = barItem.IsLocked;
        aStartRebarHookType.Parameters.Seismic = false;
        aStartRebarHookType.Parameters.HookOrient = barItem.GetHookOrientation(0) == RebarHookOrientation.Left ? EHookOrient.Left : EHookOrient.Right;
        if (barItem.Bars[0] == null)
          aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_0;
        else if (Math.Abs(Math.Abs(barItem.Bars[0].GetAngle()) - Math.PI / 2) < edu)
          aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_90;
        else if (Math.Abs(Math.Abs(barItem.Bars[0].GetAngle()) - 3 * Math.PI / 4) < edu)
          aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_135;
        else if (Math.Abs(Math.Abs(barItem.Bars[0].GetAngle()) - Math.PI) < edu)
          aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_180;
        else
          aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_0;

        REXFamilyType_RebarHook aEndRebarHookType = new REXFamilyType_RebarHook();
        aEndRebarHookType.Parameters.Stirrup = barItem.IsLocked;
        aEndRebarHookType.Parameters.Seismic = false;
        aEndRebarHookType.Parameters.HookOrient = barItem.GetHookOrientation(1) == RebarHookOrientation.Left ? EHookOrient.Left : EHookOrient.Right;
        if (barItem.Bars[1] == null)
          aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_0;
        else if (Math.Abs(Math.Abs(barItem.Bars[1].GetAngle()) - Math.PI / 2) < edu)
          aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_90;
        else if (Math.Abs(Math.Abs(barItem.Bars[1].GetAngle()) - 3 * Math.PI / 4) < edu)
          aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_135;
        else if (Math.Abs(Math.Abs(barItem.Bars[1].GetAngle()) - Math.PI) < edu)
          aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_180;
        else
          aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_0;

        REXxyz e332 = new REXxyz(barItem.StartPoint.X, barItem.StartPoint.Y, barItem.StartPoint.Z);
        REXFamilyType_Rebar bar = null;
        if (null != itemType)
        {
          // The round bar is described by its centre in metres, a diameter of twice BendRadius in
          // metres, and dOffset, the arc length between the original angles.
          bar = mREXFamilyConverter.GetRoundRebar(refpt, e332,
            2.0 * barItem.BendRadius * 0.3048, dOffset, itemType, barItem.IsLocked,
            aStartRebarHookType, aEndRebarHookType);
        }
        if (null == bar)
          return false;
        if (bar.Inversed)
        {
          barItem.StartPoint = REXGeomUtility.MultiplyVector(barItem.StartPoint, -1.0);
        }
        rebar = mRVTFamilyConverter.CreateRebar(bar, hostObj);
      }
      // Also reached when the polyline had fewer than two vertices, because rebar was never
      // assigned.
      if (null == rebar)
        return false;
      bool bIsrebarStart = true;
      // Bars go on the normal side only when start and end point coincide, which is the case for
      // staged bars whose end point was copied from the start point and never flipped.
      if (!REXGeomUtility.CheckTheSamePoint(barItem.StartPoint, barItem.EndPoint))
        bIsrebarStart = false;
      // The layout is applied after creation; if Revit rejects it, SetRebarLayout swallows the
      // error and the bar keeps its default layout.
      SetRebarLayout(rebar, vstoryParams.Index, vstoryParams.EndOffset, bIsrebarStart);
      mRebarList.Add(rebar);
      return true;
    }

    /// <summary>
    /// Creates Index separate Rebar elements from one staged bar. Each copy moves the points about
    /// Origin by a signed offset that grows by a fixed step. Example: Width 2, StartOffset 0.1,
    /// EndOffset 0.25, Index 3 and Shape On give offsets 0.2, 0.7 and 1.2; with Shape Off they are
    /// -0.2, -0.7 and -1.2.
    /// </summary>
    private bool CreateBarStoryVert(BarSegmentData vstoryParams, RebarBarData barItem)
    {
      Element hostObj = barItem.HostElement;
      CurveArray arcs = new CurveArray();

      bool vert_orient = IsVertOrientation(barItem.Points);

      double lsB = barItem.Segments[0].Diameter();

      // lsk is -1 only for ToggleState.Off; every other state shifts in the positive direction.
      int lsk = vstoryParams.Shape == ToggleState.Off ? -1 : 1;

      double fni = vstoryParams.Width;
      double pos = ComputeOffset(vstoryParams.EndOffset, fni);
      double fnq = ComputeOffset(vstoryParams.StartOffset, fni);
      XYZ origin = vstoryParams.Origin;

      List<REXxyz> list = new List<REXxyz>();

      for (int i = 0; i < vstoryParams.Index; i++)
      {
        // The reference point is transformed with the same offset but without being shifted about
        // the origin as the bar points are.
        XYZ refpt = REXGeomUtility.TransofrmSinglePtFlat2Global(barItem.StartPoint, lsk * fnq);
        // Curves and vertices are rebuilt for each copy, so every Rebar gets only its own
        // geometry.
        arcs.Clear();
        list.Clear();
        for (int j = 0; j < barItem.Points.Size - 1; j++)
        {
          int n = j + 1;

          XYZ pk = XyzExtensions.Copy(barItem.Points[j]);
          XYZ p0 = XyzExtensions.Copy(barItem.Points[n]);

          // Subtracting the origin, transforming and adding it back applies
          // TransofrmSinglePtFlat2Global relative to Origin rather than to the global origin.
          pk = REXGeomUtility.SubXYZ(pk, origin);
          p0 = REXGeomUtility.SubXYZ(p0, origin);
          pk = REXGeomUtility.TransofrmSinglePtFlat2Global(pk, lsk * fnq);
          p0 = REXGeomUtility.TransofrmSinglePtFlat2Global(p0, lsk * fnq);
          pk = REXGeomUtility.AddXYZ(pk, origin);
          p0 = REXGeomUtility.AddXYZ(p0, origin);

          // Here the end adjustment applies only to bars that are not vertical, and with +lsB the
          // hooked end moves toward its neighbour by half a bar diameter. Example: lsB 0.02 moves
          // (0,0,0) toward (1,0,0) to (0.01,0,0).
          if (j == 0 && !vert_orient)
          {
            pk = ExtendEndPoint(pk, p0, barItem.Bars[0], lsB);
          }
          if (j == barItem.Points.Size - 2 && !vert_orient)
          {
            p0 = ExtendEndPoint(p0, pk, barItem.Bars[1], lsB);
          }
          if (!CheckPtEquality(pk, p0))
          {
            // Coordinates are rounded to nine decimals so that tiny floating-point differences
            // from the transform do not reach the line or the converter.
            pk = new XYZ(Math.Round(pk.X, 9), Math.Round(pk.Y, 9), Math.Round(pk.Z, 9));
            p0 = new XYZ(Math.Round(p0.X, 9), Math.Round(p0.Y, 9), Math.Round(p0.Z, 9));

            Line line = mCreApp.NewLineBound(pk, p0);
            arcs.Append(line);

            if (list.Count == 0)
            {
              list.Add(new REXxyz(pk.X * 0.3048, pk.Y * 0.3048, pk.Z * 0.3048));
              list.Add(new REXxyz(p0.X * 0.3048, p0.Y * 0.3048, p0.Z * 0.3048));
            }
            else
              list.Add(new REXxyz(p0.X * 0.3048, p0.Y * 0.3048, p0.Z * 0.3048));
          }
        }
        // A copy with no usable segment ends the whole call with false; Rebar elements made for
        // earlier copies stay in mRebarList.
        if (arcs.Size == 0)
          return false;

        // generate bar and set parameters
        Rebar rebar = null;
        mREXRebarBarTypeDescription.Steel = barItem.Layouts[0].GetMaterial().GetName();
        mREXRebarBarTypeDescription.BarSize = barItem.Segments[0].GetValue();

        REXFamilyType items = mREXFamilyConverter.GetFamily(mREXRebarBarTypeDescription,
                EElementType.Bar,
                EMaterial.Rebar,
                ECategoryType.Reinforcing_Bars);
        REXFamilyType_RebarBarType itemType = items as REXFamilyType_RebarBarType;
        if (list.Count > 1)
        {
          double bitunit = 0.001;
          REXFamilyType_RebarHook aStartRebarHookType = new REXFamilyType_RebarHook();
          aStartRebarHookType.Parameters.Stirrup = barItem.IsLocked;
          aStartRebarHookType.Parameters.Seismic = false;
          aStartRebarHookType.Parameters.HookOrient = barItem.GetHookOrientation(0) == RebarHookOrientation.Left ? EHookOrient.Left : EHookOrient.Right;
          if (barItem.Bars[0] == null)
            aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_0;
          else if (Math.Abs(Math.Abs(barItem.Bars[0].GetAngle()) - Math.PI / 2) < bitunit)
            aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_90;
          else if (Math.Abs(Math.Abs(barItem.Bars[0].GetAngle()) - 3 * Math.PI / 4) < bitunit)
            aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_135;
          else if (Math.Abs(Math.Abs(barItem.Bars[0].GetAngle()) - Math.PI) < bitunit)
            aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_180;
          else
            aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_0;

          REXFamilyType_RebarHook aEndRebarHookType = new REXFamilyType_RebarHook();
          aEndRebarHookType.Parameters.Stirrup = barItem.IsLocked;
          aEndRebarHookType.Parameters.Seismic = false;
          aEndRebarHookType.Parameters.HookOrient = barItem.GetHookOrientation(1) == RebarHookOrientation.Left ? EHookOrient.Left : EHookOrient.Right;
          if (barItem.Bars[1] == null)
            aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_0;
          else if (Math.Abs(Math.Abs(barItem.Bars[1].GetAngle()) - Math.PI / 2) < bitunit)
            aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_90;
          else if (Math.Abs(Math.Abs(barItem.Bars[1].GetAngle()) - 3 * Math.PI / 4) < bitunit)
            aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_135;
          else if (Math.Abs(Math.Abs(barItem.Bars[1].GetAngle()) - Math.PI) < bitunit)
            aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_180;
          else
            aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_0;

          // The reference point is rounded in the same way as the vertices.
          REXxyz e332 = new REXxyz(Math.Round(refpt.X, 9), Math.Round(refpt.Y, 9), Math.Round(refpt.Z, 9));
          REXFamilyType_Rebar bar = null;
          if (null != itemType)
          {
            // Unlike CreateBarStoryHori, no description string is passed to the converter.
            bar = mREXFamilyConverter.GetRebar(list, e332,
              itemType, barItem.IsLocked, aStartRebarHookType,
              aEndRebarHookType, mBarDatabaseNameBasic);
          }
          if (null == bar)
            return false;
          rebar = mRVTFamilyConverter.CreateRebar(bar, hostObj);
        }

        // Fewer than two vertices, a missing bar type or a failed conversion stops the loop and
        // returns false, again keeping bars already created.
        if (null == rebar)
          return false;
        mRebarList.Add(rebar);
        // The shape parameter is set to 0 on each created bar; no layout call is made, because
        // each copy is its own element.
        REXGeomUtility.SetParameter(rebar, BuiltInParameter.REBAR_SHAPE, 0);
        // The next copy is shifted one step further, by EndOffset times Width.
        fnq += pos;
      }

      return true;
    }

    /// <summary>
    /// Immediate-creation variant used by AddRebarToHost: it has no OffsetPoint shift, no layout
    /// call and no round-bar conversion. Its polyline branch follows the same end adjustment,
    /// vertex collection, bar type lookup and hook classification as the two-argument overload.
    /// </summary>
    private bool CreateBarStoryHori(RebarBarData barItem)
    {
      CurveArray arcs = new CurveArray();
      Element hostObj = barItem.HostElement;
      double lsB = barItem.Segments[0].Diameter();
      double d1 = barItem.Layouts[0].GetBendDiameter();

      List<REXxyz> list = new List<REXxyz>();

      bool lsJ = false;

      if (barItem.Side == StateKind.Done)
      {
        // Vertical bars have their hooked ends pushed outward by half a bar diameter, as in the
        // two-argument overload.
        bool vert_orient = IsVertOrientation(barItem.Points);

        for (int i = 0; i < barItem.Points.Size - 1; i++)
        {
          int n = i + 1;
          XYZ pk = barItem.Points[i];
          XYZ p0 = barItem.Points[n];
          if (i == 0)
          {
            pk = ExtendEndPoint(pk, p0, barItem.Bars[0], vert_orient ? -lsB : 0.0);
          }
          if (i == barItem.Points.Size - 2)
          {
            p0 = ExtendEndPoint(p0, pk, barItem.Bars[1], vert_orient ? -lsB : 0.0);
          }
          // Coincident segment ends are skipped, so each kept segment adds one line and at least
          // one metre-scaled vertex.
          if (!CheckPtEquality(pk, p0))
          {
            Line l = mCreApp.NewLineBound(pk, p0);
            arcs.Append(l);

            if (list.Count == 0)
            {
              list.Add(new REXxyz(pk.X * 0.3048, pk.Y * 0.3048, pk.Z * 0.3048));
              list.Add(new REXxyz(p0.X * 0.3048, p0.Y * 0.3048, p0.Z * 0.3048));
            }
            else
              list.Add(new REXxyz(p0.X * 0.3048, p0.Y * 0.3048, p0.Z * 0.3048));
          }
        }
      }
      else
      {
        lsJ = true;
        XYZ vertex = new XYZ(1.0, 0.0, 0.0);
        XYZ b0 = new XYZ(0.0, 1.0, 0.0);

        // Unlike the two-argument overload, the centre is used without an OffsetPoint shift.
        XYZ center = barItem.Points[0];

        double diameter = d1 / 2.0 + lsB;
        double radius = 0.0;
        double cover = barItem.LeftExtension;
        double horiz_factor = barItem.RightExtension;
        if (cover > horiz_factor)
        {
          cover = barItem.RightExtension;
          horiz_factor = barItem.LeftExtension;
        }

        if (barItem.BendRadius != 0.0)
          radius = Math.Asin((diameter / 2.0) / barItem.BendRadius) * 2.0;

        if (null != barItem.Bars[0])
          cover -= radius;
        if (null != barItem.Bars[1])
          horiz_factor += radius;

        if (cover < 0.0)
          cover += 2.0 * Math.PI;
        if (horiz_factor < 0.0)
          horiz_factor += 2.0 * Math.PI;

        if (cover > horiz_factor)
          horiz_factor = horiz_factor + Math.PI * 2.0;

        // Same angle arithmetic as the two-argument overload: the two arcs together cover the span
        // plus one full turn.
        double alpha = cover + (horiz_factor - cover) / 2.0 + Math.PI;

        horiz_factor = alpha + (alpha - cover);

        Arc arc = mCreApp.NewArc(center, barItem.BendRadius, cover, alpha, vertex, b0);
        arcs.Append(arc);
        arc = mCreApp.NewArc(center, barItem.BendRadius, alpha, horiz_factor, vertex, b0);
        arcs.Append(arc);
        barItem.HookKinds[0] = ItemKind.Outer;
        barItem.HookKinds[1] = ItemKind.Inner;
      }
      if (arcs.Size == 0)
        return false;

      // generate bar and set parameters
      Rebar rebar = null;
      if (!lsJ)
      {
        mREXRebarBarTypeDescription.Steel = barItem.Layouts[0].GetMaterial().GetName();
        mREXRebarBarTypeDescription.BarSize = barItem.Segments[0].GetValue();

        REXFamilyType items = mREXFamilyConverter.GetFamily(mREXRebarBarTypeDescription,
                EElementType.Bar,
                EMaterial.Rebar,
                ECategoryType.Reinforcing_Bars);
        REXFamilyType_RebarBarType itemType = items as REXFamilyType_RebarBarType;
        // A bar is created only from at least two collected vertices.
        if (list.Count > 1)
        {
          double bitunit = 0.001;
          REXFamilyType_RebarHook aStartRebarHookType = new REXFamilyType_RebarHook();
          aStartRebarHookType.Parameters.Stirrup = barItem.IsLocked;
          aStartRebarHookType.Parameters.Seismic = false;
          aStartRebarHookType.Parameters.HookOrient = barItem.GetHookOrientation(0) == RebarHookOrientation.Left ? EHookOrient.Left : EHookOrient.Right;
          if (barItem.Bars[0] == null)
            aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_0;
          else if (Math.Abs(Math.Abs(barItem.Bars[0].GetAngle()) - Math.PI / 2) < bitunit)
            aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_90;
          else if (Math.Abs(Math.Abs(barItem.Bars[0].GetAngle()) - 3 * Math.PI / 4) < bitunit)
            aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_135;
          else if (Math.Abs(Math.Abs(barItem.Bars[0].GetAngle()) - Math.PI) < bitunit)
            aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_180;
          else
            aStartRebarHookType.Parameters.Angle = EHookAngles.EHA_0;

          REXFamilyType_RebarHook aEndRebarHookType = new REXFamilyType_RebarHook();
          aEndRebarHookType.Parameters.Stirrup = barItem.IsLocked;
          aEndRebarHookType.Parameters.Seismic = false;
          aEndRebarHookType.Parameters.HookOrient = barItem.GetHookOrientation(1) == RebarHookOrientation.Left ? EHookOrient.Left : EHookOrient.Right;
          if (barItem.Bars[1] == null)
            aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_0;
          else if (Math.Abs(Math.Abs(barItem.Bars[1].GetAngle()) - Math.PI / 2) < bitunit)
            aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_90;
          else if (Math.Abs(Math.Abs(barItem.Bars[1].GetAngle()) - 3 * Math.PI / 4) < bitunit)
            aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_135;
          else if (Math.Abs(Math.Abs(barItem.Bars[1].GetAngle()) - Math.PI) < bitunit)
            aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_180;
          else
            aEndRebarHookType.Parameters.Angle = EHookAngles.EHA_0;

          // The start point goes to the converter unscaled, and the Inversed flag is not read in
          // this variant.
          REXxyz e332 = new REXxyz(barItem.StartPoint.X, barItem.StartPoint.Y, barItem.StartPoint.Z);
          REXFamilyType_Rebar bar = null;
          if (null != itemType)
          {
            bar = mREXFamilyConverter.GetRebar(list, e332,
              itemType, barItem.IsLocked, aStartRebarHookType,
              aEndRebarHookType, mBarDatabaseNameBasic,
              barItem.Description);
          }

          if (null == bar)
            return false;

          rebar = mRVTFamilyConverter.CreateRebar(bar, hostObj);
        }
      }

      // Any failure to obtain a bar type, a converted bar or an element ends here with false.
      if (null == rebar) return false;
      mRebarList.Add(rebar);
      // As in CreateBarStoryVert, the shape parameter is set to 0 after creation.
      REXGeomUtility.SetParameter(rebar, BuiltInParameter.REBAR_SHAPE, 0);

      return true;
    }

    private bool CreateBarStoryRound(BarSegmentData gbarround, RebarBarData gbar)
    {
      CurveArray arcs = new CurveArray();
      XYZ center = gbarround.Origin;
      XYZ vertex = new XYZ(1.0, 0.0, 0.0);
      XYZ b0 = new XYZ(0.0, 1.0, 0.0);
      double startAngle = gbarround.Depth;
      double endAngle = gbarround.Rotation;
      // Both angles are brought into 0 to 2pi, and the end is then placed counter-clockwise after
      // the start. Example: start -pi/2 becomes 3pi/2 and end pi/4; the difference -5pi/4 wraps to
      // 3pi/4, so the end is 9pi/4 and the arc sweeps 135 degrees.
      if (startAngle < 0.0)
        startAngle += 2.0 * Math.PI;
      if (endAngle < 0.0)
        endAngle += 2.0 * Math.PI;
      endAngle -= startAngle;
      if (endAngle < 0.0)
        endAngle += 2.0 * Math.PI;
      endAngle += startAngle;

      Arc arc = mCreApp.NewArc(center, gbarround.Width, startAngle, endAngle, vertex, b0);
      arcs.Append(arc);

      Rebar rebar = null;
      if (null == rebar)
        return false;
      mRebarList.Add(rebar);
      REXGeomUtility.SetParameter(rebar, BuiltInParameter.REBAR_SHAPE, 0);
      return true;
    }

    /// <summary>
    /// Each point connects to the next and the last back to the first, so the outline is closed;
    /// coincident neighbours are skipped. The element is added to mRebarFloorList. Each layer then
    /// gets its bar type, hook type and spacing, or is deactivated when the bar type for its
    /// direction is missing. Top layers are always considered, while bottom layers are filled only
    /// when nDirection is 2 and are otherwise both deactivated.
    /// </summary>
    private bool CreateAreaReinforcement(RebarShapes.RebarBase areaItem, double spacing1, double spacing2, int nDirection)
    {
      CurveArray curves = new CurveArray();
      for (int i = 0; i < areaItem.Points.Size; i++)
      {
        // The modulo-style wrap makes the last edge run from the final point back to the first.
        int n = i == areaItem.Points.Size - 1 ? 0 : i + 1;
        XYZ pk = areaItem.Points[i];
        XYZ p0 = areaItem.Points[n];
        if (!CheckPtEquality(pk, p0))
        {
          Line l = mCreApp.NewLineBound(pk, p0);
          curves.Append(l);
        }
      }

      // The fixed major direction is normalized before being passed to NewAreaReinforcement.
      XYZ majorDirection = new XYZ(0.9999, 0.0111, 0.0);
      majorDirection = REXGeomUtility.UnitVector(majorDirection);
      AreaReinforcement areaRein = mCreDoc.NewAreaReinforcement(areaItem.HostElement, curves, majorDirection);
      // The element is recorded before its parameters are set, so it stays in the list even if a
      // parameter step fails.
      mRebarFloorList.Add(areaRein);

      ElementId hookTypeId = null;
      ElementId barTypeId = null;
      if (null != areaItem.BarTypes[0])
      {
        if (null != areaItem.HookTypes[0])
          hookTypeId = new ElementId(areaItem.HookTypes[0].Id.IntegerValue);
        if (null != areaItem.BarTypes[0])
          barTypeId = new ElementId(areaItem.BarTypes[0].Id.IntegerValue);
        // Direction 1 takes the bar and hook types at index 0 and spacing1; direction 2 below
        // takes index 1 and spacing2.
        REXGeomUtility.SetParameter(areaRein, BuiltInParameter.REBAR_SYSTEM_SPACING_TOP_DIR_1, spacing1);
        if (barTypeId != null)
          REXGeomUtility.SetParameter(areaRein, BuiltInParameter.REBAR_SYSTEM_BAR_TYPE_TOP_DIR_1, barTypeId);
        if (hookTypeId != null)
          REXGeomUtility.SetParameter(areaRein, BuiltInParameter.REBAR_SYSTEM_HOOK_TYPE_TOP_DIR_1, hookTypeId);
      }
      else
      {
        // With no bar type for direction 1, the top layer in that direction is switched off.
        REXGeomUtility.SetParameter(areaRein, BuiltInParameter.REBAR_SYSTEM_ACTIVE_TOP_DIR_1, 0);
      }

      if (null != areaItem.BarTypes[1])
      {
        // The hook id is recomputed for each layer, so a missing hook type for one direction does
        // not reuse the hook id of another.
        hookTypeId = null != areaItem.HookTypes[1] ? new ElementId(areaItem.HookTypes[1].Id.IntegerValue) : null;
        if (null != areaItem.BarTypes[1])
          barTypeId = new ElementId(areaItem.BarTypes[1].Id.IntegerValue);
        REXGeomUtility.SetParameter(areaRein, BuiltInParameter.REBAR_SYSTEM_SPACING_TOP_DIR_2, spacing2);
        if (barTypeId != null)
          REXGeomUtility.SetParameter(areaRein, BuiltInParameter.REBAR_SYSTEM_BAR_TYPE_TOP_DIR_2, barTypeId);
        if (hookTypeId != null)
          REXGeomUtility.SetParameter(areaRein, BuiltInParameter.REBAR_SYSTEM_HOOK_TYPE_TOP_DIR_2, hookTypeId);
      }
      else
      {
        REXGeomUtility.SetParameter(areaRein, BuiltInParameter.REBAR_SYSTEM_ACTIVE_TOP_DIR_2, 0);
      }

      // Only a value of exactly 2 enables the bottom layers, which copy the top settings for each
      // direction.
      if (nDirection == 2)
      {
        if (null != areaItem.BarTypes[0])
        {
          hookTypeId = null != areaItem.HookTypes[0] ? new ElementId(areaItem.HookTypes[0].Id.IntegerValue) : null;
          if (null != areaItem.BarTypes[0])
            barTypeId = new ElementId(areaItem.BarTypes[0].Id.IntegerValue);
          REXGeomUtility.SetParameter(areaRein, BuiltInParameter.REBAR_SYSTEM_SPACING_BOTTOM_DIR_1, spacing1);
          if (barTypeId != null)
            REXGeomUtility.SetParameter(areaRein, BuiltInParameter.REBAR_SYSTEM_BAR_TYPE_BOTTOM_DIR_1, barTypeId);
          if (hookTypeId != null)
            REXGeomUtility.SetParameter(areaRein, BuiltInParameter.REBAR_SYSTEM_HOOK_TYPE_BOTTOM_DIR_1, hookTypeId);
        }
        else
        {
          REXGeomUtility.SetParameter(areaRein, BuiltInParameter.REBAR_SYSTEM_ACTIVE_BOTTOM_DIR_1, 0);
        }

        if (null != areaItem.BarTypes[1])
        {
          hookTypeId = null != areaItem.HookTypes[1] ? new ElementId(areaItem.HookTypes[1].Id.IntegerValue) : null;
          if (null != areaItem.BarTypes[1])
            barTypeId = new ElementId(areaItem.BarTypes[1].Id.IntegerValue);
          REXGeomUtility.SetParameter(areaRein, BuiltInParameter.REBAR_SYSTEM_SPACING_BOTTOM_DIR_2, spacing2);
          if (barTypeId != null)
            REXGeomUtility.SetParameter(areaRein, BuiltInParameter.REBAR_SYSTEM_BAR_TYPE_BOTTOM_DIR_2, barTypeId);
          if (hookTypeId != null)
            REXGeomUtility.SetParameter(areaRein, BuiltInParameter.REBAR_SYSTEM_HOOK_TYPE_BOTTOM_DIR_2, hookTypeId);
        }
        else
        {
          REXGeomUtility.SetParameter(areaRein, BuiltInParameter.REBAR_SYSTEM_ACTIVE_BOTTOM_DIR_2, 0);
        }
      }
      else
      {
        // Any other nDirection turns off both bottom layers, leaving only top reinforcement.
        REXGeomUtility.SetParameter(areaRein, BuiltInParameter.REBAR_SYSTEM_ACTIVE_BOTTOM_DIR_1, 0);
        REXGeomUtility.SetParameter(areaRein, BuiltInParameter.REBAR_SYSTEM_ACTIVE_BOTTOM_DIR_2, 0);
      }
      return true;
    }

    /// <summary>
    /// Lays the bar out as numberOfBars bars at the given spacing, on the normal side when
    /// barsOnNormalSide is true, with both the first and the last bar included. Any exception from
    /// Revit is swallowed, so the bar keeps its existing layout and the caller still sees success.
    /// </summary>
    private void SetRebarLayout(Rebar rebar, int numberOfBars, double spacing, bool barsOnNormalSide)
    {
      try
      {
        rebar.SetLayoutAsNumberWithSpacing(numberOfBars, spacing, barsOnNormalSide, true, true);
      }
      catch (Exception)
      {
      }
    }

    #endregion

    #region Others

    /// <summary>
    /// Returns true unconditionally, so Initialize's result depends only on
    /// FillUpUserFriendlyBarList.
    /// </summary>
    private bool ValidateContentGenerator()
    {
      return true;
    }

    /// <summary>
    /// Reloads the catalogues from the bar family database. The bBarFam flag chooses between long
    /// bar set names built from database, steel and size, and the bare size string. Returns false
    /// when either the hook list or the bar set list ends up empty, or when any error is on record.
    /// </summary>
    private bool FillUpUserFriendlyBarList(bool bBarFam)
    {
      m_BarSizeList.Clear();
      m_BarDescriptionShapeList.Clear();
      m_UserFriendlyBarList.Clear();

      // Four fixed hook choices are offered: 0 degrees with a factor of 0, and 90, 135 and 180
      // degrees with a factor of 10 each.
      RebarHook stirrup1 = new RebarHook("0", 0, 0.0);
      m_UserFriendlyBarList.Add(stirrup1);
      stirrup1 = new RebarHook("90", 90, 10.0);
      m_UserFriendlyBarList.Add(stirrup1);
      stirrup1 = new RebarHook("135", 135, 10.0);
      m_UserFriendlyBarList.Add(stirrup1);
      stirrup1 = new RebarHook("180", 180, 10.0);
      m_UserFriendlyBarList.Add(stirrup1);

      // Families are read from the description's directory for the current database name, so
      // Initialize must have set both first.
      List<REXFamilyType> items = mREXFamilyConverter.GetFamilies(mREXRebarBarTypeDescription.Directory,
                                                mBarDatabaseName,
                                                ECategoryType.Reinforcing_Bars);

      for (int i = 0; i < items.Count; i++)
      {
        REXRebarBarTypeDescription itemType = items[i].Description as REXRebarBarTypeDescription;
        m_RebarBarTypeDescriptionList.Add(itemType);

        string strSteel = itemType.Steel;

        // A fresh SteelMaterial is made per family, so the Contains check below removes duplicates
        // only as far as SteelMaterial equality recognizes them.
        SteelMaterial steel = new SteelMaterial();
        steel.SetName(strSteel);

        if (!m_BarMaterialList.Contains(steel))
        {
          m_BarMaterialList.Add(steel);
        }

        if (!m_SteelList.Contains(strSteel))
        {
          m_SteelList.Add(strSteel);
        }

        string strBarSize = itemType.BarSize;
        double standardBendDiamBar = itemType.StandardBendDiamBar;
        double standardBendDiamHook = itemType.StandardBendDiamHook;
        double standardBendDiamStirrup = itemType.StirrupBendDiamBar;

        BarSet barShape = null;
        // With bBarFam set, the name is assembled by ConnectString from the database name, the
        // steel and the size with "-" pieces between them; otherwise it is just the size string.
        if (bBarFam)
        {
          barShape = new BarSet(REXGeomUtilityBase.ConnectString(new string[] { DatabaseName, "-", strSteel, "-", strBarSize }),
                                itemType.BarDiameter,
                                standardBendDiamBar,
                                standardBendDiamHook,
                                standardBendDiamStirrup,
                                steel);
        }
        else
        {
          barShape = new BarSet(strBarSize,
                                itemType.BarDiameter,
                                standardBendDiamBar,
                                standardBendDiamHook,
                                standardBendDiamStirrup,
                                steel);
        }

        // The first family with a given size string adds its bar set. Later families with the same
        // size add their bend set to every stored set whose diameter is within 0.001 of this one,
        // which includes sets of other sizes with that diameter. Example: a second steel for a
        // size of diameter 0.012 adds its bends to every stored set of diameter 0.0115 to 0.0125.
        if (!m_BarSizeList.Contains(strBarSize))
        {
          m_BarSizeList.Add(strBarSize);

          m_BarDescriptionShapeList.Add(barShape);
        }
        else
        {
          foreach (BarSet tstBarShape in m_BarDescriptionShapeList)
          {
            if (Math.Abs(tstBarShape.Diameter() - barShape.Diameter()) < 0.001)
            {
              RebarBend tmpsteel = new RebarBend(standardBendDiamBar,
                                        standardBendDiamHook,
                                        standardBendDiamStirrup,
                                        steel);
              // The bend set is added only when the set does not already contain an equal
              // RebarBend.
              if (!tstBarShape.Bars().Contains(tmpsteel))
              {
                tstBarShape.AddBar(tmpsteel);
              }
            }
          }
        }
      }

      if (m_UserFriendlyBarList.Count == 0)
      {
        mErrorList.Add(new TypedException(ViewKind.HookListEmpty));
      }

      if (m_BarDescriptionShapeList.Count == 0)
      {
        mErrorList.Add(new TypedException(ViewKind.BarListEmpty));
      }

      // Any error on the list counts, including ones recorded earlier that ClearRebarLists has not
      // removed.
      if (mErrorList.Count == 0)
      {
        return true;
      }

      return false;
    }

    /// <summary>
    /// Moves pt0 along the direction from pt0 to pt1 by cover/2, but only when a hook is given;
    /// without one, pt0 comes back unchanged. A positive cover pulls the end inward and a negative
    /// one pushes it outward. Example: pt0 (0,0,0), pt1 (2,0,0) and cover 0.02 give (0.01,0,0).
    /// </summary>
    protected XYZ ExtendEndPoint(XYZ pt0, XYZ pt1, RebarHook hook, double cover)
    {
      XYZ direction = REXGeomUtility.SubXYZ(pt1, pt0);
      direction = REXGeomUtility.UnitVector(direction);
      direction = REXGeomUtility.MultiplyVector(direction, cover / 2.0);

      if (null != hook)
      {
        return REXGeomUtility.AddXYZ(pt0, direction);
      }
      else
        return pt0;
    }

    /// <summary>
    /// Extra length a hook adds: minus the bend radius, plus the arc length (angle times bend
    /// radius), plus the hook factor times the bar diameter, plus half the bar diameter. Example:
    /// angle pi/2, bend diameter 0.1, factor 10 and bar diameter 0.02 give -0.05 + 0.0785 + 0.2 +
    /// 0.01 = 0.2385. With no hook it returns 0.
    /// </summary>
    protected double GetSegmentLength(RebarHook hook, double bendDiameter, double barDiameter)
    {
      double hook_extra_length = 0.0;
      if (null != hook)
      {
        double hook_angle = hook.GetAngle();
        hook_extra_length -= bendDiameter / 2.0;
        // The factors 2pi and 1/(2pi) cancel, leaving angle times bend radius, the arc length of
        // the bend.
        hook_extra_length += hook_angle * 2.0 * Math.PI * (bendDiameter / 2.0) / (2.0 * Math.PI);
        hook_extra_length += hook.GetLengthFactor() * barDiameter;
        hook_extra_length += barDiameter / 2.0;
      }
      return hook_extra_length;
    }

    /// <summary>
    /// The length argument is read as a hook angle in radians. It is turned into whole degrees, and
    /// the hook length for 90, 135 or 180 degrees is taken from the stirrup table when bar is true
    /// and from the bar table otherwise. Any other angle, a missing description or a missing bar
    /// type returns 0.
    /// </summary>
    public double GetHookLength(double length, string size, string steel, bool bar)
    {
      if (null == mREXRebarBarTypeDescription)
        return 0.0;

      // This overwrites the shared description's steel and size, so later lookups that do not set
      // them again see these values.
      mREXRebarBarTypeDescription.Steel = steel;
      mREXRebarBarTypeDescription.BarSize = size;

      REXFamilyType items = mREXFamilyConverter.GetFamily(mREXRebarBarTypeDescription,
              EElementType.Bar,
              EMaterial.Rebar,
              ECategoryType.Reinforcing_Bars);

      REXFamilyType_RebarBarType itemType = items as REXFamilyType_RebarBarType;
      if (null != itemType)
      {
        if (bar)
        {
          // The factor converts radians to degrees before rounding. Example: 1.5708 rad gives
          // 90.0002, which rounds to 90; the sign is dropped, so -2.356 also matches 135.
          int angle = (int)Math.Round(Math.Abs(length * 57.2957795131));
          switch (angle)
          {
            case 90:
              return itemType.Parameters.StirrupHook.Angle90;
            case 135:
              return itemType.Parameters.StirrupHook.Angle135;
            case 180:
              return itemType.Parameters.StirrupHook.Angle180;
            default:
              return 0.0;
          }
        }
        else
        {
          int angle = (int)Math.Round(Math.Abs(length * 57.2957795131));
          switch (angle)
          {
            case 90:
              return itemType.Parameters.BarHook.Angle90;
            case 135:
              return itemType.Parameters.BarHook.Angle135;
            case 180:
              return itemType.Parameters.BarHook.Angle180;
            default:
              return 0.0;
          }
        }
      }
      return 0.0;
    }

    #endregion
  }
}
