/*
 * Helpers for a beam reinforcement extension that turns selected Revit elements into a set of host
 * beams and manages the rebars on them. GetListOfVerifiedHosts rebuilds BarCollection and
 * ElementSource from the selection, and most later steps walk BarCollection as the list of hosts.
 * RebarEnumerator is shared state: DeleteAllBars_inExtension assigns it over every Rebar in the
 * document, and PrepareRebarNodesForMounting and ExportRebarData read it to sort or register
 * rebars. Other helpers localize check messages, look up bars, hooks and bar types, reshape
 * polygon points to respect bend radii, and feed section, bar and stirrup data into
 * BeamReinforcementCalculator to get reinforcement areas.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.DB;
using REX.Common;
using Autodesk.REX.Common;
using REX.Common.Robot.Design;
using REX.Common.Revit.Geometry;
using static REX.Common.REXParameter;
using static REX.Common.REXSystem;
using REX.Common.Revit.Concrete;
using REX.Reinforcement.ReinfAreas.CalculationPoints;
using Rcad.Common;
using static REX.Common.REXUnits;
using System.Windows.Forms;
using REX.Common.Geometry;
using REX.DReinfBeam;
using REX.DReinfBeam.Resources.Strings;
using BeamReinforcement;
using BeamDesign;
using BeamSectionDesign;
using CoordinateArrays;
using ExportModels;
using ShapeSources;
using HostSets;
using ReinforcementSources;
using SourceAdapters;
using ExtensionCommands;
using GeometryModels;
using BarLists;
using BarItems;
using RebarHooks;
using StirrupModels;
using BarModels;

namespace BeamDetailing
{
  internal partial class RebarBeamExtension : REXExtensionObject, IRebarExtension
  {
    /// <summary>
    /// Kategorie prvků krytí
    /// </summary>
    private const int ProtectiveLayerCategoryId = -2009030;

    #region helpers



    /// <summary>
    /// Builds a localized check message from the "rebar" family of the design settings. It tries
    /// the application's current culture first and falls back to the "default" language only when
    /// that gives an empty string. The result is an empty string when the settings do not load or
    /// no family is named "rebar". Trailing whitespace is trimmed.
    /// </summary>
    private String Get_Message(double value, String checkedText)
    {
      string message = "";
      BeamReinforcementExtension TmpThis = ThisExtension as BeamReinforcementExtension;
      DesignSettings TmpDesignSettings = new DesignSettings(TmpThis);
      if (TmpDesignSettings.LoadSettings())
      {
        List<DesignFamilly> families = TmpDesignSettings.Families.Families;
        for (int i = 0; i < families.Count; i++)
        {
          if (families[i].Name == "rebar")
          {
            List<DesignLanguage> languages = families[i].Languages;
            // Only the first family named "rebar" is used, because the loop breaks after it.
            message = GetMessageForCulture(value, checkedText, languages, TmpThis.ThisApplication.Context2.Control.CultureInfoName);
            if (message == "")
            {
              message = GetMessageForCulture(value, checkedText, languages, "default");
            }
            break;
          }
        }
      }
      return (message.TrimEnd());
    }



    /// <summary>
    /// Picks the Imperial or Metric description of the first language whose name equals culture. It
    /// rounds the value to a whole number and fills the description's placeholders. It returns an
    /// empty string when no language matches, and the caller treats that as the signal to fall
    /// back.
    /// </summary>
    private String GetMessageForCulture(double value, String checkedText, List<DesignLanguage> languages, string culture)
    {
      string message = "";
      for (int i = 0; i < languages.Count; i++)
      {
        if (languages[i].Name == culture)
        {
          DesignDescription Description = languages[i].Description;
          if (ThisExtension.ThisApplication.Context2.Engine.Units.UnitsSystem == Autodesk.REX.Common.REXUnitsSystemType.Imperial)
          {
            // Example: value 0.03 gives 3 / 0.3048 = 9.84, which rounds to 10.
            value = (value * 100) / 0.3048;
            message = Description.Imperial;
            value = (int)System.Math.Round(value);
            message = Format(message, value, checkedText, "#");
          }
          else
          {
            // Example: value 0.025 gives 25. The cast to int drops any fraction before the number
            // is turned into text, so the message shows "25" and not "25.0000001".
            value = value * 1000;
            message = Description.Metric;
            value = (int)System.Math.Round(value);
            message = Format(message, value, checkedText, "");
          }
          break;
        }
      }
      return message;
    }






    /// <summary>
    /// Copies description one character at a time. When it meets "%", it reads the next character:
    /// "d" becomes format joined with the value's text, and "s" becomes checkedText. Any other
    /// character after "%" is copied as it is, and the "%" itself is dropped.
    /// </summary>
    private String Format(String description, double value, String checkedText, String format)
    {
      String build = "";
      for (int i = 0; i < description.Length; i++)
      {
        String tmp = description.Substring(i, 1);
        if (tmp == "%")
        {
          // The index is advanced here, so the for loop's own increment then steps past the
          // consumed placeholder letter.
          i++;
          tmp = description.Substring(i, 1);
          if (tmp == "d")
          {
            tmp = REXGeomUtilityBase.ConnectString(format, value.ToString());
          }

          if (tmp == "s")
          {
            tmp = checkedText;
          }
        }
        build = REXGeomUtilityBase.ConnectString(build, tmp);
      }
      return build;
    }

    /// <summary>
    /// Zjistí kód prutu podle průměru a směru
    /// </summary>
    /// <param name="diam">Prumer</param>
    /// <param name="direction">Smer</param>
    /// <returns></returns>
    private String GetRebarShapeNameByDir(double diam, String direction)
    {
      // Returns the key of the first stored bar whose diameter is within AngleTolerance of diam
      // and that has a material named direction. It returns an empty string when no bar matches.
      ReadOnlyCollection<BarItem> listBarTypes = BarLookup.GetStoredBars();

      foreach (BarItem i_rt in listBarTypes)
      {
        if (Math.Abs(i_rt.GetDiameter() - diam) < AngleTolerance)
        {
          foreach (RebarMaterials.MaterialItem i_rh in i_rt.GetMaterials())
          {
            if (i_rh.GetEntry().GetName() == direction)
            {
              return i_rt.GetKey();
            }
          }
        }
      }
      return "";
    }

    /// <summary>
    /// The size name of the first bar item whose diameter lies within 1e-05 of diameter and that
    /// holds a material of the given steel; an empty string when none does. GetRebarShapeByDir
    /// then looks the bar up by this name.
    /// </summary>
    private string ResolveBarSize(double diameter, string steel)
    {
      foreach (BarItem barItem in BarLookup.GetStoredBars())
      {
        if (Math.Abs(barItem.GetDiameter() - diameter) < 1e-05)
        {
          foreach (RebarMaterials.MaterialItem material in barItem.GetMaterials())
          {
            if (material.GetEntry().GetName() == steel)
            {
              return barItem.GetKey();
            }
          }
        }
      }
      return "";
    }

    /// <summary>
    /// Najde prut podle kódu a směru
    /// </summary>
    /// <param name="code">Kód prutu</param>
    /// <param name="direction">Smer v roviné průřezu</param>
    /// <param name="position">Nalezená poloha</param>
    /// <returns></returns>
    private BarItem GetRebarShapeByDir(String code, String direction, out RebarMaterials.MaterialItem position)
    {
      // Assigned before the search so the out parameter stays null when nothing matches and the
      // method returns null.
      position = null;
      ReadOnlyCollection<BarItem> listBarTypes = BarLookup.GetStoredBars();
      // The bar key must match exactly, and the first of its materials whose entry name equals
      // direction is returned through position.
      foreach (BarItem i_rt in listBarTypes)
      {
        if (i_rt.GetKey() == code)
        {
          foreach (RebarMaterials.MaterialItem i_rh in i_rt.GetMaterials())
          {
            if (i_rh.GetEntry().GetName() == direction)
            {
              position = i_rh;
              return i_rt;
            }
          }
        }
      }
      return null;
    }

    /// <summary>
    /// Najde háček podle úhlu
    /// </summary>
    /// <param name="angle">Úhel</param>
    /// <returns></returns>
    private HookItem SetStayPadType(int angle)
    {
      // Hooks are tried in stored order, and the first one within tolerance wins.
      ReadOnlyCollection<HookItem> listStayPads = BarLookup.GetStoredHooks();

      foreach (HookItem i_st in listStayPads)
      {
        // The stored value is multiplied by 180 / π and compared with the absolute angle within
        // AngleTolerance, so -90 and 90 find the same hook. Returns null when none matches.
        if (Math.Abs(i_st.GetAngle() * (180 / System.Math.PI) - System.Math.Abs((double)angle)) < AngleTolerance)
        {
          return i_st;
        }
      }
      return null;
    }

    /// <summary>
    /// Najde typ prutu podle průměru, přednostně s daným materiálem
    /// </summary>
    /// <param name="diameter">Prumer</param>
    /// <param name="materialName">Nazev materiálu</param>
    /// <returns></returns>
    private RebarBarType GetBarTypeByDiameter(double diameter, string materialName)
    {
      // Two passes: the first prefers a bar type that has both the diameter (within 0.001) and a
      // steel material named materialName. The second accepts the first type with the diameter
      // alone. Example: with types "12 A" and "12 B" both of diameter 0.012 and materialName "B",
      // the first pass returns "12 B". With materialName "C", the second pass returns "12 A".
      ReadOnlyCollection<RebarBarType> barTypes = BarLookup.GetRebarBarTypes();
      foreach (RebarBarType barType in barTypes)
      {
        if (Math.Abs(BarLookup.GetBarDiameter(barType) - diameter) < 0.001)
        {
          MaterialSteel material = BarLookup.GetSteel(barType);
          if (material != null && ((Element)material).Name == materialName)
          {
            return barType;
          }
        }
      }
      foreach (RebarBarType barType in barTypes)
      {
        if (Math.Abs(BarLookup.GetBarDiameter(barType) - diameter) < 0.001)
        {
          return barType;
        }
      }
      return null;
    }

    /// <summary>
    /// Najde typ prutu podle názvu
    /// </summary>
    /// <param name="name">Nazev</param>
    /// <returns></returns>
    private RebarBarType GetBarTypeByName(string name)
    {
      // The types known to BarLookup are searched first. The document's own RebarBarTypes set is
      // searched only when no type there has the name.
      ReadOnlyCollection<RebarBarType> barTypes = BarLookup.GetRebarBarTypes();
      if (barTypes.Count > 0)
      {
        foreach (RebarBarType barType in barTypes)
        {
          if (((Element)barType).Name == name)
          {
            return barType;
          }
        }
      }
      RebarBarTypeSet documentBarTypes = ActiveDocument.RebarBarTypes;
      foreach (RebarBarType barType in documentBarTypes)
      {
        // Null entries in the document set are skipped before the name is read.
        if (barType != null && ((Element)barType).Name == name)
        {
          return barType;
        }
      }
      return null;
    }

    /// <summary>
    /// Vrací název háčku
    /// </summary>
    /// <param name="angle">Úhel</param>
    /// <returns>Název háčku</returns>
    private string GetHookName(int angle)
    {
      // Joins the localized hook text, " - ", the angle and " deg.", so angle 90 ends in "90
      // deg.".
      return REXGeomUtilityBase.ConnectString(Texts.NameHook(), " - ", angle.ToString(), " deg.");
    }

    /// <summary>
    ///  Vrací hodnotu parametru jako text
    /// </summary>
    /// <param name="barTypeValue">Vstupní hodnota</param>
    /// <returns>Hodnota jako text</returns>
    private string GetDrawingType(int barTypeValue)
    {
      return barTypeValue.ToString();
    }

    /// <summary>
    /// Vrací název krytí
    /// </summary>
    /// <param name="coverValue">Hodnota krytí</param>
    /// <returns>Název krytí</returns>
    private string GetCoverName(double coverValue)
    {
      int cover;

      // Under SI the value is multiplied by 1000. Any other unit system scales it by 100 /
      // BeamDesignData.LegacyLengthScale. The int cast truncates rather than rounds, so 0.0259
      // under SI gives "REX_Cover_25".
      if (ThisExtension.ThisApplication.Context2.Engine.Units.UnitsSystem == REXUnitsSystemType.SI)
      {
        cover = (int)(coverValue * 1000);
      }
      else
      {
        cover = (int)(coverValue * (100 / BeamDesignData.LegacyLengthScale));
      }
      return "REX_Cover_" + cover;
    }

    private bool CheckRebarExistence()
    {
      // An empty selection is reported as a user error and stops here. Otherwise the verified
      // beams decide the result through ProcessFamilyInstances.
      if (SelectedElements.Size == 0)
      {
        ((BeamReinforcementExtension)ThisExtension).ReportError(Texts.ErrorSelect(), REXErrorLevel.RE_USER_ERROR);
        return false;
      }
      List<FamilyInstance> verifiedFI = GetListOfVerifiedHosts();
      return ProcessFamilyInstances(verifiedFI);
    }

    /// <summary>
    /// Rotates each x, y, z triple in place to z, x, y, so [1, 2, 3, 4, 5, 6] becomes [3, 1, 2, 6,
    /// 4, 5]. The two increments inside the body plus the loop's own step advance the index by
    /// three per triple.
    /// </summary>
    private void SwapPoints(ref double[] points)
    {
      for (int i = points.GetLowerBound(0); i <= points.GetUpperBound(0); i++)
      {
        double tmpX = points[i];
        double tmpY = points[i + 1];
        double tmpZ = points[i + 2];
        points[i] = tmpZ;
        i++;
        points[i] = tmpX;
        i++;
        points[i] = tmpY;
      }
    }

    /// <summary>
    /// pro maly skragy u nosniku s polygonem
    /// </summary>
    /// <param name="points"></param>
    /// <param name="barType"></param>
    private void SmoothLineByBarTypeTensiled(ref double[] points, RebarBarType barType)
    {
      // Each pass of the loop reads one point as p1 and the next as p2, then rewrites p2 so the
      // segment is long enough to bend. Because the rewritten p2 is the next pass's p1, any shift
      // carries along the rest of the chain.
      SwapPoints(ref points);

      double usedDiamAsNoZero = BarLookup.GetBarDiameter(barType);
      double barMinBendingR = BarLookup.GetMinBendRadius(barType);
      double[] p1 = new double[3];
      double[] p2 = new double[3];
      for (int i = points.GetLowerBound(0); i < points.GetUpperBound(0) - 2; i++)
      {
        p1[0] = points[i];
        i++;
        p1[1] = points[i];
        i++;
        p1[2] = points[i];
        p2[0] = points[i + 1];
        p2[1] = points[i + 2];
        p2[2] = points[i + 3];

        double[] direction = REXGeomUtilityBase.UnitVector(REXGeomUtilityBase.SubXYZ(p2, p1));
        // The clear length is the segment length minus one bar diameter. If it is below the
        // minimum bend radius, or within AngleTolerance of it, it becomes 1.25 times the radius.
        // The diameter is then added back. Example: diameter 0.01, radius 0.02, segment 0.025
        // gives 0.015, which is raised to 0.025, so the new segment is 0.035. A long enough
        // segment keeps its length, and its end point is only recomputed along the same direction.
        double extendAmount = REXGeomUtilityBase.GetLength(p1, p2) - usedDiamAsNoZero;
        if (extendAmount < barMinBendingR || System.Math.Abs(extendAmount - barMinBendingR) < AngleTolerance)
          extendAmount = barMinBendingR * 1.25;

        extendAmount += usedDiamAsNoZero;
        direction = REXGeomUtilityBase.MultiplyVector(direction, extendAmount);
        p2 = REXGeomUtilityBase.AddXYZ(p1, direction);

        points[i + 1] = p2[0];
        points[i + 2] = p2[1];
        points[i + 3] = p2[2];
      }


    }

    /// <summary>
    /// pro kladnou a zapornou vyztuz u konzoly s polygonem
    /// </summary>
    /// <param name="points"></param>
    /// <param name="barType"></param>
    private void SmoothLineByBarTypeNonTensiled(ref double[] points, BarItem barType)
    {
      // Works the same way as SmoothLineByBarTypeTensiled, but the diameter comes from the
      // BarItem. The bend radius is half the bend diameter of the BarItem's first material.
      SwapPoints(ref points);
      double usedDiamAsNoZero = barType.GetDiameter();
      double barMinBendingR = 0.5 * barType.GetMaterial(0).GetBendDiameter();

      double[] p1 = new double[3];
      double[] p2 = new double[3];
      for (int i = points.GetLowerBound(0); i < points.GetUpperBound(0) - 2; i++)
      {
        p1[0] = points[i];
        i++;
        p1[1] = points[i];
        i++;
        p1[2] = points[i];
        p2[0] = points[i + 1];
        p2[1] = points[i + 2];
        p2[2] = points[i + 3];

        double[] direction = REXGeomUtilityBase.UnitVector(REXGeomUtilityBase.SubXYZ(p2, p1));
        double extendAmount = REXGeomUtilityBase.GetLength(p1, p2) - usedDiamAsNoZero;
        if (extendAmount < barMinBendingR || System.Math.Abs(extendAmount - barMinBendingR) < AngleTolerance)
          extendAmount = barMinBendingR * 1.25;

        extendAmount += usedDiamAsNoZero;
        direction = REXGeomUtilityBase.MultiplyVector(direction, extendAmount);
        p2 = REXGeomUtilityBase.AddXYZ(p1, direction);

        points[i + 1] = p2[0];
        points[i + 2] = p2[1];
        points[i + 3] = p2[2];
      }


    }



    #endregion
    #region WorkingVariables

    private void DeleteEditedRebars(BeamReinforcementExtension thisExt)
    {
      // The progress bar is sized for the rebars deleted here plus the detail items.
      // Delete_detailItem steps the same bar without opening it, so it relies on this method
      // having shown it first.
      int count = RelationCount + DetailItemCount;

      if (count != 0 && ShowProgress)
      {
        thisExt.System.SystemBase.Tools.Prograss.Show(count);
        thisExt.System.SystemBase.Tools.Prograss.Header = Texts.ProgressHeader();
        thisExt.System.SystemBase.Tools.Prograss.Text = Texts.ProgressDelete();
        thisExt.System.SystemBase.Tools.Prograss.Steps = count;
      }

      for (int i = 0; i < MainRebars.Count; i++)
      {
        if (ShowProgress)
          ThisExtension.System.SystemBase.Tools.Prograss.Step();
        // Main rebars are deleted before processed ones. Both lists are cleared only after every
        // delete has run.
        ActiveDocument.Delete(MainRebars[i]);
      }

      for (int i = 0; i < ProcessedRebars.Count; i++)
      {
        if (ShowProgress)
          ThisExtension.System.SystemBase.Tools.Prograss.Step();
        ActiveDocument.Delete(ProcessedRebars[i]);
      }

      MainRebars.Clear();
      ProcessedRebars.Clear();
    }


    private void DeleteAllBars_inExtension(BeamReinforcementExtension thisExt)
    {
      List<Rebar> rebarsToDelete = new List<Rebar>();
      Autodesk.Revit.DB.Document doc = CommandData.Application.ActiveUIDocument.Document;
      // Fills the shared RebarElements and RebarEnumerator with every Rebar in the active
      // document. PrepareRebarNodesForMounting and ExportRebarData later reuse this enumerator.
      RebarElements = REXGeomUtility.FilterElements(doc, new Type[] { typeof(Autodesk.Revit.DB.Structure.Rebar) });

      RebarEnumerator = RebarElements.GetEnumerator();

      for (int i = 0; i < BarCollection.GetCount(); i++)//for each BeamID , delete
      {
        Element elementSync = BarCollection.GetElement(i);

        // The enumerator is reset for each host, so every host scans the whole rebar list.
        RebarEnumerator.Reset();
        while (RebarEnumerator.MoveNext())
        {
          Autodesk.Revit.DB.Structure.Rebar bar = RebarEnumerator.Current as Autodesk.Revit.DB.Structure.Rebar;
          if (bar != null)
          {
            // Hosts are compared by integer id. Matches are only collected here and deleted in a
            // second loop, so deleting never happens while the enumerator walks the elements.
            if (bar.Host.Id.IntegerValue == elementSync.Id.IntegerValue)
            {
              rebarsToDelete.Add(bar);
            }
          }

        }
      }



      int count = rebarsToDelete.Count;
      if (count != 0 && ShowProgress)
      {
        thisExt.System.SystemBase.Tools.Prograss.Show(count);
        thisExt.System.SystemBase.Tools.Prograss.Header = Texts.ProgressHeader();
        thisExt.System.SystemBase.Tools.Prograss.Text = Texts.ProgressDelete();
        thisExt.System.SystemBase.Tools.Prograss.Steps = count;
      }


      foreach (Rebar i_rebar in rebarsToDelete)
      {

        if (ShowProgress)
          thisExt.System.SystemBase.Tools.Prograss.Step();
        ActiveDocument.Delete(i_rebar);
      }

    }

    private void Delete_detailItem(BeamReinforcementExtension thisExt)
    {
      // Steps the progress bar opened by DeleteEditedRebars and never opens one itself. The list
      // is cleared once all elements are deleted.
      for (int i = 0; i < ElementsToProcess.Count; i++)
      {
        if (ShowProgress)
          ThisExtension.System.SystemBase.Tools.Prograss.Step();
        ActiveDocument.Delete(ElementsToProcess[i]);
      }

      ElementsToProcess.Clear();
    }

    /// <summary>
    /// Counts the rebars DeleteEditedRebars will delete, for sizing its progress bar.
    /// </summary>
    private int RelationCount
    {
      get { return MainRebars.Count + ProcessedRebars.Count; }
    }

    private int DetailItemCount
    {
      get { return ElementsToProcess.Count; }
    }

    /// <summary>
    /// SavePluginData
    /// </summary>
    /// <param name="thisExt"></param>
    private void SavePluginData(BeamReinforcementExtension thisExt)
    {
      // For each host, the span and support id lists are cleared before they are refilled. After
      // the loop the results therefore hold the ids written for the host saved last.
      BeamDesignData.DesignResults results = thisExt.GetBeamData().Results;
      ReadOnlyCollection<Rebar> rebars = BarLookup.GetCreatedRebars();
      ReadOnlyCollection<Element> hostedElements = GeometryBuilder.GetPlacedElements();

      for (int i = 0; i < BarCollection.GetCount(); i++)
      {
        Element host = BarCollection.GetElement(i);
        results.ClearSpanIds();
        results.ClearSupportIds();

        // Only created rebars whose host id equals this host's are recorded as span ids and get
        // their data saved.
        foreach (Rebar rebar in rebars)
        {
          if (host.Id.IntegerValue == rebar.Host.Id.IntegerValue)
          {
            results.AddSpanId(((Element)rebar).Id.IntegerValue);
            thisExt.Revit.Parameters.SaveToHost((Element)rebar, DataOperationType.Data, false);
          }
        }

        // Every placed element is recorded as a support id, saved and linked to the current host,
        // with no check that it belongs to that host.
        foreach (Element element in hostedElements)
        {
          results.AddSupportId(element.Id.IntegerValue);
          thisExt.Revit.Parameters.SaveToHost(element, DataOperationType.Data, true);
          thisExt.Revit.Parameters.SetHostId(host, element);
        }
        // The host's own parameters are saved after all its rebars and placed elements.
        thisExt.Revit.Parameters.SaveToHost(host);
      }
    }

    #endregion
    #region working methods

    /// <summary>
    /// Vymaže parametry na hostitelských nosnících
    /// </summary>
    /// <param name="thisExt"></param>
    private void ClearAllHostBeamParameters(BeamReinforcementExtension thisExt)
    {
      // Clears the stored parameters on each host in BarCollection, one call per host.
      for (int i = 0; i < BarCollection.GetCount(); i++)
      {
        thisExt.Revit.Parameters.ClearHost(BarCollection.GetElement(i));
      }


    }

    /// <summary>
    /// Odstraní parametry z hostitelských nosníků
    /// </summary>
    /// <param name="thisExt"></param>
    public void RemoveParametersFromHosts(BeamReinforcementExtension thisExt)
    {
      // Removes the parameters from each host in BarCollection, one call per host.
      for (int i = 0; i < BarCollection.GetCount(); i++)
      {
        thisExt.Revit.Parameters.RemoveFromHost(BarCollection.GetElement(i));
      }


    }



    /// <summary>
    /// Hands both strings straight to GeometryBuilder.ReadInstanceParams.
    /// </summary>
    public List<MountParam> GetMountParamsByName(string first, string second)
    {
      return GeometryBuilder.ReadInstanceParams(first, second);
    }

    /// <summary>
    /// Hands both strings straight to GeometryBuilder.ReadSymbolParams.
    /// </summary>
    public List<MountParam> GetMountParamsByKey(string first, string second)
    {
      return GeometryBuilder.ReadSymbolParams(first, second);
    }

    public string GetFaceName(int index)
    {
      return GeometryBuilder.GetElementName(index);
    }

    public List<PatternFace> GetPatternFaces()
    {
      // Returns the faces list of the host element held by GeometryBuilder's source.
      return GeometryBuilder.GetSource().GetHostElement().faces;
    }


    public double[] GetFaceCoordinates(REXFaceType face)
    {

      return GeometryBuilder.GetFaceOffsets(face);
    }

    private bool PrepareRebarNodesForMounting(ParameterState[] parameters, BeamReinforcementExtension thisExt)
    {
      // RebarEnumerator must already be assigned. It is rewound here so each branch below starts
      // from the first rebar.
      RebarEnumerator.Reset();
      MainRebars.Clear();
      ProcessedRebars.Clear();
      //pokud byly vyplneny jiz parametry na neasocitovanych prutech, zeptam se jestli je chce uživatel i tak smazat.
      if (thisExt.GetBeamData().Results.IsFlagged == true && thisExt.ExtensionContext.Control.RunContext != "Revit" && thisExt.ExtensionContext.Control.RunContext != "RCad")
      {
        bool buttonShow = false;
        object show = null;
        thisExt.ThisApplication.ContextProduct2.Objects.TryGetValue("REX_NoMessageForOverwrite", out show);
        if (show != null)
        {
          buttonShow = (bool)show;
        }
        if (buttonShow == false)
        {
          DialogResult result = MessageBox.Show(ThisExtension.ThisApplication.Context2.Control.Parent, Texts.ErrorReinforcementInfo(), Texts.RexModuleDescription(), MessageBoxButtons.YesNo);
          // Answering No reports a warning with empty text and stops the preparation, returning
          // false.
          if (result == DialogResult.No)
          {
            ((BeamReinforcementExtension)ThisExtension).ReportError("", REXErrorLevel.RE_ERROR_WARNING);
            return false;
          }
        }
      }
      // Stored versions 1 to 5 take the older path. There each rebar is sorted by state against
      // the parameters and the arbitrary option is switched off. Version 0 and versions of 6 and
      // above take the newer collection path.
      if (thisExt.GetBeamData().VersionData < 6 && thisExt.GetBeamData().VersionData > 0)
      {


        while (RebarEnumerator.MoveNext())
        {
          Autodesk.Revit.DB.Structure.Rebar rebar = RebarEnumerator.Current as Autodesk.Revit.DB.Structure.Rebar;
          if (rebar != null)
          {

            SortRebarByState(rebar, parameters);
          }
        }


        thisExt.SetArbitraryEnabled(false);
      }
      else
      {

        CollectHostedRebars();


        CollectHostElements();

        // ExportRebarData's return value is not used here. It may switch the arbitrary option off,
        // and the check that follows can switch it back on, so the order of these two steps
        // matters.
        ExportRebarData();


        if (thisExt.GetBeamData().SourceProgram != eSourceProgram.RST
        && thisExt.GetBeamData().Anchorage.IsEnabled())
        {
          thisExt.SetArbitraryEnabled(true);
        }

      }

      return true;
    }

    /// <summary>
    /// Pripravi sekvenci pro vytvareni vyztuže
    /// </summary>
    /// <returns></returns>
    public bool ExportRebarData()
    {
      BeamReinforcementExtension thisExt = ThisExtension as BeamReinforcementExtension;
      // The IOperationGuard call here and BarLookup.Reset(false) at the end both depend on
      // GetLocked, so the locked state must not change in between.
      if (thisExt.GetBeamData().GetLocked())
      {
        ((IOperationGuard)BarLookup).Reset();
      }
      // The enumerator is not rewound here, so it yields only the rebars after its current
      // position.
      while (RebarEnumerator.MoveNext())
      {
        Autodesk.Revit.DB.Structure.Rebar rebar = RebarEnumerator.Current as Autodesk.Revit.DB.Structure.Rebar;
        if (rebar != null)
        {
          TryAddHostedRebar(rebar);
        }
      }
      RemoveStaleRebars();

      // Each transverse rebar becomes one descriptor in the beam data's calculation entries. Label
      // holds the shape style, Value the shape name, Category, Scale and Key come from its bar
      // type, Priority holds the bar quantity and Weight the spacing converted from interface
      // length units. Fields whose bar type or parameter is missing keep their defaults.
      for (int i = 0; i < transverseRebars.Count; i++)
      {
        BeamDesignData.Descriptor descriptor = new BeamDesignData.Descriptor();
        descriptor.Label = transverseRebars[i].RebarShape.RebarStyle.ToString();
        descriptor.Value = ((Autodesk.Revit.DB.Element)transverseRebars[i].RebarShape).Name;
        Autodesk.Revit.DB.Structure.RebarBarType rbt = REXGeomUtility.GetRebarBarType(transverseRebars[i], ActiveDocument);
        if (rbt != null)
        {
          descriptor.Category = ((Autodesk.Revit.DB.Element)rbt).Name;
          descriptor.Scale = BarLookup.GetBarDiameter(rbt);
          descriptor.Key = BarLookup.GetBarKey(rbt);
        }
        Autodesk.Revit.DB.Parameter param = ((Autodesk.Revit.DB.Element)transverseRebars[i]).get_Parameter(Autodesk.Revit.DB.BuiltInParameter.REBAR_ELEM_QUANTITY_OF_BARS);
        if (param != null)
        {
          descriptor.Priority = param.AsInteger();
        }

        param = ((Autodesk.Revit.DB.Element)transverseRebars[i]).get_Parameter(Autodesk.Revit.DB.BuiltInParameter.REBAR_ELEM_BAR_SPACING);
        if (param != null)
        {
          descriptor.Weight = ((BeamReinforcementExtension)ThisExtension).Units.BaseFromInterface(param.AsDouble(), EnumUnits.Dimensions_Length);
        }
        ((BeamReinforcementExtension)ThisExtension).GetBeamData().Calculations.Entries.Add(descriptor);
      }

      if (thisExt.GetBeamData().GetLocked())
      {
        BarLookup.Reset(false);
      }


      // Returns true only when there are transverse rebars, exactly one host and a user interface.
      // Every other case switches the arbitrary option off and returns false.
      if (transverseRebars.Count > 0 && BarCollection.GetCount() == 1 && thisExt.ExtensionContext.Control.NoUI == false)
      {
        return true;
      }
      else
      {
        thisExt.SetArbitraryEnabled(false);
        return false;
      }
    }

    /// <summary>
    /// Zjistí podporu nosníku
    /// </summary>
    /// <returns>Podpora</returns>
    private List<FamilyInstance> GetListOfVerifiedHosts()
    {
      // With an empty selection an empty list is returned, and BarCollection and ElementSource
      // keep their previous contents.
      List<FamilyInstance> fi = new List<FamilyInstance>();

      if (SelectedElements.Size == 0)
      {
        return fi;
      }

      BarCollection.Clear();
      ElementSource.Clear();


      // Each selected object is tested against every kind below, not in an else chain. It reaches
      // AddUniqueFamilyInstance only through a structural beam: itself, a group member, a rebar host or a stored
      // host id.
      System.Collections.IEnumerator e = SelectedElements.GetEnumerator();
      while (e.MoveNext())
      {
        object o = e.Current;

        FamilyInstance tmp_fi = o as FamilyInstance;
        if (tmp_fi != null)
        {
          StructuralType st = tmp_fi.StructuralType;
          if (tmp_fi != null && st.Equals(StructuralType.Beam))
          {
            AddUniqueFamilyInstance(fi, tmp_fi);
          }
        }

        Autodesk.Revit.DB.Group gr = o as Autodesk.Revit.DB.Group;
        if (gr != null)
        {
          foreach (Element e_el in gr.Members)
          {
            tmp_fi = e_el as FamilyInstance;
            if (tmp_fi != null)
            {
              StructuralType st = tmp_fi.StructuralType;

              if (st.Equals(StructuralType.Beam))
              {
                AddUniqueFamilyInstance(fi, tmp_fi);
              }
            }
          }
        }

        Rebar rebar = o as Rebar;

        if (rebar != null)
        {

          ElementId idElement = rebar.Host.Id;
          tmp_fi = ActiveDocument.get_Element(idElement) as FamilyInstance;
          if (tmp_fi != null)
          {

            // Jestlize je hostem prutu nosnik...
            StructuralType st = tmp_fi.StructuralType;
            if (st.Equals(StructuralType.Beam))
            {
              AddUniqueFamilyInstance(fi, tmp_fi);
            }

          }


        }
        Element element = o as Element;

        if (element != null)
        {

          // Elements of the protective layer category lead to a beam through the host id stored in
          // their parameters. A stored id of -1 means there is none.
          int bic = element.Category.Id.IntegerValue;
          if (bic == ProtectiveLayerCategoryId)
          {
            int hostBeam = ThisExtension.Revit.Parameters.GetHostId(element);
            if (-1 != hostBeam)
            {
              ElementId idHostBeam = new ElementId(hostBeam);
              tmp_fi = ActiveDocument.get_Element(idHostBeam) as FamilyInstance;

              if (tmp_fi != null)
              {
                StructuralType st = tmp_fi.StructuralType;
                if (st.Equals(StructuralType.Beam))
                {
                  AddUniqueFamilyInstance(fi, tmp_fi);
                }
              }
            }
          }

        }
      }
      return fi;
    }

    /// <summary>
    /// Existují parametry pro některé nosníky?
    /// </summary>
    /// <param name="parameters"></param>
    private void CheckParamState(ParameterState[] parameters)
    {
      // The question starts as answered Yes, so no warning is reported unless the dialog is shown
      // and answered No.
      System.Windows.Forms.DialogResult result = System.Windows.Forms.DialogResult.Yes;
      ParameterState state = ParameterState.Ok;
      // The parameters array needs at least as many entries as BarCollection has hosts. Any
      // default or Other entry marks the state as Missing and ends the scan.
      for (int i = 0; i < BarCollection.GetCount(); i++)
      {
        if (parameters[i] == default(ParameterState) || parameters[i] == ParameterState.Other)
        {
          state = ParameterState.Missing;
          break;
        }
      }
      // The dialog appears only when processed rebars exist and the state still equals
      // default(ParameterState).
      if (ProcessedRebars.Count != 0 && state == default(ParameterState))
      {
        result = MessageBox.Show(ThisExtension.ThisApplication.Context2.Control.Parent, Texts.ErrorReinforcementInfo(), Texts.RexModuleDescription(), MessageBoxButtons.YesNo);
      }
      if (result == DialogResult.No)
        ((BeamReinforcementExtension)ThisExtension).ReportError("", REXErrorLevel.RE_ERROR_WARNING);

    }


    #endregion


    /// <summary>
    /// Builds geometry, stirrup, bar, shrinkage and steel inputs, runs the calculator and converts
    /// its reinforcement into areas.
    /// </summary>
    public void CalculateReinforcementAreas(out List<ReinfArea> result)
    {

      BeamReinforcementExtension thisExt = ThisExtension as BeamReinforcementExtension;

      ReinforcementObject reinforcement;
      BeamReinforcementCalculator calculator = new BeamReinforcementCalculator();
      RCAD_DB_Bar[] bars = null;
      SteelParameters steelParams = default(SteelParameters);
      CoordinateArrayHelper coordinates = new CoordinateArrayHelper();

      GeometryParams geometryParams = default(GeometryParams);
      // Section geometry is filled first. The steps after it share steelParams and bars by
      // reference, so each step sees what the one before it wrote.
      FillSectionGeometry(ref geometryParams, ref coordinates, thisExt);

      StirrupParameters stirrupParams = default(StirrupParameters);
      // A locked beam takes its stirrups, bar layout and shrinkage inputs from the stored span,
      // record and default data. An unlocked beam builds them from geometry, the layout and
      // end-hook rebars.
      if (thisExt.GetBeamData().GetLocked())
        FillBarsFromSpans(ref stirrupParams, ref steelParams, ref bars, thisExt);
      else
        FillBarsFromGeometry(ref stirrupParams, ref steelParams, ref bars, thisExt);

      BarParameters barParams = default(BarParameters);
      if (thisExt.GetBeamData().GetLocked())
        FillRecordRebarLayout(ref barParams, ref steelParams, ref bars, thisExt);
      else
        FillRebarLayout(ref barParams, ref steelParams, ref bars, thisExt);

      ShrinkageModels.ShrinkageParams shrinkageParams = default(ShrinkageModels.ShrinkageParams);
      if (thisExt.GetBeamData().GetLocked())
        FillDefaultRebarLayout(ref shrinkageParams, ref barParams, ref steelParams, ref bars, thisExt);
      else
        FillEndHookRebar(ref shrinkageParams, ref barParams, ref steelParams, ref bars, thisExt);

      reinforcement = calculator.Calculate(geometryParams, stirrupParams, barParams, shrinkageParams, steelParams);

      // The position of the first support is used only when that support is not separated. Half of
      // it becomes the extra diameter, but only while the extension is busy and the value is
      // positive. Example: position 0.4 gives 0.2, and otherwise the extra diameter is 0.
      double extWeld_StaypadR = !thisExt.GetBeamData().IsSupportSeparated(0) ? thisExt.GetBeamData().GetSupportPosition(0) : 0.0;
      double extDiam = (thisExt.IsBusy() == true
          && extWeld_StaypadR > 0) ? extWeld_StaypadR / 2 : 0.0;

      result = calculator.CalculateReinfAreas(reinforcement, geometryParams, thisExt.GetBeamData().ExtraSpans.ReinfAreas
        , extDiam
        , thisExt.GetBeamData().ScaleFactor());



    }

  }
}
