/*
 * Drives a spread-footing reinforcement extension through the host's export-command callbacks.
 * OnCreate builds the RCAD system that nearly every other member uses, and OnSetDialogs applies
 * defaults and reloads the saved data file. OnDataLoaded tidies the loaded data, and OnRun
 * generates the reinforcement and saves the data back to that same file. GenerateReinforcement
 * turns the footing data into a geometry context plus bar, dowel and stirrup parameters; each
 * parameter set appends its bar segments to one shared integer-keyed list and records the keys it
 * used. The calculation result becomes rebar families stored in the data's bar sets, and one of
 * three drawing builders, picked by the run context read in the constructor, draws it from a
 * string-keyed parameter table. A one-time flag keeps the bar catalog and hook angles from loading
 * twice, and FindShape and FindHookAngle search that catalog when stored secondary bars are
 * re-mapped to families.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;                        // MessageBox.Show()
using System.IO;

using Autodesk.REX.Common;
using REX.DReinfFootingSpread;
using Rcad.Common;
using Rcad.Common.Acad;
using FootingReinforcement;
using DrawingOptions;
using Geometry;


using RexExtensions;
namespace FootingSpreadExtension
{
  /// <summary>
  /// Holds three run-context flags fixed at construction and the RCAD system created in OnCreate.
  /// Every IExportCommand member is implemented explicitly, so the host reaches them only through
  /// that interface, while CreateFootingElement, CheckPrerequisites and the steel-profile helpers
  /// are public.
  /// </summary>
  internal class RebarFootingExtension : REX.Common.REXExtensionObject, IExportCommand
  {
    /// <summary>
    /// Created in OnCreate and used by the dialog, refresh, catalog, database and drawing code, so
    /// OnCreate has to run before any of them or they fail on a null reference.
    /// </summary>
    private Rcad.Common.RCADSystem rcadSystem;

    /// <summary>
    /// Replaced on each FillSteelProfileCombo call; entry i sits at the same position as combo item
    /// i, because the combo is refilled from this list in order.
    /// </summary>
    private List<RCADSteelProfile> steelProfiles;

    /// <summary>
    /// True only when the run context is the formwork context; copied into
    /// GenerationContext.IsFormwork for every generation.
    /// </summary>
    private bool isFormworkContext;

    /// <summary>
    /// Set after the first RefreshData so LoadBarCatalog and LoadHookAngles run at most once per
    /// instance, even though RefreshData is reached from both InitializeDialogs and OnDataLoaded.
    /// </summary>
    private bool catalogInitialized;

    /// <summary>
    /// Selects FootingSpreadDrawingGenerator in GenerateReinforcement and is checked before the
    /// shape flag.
    /// </summary>
    private bool isCreate3dContext;

    /// <summary>
    /// Selects RebarPlacementTool when the 3D flag is false; when both flags are false, PlanDrawer
    /// draws.
    /// </summary>
    private bool isCreate3dShapeContext;

    /// <summary>
    /// Compares the run context with three fixed strings. The two create flags test the same string
    /// against different values, so at most one of them is true. The formwork flag is read through
    /// ThisApplication.GetExtension(), the other two through the Extension argument.
    /// </summary>
    public RebarFootingExtension(REX.Common.REXExtension Extension)
      : base(Extension)
    {
      this.isFormworkContext = ThisApplication.GetExtension().ExtensionContext.Control.RunContext == "SOLRADEXFormwork";
      this.isCreate3dContext = Extension.ExtensionContext.Control.RunContext == "SOLRADEXCreate3d";
      this.isCreate3dShapeContext = Extension.ExtensionContext.Control.RunContext == "SOLRADEXCreate3dShape";
    }

    /// <summary>
    /// Wraps the extension's RCAD and AutoCAD COM objects in a new RCAD system; the explicit casts
    /// throw if those objects don't implement the expected COM interfaces.
    /// </summary>
    void IExportCommand.OnCreate()
    {
      this.rcadSystem = new Rcad.Common.RCADSystem("RBCR",
                                                  (RBCTCOMSERVERLib.RbctRcad)this.ThisExtension.RCAD.RCad,
                                                  (RBCTCOMSERVERLib.RbctAutoCAD)this.ThisExtension.RCAD.AutoCAD);
      // A null system makes the host report a creation failure with the standard failure text.
      if (this.rcadSystem == null)
      {
        ((ExtensionHost)this.ThisExtension).SetCreateFail(Rcad.Common.RCADTXT.CreateFailText());
      }
    }

    /// <summary>
    /// Ignores isLoaded and always returns true; it ends with RefreshData so the catalog and the
    /// parameter groups are reconciled with whatever data was loaded.
    /// </summary>
    bool IExportCommand.OnDataLoaded(bool isLoaded)
    {
      ExtensionHost host = (ExtensionHost)this.ThisExtension;
      // Because of Trim, a name made only of spaces counts as empty and is replaced by the default
      // element name.
      if (host.GetData().Identity.Name.Trim().Length < 1)
      {
        host.GetData().Identity.Name = REX.DReinfFootingSpread.Resources.Strings.Texts.DefaultElementNameText();
      }
      // Clearing first means the entry list holds only what PopulateBarEntries adds, with the
      // standard-bar and stirrup texts as its two labels; automatic bars and the current bar
      // settings are applied afterwards.
      if (host.GetData().SecondaryBars.DataEnabled())
      {
        host.GetData().Entries.Items.Clear();
        host.GetData().PopulateBarEntries(REX.DReinfFootingSpread.Resources.Strings.Texts.StandardBarText(), REX.DReinfFootingSpread.Resources.Strings.Texts.StirrupTieText());
        host.SetBarsAuto(true);
        host.ApplyBarSettings(host.GetBarSettings());
      }
      if (host.GetData().IsManualOverride)
      {
        host.OpenDatabasePanel(false);
      }
      this.RefreshData(((ExtensionHost)this.ThisExtension).GetData());
      return true;
    }

    /// <summary>
    /// Reached when the host sets up its dialogs; all the work happens in InitializeDialogs.
    /// </summary>
    void IExportCommand.OnSetDialogs()
    {
      this.InitializeDialogs();
    }

    /// <summary>
    /// Order matters here: GenerateReinforcement reads SecondaryBars.DataEnabled to decide whether
    /// stored secondary bars are re-mapped, so the flag is cleared and the set reset only
    /// afterwards, which makes later runs skip that re-mapping until something enables it again.
    /// </summary>
    void IExportCommand.OnRun()
    {
      this.GenerateReinforcement();
      ExtensionHost host = (ExtensionHost)this.ThisExtension;
      host.GetData().SecondaryBars.SetDataEnabled(false);
      host.GetData().SecondaryBars.Reset();
      // Same path that InitializeDialogs loads from, so the saved system is restored the next time
      // the dialogs are set up.
      string strFileName = FilePathHelper.GetDataFilePath(this.ThisExtension, this.rcadSystem, this.ThisExtension.Context.Extension.Name);
      this.ThisExtension.System.SaveToFile(strFileName);
    }

    /// <summary>
    /// Always allows clearing; nothing is released here.
    /// </summary>
    bool IExportCommand.OnClear()
    {
      return true;
    }

    void IExportCommand.OnDataBack()
    {
    }

    /// <summary>
    /// Both type properties read straight from the current geometry data, so they reflect any edits
    /// made since loading.
    /// </summary>
    TypeColumn IExportCommand.OnTypeColumn
    {
      get
      {
        return ((ExtensionHost)this.ThisExtension).GetData().Geometry.typeColumn;
      }
    }

    TypeFooting IExportCommand.OnTypeFooting
    {
      get
      {
        return ((ExtensionHost)this.ThisExtension).GetData().Geometry.typeFooting;
      }
    }

    /// <summary>
    /// The &amp;&amp; short-circuits, so CreateElement runs only when the geometry check passes;
    /// otherwise false comes back after CheckPrerequisites has already warned the user. The form
    /// title is passed along as caption text.
    /// </summary>
    public bool CreateFootingElement()
    {
      FootingReinforcementData data  =
        ((ExtensionHost)this.ThisExtension).GetData();
      return this.CheckPrerequisites()
          && RcadFootingHelper.CreateElement(this.ThisExtension, this.rcadSystem, 
                                          data.Identity.AddElement, 
                                          data.Identity.Name, 
                                          RCADTXT.ElementTypeText(), 
                                          ThisApplication.GetExtension().GetForm().Text);
    }

    /// <summary>
    /// On invalid geometry it shows an exclamation box titled with the form text and tells the host
    /// the form may not close, keeping the user in the dialog. A valid state returns true with no
    /// side effects.
    /// </summary>
    public bool CheckPrerequisites()
    {
      if (!((ExtensionHost)this.ThisExtension).GetGeometryState().IsValid())
      {
        MessageBox.Show(RCADTXT.GeometryMissingText(), 
          ThisApplication.GetExtension().GetForm().Text, 
          MessageBoxButtons.OK, 
          MessageBoxIcon.Exclamation);
        ((ExtensionHost)this.ThisExtension).SetCanClose(false);
        return false;
      }
      return true;
    }

    public void ShowSteelProfilesDialog()
    {
      this.rcadSystem.Tool.SteelProfilesDialogRun();
    }

    /// <summary>
    /// Rebuilds steelProfiles from the tool for the given profile name, then clears the combo and
    /// adds each profile name in list order, so a selected combo index can index steelProfiles
    /// directly. The tool's out value is returned unchanged.
    /// </summary>
    public int FillSteelProfileCombo(ComboBox comboBox, string profileName)
    {
      int result;
      this.rcadSystem.Tool.SteelProfilesArrayCreate(profileName, out this.steelProfiles, out result);
      comboBox.Items.Clear();
      for (int i = 0; i < this.steelProfiles.Count; i++)
      {
        comboBox.Items.Add(this.steelProfiles[i].Name);
      }
      return result;
    }

    /// <summary>
    /// Interface type 3 with the current unit system is applied to the data, identity and geometry
    /// first. A saved data file at the extension's path, if one exists, then overwrites those
    /// defaults, and only then does RefreshData run on the result. When no file exists, the
    /// defaults stand.
    /// </summary>
    private void InitializeDialogs()
    {
      FootingReinforcementData data = 
        ((ExtensionHost)this.ThisExtension).GetData();
      data.HandleInterfaceChange((REXInterfaceType)3, this.ThisApplication.Context2.Engine.Units.UnitsSystem);
      data.Identity.SetDefault((REXInterfaceType)3, this.ThisApplication.Context2.Engine.Units.UnitsSystem);
      data.Geometry.SetDefault((REXInterfaceType)3, this.ThisApplication.Context2.Engine.Units.UnitsSystem);
      string dataFilePath = FilePathHelper.GetDataFilePath(this.ThisExtension, this.rcadSystem, this.ThisExtension.Context.Extension.Name);
      if (File.Exists(dataFilePath))
      {
        this.ThisExtension.System.LoadFromFile(dataFilePath, REX.Common.REXSystem.DataOperationType.Data);
      }
      this.RefreshData(data);
    }

    /// <summary>
    /// The catalog is filled on the first call only, while the geometry link and the four parameter
    /// groups are re-applied on every call.
    /// </summary>
    private void RefreshData(FootingReinforcementData data)
    {
      if (!this.catalogInitialized)
      {
        this.LoadBarCatalog(data);
        this.LoadHookAngles(data);
        this.catalogInitialized = true;
      }
      data.GeometryLink.Update();
      // Top bars, spacing and bottom bars take the bar steel preference; only the stirrups take
      // the stirrup steel preference.
      data.TopBars.Apply((REXInterfaceType)3, this.ThisApplication.Context2.Engine.Units.UnitsSystem, this.rcadSystem.Pref.Material.BarSteel);
      data.Stirrups.Apply((REXInterfaceType)3, this.ThisApplication.Context2.Engine.Units.UnitsSystem, this.rcadSystem.Pref.Material.StirrupSteel);
      data.Spacing.Apply((REXInterfaceType)3, this.ThisApplication.Context2.Engine.Units.UnitsSystem, this.rcadSystem.Pref.Material.BarSteel);
      data.BottomBars.Apply((REXInterfaceType)3, this.ThisApplication.Context2.Engine.Units.UnitsSystem, this.rcadSystem.Pref.Material.BarSteel);
      // For data last produced by SOLRADEX, the current database code and name are copied in and a
      // rebar update is flagged. Whatever the lookup produced is stored, which includes nulls when
      // the lookup fails.
      if (data.SourceProgram == eSourceProgram.SOLRADEX)
      {
        string dbaseCode;
        string dbaseName;
        string dbasePath;
        this.GetBarDatabaseInfo(out dbaseCode, out dbaseName, out dbasePath);
        data.SetNeedsRebarUpdate(true);
        data.DesignCode = dbaseCode;
        data.ProgramName = dbaseName;
      }
    }

    /// <summary>
    /// Builds one catalog shape per database diameter name, named after it and holding its diameter
    /// converted from the work unit to metres, with one zero-dimension bar item per steel name
    /// available for that diameter. Diameters whose steel list is null get no shape, and a null
    /// diameter list leaves the catalog unchanged. FindShape later matches against these metre
    /// diameters.
    /// </summary>
    private void LoadBarCatalog(FootingReinforcementData data)
    {
      List<string> diameterNames = this.rcadSystem.Database.GetBarDatabase().GetDiameterNames();
      if (diameterNames != null)
      {
        for (int i = 0; i < diameterNames.Count; i++)
        {
          string diameterName = diameterNames[i];
          List<string> steelNames = this.rcadSystem.Database.GetBarDatabase().GetSteelNamesForDiameter(diameterName);
          if (steelNames != null)
          {
            BarBendingShape shape = new BarBendingShape(diameterName, this.rcadSystem.Pref.Convert(this.rcadSystem.Database.GetBarDatabase().GetDiameterFromName(diameterName), this.rcadSystem.Pref.Unit.Work, EUnit.M));
            for (int j = 0; j < steelNames.Count; j++)
            {
              var barData = new RebarBarData();
              barData.SetName(steelNames[j]);
              BarItem barItem = new BarItem(0.0, 0.0, 0.0, barData);
              shape.AddItem(barItem);
            }
            data.Catalog.AddShape(shape);
          }
        }
      }
    }

    /// <summary>
    /// The placeholder entry with angle 0 always goes in first, ahead of the database hook angles,
    /// which follow in database order, each labelled with its integer text.
    /// </summary>
    private void LoadHookAngles(FootingReinforcementData data)
    {
      PolarSegment value = 
        new PolarSegment(REX.DReinfFootingSpread.Resources.Strings.Texts.ComboNullText(), 0, 0.0);
      data.Catalog.AddAngle(value);
      List<int> hookAngles = this.rcadSystem.Database.GetBarDatabase().GetHookAngles();
      for (int i = 0; i < hookAngles.Count; i++)
      {
        value = new PolarSegment(hookAngles[i].ToString(), hookAngles[i], 0.0);
        data.Catalog.AddAngle(value);
      }
    }

    /// <summary>
    /// Five progress steps bracket the stages: geometry context and base point, segment parameters,
    /// calculation, family export, and secondary-bar update. The drawing runs after the last step.
    /// </summary>
    private void GenerateReinforcement()
    {
      int num = 5;
      ExtensionHost host = (ExtensionHost)this.ThisExtension;
      Autodesk.REX.Common.IREXProgress prograss = host.System.SystemBase.Tools.Prograss;
      prograss.Header = REX.DReinfFootingSpread.Resources.Strings.Texts.ProgressHeaderText();
      prograss.Steps = num;
      prograss.Show(num);
      // This is the shared segment table. Each Create*Parameters call adds its segments at keys
      // starting from the current Count and stores those keys in its result, so on an empty table
      // the bars take keys 0 to 3, the dowels key 4 and the stirrups key 5. The three calls must
      // stay in this order for those indices to hold.
      SortedList<int, GeometrySegment> sortedList = 
        new SortedList<int, GeometrySegment>();
      prograss.Step(REX.DReinfFootingSpread.Resources.Strings.Texts.ListType1Text());
      GenerationContext geomParam = this.CreateGenerationContext(host);
      // The third argument is true unless the data already came from SOLRADEX. The source is set
      // to SOLRADEX further down, so later runs on the same data pass false.
      host.GetData().ApplyBasePoint(host, geomParam, 
        !(host.GetData().SourceProgram == eSourceProgram.SOLRADEX), 
        host.GetData().SourceProgram, 
        eSourceProgram.SOLRADEX);
      prograss.Step(REX.DReinfFootingSpread.Resources.Strings.Texts.ProgressHeaderText());
      BarParameters barParam = 
        this.CreateBarParameters(host, ref sortedList);
      DowelParameters dowelParam = 
        this.CreateDowelParameters(host, ref sortedList);
      DrawingOptionsValues stirParam = 
        this.CreateStirrupParameters(host, ref sortedList);
      // SortedList<int, ...>[i] looks up by key, not by position. It matches position here because
      // the keys are the consecutive integers 0 to Count-1, so Segments[k] is the segment whose
      // key is k.
      PointGeometryData steelParam = default(PointGeometryData);
      steelParam.Segments = new GeometrySegment[sortedList.Count];
      for (int i = 0; i < sortedList.Count; i++)
      {
        steelParam.Segments[i] = sortedList[i];
      }
      prograss.Step(REX.DReinfFootingSpread.Resources.Strings.Texts.ProgressHeaderText());
      CalculationRunner 
        calculationRunner = new CalculationRunner(geomParam, steelParam,
          barParam, dowelParam, stirParam);
      CalculationResult reinfObj = 
        calculationRunner.Run();
      prograss.Step(REX.DReinfFootingSpread.Resources.Strings.Texts.ProgressHeaderText());
      string dbaseCode;
      string dbaseName;
      string dbasePath;
      this.GetBarDatabaseInfo(out dbaseCode, out dbaseName, out dbasePath);
      // Bar sets are cleared before export, so they hold only this run's bars; if
      // ExportBarFamilies returns early, they stay empty.
      if (host.GetData().BarSets.DataEnabled())
      {
        host.GetData().BarSets.Reset();
        this.ExportBarFamilies(reinfObj, steelParam, dbaseCode, dbaseName, dbasePath);
      }
      prograss.Step(REX.DReinfFootingSpread.Resources.Strings.Texts.ProgressHeaderText());
      if (host.GetData().SecondaryBars.DataEnabled())
      {
        // At this point DesignCode and ProgramName still hold the values from the previous run or
        // refresh, since they are overwritten just below. Stored secondary bars are therefore
        // re-mapped only when the bar database code or name has changed since then.
        if (dbaseCode != host.GetData().DesignCode || dbaseName != host.GetData().ProgramName)
        {
          this.UpdateBarFamilies(dbaseCode, dbaseName, dbasePath);
        }
      }
      // Recording the source and the current database lets the next RefreshData and the next run
      // compare against this one.
      host.GetData().SourceProgram = eSourceProgram.SOLRADEX;
      host.GetData().SetNeedsRebarUpdate(true);
      host.GetData().DesignCode = dbaseCode;
      host.GetData().ProgramName = dbaseName;
      REX.Drawing.RCADDrawingData rCADDrawingData = RcadFootingHelper.CreateDrawingData(this.rcadSystem,
                                                     host.GetData().Identity.Name, 
                                                     host.GetData().Identity.Count, 
                                                     host.GetData().Identity.AddElement, 
                                                     host.GetData().Identity.AddReinf, 
                                                     host.GetData().Geometry.AxisX, 
                                                     host.GetData().Geometry.AxisY);
      // Parameter table for the drawing builder, keyed by fixed names; the non-generic SortedList
      // throws on a repeated key, so each name appears exactly once.
      SortedList sortedList2 = new SortedList();
      sortedList2.Add("GEOMPARAM", geomParam);
      sortedList2.Add("BARPARAM", barParam);
      sortedList2.Add("DOWELPARAM", dowelParam);
      sortedList2.Add("STIRPARAM", stirParam);
      sortedList2.Add("STEELPARAM", steelParam);
      sortedList2.Add("REINFOBJ", reinfObj);
      sortedList2.Add("DRAWINGDATA", rCADDrawingData);
      sortedList2.Add("BARDBASE", ParamFactory.CreateBarDatabase(steelParam.Segments));
      IDrawingBuilder drawingBuilder = null;
      // The 3D context takes precedence over the 3D-shape context, and any other context, formwork
      // included, gets the plan drawer. All three builders work in metres and kilograms and
      // receive this extension.
      if (this.isCreate3dContext)
      {
        drawingBuilder = new RebarFootingDrawing.FootingSpreadDrawingGenerator(this.rcadSystem, sortedList2, EUnit.M, EUnit.KG, this);
      }
      else if (this.isCreate3dShapeContext)
      {
        drawingBuilder = new RebarPlacement.RebarPlacementTool(this.rcadSystem, sortedList2, EUnit.M, EUnit.KG, this);
      }
      else
      {
        drawingBuilder = new PlanDrawer(this.rcadSystem, sortedList2, EUnit.M, EUnit.KG, this);
      }
      RcadFootingHelper.Generate(drawingBuilder, this.rcadSystem, rCADDrawingData.UserPositioning);
    }

    /// <summary>
    /// Adds the single stirrup segment at key Count and stores that key in Mode, so the call made
    /// after bars and dowels gives Mode 5. IsEnabled takes the auto-spacing flag, Scale the minimum
    /// spacing and Tolerance the spacing value.
    /// </summary>
    private DrawingOptionsValues CreateStirrupParameters(ExtensionHost host, ref SortedList<int, GeometrySegment> segments)
    {
      int count = segments.Count;
      DrawingOptionsValues result = default(DrawingOptionsValues);
      FootingReinforcementData.StirrupParams stirrups = host.GetData().Stirrups;
      result.IsEnabled = stirrups.IsAutoSpacing;
      result.Scale = stirrups.MinSpacing;
      result.Tolerance = stirrups.SpacingValue;
      result.Mode = count;
      // The stirrup bar type fills both type arguments, and this is the only segment built with
      // true as the last argument.
      segments.Add(count++, ParamFactory.CreateSegment(this.rcadSystem,
                                                                      stirrups.BarChoice.GetSteel().GetName(), 
                                                                      stirrups.Layout, 
                                                                      stirrups.BarType, 
                                                                      stirrups.BarType, 
                                                                      true));
      return result;
    }

    /// <summary>
    /// Adds one dowel segment at key Count, recorded in BarIndex (4 when called after
    /// CreateBarParameters on an empty table), and copies the spacing group's cover and length
    /// limits into the result.
    /// </summary>
    private DowelParameters CreateDowelParameters(ExtensionHost host, ref SortedList<int, GeometrySegment> segments)
    {
      int count = segments.Count;
      DowelParameters result = default(DowelParameters);
      FootingReinforcementData.SpacingParams spacing = host.GetData().Spacing;
      result.IsStandard = spacing.IsStandard;
      result.Shape = this.ToShapeKind(spacing.ModeIndex);
      result.CoverLimit = spacing.CoverLimit;
      result.MinLength = spacing.MinLength;
      result.MaxLength = spacing.MaxLength;
      result.BarIndex = count;
      // A Single shape uses the main bar type in both type slots; Straight and Bent shapes use the
      // secondary bar type as the second one.
      segments.Add(count++, ParamFactory.CreateSegment(this.rcadSystem,
                                                                      spacing.BarChoice.GetSteel().GetName(), 
                                                                      spacing.Layout, 
                                                                      spacing.BarType, 
                                                                      (result.Shape == ShapeKind.Single) ? spacing.BarType : spacing.SecondaryBarType, 
                                                                      false));
      // Circular columns take the stored bar count; other columns take the spacing count plus 2,
      // so a spacing count of 3 gives 5 bars.
      result.BarCount = ((host.GetData().Geometry.typeColumn == TypeColumn.CIRCLE) ? spacing.BarCount : (spacing.SpacingCount + 2));
      result.CountValue = spacing.CountValue;
      return result;
    }
    /// <summary>
    /// Index 0 maps to Straight and 1 to Bent; any other index, negative ones included, maps to
    /// Single.
    /// </summary>
    private ShapeKind ToShapeKind(int modeIndex)
    {
      ShapeKind result;
      if (modeIndex == 0)
      {
        result = ShapeKind.Straight;
      }
      else
      {
        if (modeIndex == 1)
        {
          result = ShapeKind.Bent;
        }
        else
        {
          result = ShapeKind.Single;
        }
      }
      return result;
    }

    /// <summary>
    /// Adds four segments in fixed order: top main, top secondary, bottom main, bottom secondary.
    /// Each index is recorded before its Add, so on an empty table the indices are 0, 1, 2 and 3.
    /// Both layer counts are always 1, and IsTrapezoid comes from the bottom-bar group.
    /// </summary>
    private BarParameters CreateBarParameters(ExtensionHost host, ref SortedList<int, GeometrySegment> segments)
    {
      int count = segments.Count;
      BarParameters result = default(BarParameters);
      FootingReinforcementData.BottomBarParams bottomBars = 
        host.GetData().BottomBars;
      FootingReinforcementData.TopBarParams topBars = 
        host.GetData().TopBars;
      result.TopCover = topBars.Cover;
      result.TopSpacing = topBars.Spacing;
      result.TopEdgeX = topBars.EdgeX;
      result.TopLength = topBars.Length;
      result.TopEdgeY = topBars.EdgeY;
      result.TopLayerCount = 1;
      result.TopBarIndex = count;
      segments.Add(count++, ParamFactory.CreateSegment(this.rcadSystem,
                                                                      topBars.BarChoice.GetSteel().GetName(), 
                                                                      topBars.Layout, 
                                                                      topBars.BarType, 
                                                                      topBars.BarType, 
                                                                      false));
      result.TopSecondaryIndex = count;
      // The secondary segments pass the hook type in both type slots, where the main segments pass
      // the bar type.
      segments.Add(count++, ParamFactory.CreateSegment(this.rcadSystem,
                                                                      topBars.SecondaryBarChoice.GetSteel().GetName(), 
                                                                      topBars.SecondaryLayout, 
                                                                      topBars.HookType, 
                                                                      topBars.HookType, 
                                                                      false));
      result.IsTrapezoid = bottomBars.IsTrapezoid;
      result.BottomCover = bottomBars.Cover;
      result.BottomSpacing = bottomBars.Spacing;
      result.BottomEdgeX = bottomBars.EdgeX;
      result.BottomLength = bottomBars.Length;
      result.BottomEdgeY = bottomBars.EdgeY;
      result.BottomLayerCount = 1;
      result.BottomBarIndex = count;
      segments.Add(count++, ParamFactory.CreateSegment(this.rcadSystem,
                                                                      bottomBars.BarChoice.GetSteel().GetName(), 
                                                                      bottomBars.Layout, 
                                                                      bottomBars.BarType, 
                                                                      bottomBars.BarType, 
                                                                      false));
      result.BottomSecondaryIndex = count;
      segments.Add(count++, ParamFactory.CreateSegment(this.rcadSystem,
                                                                      bottomBars.SecondaryBarChoice.GetSteel().GetName(), 
                                                                      bottomBars.SecondaryLayout, 
                                                                      bottomBars.HookType, 
                                                                      bottomBars.HookType, 
                                                                      false));
      return result;
    }

    /// <summary>
    /// Footing and Column are set before FillOutlines because FillOutlines branches on both.
    /// </summary>
    private GenerationContext CreateGenerationContext(ExtensionHost host)
    {
      GenerationContext result = default(GenerationContext);
      DataGeometry geometry = host.GetData().Geometry;
      result.Footing = this.ToFootingKind(geometry.typeFooting);
      result.Column = this.ToColumnKind(geometry.typeColumn);
      this.FillOutlines(ref result, geometry);
      // A Rectangle footing kind, which covers every type except TRAPEZOID, uses Hadd; a Trapezoid
      // uses HaddTrap.
      result.AdditionalHeight = ((result.Footing == FootingKind.Rectangle)
                          ? geometry.Hadd
                          : geometry.HaddTrap);
      result.BottomLevel = geometry.BottomLevel;
      result.DrawSteelColumn = geometry.DrawSteelColumn;
      result.SteelSection = geometry.SteelSection;
      result.ColumnHeight = geometry.Hs;
      result.Radius = geometry.Rad;
      result.IsFormwork = this.isFormworkContext;
      return result;
    }

    /// <summary>
    /// Only TRAPEZOID maps to Trapezoid; every other footing type maps to Rectangle.
    /// </summary>
    private FootingKind ToFootingKind(TypeFooting typeFooting)
    {
      FootingKind result;
      if (typeFooting == TypeFooting.TRAPEZOID)
      {
        result = FootingKind.Trapezoid;
      }
      else
      {
        result = FootingKind.Rectangle;
      }
      return result;
    }

    /// <summary>
    /// CIRCLE maps to Circle and OTHER to Other; every remaining column type maps to Rectangle.
    /// </summary>
    private ColumnKind ToColumnKind(TypeColumn typeColumn)
    {
      ColumnKind result;
      if (typeColumn == TypeColumn.CIRCLE)
      {
        result = ColumnKind.Circle;
      }
      else
      {
        if (typeColumn == TypeColumn.OTHER)
        {
          result = ColumnKind.Other;
        }
        else
        {
          result = ColumnKind.Rectangle;
        }
      }
      return result;
    }

    /// <summary>
    /// Outlines are flat arrays of x, y, z triples in a frame centred on the footing's bottom. The
    /// bottom corners lie at z 0, and the top and column corners share one level. The top and the
    /// column are placed inward from the +x edge and upward from the -y edge.
    /// </summary>
    private void FillOutlines(ref GenerationContext context, DataGeometry geometry)
    {
      double halfLength = 0.5 * geometry.L_Bottom;
      double halfWidth = 0.5 * geometry.B_Bottom;
      context.HasBottomOutline = true;
      // For L_Bottom 2.0 and B_Bottom 1.5, the corners are (-1, -0.75, 0), (-1, 0.75, 0), (1,
      // 0.75, 0) and (1, -0.75, 0), going round from the -x, -y corner.
      context.BottomOutline = new[] {
                                    -halfLength, -halfWidth, 0.0,
                                    -halfLength, +halfWidth, 0.0,
                                    +halfLength, +halfWidth, 0.0,
                                    +halfLength, -halfWidth, 0.0
                                  };
      double offsetX = this.GetColumnOffset(geometry, "x");
      double offsetY = this.GetColumnOffset(geometry, "y");
      double topLength = geometry.L_Top;
      double topWidth = geometry.B_Top;
      double level = geometry.Hadd;
      // A RECTANGLE type keeps Hadd and TRAPEZOID takes HTrap; any other type, which ToFootingKind
      // maps to Rectangle, takes H.
      if (geometry.typeFooting != TypeFooting.RECTANGLE)
      {
        if (context.Footing == FootingKind.Rectangle)
        {
          level = geometry.H;
        }
        else
        {
          if (context.Footing == FootingKind.Trapezoid)
          {
            level = geometry.HTrap;
          }
        }
      }
      // Substituting GetColumnOffset gives topX = halfLength − Xt − column size − Xc, so the top's
      // low-x edge doesn't depend on L_Top. With halfLength 1.0, Xt 0.5, L_Column 0.4 and Xc 0.3,
      // topX is −0.2, and with L_Top 1.0 the top spans −0.2 to 0.8.
      double topX = halfLength - offsetX - topLength;
      // In y, topY plus B_Top equals −halfWidth + Yt + column size + Yc, so the top's high-y edge
      // sits Yc beyond the column's high-y edge.
      double topY = -halfWidth + offsetY;

      context.HasTopOutline = true;
      context.TopOutline = new[] {
                                    topX, topY, level,
                                    topX, topY + topWidth, level,
                                    topX + topLength, topY + topWidth, level,
                                    topX + topLength, topY, level
                                  };
        
      double columnSizeX = this.GetColumnSize(geometry, "x");
      double columnSizeY = this.GetColumnSize(geometry, "y");
      double columnX = geometry.Xt;
      double columnY = geometry.Yt;

      context.HasColumnOutline = true;
      ColumnKind columnKind = context.Column;
      double colX;
      double colY;
      switch(columnKind)
      {
        case ColumnKind.Rectangle:
        {
          // Continuing the x example, colX is 1.0 − 0.5 − 0.4 = 0.1. The column spans 0.1 to 0.5
          // and ends Xc = 0.3 short of the top's high-x edge at 0.8. In y, the column starts Yt
          // above the −y edge.
          colX = halfLength - columnX - columnSizeX;
          colY = -halfWidth + columnY;
          context.ColumnOutline = new[] {
                                             colX, colY, level,
                                             colX, colY + columnSizeY, level,
                                             colX + columnSizeX, colY + columnSizeY, level,
                                             colX + columnSizeX, colY, level
                                         };
          break;
        }
            
        case ColumnKind.Circle:
          // A circular column is stored as a single centre point. With halfLength 1.0, Xt 0.3 and
          // Rad 0.2, the size is 0.4 and the centre x is 1.0 − 0.3 − 0.2 = 0.5.
          context.ColumnOutline = new[] {
                                             halfLength - columnX - 0.5 * columnSizeX,
                                             -halfWidth + columnY + 0.5 * columnSizeY,
                                             level
                                         };
          break;

        // Column kind Other gets a null outline; HasColumnOutline was already set true above for
        // every kind.
        default:
          context.ColumnOutline = null;
          break;
      }
    }

    /// <summary>
    /// A circular column uses its diameter 2 × Rad on both axes; otherwise "x" selects L_Column and
    /// any other string selects B_Column.
    /// </summary>
    private double GetColumnSize(DataGeometry geometry, string axis)
    {
      TypeColumn typeColumn = geometry.typeColumn;
      double result;
      if (typeColumn == TypeColumn.CIRCLE)
      {
        result = 2.0 * geometry.Rad;
      }
      else
      {
        if (axis == "x")
        {
          result = geometry.L_Column;
        }
        else
        {
          result = geometry.B_Column;
        }
      }
      return result;
    }

    /// <summary>
    /// Returns Xt (or Yt) plus the column size plus Xc (or Yc), minus L_Top (or B_Top), with 2 ×
    /// Rad as the size for circular columns. Any axis string other than "x" gives the y value.
    /// FillOutlines subtracts this value from the footing edge to place the top.
    /// </summary>
    private double GetColumnOffset(DataGeometry geometry, string axis)
    {
      TypeColumn typeColumn = geometry.typeColumn;
      double result;
      if (typeColumn != TypeColumn.CIRCLE)
      {
        if (axis == "x")
        {
          result = geometry.Xt + geometry.L_Column + geometry.Xc - geometry.L_Top;
        }
        else
        {
          result = geometry.Yt + geometry.B_Column + geometry.Yc - geometry.B_Top;
        }
      }
      else
      {
        if (axis == "x")
        {
          result = geometry.Xt + 2.0 * geometry.Rad + geometry.Xc - geometry.L_Top;
        }
        else
        {
          result = geometry.Yt + 2.0 * geometry.Rad + geometry.Yc - geometry.B_Top;
        }
      }
      return result;
    }

    /// <summary>
    /// The out values are set to null first so they hold a defined value when the call throws. Any
    /// exception is shown in a message box and reported as false instead of being propagated. The
    /// callers here don't check the return value and use the out values directly.
    /// </summary>
    private bool GetBarDatabaseInfo(out string dbaseCode, out string dbaseName, out string dbasePath)
    {
      dbaseCode = null;
      dbaseName = null;
      dbasePath = null;
      bool result;
      try
      {
        result = this.rcadSystem.Pref.Material.GetDbaseNameAndPath(out dbaseCode, out dbaseName, out dbasePath);
      }
      catch (Exception ex)
      {
        MessageBox.Show("ROBarShape service error: " + ex.Message);
        result = false;
      }
      return result;
    }

    /// <summary>
    /// Maps each bar of the calculation result to a rebar bar-type family from the bar database and
    /// records it in the data's bar sets. Main bars, stirrups and dowels go into three item lists,
    /// the column outline into the hook list, column curves into the curve list and extra curves
    /// into the link-hooks list. Each family lookup sets Steel and BarSize on one shared
    /// description before calling GetFamily.
    /// </summary>
    private bool ExportBarFamilies(CalculationResult result, PointGeometryData steelParam, string dbaseCode, string dbaseName, string dbasePath)
    {
      ExtensionHost host = (ExtensionHost)this.ThisExtension;
      FootingReinforcementData data = host.GetData();
      REX.ContentGenerator.Converters.REXFamilyConverter rEXFamilyConverter = 
        new REX.ContentGenerator.Converters.REXFamilyConverter();
      rEXFamilyConverter.Settings.DatabaseAccess = (REX.ContentGenerator.Converters.EDBAccess)1;
      REX.ContentGenerator.Families.REXRebarBarTypeDescription rEXRebarBarTypeDescription = 
        new REX.ContentGenerator.Families.REXRebarBarTypeDescription(dbaseCode);
      rEXRebarBarTypeDescription.Directory = dbasePath;
      // With no database name, no directory path or one shorter than 8 characters, no families
      // are registered and the bar sets stay empty.
      if (rEXRebarBarTypeDescription == null || dbaseName == "" || rEXRebarBarTypeDescription.Directory == null || rEXRebarBarTypeDescription.Directory.Length < 8)
      {
        return false;
      }
      FamilyDatabase familyDatabase = 
        new FamilyDatabase(dbaseName, rEXRebarBarTypeDescription.Directory, true);
      REX.ContentGenerator.Families.REXFamilyType_RebarBarType rEXFamilyType_RebarBarType = null;
      REX.ContentGenerator.Families.REXFamilyType_RebarHook rEXFamilyType_RebarHook = null;
      REX.ContentGenerator.Families.REXFamilyType_RebarHook rEXFamilyType_RebarHook2 = null;
      BarBendingShape shape = null;
      BarItem barItem = null;
      if (result.MainBars != null)
      {
        // Each AddBar call receives the label of the main bar added just before it, and the first
        // one receives an empty label.
        string previousBarLabel = "";
        for (int i = 0; i < result.MainBars.Length; i++)
        {
          var barEntry = new BarEntry(result.MainBars[i]);
          var geometry = barEntry.GetGeometry();
          shape = (steelParam.Segments[geometry.SegmentIndex].Shape as BarBendingShape);
          // Trapezoid layouts pick the steel by position: index 1 takes the top secondary, 2 the
          // bottom main, 3 the bottom secondary, and 0 or any index from 4 on the top main choice.
          // Otherwise index 1 takes the top secondary and every other index the top main. The bar
          // size always comes from the segment the bar's geometry points to.
          if (data.BottomBars.IsTrapezoid)
          {
            switch (i)
            {
              default:
                barItem = data.TopBars.BarChoice;
                break;
              case 1:
                barItem = data.TopBars.SecondaryBarChoice;
                break;
              case 2:
                barItem = data.BottomBars.BarChoice;
                break;
              case 3:
                barItem = data.BottomBars.SecondaryBarChoice;
                break;
            }
          }
          else
          {
            if (i == 1)
            {
              barItem = data.TopBars.SecondaryBarChoice;
            }
            else
            {
              barItem = data.TopBars.BarChoice;
            }
          }
          rEXRebarBarTypeDescription.Steel = barItem.GetSteel().GetName();
          rEXRebarBarTypeDescription.BarSize = shape.GetName();
          REX.ContentGenerator.Families.REXFamilyType rEXFamilyType =  
            rEXFamilyConverter.GetFamily(rEXRebarBarTypeDescription,
                                         (REX.ContentGenerator.Families.EElementType)0,
                                         (REX.ContentGenerator.Families.EMaterial)0,
                                         (REX.ContentGenerator.Families.ECategoryType)5);
          rEXFamilyType_RebarBarType = (rEXFamilyType as REX.ContentGenerator.Families.REXFamilyType_RebarBarType);
          // Fresh hook objects are made for each main bar; SetHooks fills them before AddBar uses
          // them.
          rEXFamilyType_RebarHook = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
          rEXFamilyType_RebarHook2 = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
          familyDatabase.SetHooks(barEntry, rEXFamilyType_RebarHook, rEXFamilyType_RebarHook2);
          familyDatabase.AddBar(barEntry, rEXFamilyType_RebarBarType, rEXFamilyType_RebarHook, rEXFamilyType_RebarHook2, previousBarLabel);
          data.BarSets.MainItemsList().Add(barEntry);
          previousBarLabel = barEntry.Label;
        }
      }
      string previousStirrupLabel = "";
      // Every stirrup is built from the same StirrupData. The family and hook objects are looked
      // up only for the first stirrup and reused by the rest, so all stirrups share one steel and
      // size, and each AddStirrup gets the previous stirrup's label.
      for (int j = 0; j < result.StirrupCount; j++)
      {
        var rebarBar = 
          new RebarBar(result.StirrupData);
        var hookParams = rebarBar.GetHookParameters();
        if (j == 0)
        {
          shape = (steelParam.Segments[hookParams.SegmentIndex].Shape as BarBendingShape);
          barItem = data.Stirrups.BarChoice;
          rEXRebarBarTypeDescription.Steel = barItem.GetSteel().GetName();
          rEXRebarBarTypeDescription.BarSize = shape.GetName();
          REX.ContentGenerator.Families.REXFamilyType rEXFamilyType2 = 
            rEXFamilyConverter.GetFamily(rEXRebarBarTypeDescription,
                                         (REX.ContentGenerator.Families.EElementType)0, 
                                         (REX.ContentGenerator.Families.EMaterial)0, 
                                         (REX.ContentGenerator.Families.ECategoryType)5);
          rEXFamilyType_RebarBarType = (rEXFamilyType2 as REX.ContentGenerator.Families.REXFamilyType_RebarBarType);
          rEXFamilyType_RebarHook = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
          rEXFamilyType_RebarHook2 = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
        }
        familyDatabase.SetStirrupHooks(rebarBar, rEXFamilyType_RebarHook, rEXFamilyType_RebarHook2);
        familyDatabase.AddStirrup(rebarBar, rEXFamilyType_RebarBarType, rEXFamilyType_RebarHook, rEXFamilyType_RebarHook2, previousStirrupLabel, true);
        data.BarSets.BarItemsList().Add(rebarBar);
        previousStirrupLabel = rebarBar.Label;
      }
        
      // Dowels follow the stirrup pattern: the family comes from the first dowel's segment and the
      // spacing group's steel, and is reused for the remaining dowels.
      if (result.DowelBars != null)
      {
        string previousDowelLabel = "";

        for (int k = 0; k < result.DowelBars.Length; k++)
        {
          var dowelEntry = new BarEntry(result.DowelBars[k]);
          var dowelGeometry = dowelEntry.GetGeometry();
          if (k == 0)
          {
            shape = (steelParam.Segments[dowelGeometry.SegmentIndex].Shape as BarBendingShape);
            barItem = data.Spacing.BarChoice;
            rEXRebarBarTypeDescription.Steel = barItem.GetSteel().GetName();
            rEXRebarBarTypeDescription.BarSize = shape.GetName();
            REX.ContentGenerator.Families.REXFamilyType rEXFamilyType3 =  
              rEXFamilyConverter.GetFamily(rEXRebarBarTypeDescription, 
                                           (REX.ContentGenerator.Families.EElementType)0,
                                           (REX.ContentGenerator.Families.EMaterial)0, 
                                           (REX.ContentGenerator.Families.ECategoryType)5);
            rEXFamilyType_RebarBarType = (rEXFamilyType3 as REX.ContentGenerator.Families.REXFamilyType_RebarBarType);
            rEXFamilyType_RebarHook = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
            rEXFamilyType_RebarHook2 = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
          }
          familyDatabase.SetHooks(dowelEntry, rEXFamilyType_RebarHook, rEXFamilyType_RebarHook2);
          familyDatabase.AddBar(dowelEntry, rEXFamilyType_RebarBarType, rEXFamilyType_RebarHook, rEXFamilyType_RebarHook2, previousDowelLabel);
          data.BarSets.DowelItemsList().Add(dowelEntry);
          previousDowelLabel = dowelEntry.Label;
        }
      }
      // The single column outline goes to the hook list, while column curves and extra curves are
      // copied one entry per array element.
      if (result.ColumnOutline != null)
      {
        var columnCurve = new CurveEntry(result.ColumnOutline);
        data.BarSets.HookItemsList().Add(columnCurve);
      }
      if (result.ColumnCurves != null)
      {
        for (int l = 0; l < result.ColumnCurves.Length; l++)
        {
          var curve = new CurveEntry(result.ColumnCurves[l]);
          data.BarSets.CurveItemsList().Add(curve);
        }
      }
      if (result.ExtraCurves != null)
      {
        for (int m = 0; m < result.ExtraCurves.Length; m++)
        {
          var extraCurve = new CurveEntry(result.ExtraCurves[m]);
          data.BarSets.LinkHooksList().Add(extraCurve);
        }
      }
      // The converter is closed on this path, after all family lookups are done.
      rEXFamilyConverter.Close();
      return true;
    }
    /// <summary>
    /// Re-maps stored secondary bars to families of the current bar database, link items through
    /// UpdateBar and stirrup items through UpdateStirrup, then saves the family database once at
    /// the end. GenerateReinforcement calls it only when the database code or name has changed.
    /// Always returns true.
    /// </summary>
    private bool UpdateBarFamilies(string dbaseCode, string dbaseName, string dbasePath)
    {
      ExtensionHost host = (ExtensionHost)this.ThisExtension;
      FootingReinforcementData data = host.GetData();
      REX.ContentGenerator.Converters.REXFamilyConverter rEXFamilyConverter = 
        new REX.ContentGenerator.Converters.REXFamilyConverter();
      rEXFamilyConverter.Settings.DatabaseAccess = (REX.ContentGenerator.Converters.EDBAccess)1;
      REX.ContentGenerator.Families.REXRebarBarTypeDescription rEXRebarBarTypeDescription = 
        new REX.ContentGenerator.Families.REXRebarBarTypeDescription(dbaseCode);
      FamilyDatabase familyDatabase = 
        new FamilyDatabase(dbaseName, dbasePath);
      REX.ContentGenerator.Families.REXFamilyType_RebarBarType rEXFamilyType_RebarBarType = null;
      REX.ContentGenerator.Families.REXFamilyType_RebarHook rEXFamilyType_RebarHook = null;
      REX.ContentGenerator.Families.REXFamilyType_RebarHook rEXFamilyType_RebarHook2 = null;
      BarBendingShape shape = null;
      BarItem barSteel = null;
      SecondaryBarSet secondaryBars = data.SecondaryBars;
      if (secondaryBars != null && secondaryBars.LinkItemsList() != null && secondaryBars.LinkItemsList().Count > 0)
      {
        for (int i = 0; i < secondaryBars.LinkItemsList().Count; i++)
        {
          BarEntry barEntry = secondaryBars.LinkItemsList()[i];
          var geometry = barEntry.GetGeometry();
          // A bar whose diameter and steel aren't found in the catalog falls back to the first
          // catalog shape and that shape's first item.
          shape = this.FindShape(geometry.Diameter, geometry.SteelName, out barSteel);
          if (shape == null)
          {
            shape = data.Catalog.GetShapes()[0];
            barSteel = shape.GetItem(0);
          }
          this.FindHookAngle(geometry.StartHookAngle);
          this.FindHookAngle(geometry.EndHookAngle);
          rEXRebarBarTypeDescription.Steel = barSteel.GetSteel().GetName();
          rEXRebarBarTypeDescription.BarSize = shape.GetName();
          var rEXFamilyType = rEXFamilyConverter.GetFamily(rEXRebarBarTypeDescription, 
                                                           (REX.ContentGenerator.Families.EElementType)0, 
                                                           (REX.ContentGenerator.Families.EMaterial)0, 
                                                           (REX.ContentGenerator.Families.ECategoryType)5);
          rEXFamilyType_RebarBarType = (rEXFamilyType as REX.ContentGenerator.Families.REXFamilyType_RebarBarType);
          rEXFamilyType_RebarHook = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
          rEXFamilyType_RebarHook2 = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
          familyDatabase.SetHooks(barEntry, rEXFamilyType_RebarHook, rEXFamilyType_RebarHook2);
          familyDatabase.UpdateBar(barEntry, rEXFamilyType_RebarBarType, rEXFamilyType_RebarHook, rEXFamilyType_RebarHook2);
        }
      }
      if (secondaryBars.BarItemsList() != null && secondaryBars.BarItemsList().Count > 0)
      {
        for (int j = 0; j < secondaryBars.BarItemsList().Count; j++)
        {
          var rebarBar = secondaryBars.BarItemsList()[j];
          var hookParams = rebarBar.GetHookParameters();
          // Stirrup items use their hook parameters' diameter and steel, with the same catalog
          // fallback as the link items.
          shape = this.FindShape(hookParams.Diameter, hookParams.SteelName, out barSteel);
          if (shape == null)
          {
            shape = data.Catalog.GetShapes()[0];
            barSteel = shape.GetItem(0);
          }
          this.FindHookAngle(hookParams.StartHookAngle);
          this.FindHookAngle(hookParams.EndHookAngle);
          rEXRebarBarTypeDescription.Steel = barSteel.GetSteel().GetName();
          rEXRebarBarTypeDescription.BarSize = shape.GetName();
          REX.ContentGenerator.Families.REXFamilyType rEXFamilyType2 = rEXFamilyConverter.GetFamily(rEXRebarBarTypeDescription, (REX.ContentGenerator.Families.EElementType)0, (REX.ContentGenerator.Families.EMaterial)0, (REX.ContentGenerator.Families.ECategoryType)5);
          rEXFamilyType_RebarBarType = (rEXFamilyType2 as REX.ContentGenerator.Families.REXFamilyType_RebarBarType);
          rEXFamilyType_RebarHook = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
          rEXFamilyType_RebarHook2 = new REX.ContentGenerator.Families.REXFamilyType_RebarHook();
          familyDatabase.SetStirrupHooks(rebarBar, rEXFamilyType_RebarHook, rEXFamilyType_RebarHook2);
          familyDatabase.UpdateStirrup(rebarBar, rEXFamilyType_RebarBarType, rEXFamilyType_RebarHook, rEXFamilyType_RebarHook2);
        }
      }
      familyDatabase.Save();
      return true;
    }

    /// <summary>
    /// Linear search: the first shape whose diameter is within 1E-05 of the request and which holds
    /// an item with exactly that steel name wins, and barItem is set to that item. A shape with the
    /// right diameter but not the steel is passed over, and later shapes are still tried. With no
    /// match, both the result and barItem are null. Catalog diameters are in metres, so 0.012
    /// matches a shape stored as 0.012000004.
    /// </summary>
    private BarBendingShape FindShape(double diameter, 
                                                              string steelName, 
                                                              out BarItem barItem)
    {
      barItem = null;
      ExtensionHost host = (ExtensionHost)this.ThisExtension;
      FootingReinforcementData data = host.GetData();
      foreach (BarBendingShape current in data.Catalog.GetShapes())
      {
        if (System.Math.Abs(current.GetDiameter() - diameter) < 1E-05)
        {
          foreach (BarItem current2 in current.GetItems())
          {
            if (current2.GetSteel().GetName() == steelName)
            {
              barItem = current2;
              return current;
            }
          }
        }
      }
      return null;
    }

    /// <summary>
    /// Returns the first catalog angle within 1E-05 degrees of the requested whole-degree angle, or
    /// null when none matches.
    /// </summary>
    private PolarSegment FindHookAngle(int angle)
    {
      ExtensionHost host = (ExtensionHost)this.ThisExtension;
      FootingReinforcementData data = host.GetData();
      System.Collections.ObjectModel.ReadOnlyCollection<PolarSegment> readOnlyCollection = data.Catalog.GetAngles();
      foreach (PolarSegment current in readOnlyCollection)
      {
        // RadToDeg is 180/π, so the stored radians are compared in degrees. For example,
        // 1.5707963 rad gives 90. The placeholder entry matches an angle of 0.
        if (System.Math.Abs(current.GetAngle() * REX.Common.Math.REXConstData.RadToDeg - angle) < 1E-05)
        {
          return current;
        }
      }
      return null;
    }
  }
}
