/*
 * Builds a 3D model of a spread footing and then asks the host's drawing service to produce
 * reinforcement drawings for it. The constructor reads the input objects from a keyed SortedList
 * and sets the user, mass and model units; model units are fixed to metres. Execute then runs a
 * fixed sequence: convert outlines to model units, create the footing element, add solid bodies, a
 * height cote, axes and section cuts, optionally add bars, append the model to the host's manager,
 * and request drawings. Most methods read shared fields (converted point arrays, height, unit,
 * modelUnit, mainElement), so ConvertGeometry and CreateMainElement must run before the others.
 * Each bar path pairs a shape id with a distribution id in one reinforcement item; writer failures
 * are caught and turned into 0.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.Collections.Generic;
using REX.Common.Reinforcement;
using Rcad.Common;
using Rcad.Common.Acad;
using Rcad.Common.Reinforcement;
using REX.Common;
using REX.Common.Geometry;
using REX.DReinfFootingSpread.Resources.Strings;
using REX.Drawing;
using RBCTCOMSERVERLib;
using RO3dDataLib;
using DrawingOptions;
using FootingReinforcement;

using RexExtensions;
namespace RebarFootingDrawing
{
    using BarGeometry = FootingReinforcement.BarGeometry;
  /// <summary>
  /// Builds the footing model from one set of input parameters; Execute is the only entry point,
  /// and it depends on every field being set by the constructor.
  /// </summary>
  internal class FootingSpreadDrawingGenerator : IDrawingBuilder
  {
    //---------------------------------------------------------------
    // string constants
    //---------------------------------------------------------------
    #region --- string constant ---    

    /// <summary>
    /// Input parameters keys
    /// </summary>
    public struct ParameterNames
    {
      /// <summary>
      /// These keys are used by the constructor to look up its SortedList, and each value is cast
      /// to a fixed type. A missing key gives null from the indexer, and a value of the wrong type
      /// throws InvalidCastException during construction.
      /// </summary>
      public const string Geometry = "GEOMPARAM";
      public const string Bar = "BARPARAM";
      public const string Dowel = "DOWELPARAM";
      public const string Stirrup = "STIRPARAM";
      public const string Steel = "STEELPARAM";
      public const string ReinforcedObject = "REINFOBJ";
      public const string DrawingData = "DRAWINGDATA";
      public const string BarDatabase = "BARDBASE";
    }

    /// <summary>
    /// View names
    /// </summary>
    protected struct ViewNames
    {
      public const string Plan = "PLAN";
      public const string Section1 = "SECTION_1";
      public const string Section2 = "SECTION_2";
      public const string Table = "TABLE";
    }

    /// <summary>
    /// Bar type names
    /// </summary>
    protected struct BarTypeNames
    {
      public const string TopUpBar = "TOPUPBAR";
      public const string TopDownBar = "TOPDOWNBAR";
      public const string BottomUpBar = "BOTTOMUPBAR";
      public const string BottomDownBar = "BOTTOMDOWNBAR";
      public const string Stirrup = "STIRRUP";
      public const string Dowel1 = "DOWEL_1";
      public const string Dowel2 = "DOWE_2";
      public const string SteelColumn = "STEELCOLUMN";
    }
    #endregion

    //---------------------------------------------------------------
    //Fields
    //---------------------------------------------------------------
    #region --- Fields ---
    protected RCADSystem system;
    /// <summary>
    /// Input geometry, still in the user unit; ConvertGeometry and FindBottomBody convert what they
    /// need from it.
    /// </summary>
    protected GenerationContext geometryParams;
    protected BarParameters barParams;
    protected DowelParameters dowelParams;
    protected DrawingOptionsValues stirrupParams;
    protected PointGeometryData steelParams;
    protected CalculationResult reinforcementObject;
    protected RCADDrawingData drawingData;
    protected RCAD_DB_Bar[] dbBars;

    /// <summary>
    /// User length unit
    /// </summary>
    protected EUnit unit;

    /// <summary>
    /// Model length unit
    /// </summary>
    protected EUnit modelUnit;

    /// <summary>
    /// Outline of the footing base in model units, set by ConvertGeometry; its Min and Max corners
    /// are used for extents by bodies, cuts, axes and distributions.
    /// </summary>
    protected RCADPointArray startPoints;
    /// <summary>
    /// Outline of the footing top in model units; FindTopBody builds the stepped box or the tapered
    /// pyramid up to it.
    /// </summary>
    protected RCADPointArray endPoints;
    /// <summary>
    /// Column outline in model units; it stays null when there is no column or when no column
    /// points were given, and code that reads it checks for that.
    /// </summary>
    protected RCADPointArray supportPoints;
    /// <summary>
    /// Holds the converted ColumnSize. For a round column FindFreePoint uses it as the half-extent
    /// around the column point.
    /// </summary>
    protected double offsetX;
    protected double topThickness;
    /// <summary>
    /// Difference in Z between the top and base outlines. For example, a base at Z 0 and a top at Z
    /// 0.8 give 0.8.
    /// </summary>
    protected double height;
    protected double edgeDistance;
    /// <summary>
    /// Set to 2 m in model units and used as the height of the column body swept up from the
    /// support point.
    /// </summary>
    protected double extraHeight;
    protected double dimensionA;
    protected double dimensionB;
    protected double dimensionC;
    protected double dimensionD;
    protected int sequenceIndex;
    /// <summary>
    /// True when ColumnKind is None; no column body is built then, and supportPoints is not filled.
    /// </summary>
    protected bool isSingleLayer;
    protected double coverTop;
    protected double coverBottom;
    protected double coverSide;
    protected double spacingX;
    protected double spacingY;
    protected double stirrupSpacing;
    protected double bottomBarOffset;
    protected double topBarOffset;
    protected double barLength;
    protected double hookLength;
    protected double dowelLength;
    protected double dowelOffset;
    protected double stirrupOffset;
    protected double stirrupHookLength;
    protected double axisOffset;
    protected double dimensionOffset;
    protected double textOffset;
    protected double tableOffset;
    protected RCADRnfStir stirrup;
    protected RCADRnfDistrLinearZone[] topDistributionZones;
    protected RCADRnfBar[] topBars;
    protected RCADRnfDistrLinearZone[] bottomDistributionZones;
    protected RCADRnfDistrPtFreeBar[] topFreeBarDistributions;
    protected RCADRnfBar[] bottomBars;
    protected RCADRnfDistrPtFreeBar[] bottomFreeBarDistributions;
    protected bool hasDowels;
    protected RCADVector originVector;
    protected RCADSteelProfile steelProfile;
    protected RCADRnfTable reinforcementTable;
    protected RCADText titleText;
    protected RCADDescriptionManager planDescriptions;
    protected RCADDescriptionManager section1Descriptions;
    protected RCADDescriptionManager section2Descriptions;
    /// <summary>
    /// Local model that collects the element, bodies, cotes and bars. CopyRo3dManager appends it to
    /// the host's manager.
    /// </summary>
    protected AREXRO3d ro3dModel;
    /// <summary>
    /// Stays null if the element could not be appended; GenerateDrawings then fails inside its try
    /// block and shows its error message.
    /// </summary>
    protected IROId mainElementId;
    protected List<IROId> topBodyIds;
    protected List<IROId> bottomBodyIds;
    protected IRO3dElement mainElement;
    protected bool hasPlanView;
    protected bool hasSectionView;
    /// <summary>
    /// False when the input asks for geometry only; in that case bars are skipped and the section
    /// point is left at the body center.
    /// </summary>
    protected bool generateReinforcement;
    protected bool hasTable;
    /// <summary>
    /// True for geometry-only runs; otherwise it follows the user's dimension preference.
    /// </summary>
    protected bool drawDimensions;
    protected bool isSpecialProduct;
    #endregion

    #region --- Constructors ---
    /// <summary>
    /// Default model generator constructor.
    /// </summary>
    public FootingSpreadDrawingGenerator(RCADSystem sys,
            SortedList listpar, EUnit unit, EUnit massunit, REXExtensionObject ext)
      : base(ext)
    {
      system = sys;
      this.unit = unit;
      // Sets the user unit on the system preferences, so this must happen before any Convert call
      // and before the bar database units are set.
      system.Pref.Unit.User = this.unit;
      modelUnit = EUnit.M;

      system.Database.GetBarDatabase().LengthUnit = unit;
      system.Database.GetBarDatabase().MassUnit = massunit;

      geometryParams = (GenerationContext)listpar[ParameterNames.Geometry];
      // Must be set before init_progressbar runs, because the step count depends on it.
      generateReinforcement = !geometryParams.OnlyGeometry;
      // Dimensions are forced on when no reinforcement is generated; otherwise the RBCR preference
      // decides.
      drawDimensions = !generateReinforcement || system.Pref.RBCR.DrawDimensions;

      barParams = (BarParameters)listpar[ParameterNames.Bar];
      dowelParams = (DowelParameters)listpar[ParameterNames.Dowel];
      stirrupParams = (DrawingOptionsValues)listpar[ParameterNames.Stirrup];
      reinforcementObject = (CalculationResult)listpar[ParameterNames.ReinforcedObject];
      drawingData = (RCADDrawingData)listpar[ParameterNames.DrawingData];
      // Compares the running product type with the drawing-only interface type; the result is kept
      // in isSpecialProduct.
      isSpecialProduct = (ExtensionContext.ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.REXDrawing);

      // Called last so that generateReinforcement is already known when the step count is chosen.
      init_progressbar();
    }

    /// <summary>
    /// Init progress bar.
    /// </summary>
    private void init_progressbar()
    {
      // total steps number
      int ss = 4;
      // Execute steps the bar four times, and AddBars steps it three more times (4, 5, 2) when the
      // main bars are built. That gives 7 steps with reinforcement and 4 without.
      if (generateReinforcement) ss += 3;

      InitProgressBar(Texts.ProgressHeaderText(), ss);
    }
    #endregion

    /// <summary>
    /// Maps a step code from 1 to 15 to a localized progress message; any other code leaves the bar
    /// unchanged.
    /// </summary>
    public void StepProgress(int nom)
    {
      try
      {
        if (nom == 1) GetProgressBar().Step(RCADTXT.DCjEPAvtCS());
        else if (nom == 2) GetProgressBar().Step(RCADTXT.n1SECaIauX());
        else if (nom == 3) GetProgressBar().Step(RCADTXT.ZgoES3jYFh());
        else if (nom == 4) GetProgressBar().Step(RCADTXT.TPiGlAehh());
        else if (nom == 5) GetProgressBar().Step(RCADTXT.vTqupQDde());
        else if (nom == 6) GetProgressBar().Step(RCADTXT.lnnE5Z4MKc());
        else if (nom == 7) GetProgressBar().Step(RCADTXT.tg());
        else if (nom == 8) GetProgressBar().Step(RCADTXT.Uc8EhxV3sJ());
        else if (nom == 9) GetProgressBar().Step(RCADTXT.e9uED99hZu());
        else if (nom == 10) GetProgressBar().Step(RCADTXT.iBnE71YUvn());
        else if (nom == 11) GetProgressBar().Step(RCADTXT.mfckOM3cK());
        else if (nom == 12) GetProgressBar().Step(RCADTXT.D4OEddYtPQ());
        else if (nom == 13) GetProgressBar().Step(RCADTXT.Z5jEy6qq6c());
        else if (nom == 14) GetProgressBar().Step(RCADTXT.ApUEbwkZfw());
        else if (nom == 15) GetProgressBar().Step(RCADTXT.JkCEFErVaT());
      }
      catch
      {
        // If a resource lookup throws, a fixed text is shown instead, so that the progress count
        // still advances by one.
        GetProgressBar().Step("Resources error!");
      }
    }

    /// <summary>
    /// The order matters: ro3dModel must exist before CreateMainElement, and bodies need the
    /// converted outlines. The model is appended to the host manager before drawings are requested,
    /// because the request names the element only by its id.
    /// </summary>
    public override void Execute()
    {
      StepProgress(14);
      ConvertGeometry();
      ro3dModel = new AREXRO3d();
      CreateMainElement();

      StepProgress(1);
      BuildReinforcement();
      // AddBars itself reads the extension's data again, so this flag only decides whether bar
      // generation is attempted at all.
      if (generateReinforcement) AddBars();

      StepProgress(14);
      CopyRo3dManager();
      StepProgress(11);
      GenerateDrawings();

      // Hides the progress bar once the sequence ends. An exception thrown by a step that does not
      // catch its own errors would skip this.
      GetProgressBar().Hide();
    }

    /// <summary>
    /// Starts drawing generation for the reinforced element.
    /// </summary>
    protected virtual void GenerateDrawings()
    {
      try
      {
        // Gets the drawing service through the host object's COM interface. Any failure here,
        // including a null mainElementId, is caught and reported in a message box.
        IRbctService rbct_srv = ((IRbctRcad)system.ObjRcad).GetRbctService();
        IRbctDgService rbct_srvdg = rbct_srv.GetDgService();

        IRbctComponentIdsArr CompIdsArr = rbct_srvdg.CreateRbctComponentIdsObject();
        // Only the footing element is requested, identified by the string form of its id.
        CompIdsArr.Add(mainElementId.String);

        rbct_srvdg.GenerateReinfDrawings(CompIdsArr);
      }
      catch (Exception e)
      {
        MessageBox.Show("Drawing generator error: " + e.Message, Texts.ErrorCaptionText());
      }
    }

    /// <summary>
    /// Substitute current drawing data to 3dModeler as R03dAtrributes.
    /// </summary>
    protected void CopyRo3dManager()
    {
      try
      {
        // Appends the content of the locally built model to the host's model manager; errors are
        // reported in a message box and not rethrown.
        RO3dMngr ro3dMngr = (RO3dMngr)((IRbctRcad)system.ObjRcad).GetRO3dMngr();
        ((IRO3dMngr)ro3dMngr).AppendFrom(ro3dModel.Manager);
      }
      catch (Exception e)
      {
        MessageBox.Show("R03d copying error: " + e.Message, Texts.ErrorCaptionText());
      }
    }

    /// <summary>
    /// Creates the footing element in the model.
    /// </summary>
    protected void CreateMainElement()
    {
      // The element name is made unique by the steel drawing tool before the append. If the append
      // fails, mainElementId is left null.
      if (ro3dModel.GetElementWriter().TryAppendElement(EROElementType.RO3d_Footing,
          system.Tool.steelDraw.UniqueElementName(drawingData.ElementName), drawingData.ElementQuantity, out mainElement))
      {
        mainElementId = mainElement.ReturnId();
      }
    }

    /// <summary>
    /// Converts the input geometry to model units.
    /// </summary>
    protected void ConvertGeometry()
    {
      // A footing with no column is treated as a single layer.
      isSingleLayer = geometryParams.ColumnType == ColumnKind.None;
      startPoints = new RCADPointArray(system.Pref.Convert(geometryParams.BasePoints, unit, modelUnit));
      endPoints = new RCADPointArray(system.Pref.Convert(geometryParams.TopPoints, unit, modelUnit));
      // Column points are converted only when a column exists and points were supplied; otherwise
      // supportPoints keeps its previous value, which is null on a fresh instance.
      if (!isSingleLayer && geometryParams.ColumnPoints != null && geometryParams.ColumnPoints.Length > 0)
        supportPoints = new RCADPointArray(system.Pref.Convert(geometryParams.ColumnPoints, unit, modelUnit));
      offsetX = system.Pref.Convert(geometryParams.ColumnSize, unit, modelUnit);
      topThickness = system.Pref.Convert(geometryParams.TopThickness, unit, modelUnit);

      // Uses the first point of each outline, so each outline is taken to lie at one level.
      height = endPoints[0].Z - startPoints[0].Z;
      // A fixed 2 m column stub, converted from metres into the model unit.
      extraHeight = system.Pref.Convert(2d, EUnit.M, modelUnit);

      // Stores each outline's level as the Z of its first point.
      startPoints.Z = startPoints[0].Z;
      endPoints.Z = endPoints[0].Z;
    }

    /// <summary>
    /// Creates the bodies, dimensions and axes of the footing.
    /// </summary>
    protected void BuildReinforcement()
    {
      // center starts as null and is refined in order: FindTopBody sets the base middle and then
      // the top middle, and FindBottomBody may replace it with the column middle.
      RCADPoint center = null;
      FindTopBody(ref center);
      FindBottomBody(ref center);
      // Both body lists must be filled before this call, so the two Find methods come first.
      ro3dModel.GetElementWriter().AppendSolidBodies(mainElement, topBodyIds.ToArray(), bottomBodyIds.ToArray());
      AddHeightDimension();
      AddAxes(center);
      AddDimensions(center);
    }

    /// <summary>
    /// Adds one vertical cote at the base's minimum corner, spanning from the base level up by
    /// height. The offset is converted from the user unit.
    /// </summary>
    private void AddHeightDimension()
    {
      double offset = system.Pref.Convert(geometryParams.DimensionOffset, unit, modelUnit);
      RCADPointArray points = new RCADPointArray();
      points.Add(startPoints.Min);
      points.Add(startPoints.Min + new RCADPoint(0d, 0d, height));
      EROCoteType[] coteTypes = new EROCoteType[] { (EROCoteType)2, (EROCoteType)1 };
      ro3dModel.GetAxisWriter().CreateCotes(mainElement, offset, points, coteTypes);
    }

    /// <summary>
    /// Adds three section cuts: one along X through center.Y, one along Y through center.X, and one
    /// vertical through the center point.
    /// </summary>
    private void AddDimensions(RCADPoint center)
    {
      bool flipX, flipY;
      center = FindDimensionPoint(center, out flipX, out flipY);

      RCADPoint start = new RCADPoint(startPoints.Min.X, center.Y, startPoints.Min.Z);
      RCADPoint end = new RCADPoint(startPoints.Max.X, center.Y, startPoints.Min.Z);
      // Example: a base X from 0 to 3 with center.X at 1.2 gives before 1.2 and after 1.8; after
      // is passed as -1.8 when flipX is set.
      double before = Math.Abs(center.X - startPoints.Min.X);
      double after = Math.Abs(startPoints.Max.X - center.X);
      ro3dModel.GetElementWriter().AppendSolidSection(mainElement, start, end,
        new double[] { before }, new double[] { flipX ? -after : after });

      start = new RCADPoint(center.X, startPoints.Min.Y, startPoints.Min.Z);
      end = new RCADPoint(center.X, startPoints.Max.Y, startPoints.Min.Z);
      before = Math.Abs(center.Y - startPoints.Min.Y);
      after = Math.Abs(startPoints.Max.Y - center.Y);
      ro3dModel.GetElementWriter().AppendSolidSection(mainElement, start, end,
        new double[] { before }, new double[] { flipY ? -after : after });

      // The vertical cut starts 10 cm above the top. For a height of 0.8 m it starts at base Z +
      // 0.9, with values 0.05 and 0.85.
      double extra = system.Pref.Convert(10d, EUnit.CM, modelUnit);
      start = new RCADPoint(center.X, center.Y, startPoints.Min.Z + height + extra);
      end = new RCADPoint(center.X, center.Y, startPoints.Min.Z);
      ro3dModel.GetElementWriter().AppendSolidSection(mainElement, start, end,
        new double[] { 0.5 * extra }, new double[] { height + 0.5 * extra });
    }

    /// <summary>
    /// Chooses where the section cuts pass. With no reinforcement the body center is kept; with no
    /// bar sets a free point between the outlines is used; otherwise the point is moved past the
    /// ends of every main bar.
    /// </summary>
    private RCADPoint FindDimensionPoint(RCADPoint point, out bool flipX, out bool flipY)
    {
      flipX = false;
      flipY = false;
      if (!generateReinforcement)
        return point;

      if (!((ExtensionHost)ExtensionContext.ThisExtension).GetReinforcementData().BarSets.HasBars())
        return FindFreePoint(out flipX, out flipY);

      // Starts at the base's minimum X/Y corner and grows only by Math.Max, so the result moves
      // away from that corner and never back toward it.
      RCADPoint result = new RCADPoint(startPoints.Min.X, startPoints.Min.Y, point.Z);
      for (int e = 0; e < reinforcementObject.MainBars.Length; e++)
      {
        BarGeometry bar = reinforcementObject.MainBars[e];
        RCADPointArray barPoints = new RCADPointArray(bar.Points);
        RCADPoint dir = new RCADPoint();
        // Indices 0 and 1 are the bottom layer and 2 and up are the top layer. A layer direction
        // of 1 puts its first bar along X and its second along Y; any other value swaps them.
        if (e < 2)
        {
          if (barParams.BottomDirection == 1)
          {
            if (e == 0) dir.Set(1d, 0d, 0d);
            else dir.Set(0d, 1d, 0d);
          }
          else if (e == 0) dir.Set(0d, 1d, 0d);
          else dir.Set(1d, 0d, 0d);
        }
        else if (barParams.TopDirection == 1)
        {
          if (e == 2) dir.Set(1d, 0d, 0d);
          else dir.Set(0d, 1d, 0d);
        }
        else if (e == 2) dir.Set(0d, 1d, 0d);
        else dir.Set(1d, 0d, 0d);

        double offset = bar.Diameter;
        // The start hook is used for bottom bars pushed along Y and for top bars pushed along X;
        // in every other case the end hook is used.
        bool useStart = dir.Y != 0d && e < 2 || dir.X != 0d && e > 1;
        int hookAngle = useStart ? bar.StartHookAngle : bar.EndHookAngle;
        double hookLen = useStart ? bar.StartHookLength : bar.EndHookLength;
        // Example: diameter 0.016, a 135° hook, bend diameter 0.064 and hook length 0.1 give an
        // offset of 0.016 + 0.032 + 0.1 = 0.148, and a push of 5 × 0.148 = 0.74. A 90° hook adds
        // only the bend term.
        if (hookAngle != 0)
        {
          offset += 0.5 * bar.BendDiameter;
          if (hookAngle != 90)
            offset += hookLen;
        }
        dir *= system.Pref.Convert(5d * offset, unit, modelUnit);
        // The direction has one non-zero component, so the other coordinate of the candidate
        // equals the bar's minimum point.
        dir += barPoints.Min;
        result.Set(Math.Max(result.X, dir.X), Math.Max(result.Y, dir.Y), result.Z);
      }
      return result;
    }

    /// <summary>
    /// Finds a point just inside the wider gap between the base and top outlines on each axis. Flip
    /// flags are set when the gap on the maximum side is the one chosen.
    /// </summary>
    private RCADPoint FindFreePoint(out bool flipX, out bool flipY)
    {
      flipX = false;
      flipY = false;
      RCADPoint baseMin = startPoints.Min;
      RCADPoint baseMax = startPoints.Max;
      RCADPoint topMin = endPoints.Min;
      RCADPoint topMax = endPoints.Max;
      RCADVector minGap = new RCADVector(baseMin, topMin);
      RCADVector maxGap = new RCADVector(baseMax, topMax);
      double tolerance = system.Pref.Convert(1d, EUnit.MM, modelUnit);
      // When the top outline is flush with the base (a gap under 1 mm), the column extents are
      // used in its place, so the point does not land on the outline edge.
      if (supportPoints != null)
      {
        if (Math.Abs(minGap.X) < tolerance || Math.Abs(minGap.Y) < tolerance)
        {
          if (geometryParams.ColumnType == ColumnKind.Round)
            topMin = supportPoints[0] - new RCADVector(offsetX, offsetX, 0d);
          else
            topMin = supportPoints.Min;
          minGap = new RCADVector(baseMin, topMin);
        }
        if (Math.Abs(maxGap.X) < tolerance || Math.Abs(maxGap.Y) < tolerance)
        {
          if (geometryParams.ColumnType == ColumnKind.Round)
            topMax = supportPoints[0] + new RCADVector(offsetX, offsetX, 0d);
          else
            topMax = supportPoints.Max;
          maxGap = new RCADVector(baseMax, topMax);
        }
      }
      RCADPoint result = new RCADPoint();
      // Goes 98% of the way across the gap, measured from the base corner.
      double factor = 0.98;
      // Example: base X from 0 to 3 and top X from 1 to 2.5 give minGap.X = 1 and maxGap.X = -0.5;
      // since 1 is not less than 0.5, X becomes 0 + 0.98 × 1 = 0.98 with no flip.
      if (Math.Abs(minGap.X) < Math.Abs(maxGap.X))
      {
        result.X = baseMax.X + factor * maxGap.X;
        flipX = true;
      }
      else
      {
        result.X = baseMin.X + factor * minGap.X;
      }
      if (Math.Abs(minGap.Y) < Math.Abs(maxGap.Y))
      {
        result.Y = baseMax.Y + factor * maxGap.Y;
        flipY = true;
      }
      else
      {
        result.Y = baseMin.Y + factor * minGap.Y;
      }
      return result;
    }

    /// <summary>
    /// Each axis spans the base extent through center at Z 0, and is drawn only when its label is
    /// non-empty.
    /// </summary>
    private void AddAxes(RCADPoint center)
    {
      if (drawingData.AxisHorizontal.Length > 0)
      {
        RCADPoint start = new RCADPoint(startPoints.Min.X, center.Y, 0d);
        RCADPoint end = new RCADPoint(startPoints.Max.X, center.Y, 0d);
        ro3dModel.GetAxisWriter().CreateAxis(mainElement, start, end, drawingData.AxisHorizontal);
      }
      if (drawingData.AxisVertical.Length > 0)
      {
        RCADPoint start = new RCADPoint(center.X, startPoints.Min.Y, 0d);
        RCADPoint end = new RCADPoint(center.X, startPoints.Max.Y, 0d);
        ro3dModel.GetAxisWriter().CreateAxis(mainElement, start, end, drawingData.AxisVertical);
      }
    }

    /// <summary>
    /// Creates the bodies of the footing and its upper part.
    /// </summary>
    protected void FindTopBody(ref RCADPoint center)
    {
      // Builds the base slab, then the upper part for stepped or tapered footings. Parts thinner
      // than 0.0001 model units are skipped, and a body is added only when the solid builder
      // reports success.
      topBodyIds = new List<IROId>();
      IROId id = null;
      RO3dBody body = null;
      if (topThickness > 0.0001 && ro3dModel.GetSolidBuilder().CreateBoxBody(startPoints.Min, startPoints.Max +
        new RCADVector(0, 0, topThickness), out id, ref body))
      {
        center = startPoints.Min + 0.5 * (startPoints.Max - startPoints.Min);
        topBodyIds.Add(id);
      }

      if (geometryParams.Kind == FootingKind.Stepped)
      {
        // For a stepped footing the box hangs down from the top outline by height − topThickness.
        // For example, a height of 0.8 and a thickness of 0.3 give a 0.5 step.
        if (height - topThickness > 0.0001 && ro3dModel.GetSolidBuilder().CreateBoxBody(endPoints.Min, endPoints.Max +
          new RCADVector(0, 0, -height + topThickness), out id, ref body))
        {
          topBodyIds.Add(id);
        }
      }
      else if (geometryParams.Kind == FootingKind.Tapered)
      {
        RCADPointArray basePoints = new RCADPointArray(startPoints);
        // The pyramid starts on the base outline raised to the top of the slab and ends on the top
        // outline.
        basePoints.AddVal(0, 0, topThickness);
        if (endPoints.Min.Z - basePoints.Min.Z > 0.0001 && ro3dModel.GetSolidBuilder().CreatePyramidBody(basePoints, endPoints, out id, ref body))
        {
          topBodyIds.Add(id);
        }
      }

      // The top-outline middle becomes the center used by axes and cuts unless a column replaces
      // it.
      if (endPoints != null)
        center = endPoints.Min + 0.5 * (endPoints.Max - endPoints.Min);
    }

    /// <summary>
    /// Creates the body of the column.
    /// </summary>
    protected void FindBottomBody(ref RCADPoint center)
    {
      // Adds a column body 2 m tall above the first support point. It is built only for footings
      // with a column and supplied column points.
      bottomBodyIds = new List<IROId>();
      IROId id = null;

      if (!isSingleLayer && supportPoints != null)
      {
        RCADPointArray pt = new RCADPointArray();
        pt.Add(supportPoints[0]);
        pt.Add(supportPoints[0] + new RCADVector(0, 0, extraHeight));

        if (geometryParams.ColumnType == ColumnKind.Round)
        {
          // A round column is swept as a circle from the first column point, using the converted
          // ColumnSize for all three size arguments. It returns early when that succeeds, and the
          // center is left unchanged.
          double size = system.Pref.Convert(geometryParams.ColumnSize, unit, modelUnit);
          RCADPointArray columnPoints = new RCADPointArray(geometryParams.ColumnPoints);
          columnPoints = system.Pref.Convert(columnPoints, unit, modelUnit);
          RCADPoint bottom = new RCADPoint(columnPoints[0]);
          RCADPoint top = columnPoints[0] + new RCADVector(0, 0, extraHeight);
          if (ro3dModel.GetSolidBuilder().CreateCircleSweepFromPoints(bottom, top, size, size, size, out id))
          {
            bottomBodyIds.Add(id);
            return;
          }
        }
        else
        {
          // For other column shapes the center moves to the column middle before the sweep, so
          // axes and section cuts pass through the column even if the sweep fails.
          center = supportPoints.Min + 0.5 * (supportPoints.Max - supportPoints.Min);
          if (ro3dModel.GetSolidBuilder().CreateSweepFromPoints(supportPoints, pt, out id))
          {
            bottomBodyIds.Add(id);
          }
        }
      }
    }

    /// <summary>
    /// Adds main bars, dowels, stirrups and additional bars.
    /// </summary>
    protected virtual void AddBars()
    {
      // Main bars, dowels and stirrups come from the calculation result and are skipped under a
      // manual override. Secondary items come from the extension data and are added whenever any
      // exist.
      FootingReinforcementData data = ((ExtensionHost)ExtensionContext.ThisExtension).GetReinforcementData();
      if (data.BarSets.HasBars() && !data.IsManualOverride)
      {
        StepProgress(4);
        for (int i = 0; i < reinforcementObject.MainBars.Length; i++)
        {
          AddBarShape(reinforcementObject.MainBars[i], reinforcementObject.MainBarDistributions[i], reinforcementObject.MainBarDirections[i]);
        }
        StepProgress(5);
        int[] groupIndexes;
        // Dowels with the same bent leg lengths share one shape; each group becomes one item
        // placed by a free distribution.
        BarGeometry[][] groups = GroupShapesByDimension(reinforcementObject.Dowels, out groupIndexes);
        if (groups != null)
        {
          for (int i = 0; i < groups.Length; i++)
          {
            AddBarGroup(groups[i]);
          }
        }
        StepProgress(2);
        AddStirrupShapes(reinforcementObject.Stirrup, reinforcementObject.StirrupDistribution, reinforcementObject.StirrupDirection);
      }
      if (data.SecondaryBars.HasBars())
      {
        for (int i = 0; i < data.SecondaryBars.StirrupItems().Count; i++)
        {
          HookParametersRecord record = data.SecondaryBars.StirrupItems()[i].ToHookParameters();
          // Stirrup item i uses distribution i only when that distribution exists and has
          // segments; otherwise AddDefaultShape places a single stirrup.
          if (data.SecondaryBars.StirrupDistributions().Count > i && data.SecondaryBars.StirrupDistributions()[i].SegmentCount() > 0)
            AddDistributedShapes(record, data.SecondaryBars.StirrupDistributions()[i].Segments());
          else
            AddDefaultShape(record);
        }
        for (int i = 0; i < data.SecondaryBars.BarItems().Count; i++)
        {
          BarGeometry bar = data.SecondaryBars.BarItems()[i].ToBarGeometry();
          // The same pairing by index applies to bars: a distribution with segments spaces the bar
          // along a line, and otherwise one bar is placed.
          if (data.SecondaryBars.BarDistributions().Count > i && data.SecondaryBars.BarDistributions()[i].SegmentCount() > 0)
            AddBarsWithSpacing(bar, data.SecondaryBars.BarDistributions()[i].Segments());
          else
            AddSingleBar(bar);
        }
      }
    }

    /// <summary>
    /// Groups bent shapes with equal leg lengths.
    /// </summary>
    protected BarGeometry[][] GroupShapesByDimension(BarGeometry[] shapes, out int[] groupIndexes)
    {
      // groupIndexes is sized before the null checks so the out value is always assigned; null or
      // empty input returns null, which AddBars skips.
      groupIndexes = new int[shapes == null ? 0 : shapes.Length];
      if (shapes == null)
        return null;
      if (shapes.Length == 0)
        return null;

      // Bent dowels are grouped by their first leg (points 0 to 1) and second leg (points 1 to 2),
      // so each bent dowel needs at least three points.
      if (dowelParams.Shape == ShapeKind.Bent)
      {
        double[] firstLengths = new double[shapes.Length];
        double[] secondLengths = new double[shapes.Length];
        for (int i = 0; i < shapes.Length; i++)
        {
          RCADPointArray points = new RCADPointArray(shapes[i].Points);
          secondLengths[i] = new RCADVector(points[1], points[2]).Length;
          firstLengths[i] = new RCADVector(points[0], points[1]).Length;
        }
        List<double> groupFirst = new List<double>();
        List<double> groupSecond = new List<double>();
        // The tolerance is 1 mm expressed in the user unit, because the lengths come from
        // unconverted points.
        double tolerance = system.Pref.Convert(1d, EUnit.MM, unit);
        for (int i = 0; i < shapes.Length; i++)
        {
          if (groupFirst.Count == 0)
          {
            groupFirst.Add(firstLengths[i]);
            groupSecond.Add(secondLengths[i]);
            groupIndexes[i] = 0;
          }
          else
          {
            bool found = false;
            for (int j = 0; j < groupFirst.Count && !found; j++)
            {
              // Each shape joins the first group whose legs both match within the tolerance.
              // Example: legs (0.50, 0.30), (0.50, 0.30) and (0.60, 0.30) give indexes 0, 0, 1 and
              // groups of sizes 2 and 1.
              if (Math.Abs(groupFirst[j] - firstLengths[i]) < tolerance && Math.Abs(groupSecond[j] - secondLengths[i]) < tolerance)
              {
                groupIndexes[i] = j;
                found = true;
              }
            }
            if (!found)
            {
              groupFirst.Add(firstLengths[i]);
              groupSecond.Add(secondLengths[i]);
              groupIndexes[i] = groupFirst.Count - 1;
            }
          }
        }
        List<BarGeometry>[] lists = new List<BarGeometry>[groupFirst.Count];
        for (int i = 0; i < lists.Length; i++)
          lists[i] = new List<BarGeometry>();
        for (int i = 0; i < groupIndexes.Length; i++)
          lists[groupIndexes[i]].Add(shapes[i]);
        BarGeometry[][] groups = new BarGeometry[groupFirst.Count][];
        for (int i = 0; i < groupFirst.Count; i++)
          groups[i] = lists[i].ToArray();
        return groups;
      }
      // Shapes that are not bent all go into one group.
      return new BarGeometry[][] { shapes };
    }

    protected void AddBarShape(BarGeometry bar, CurveSegment[] segments, double[] direction)
    {
      AREXRO3dShapeData[] shapeDatas = null;
      ShapeDataBuilder builder = new ShapeDataBuilder(bar);
      if (!builder.TryBuild(out shapeDatas)) return;

      // A hook is flagged only when it has both a non-zero angle and a positive length.
      int shapId = AddShapesToDrawing(shapeDatas, bar.Name, bar.Diameter, bar.StartHookAngle != 0 && bar.StartHookLength > 0d,
        bar.EndHookAngle != 0 && bar.EndHookLength > 0d, true);
      int distrId = ComputeSpacingDistribution(segments, direction);
      // An item is added only when the shape was written; a distribution id of 0 is stored as -1.
      if (shapId > 0)
      {
        IRO3dReItem item = mainElement.Reinforcement.Items.Append();
        item.ShapeIdx = shapId;
        item.DistributionIdx = distrId != 0 ? distrId : -1;
      }
    }

    /// <summary>
    /// Converts each shape's points in place from user to model units, so the arrays passed in are
    /// changed. Any exception from the writer returns 0, which callers treat as no shape.
    /// </summary>
    protected int AddShapesToDrawing(AREXRO3dShapeData[] shapes, string name, double diameter, bool startHook, bool endHook, bool withDistribution)
    {
      try
      {
        int shapId = 0;
        for (int i = 0; i < shapes.Length; i++)
          shapes[i].Points = system.Pref.Convert(shapes[i].Points, unit, modelUnit);
        diameter = system.Pref.Convert(diameter, unit, modelUnit);
        ro3dModel.GetRebarWriter().AddBarShape(mainElement, shapes, name, diameter, startHook, endHook, withDistribution, out shapId);
        return shapId;
      }
      catch
      {
        return 0;
      }
    }

    /// <summary>
    /// The first bar provides the shape, and every bar in the group, the first included, becomes
    /// one placement of the free distribution.
    /// </summary>
    protected void AddBarGroup(BarGeometry[] bars)
    {
      if (bars == null)
        return;

      BarGeometry root = bars[0];
      AREXRO3dShapeData[] shapeDatas = null;
      ShapeDataBuilder builder = new ShapeDataBuilder(root);
      if (!builder.TryBuild(out shapeDatas)) return;

      int shapId = AddShapesToDrawing(shapeDatas, root.Name, root.Diameter, root.StartHookAngle != 0 && root.StartHookLength > 0d,
        root.EndHookAngle != 0 && root.EndHookLength > 0d, true);
      int distrId = ComputeAngleDistribution(root, bars);
      if (shapId > 0)
      {
        IRO3dReItem item = mainElement.Reinforcement.Items.Append();
        item.ShapeIdx = shapId;
        item.DistributionIdx = distrId != 0 ? distrId : -1;
      }
    }

    /// <summary>
    /// Same pattern for hook records: the first record is the shape, and all records are placed by
    /// a free distribution rotating about the root's direction.
    /// </summary>
    protected void AddBarsWithDistribution(HookParametersRecord[] records)
    {
      if (records == null)
        return;

      HookParametersRecord root = records[0];
      AREXRO3dShapeData[] shapeDatas = null;
      ShapeDataBuilder builder = new ShapeDataBuilder(root);
      if (!builder.TryBuild(out shapeDatas)) return;

      int shapId = AddShapesToDrawing(shapeDatas, root.Name, root.Diameter, root.StartHookAngle != 0 && root.StartHookLength > 0d,
        root.EndHookAngle != 0 && root.EndHookLength > 0d, true);
      int distrId = ComputeStirrupDistribution(root, records);
      if (shapId > 0)
      {
        IRO3dReItem item = mainElement.Reinforcement.Items.Append();
        item.ShapeIdx = shapId;
        item.DistributionIdx = distrId != 0 ? distrId : -1;
      }
    }

    /// <summary>
    /// Each placement is the offset from the root's first point to the bar's first point in model
    /// units, plus the angle between the root's direction and the bar's direction. Rotation is
    /// about Z through the root's first point, and the root itself gets a zero offset and a zero
    /// angle.
    /// </summary>
    protected int ComputeAngleDistribution(BarGeometry root, BarGeometry[] bars)
    {
      try
      {
        RCADPointArray rootPoints = new RCADPointArray(system.Pref.Convert(root.Points, unit, modelUnit));
        RCADVector rootDir = new RCADVector(root.Direction);
        RCADVector[] offsets = new RCADVector[bars.Length];
        double[] angles = new double[bars.Length];
        for (int i = 0; i < bars.Length; i++)
        {
          RCADPointArray points = new RCADPointArray(system.Pref.Convert(bars[i].Points, unit, modelUnit));
          offsets[i] = new RCADVector(rootPoints[0], points[0]);
          RCADVector dir = new RCADVector(bars[i].Direction);
          angles[i] = RCADVector.Angle(rootDir, dir);
        }
        int distrId;
        ro3dModel.GetRebarWriter().AddFreeDistribution(mainElement, offsets, angles, rootPoints[0], new RCADVector(0, 0, 1), out distrId);
        return distrId;
      }
      catch
      {
        return 0;
      }
    }

    /// <summary>
    /// Works like ComputeAngleDistribution, but rotation is about the root record's own direction,
    /// not about Z.
    /// </summary>
    protected int ComputeStirrupDistribution(HookParametersRecord root, HookParametersRecord[] records)
    {
      try
      {
        RCADPointArray rootPoints = new RCADPointArray(system.Pref.Convert(root.Points, unit, modelUnit));
        RCADVector rootDir = new RCADVector(root.Direction);
        RCADVector[] offsets = new RCADVector[records.Length];
        double[] angles = new double[records.Length];
        for (int i = 0; i < records.Length; i++)
        {
          RCADPointArray points = new RCADPointArray(system.Pref.Convert(records[i].Points, unit, modelUnit));
          offsets[i] = new RCADVector(rootPoints[0], points[0]);
          RCADVector dir = new RCADVector(records[i].Direction);
          angles[i] = RCADVector.Angle(rootDir, dir);
        }
        int distrId;
        ro3dModel.GetRebarWriter().AddFreeDistribution(mainElement, offsets, angles, rootPoints[0], rootDir, out distrId);
        return distrId;
      }
      catch
      {
        return 0;
      }
    }

    /// <summary>
    /// Stirrups without points are skipped. The builder is told whether the column is round and is
    /// put into stirrup mode before the shape is built.
    /// </summary>
    protected void AddStirrupShapes(HookParametersRecord record, CurveSegment[] segments, double[] direction)
    {
      if (record.Points == null)
        return;

      AREXRO3dShapeData[] shapeDatas = null;
      ShapeDataBuilder builder = new ShapeDataBuilder(record);
      builder.SetRoundColumn(geometryParams.ColumnType == ColumnKind.Round);
      builder.SetStirrupMode(true);
      if (!builder.TryBuild(out shapeDatas)) return;

      int shapId = AddShapesToDrawing(shapeDatas, record.Name, record.Diameter, record.StartHookAngle != 0 && record.StartHookLength > 0d,
        record.EndHookAngle != 0 && record.EndHookLength > 0d, true);
      int distrId = ComputeSpacingDistribution(segments, direction);
      if (shapId > 0)
      {
        IRO3dReItem item = mainElement.Reinforcement.Items.Append();
        item.ShapeIdx = shapId;
        item.DistributionIdx = distrId != 0 ? distrId : -1;
      }
    }

    /// <summary>
    /// The distribution line runs from an origin along the first non-zero axis of direction: base
    /// length in X or Y from the base's minimum corner, or height from the top outline's minimum
    /// corner for Z.
    /// </summary>
    protected int ComputeSpacingDistribution(CurveSegment[] segments, double[] direction)
    {
      try
      {
        RCADDistrZone[] zones = ParamFactory.CreateDistributionZones(segments, system, 0d, unit, modelUnit);
        RCADVector dir = new RCADVector(direction);
        double length = 0d;
        RCADPoint origin = null;
        if (dir.X != 0d)
        {
          length = startPoints.LenX;
          origin = new RCADPoint(startPoints.Min.ToArray());
        }
        else if (dir.Y != 0d)
        {
          length = startPoints.LenY;
          origin = new RCADPoint(startPoints.Min.ToArray());
        }
        else if (dir.Z != 0d)
        {
          length = height;
          origin = new RCADPoint(endPoints.Min.ToArray());
        }
        int distrId;
        ro3dModel.GetRebarWriter().AddZoneDistribution(mainElement, origin, origin + length * dir, 0d, zones, out distrId);
        return distrId;
      }
      catch
      {
        return 0;
      }
    }

    /// <summary>
    /// Builds a zone distribution along the stirrup's axis direction, or along its direction when
    /// no axis is given, starting from its first point. The work is done in the user unit and the
    /// end points are converted last.
    /// </summary>
    private int ComputeStirrupLineDistribution(HookParametersRecord record, CurveSegment[] segments)
    {
      try
      {
        RCADDistrZone[] zones = ParamFactory.CreateDistributionZones(segments, system, 0d, unit, modelUnit);
        int distrId;
        double[] start = REXGeomUtilityBase.GetXYZ(record.Points, 0);
        double[] dir = null;
        if (record.AxisDirection != null)
          dir = REXGeomUtilityBase.UnitVector(record.AxisDirection);
        else
          dir = REXGeomUtilityBase.UnitVector(record.Direction);
        double length = segments[0].Offset;
        for (int i = 0; i < segments.Length; i++)
          length += segments[i].Length;
        double[] end = REXGeomUtilityBase.AddXYZ(start, REXGeomUtilityBase.MultiplyVector(dir, length));
        start = REXGeomUtilityBase.AddXYZ(start, REXGeomUtilityBase.MultiplyVector(dir, -segments[0].Offset));
        ro3dModel.GetRebarWriter().AddZoneDistribution(mainElement, new RCADPoint(system.Pref.Convert(start, unit, modelUnit)), new RCADPoint(system.Pref.Convert(end, unit, modelUnit)), 0d, zones, out distrId);
        return distrId;
      }
      catch
      {
        return 0;
      }
    }

    /// <summary>
    /// Secondary stirrups are written without the distribution flag, and they are placed along a
    /// line computed from their own axis.
    /// </summary>
    protected void AddDistributedShapes(HookParametersRecord record, CurveSegment[] segments)
    {
      AREXRO3dShapeData[] shapeDatas = null;
      ShapeDataBuilder builder = new ShapeDataBuilder(record);
      if (!builder.TryBuild(out shapeDatas)) return;

      int shapId = AddShapesToDrawing(shapeDatas, record.Name, record.Diameter, record.StartHookAngle != 0 && record.StartHookLength > 0d,
        record.EndHookAngle != 0 && record.EndHookLength > 0d, false);
      int distrId = ComputeStirrupLineDistribution(record, segments);
      if (shapId > 0)
      {
        IRO3dReItem item = mainElement.Reinforcement.Items.Append();
        item.ShapeIdx = shapId;
        item.DistributionIdx = distrId != 0 ? distrId : -1;
      }
    }

    /// <summary>
    /// Places one stirrup at its own position through a single segment with a length and spacing of
    /// 1 mm in the user unit, zero offset and a count of 1.
    /// </summary>
    protected void AddDefaultShape(HookParametersRecord record)
    {
      CurveSegment[] segments = new CurveSegment[1];
      segments[0].Length = system.Pref.Convert(1d, EUnit.MM, unit);
      segments[0].Spacing = system.Pref.Convert(1d, EUnit.MM, unit);
      segments[0].Offset = 0d;
      segments[0].Count = 1;
      new CurveEntry(segments);
      AddDistributedShapes(record, segments);
    }

    /// <summary>
    /// The bar is placed as the only member of a free distribution, with a zero offset and a zero
    /// angle relative to itself; the distribution is built only once the shape has been added.
    /// </summary>
    protected void AddSingleBar(BarGeometry bar)
    {
      AREXRO3dShapeData[] shapeDatas = null;
      ShapeDataBuilder builder = new ShapeDataBuilder(bar);
      if (!builder.TryBuild(out shapeDatas)) return;

      int shapId = AddShapesToDrawing(shapeDatas, bar.Name, bar.Diameter, bar.StartHookAngle != 0 && bar.StartHookLength > 0d,
        bar.EndHookAngle != 0 && bar.EndHookLength > 0d, false);
      if (shapId > 0)
      {
        IRO3dReItem item = mainElement.Reinforcement.Items.Append();
        item.ShapeIdx = shapId;
        int distrId = ComputeAngleDistribution(bar, new BarGeometry[] { bar });
        item.DistributionIdx = distrId != 0 ? distrId : -1;
      }
    }

    /// <summary>
    /// Places a secondary bar repeatedly along its distribution direction using the given segments.
    /// </summary>
    protected void AddBarsWithSpacing(BarGeometry bar, CurveSegment[] segments)
    {
      AREXRO3dShapeData[] shapeDatas = null;
      ShapeDataBuilder builder = new ShapeDataBuilder(bar);
      if (!builder.TryBuild(out shapeDatas)) return;

      int shapId = AddShapesToDrawing(shapeDatas, bar.Name, bar.Diameter, bar.StartHookAngle != 0 && bar.StartHookLength > 0d,
        bar.EndHookAngle != 0 && bar.EndHookLength > 0d, false);
      int distrId = ComputeBarLineDistribution(bar, segments);
      if (shapId > 0)
      {
        IRO3dReItem item = mainElement.Reinforcement.Items.Append();
        item.ShapeIdx = shapId;
        item.DistributionIdx = distrId != 0 ? distrId : -1;
      }
    }

    /// <summary>
    /// Like the stirrup line, but it follows the bar's DistributionDirection and the end does not
    /// include the first offset.
    /// </summary>
    private int ComputeBarLineDistribution(BarGeometry bar, CurveSegment[] segments)
    {
      try
      {
        RCADDistrZone[] zones = ParamFactory.CreateDistributionZones(segments, system, 0d, unit, modelUnit);
        int distrId;
        double[] start = REXGeomUtilityBase.GetXYZ(bar.Points, 0);
        double[] dir = REXGeomUtilityBase.UnitVector(bar.DistributionDirection);
        // Example: segments of 0.5 and 0.5 with a first offset of 0.1 give an end at start + 1.001
        // and a start moved back by 0.1.
        double length = 0.001;
        for (int i = 0; i < segments.Length; i++)
          length += segments[i].Length;
        double[] end = REXGeomUtilityBase.AddXYZ(start, REXGeomUtilityBase.MultiplyVector(dir, length));
        start = REXGeomUtilityBase.AddXYZ(start, REXGeomUtilityBase.MultiplyVector(dir, -segments[0].Offset));
        ro3dModel.GetRebarWriter().AddZoneDistribution(mainElement, new RCADPoint(system.Pref.Convert(start, unit, modelUnit)), new RCADPoint(system.Pref.Convert(end, unit, modelUnit)), 0d, zones, out distrId);
        return distrId;
      }
      catch
      {
        return 0;
      }
    }
  }
}
