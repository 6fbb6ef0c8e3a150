/*
 * Builds a reinforced concrete column as a 3D reinforcement model and hands it to the host. The
 * constructor pulls section, reinforcement, bar and drawing data out of a keyed SortedList and
 * sets units. OnRefresh then runs a fixed sequence: convert dimensions, create the column part
 * element, sweep the concrete body, add temporary obstacle boxes, axes and level cotes, and
 * optionally add bars. Each bar shape is written first, then a distribution (zones along an axis,
 * or free offsets and angles), and the two are joined in a reinforcement item pointing at solid
 * index 1. The model is appended to the host's RO3d manager and the drawing generator is asked to
 * draw the element, with errors caught rather than thrown.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using REX.Common.Geometry;
using REX.Common.Reinforcement;
using REX.Drawing;
using Rcad.Common;
using Rcad.Common.Reinforcement;
using REX.DReinfColumn.Resources;
using RBCTCOMSERVERLib;
using RO3dDataLib;
using App.Steps;
using BarShapes;
using BarZoning;
using ColumnReinforcement.Calculation;
using GeometryModel;
using Primitives;
using ProgressReporting;
using RebarGeometry;
using ReinforcedColumn;
using ReinforcementColumnDrawing;

namespace ColumnDrawing
{
	/// <summary>
	/// Container for construction of reinforced column body in 3d space.
	/// </summary>
    internal class ColumnDrawer3d : ProgressReporter
	{
		#region PROTECTED MEMBERS

		/// <summary>
		/// Host CAD system; supplies unit preferences and conversions, the bar database,
		/// element-name tools, and the RO3d manager and drawing service used at the end of
		/// OnRefresh.
		/// </summary>
		protected RCADSystem RcadSystem;
		/// <summary>
		/// Section and material data read from the parameter list under ParamKeys.ColumnParamKey;
		/// its fields feed both the geometry and the element's level data.
		/// </summary>
		protected Sections.SectionData ColumnParams;
		/// <summary>
		/// Reinforcement layout read under ParamKeys.ReinforcementKey; its Nodes, Edges, Parts and
		/// Cells drive the longitudinal bars and stirrup groups.
		/// </summary>
		protected SectionModels.SectionData columnSection;
		protected Rcad.Common.RCAD_DB_Bar[] BarParams;
		protected RCADDrawingData DrawingData;

		/// <summary>
		/// Both are set from the same host product type compared against two different enum
		/// members, so at most one is true.
		/// </summary>
		protected bool AppendsLevelValue;
		protected bool UsesPositionName;

		/// <summary>
		/// True only for non-symmetric columns; gates CreateReinforcement in OnRefresh.
		/// </summary>
		protected bool ShouldCreateReinforcement;
		protected bool IsLegacyMode;
		protected bool ShouldDrawDimensions;

		/// <summary>
		/// Lengths arrive in UserUnit and are converted to InternalUnit, which the constructor
		/// fixes to metres, before they reach a writer.
		/// </summary>
		protected EUnit UserUnit;
		protected EUnit InternalUnit;
		protected string ElementLabel;

		/// <summary>
		/// A fresh model is created on each OnRefresh; the element, solids, axes, bars and
		/// distributions are written here and then appended to the host manager by CopyData.
		/// </summary>
		protected REX.Common.Reinforcement.AREXRO3d ReinforcementModel;

		/// <summary>
		/// Concrete body ID.
		/// </summary>
		protected IROId BodyId;

		/// <summary>
		/// Column part ID.
		/// </summary>
		protected IROId ElementId;

		/// <summary>
		/// Created temporary solids.
		/// </summary>
		protected List<IROId> BoundaryIds;

		/// <summary>
		/// RO Column (part) for reinforcement.
		/// </summary>
		protected IRO3dElement DrawingElement;

		/// <summary>
		/// Stirrup type set on created stirrups.
		/// </summary>
		protected EROStirrupType StirrupType;

		/// <summary>
		/// Column part height
		/// </summary>
		protected double ColumnHeight;

		/// <summary>
		/// Depth of the vertical obstacle box measured down from the column top; zero or less skips
		/// that box.
		/// </summary>
		protected double SideDepth;

		/// <summary>
		/// Depth of the horizontal obstacle box from the top; it also shortens the stirrup
		/// distribution axis in CreateDistributions.
		/// </summary>
		protected double TopDepth;

		/// <summary>
		/// Column body base polyline.
		/// </summary>
		protected RCADPointArray SectionPoints;

		/// <summary>
		/// Copied from ColumnParams.IsHollow in DrawColDimIns.
		/// </summary>
		protected bool IsAnchored;

		/// <summary>
		/// Both are filled by ColumnSectionDrawer.FilterBarsByLayout; backUpValues2 becomes bars
		/// only when the filter also reports additional bars.
		/// </summary>
		protected PointPattern[] MainBars;
		protected PointPattern[] backUpValues2;

		#endregion

		#region PUBLIC INTERFACE

		/// <summary>
		/// Same as the full constructor with debug mode off.
		/// </summary>
		public ColumnDrawer3d(RCADSystem _sys,
			SortedList _param,
			EUnit _unit,
            EUnit _massunit,
			REX.Common.REXExtensionObject ext)
			:this(_sys, _param, _unit, _massunit, ext, false)
		{}

		public ColumnDrawer3d(RCADSystem _sys,										   
			SortedList _param,
			EUnit _unit,
            EUnit _massunit,
			REX.Common.REXExtensionObject ext,
		    bool _debugMode)
			:base(ext, _debugMode)
		{
			ShowMessage("RCADDrawColumn3d", "Constructor");
			RcadSystem = _sys;
			// SortedList returns null for a missing key and the cast passes null on; a value of
			// another type throws InvalidCastException.
			ColumnParams = (Sections.SectionData)_param[ParamKeys.ColumnParamKey];
			columnSection = (SectionModels.SectionData)_param[ParamKeys.ReinforcementKey];
			BarParams = (Rcad.Common.RCAD_DB_Bar[])_param[ParamKeys.BarParamKey];
			DrawingData = (RCADDrawingData)_param[ParamKeys.DrawingDataKey];

			AppendsLevelValue = (ext.ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.eREX_RevitStructure);
			UsesPositionName = (ext.ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.eREX_RobotStructuralAnalysis);
			ShouldCreateReinforcement = !ColumnParams.IsSymmetric;
			// Dimensions are drawn whenever no reinforcement is made; with reinforcement, the
			// preference decides.
			ShouldDrawDimensions = !ShouldCreateReinforcement || RcadSystem.Pref.RBCR.DrawDimensions;

			UserUnit = _unit;
			// Writes the user unit into the shared preferences, so it is in place on the shared
			// system before any later conversion.
			RcadSystem.Pref.Unit.User = UserUnit;

			InternalUnit = EUnit.M;

			// The shared bar database gets the user length unit and the given mass unit.
			RcadSystem.Database.GetBarDatabase().LengthUnit = _unit;
	        RcadSystem.Database.GetBarDatabase().MassUnit = _massunit;

			Interactive();

			ShowMessage("RCADDrawColumn3d", "End of constructor");
		}

		private void Interactive()
		{
			// Total step count for the progress display; each ReportStage call advances it by one
			// step.
			int count = 7;
			ShowProgress(REX.DReinfColumn.Resources.Strings.Texts.ProgressHeader(), count);
		}

		/// <summary>
		/// Maps a stage number to its localized message and steps the progress display; numbers
		/// outside 1–14 do nothing. If fetching a resource text throws, a fixed English message is
		/// stepped instead, so progress still advances.
		/// </summary>
		public void ReportStage(int progress)
		{
			try
			{
				if (progress == 1)
				{
					GetProgressTool().Step(RCADTXT.CreatingGeometry());
				}
				else if (progress == 2)
				{
					GetProgressTool().Step(RCADTXT.CreatingReinforcement());
				}
				else if (progress == 3)
				{
					GetProgressTool().Step(RCADTXT.CreatePatch());
				}
				else if (progress == 4)
				{
					GetProgressTool().Step(RCADTXT.DrawingDimsSchedules());
				}
				else if (progress == 5)
				{
					GetProgressTool().Step(RCADTXT.CreateBarsLongitudinalAndStirrups());
				}
				else if (progress == 6)
				{
					GetProgressTool().Step(RCADTXT.CreateBarsMiddle());
				}
				else if (progress == 7)
				{
					GetProgressTool().Step(RCADTXT.CreateBarsTops());
				}
				else if (progress == 8)
				{
					GetProgressTool().Step(RCADTXT.CreateBarsLowers());
				}
				else if (progress == 9)
				{
					GetProgressTool().Step(RCADTXT.CreateBarsLatereals());
				}
				else if (progress == 14)
				{
					GetProgressTool().Step(RCADTXT.IniProduction());
				}
				else if (progress == 10)
				{
					GetProgressTool().Step(RCADTXT.Preparing());
				}
				else if (progress == 11)
				{
					GetProgressTool().Step(RCADTXT.Finishing());
				}
				else if (progress == 12)
				{
					GetProgressTool().Step(RCADTXT.CreateReportatSurfacing());
				}
				else if (progress == 13)
				{
					GetProgressTool().Step(RCADTXT.CreateBarsCages());
				}
			}
			catch
			{
				GetProgressTool().Step("Resources error!");
			}
		}
		#endregion

		#region PROTECTED INTERFACE

		/// <summary>
		/// Does body generating according data received by constructor.
		/// </summary>
		public override void OnRefresh()
		{
			ShowMessage("RCADDrawColumn3d::Draw", "Start");

			// Stage 14 is reported here and again before copying.
			ReportStage(14);

			ShowMessage("RCADDrawColumn3d::Draw", "Dimensions");

			// Must run first: it fills SectionPoints, ColumnHeight, both depths and StirrupType,
			// which every later step reads.
			DrawColDimIns();

			//create model
			ReinforcementModel = new REX.Common.Reinforcement.AREXRO3d();

			// The model must exist before CreateElement, which appends the column part to it and
			// stores DrawingElement and ElementId for all later writes.
			ShowMessage("RCADDrawColumn3d::Draw", "Create element");

			//create element
			CreateElement();

			ReportStage(1);

			ShowMessage("RCADDrawColumn3d::Draw", "Create 3d solid");

			//3d solids -> volumes
			CreateRO3DSolid();

			// Bars are added only for non-symmetric columns; geometry, copying and drawing
			// generation run either way.
			if (ShouldCreateReinforcement)
			{
				ShowMessage("RCADDrawColumn3d::Draw", "Create reinforcement");
				CreateReinforcement();
			}

			//________________________________________________________________
			//copy data
			ReportStage(14);

			ShowMessage("RCADDrawColumn3d::Draw", "Copy data");
			// Runs after all writes, so the host receives the model as completed by this point.
			CopyData();

			//________________________________________________________________
			//call DG
			ReportStage(11);

			ShowMessage("RCADDrawColumn3d::Draw", "Call DG");

			// Asks for drawings of this single element, identified by ElementId.
			GenerateDrawings();
			GetProgressTool().Hide();

			ShowMessage("RCADDrawColumn3d::Draw", "End of method");
		}

		protected virtual void GenerateDrawings()
		{
			try
			{
				// The service chain is reached through the host COM object; any exception from
				// here through generation is shown in a message box titled with the column name
				// instead of propagating.
				IRbctDgService dgService = ((IRbctRcad)RcadSystem.ObjRcad).GetRbctService().GetDgService();
				IRbctComponentIdsArr componentIds = dgService.CreateRbctComponentIdsObject();
				componentIds.Add(ElementId.String);
				dgService.GenerateReinfDrawings(componentIds);
			}
			catch(Exception e)
			{
				System.Windows.Forms.MessageBox.Show(
					"Drawing generator error: " + e.Message, REX.DReinfColumn.Resources.Strings.Texts.NameColumn());
			}
		}

		/// <summary>
		/// Copying generated data to shared concept data manager.
		/// </summary>
		private void CopyData()
		{
            try
            {
                // Appends the model's content to the host manager rather than replacing it; errors
                // are shown, not thrown.
                RO3dMngr target = (RO3dMngr)((IRbctRcad)RcadSystem.ObjRcad).GetRO3dMngr();
                ((IRO3dMngr)target).AppendFrom(ReinforcementModel.Manager);
            }
            catch( Exception e )
            {
                System.Windows.Forms.MessageBox.Show(
                    "RO3d copying error: " + e.Message, REX.DReinfColumn.Resources.Strings.Texts.NameColumn() );
            }
		}

		/// <summary>
		/// Creates column part element.
		/// </summary>
		private void CreateElement()
		{
			// With AppendsLevelValue the given name is made unique; with UsesPositionName a unique
			// name is built from the position with suffix "C"; otherwise the name stays as given.
			if (AppendsLevelValue)
				DrawingData.ElementName = RcadSystem.Tool.steelDraw.UniqueElementName(DrawingData.ElementName);
			else if (UsesPositionName)
				DrawingData.ElementName = RcadSystem.Tool.steelDraw.UniqueElementNameWithSuffix( DrawingData.Position, "C");

            // The label is the position when UsesPositionName is set, else the possibly renamed
            // element name.
            ElementLabel = UsesPositionName ? DrawingData.Position : DrawingData.ElementName;

			// The level data below is written only if the element was appended; on failure
			// ElementId is not assigned here.
			if ( ReinforcementModel.GetElementWriter().TryAppendElement( 
				EROElementType.eRO_E_COLUMNPART, 
				DrawingData.ElementName, 
				DrawingData.ElementQuantity, 
				out DrawingElement ) )
			{
				//obj level
				ElementId = DrawingElement.ReturnId();

				// Level 2 takes Grade as its name, converted Density as its value and converted
				// PoissonRatio as its offset. For example, Grade "C30" with a converted value of
				// 3.5 is named "C30 3.5" when AppendsLevelValue is set (number formatted with the
				// current culture), otherwise just "C30".
				string tmpString = ColumnParams.Grade;
				double levelV2 = RcadSystem.Pref.Convert(
					ColumnParams.Density, UserUnit, InternalUnit);
				if (AppendsLevelValue)
				{
					tmpString += " " + levelV2.ToString();
				}
				DrawingElement.set_LevelName(2, tmpString);
				DrawingElement.set_LevelValue(2, levelV2);
				DrawingElement.set_LevelOffset(2, RcadSystem.Pref.Convert(
					ColumnParams.PoissonRatio, UserUnit, InternalUnit));

				// Level 1 takes Standard as its name with the same level-2 value suffix,
				// YieldStrength as its value and UltimateStrength as its offset.
				tmpString = ColumnParams.Standard;
				if (AppendsLevelValue)
				{
					tmpString += " " + levelV2.ToString();
				}
				DrawingElement.set_LevelName(1, tmpString);
				DrawingElement.set_LevelValue(1, RcadSystem.Pref.Convert(
					ColumnParams.YieldStrength, UserUnit, InternalUnit));
				DrawingElement.set_LevelOffset(1, RcadSystem.Pref.Convert(
					ColumnParams.UltimateStrength, UserUnit, InternalUnit));
			}
		}
		
		/// <summary>
		/// Derives actual data from the column parameters.
		/// </summary>
		private void DrawColDimIns()
		{
			// The section outline comes from StrainValues and is converted to metres as a whole;
			// its Min, Max, LenX and LenY then drive the body, obstacles, axes and cotes.
			SectionPoints = new RCADPointArray(ColumnParams.StrainValues);
			SectionPoints = RcadSystem.Pref.Convert(
				SectionPoints, UserUnit, InternalUnit);
			// Height from ShearModulus, side depth from Thickness and top depth from Area, each
			// converted to metres.
			ColumnHeight = RcadSystem.Pref.Convert(ColumnParams.ShearModulus, UserUnit, InternalUnit);
			SideDepth = RcadSystem.Pref.Convert(ColumnParams.Thickness, UserUnit, InternalUnit);
			TopDepth = RcadSystem.Pref.Convert(ColumnParams.Area, UserUnit, InternalUnit);
			IsAnchored = ColumnParams.IsHollow;

			// Orientation Rectangular, Circular, Round and Review map to rectangular, circular,
			// round and spiral stirrups; any other value gives no stirrup type.
			if (ColumnParams.Orientation == StepKind.Rectangular)
				StirrupType = EROStirrupType.eRO_ST_RECTANGULAR;
			else if (ColumnParams.Orientation == StepKind.Circular)
				StirrupType = EROStirrupType.eRO_ST_CIRCULAR;
			else if(ColumnParams.Orientation == StepKind.Round)
				StirrupType = EROStirrupType.eRO_ST_ROUND;
			else if(ColumnParams.Orientation == StepKind.Review)
				StirrupType = EROStirrupType.eRO_ST_SPIRAL;
			else
				StirrupType = EROStirrupType.eRO_ST_NONE;
		}

		/// <summary>
		/// Creates RO3d solid.
		/// </summary>
		private void CreateRO3DSolid()
		{
			//create concrete object in 3d space
			CreateRO3DBody();

			//create additional temporary solids
			CreateRO3DObstacles();

			//set solids on column part
			ReinforcementModel.GetElementWriter().AppendSolidBodies(
				DrawingElement, 
				new IROId[] { BodyId }, 
				BoundaryIds.ToArray());

			//set axes
			SetRects();

			//set level cotes
			SetLevelCotes();
		}

		/// <summary>
		/// Sets level cotes along column height.
		/// </summary>
		private void SetLevelCotes()
		{
			// The level value is the level-2 value plus its offset, converted together; the cote
			// runs from the section's minimum corner straight up by ColumnHeight and is written as
			// both a level and a dimension cote.
			double levelValue = RcadSystem.Pref.Convert(
				ColumnParams.Density + ColumnParams.PoissonRatio, UserUnit, InternalUnit);
			RCADPointArray cotePoints = new RCADPointArray();
			cotePoints.Add(SectionPoints.Min);
			cotePoints.Add(SectionPoints.Min + new RCADPoint(0, 0, ColumnHeight));
			ReinforcementModel.GetAxisWriter().CreateCotes(
				DrawingElement,
				levelValue,
				cotePoints,
				new EROCoteType[] { EROCoteType.eRO_CT_LEVEL, EROCoteType.eRO_CT_DIMENSION });
		}

		/// <summary>
		/// Sets horizontal and vertical axes.
		/// </summary>
		private void SetRects()
		{
			// Each axis is drawn only when its name is non-empty. For Min (0,0,0), LenX 0.4 and
			// LenY 0.6, the horizontal axis runs from (0,0.3,0) to (0.4,0.3,0).
			if (DrawingData.AxisHorizontal.Length > 0)
			{
				RCADPoint pointF = SectionPoints.Min + new RCADPoint(0, 0.5*SectionPoints.LenY, 0);
				RCADPoint pointT = pointF + new RCADPoint(SectionPoints.LenX, 0, 0);
				ReinforcementModel.GetAxisWriter().CreateAxis(DrawingElement, pointF, pointT, DrawingData.AxisHorizontal);
			}
			if (DrawingData.AxisVertical.Length > 0)
			{
				// The vertical axis crosses the box at mid X, e.g. (0.2,0,0) to (0.2,0.6,0) for
				// the box above.
				RCADPoint pointF = SectionPoints.Min + new RCADPoint(0.5 * SectionPoints.LenX, 0, 0);
				RCADPoint pointT = pointF + new RCADPoint(0, SectionPoints.LenY, 0);
				ReinforcementModel.GetAxisWriter().CreateAxis(DrawingElement, pointF, pointT, DrawingData.AxisVertical);
			}
		}

		/// <summary>
		/// Creates parallelepiped temporary solids - obstacles.
		/// </summary>
		private void CreateRO3DObstacles()
		{
			BoundaryIds = new List<IROId>();
			// 1500 mm in metres is 1.5, the margin by which obstacle boxes overhang the section in
			// plan.
			double ThirdDSizes = RcadSystem.Pref.Convert(1500.0, EUnit.MM, InternalUnit);

			// BoundaryIds is created before either box, so AppendSolidBodies gets an empty array,
			// not null, when both depths are zero or less.
			if (TopDepth > 0)
				CreateObstacleHorizontal(ThirdDSizes);
			if (SideDepth > 0)
				CreateObstacleVertical(ThirdDSizes);
		}

		/// <summary>
		/// Creates horizontal obstacle.
		/// </summary>
		/// <param name="ThirdDSizes"></param>
		private void CreateObstacleHorizontal(double ThirdDSizes)
		{
			//temporary solid (parallelepiped)
			RCADPoint pointFrom = new RCADPoint(SectionPoints.Min);
			// For a section at Z 0 with ColumnHeight 3 and TopDepth 0.5, the box spans Z 2.5 to
			// 3.0 and extends 1.5 beyond the section on both plan axes.
			pointFrom.AddVal(-ThirdDSizes, -ThirdDSizes, ColumnHeight - TopDepth);
			RCADPoint pointTo = new RCADPoint(SectionPoints.Max);
			pointTo.AddVal(ThirdDSizes, ThirdDSizes, ColumnHeight);

			IROId idOfCreated = null;
			// The box id is kept only when the builder reports success.
			if (ReinforcementModel.GetSolidBuilder().CreateBoxFromPoints(pointFrom, pointTo, out idOfCreated))
				BoundaryIds.Add(idOfCreated);
		}

		/// <summary>
		/// Creates vertical obstacle.
		/// </summary>
		/// <param name="ThirdDSizes"></param>
		private void CreateObstacleVertical(double ThirdDSizes)
		{
			RCADPoint pointFrom = new RCADPoint();
			RCADPoint pointTo = new RCADPoint();
			//temporary solid (parallelepiped)
			switch (ColumnParams.SectionType)
			{
				// The box runs from the first outline point to the second-last one and overhangs
				// only along X; the outline needs at least two points.
				case REXSectionType.eREX_ST_Rectangular:
					pointFrom = new RCADPoint(SectionPoints[0]);
					pointFrom.AddVal(-ThirdDSizes, 0, ColumnHeight - SideDepth);
					pointTo = new RCADPoint(SectionPoints[SectionPoints.Count - 2]);
					pointTo.AddVal(ThirdDSizes, 0, ColumnHeight);
					break;
				case REXSectionType.eREX_ST_RectangularHole:
					// The box starts at the third-last point and ends at Max with X taken from the
					// fourth-last point, overhanging only along Y; the outline needs at least four
					// points.
					pointFrom = new RCADPoint(SectionPoints[SectionPoints.Count - 3]);
					pointFrom.AddVal(0, -ThirdDSizes, ColumnHeight - SideDepth);
					pointTo = new RCADPoint(SectionPoints.Max);
					pointTo.X = SectionPoints[SectionPoints.Count - 4].X;
					pointTo.AddVal(0, ThirdDSizes, ColumnHeight);
					break;
				default:
					// For other shapes the box covers the bounding box and overhangs only along X.
					pointFrom = new RCADPoint(SectionPoints.Min);
					pointFrom.AddVal(-ThirdDSizes, 0, ColumnHeight - SideDepth);
					pointTo = new RCADPoint(SectionPoints.Max);
					pointTo.AddVal(ThirdDSizes, 0, ColumnHeight);
					break;
			}

			IROId idOfCreated = null;
			if (ReinforcementModel.GetSolidBuilder().CreateBoxFromPoints( pointFrom, pointTo, out idOfCreated))
				BoundaryIds.Add(idOfCreated);
		}

		/// <summary>
		/// Creates basic body - concrete.
		/// </summary>
		private void CreateRO3DBody()
		{
			RO3dBody defBody = null;
			double radius;
			RCADPointArray arrayOfPoints;
			RCADPoint basePoint;
			RCADPoint topPoint;

			REXSectionType type = ColumnParams.SectionType;
			switch (type)
			{
				// For round sections the radius comes from ElasticModulus and the centre from the
				// first ThermalExpansion point, both converted; a circle is swept straight up by
				// ColumnHeight.
				case REXSectionType.eREX_ST_Round:
					radius = RcadSystem.Pref.Convert(ColumnParams.ElasticModulus, UserUnit, InternalUnit);
					arrayOfPoints = new RCADPointArray(ColumnParams.ThermalExpansion);
					arrayOfPoints = RcadSystem.Pref.Convert(arrayOfPoints, UserUnit, InternalUnit);
					//2 points
					basePoint = new RCADPoint(arrayOfPoints[0]);
					topPoint = arrayOfPoints[0] + new RCADVector(0, 0, ColumnHeight);
					ReinforcementModel.GetSolidBuilder().CreateCircleSweepBody(
						basePoint, topPoint,
						radius, radius, radius,
						out BodyId, ref defBody);
					// Section data is filled only when the builder returns a body object; e.g.
					// radius 0.25 m gives SectionDiam 0.5 m.
					if (defBody != null)
						defBody.SectionDiam = 2 * radius;
					break;

				default:
					// The path is two points: the first outline point and the same point raised by
					// ColumnHeight, along which the whole outline is swept.
					arrayOfPoints = new RCADPointArray();
					arrayOfPoints.Add(SectionPoints[0]);
					arrayOfPoints.Add(new RCADPoint(
						SectionPoints[0].X, 
						SectionPoints[0].Y,
						SectionPoints[0].Z + ColumnHeight));
					ReinforcementModel.GetSolidBuilder().CreateSweepBody(
						SectionPoints, 
						arrayOfPoints, 
						out BodyId, ref defBody);
					if (defBody != null)
                    {
					    // Width and height are the outline's bounding-box lengths.
					    defBody.SectionWidth = SectionPoints.LenX;
					    defBody.SectionHeight = SectionPoints.LenY;
                    }
					break;
			}

			if (defBody != null)
            {
				// Height is set for either shape when a body object was returned.
				defBody.Height = ColumnHeight;
            }
		}

		protected virtual void CreateReinforcement()
		{
			// HostExtension.ThisExtension must be a ColumnReinforcementExtension; the cast throws
			// otherwise.
			ColumnReinforcementData data =
				((ColumnReinforcementExtension)HostExtension.ThisExtension).GetExtensionData();

			// Main bars are built only when added bars are enabled and the data has no extra data;
			// secondary reinforcement is checked separately below.
			if (data.AddedBars.IsEnabled() && !data.HasExtraData)
			{
				ReportStage(4);
				bool useAdditional = false;
				// Splits the section nodes into main and additional bar sets according to the
				// column layout.
				ColumnSectionDrawer.FilterBarsByLayout(
					ColumnParams,
					columnSection.Nodes,
					out MainBars,
					out backUpValues2,
					out useAdditional);
				if (MainBars != null)
					CreateFreeBar(MainBars);
				if (useAdditional && backUpValues2 != null)
					CreateFreeBar(backUpValues2);

				ReportStage(5);
				// Edge bars are made as one more free-bar set.
				if (columnSection.Edges != null)
					CreateFreeBar(columnSection.Edges);

				ReportStage(2);
				// Stirrup groups need both the geometry parts and their distribution cells.
				if (columnSection.Parts != null && columnSection.Cells != null)
					CreateBarGroups(columnSection.Parts, columnSection.Cells);
			}

			if (data.SecondaryReinf.IsEnabled())
			{
				// Stirrups and zone lists are paired by index; a stirrup with no matching zone
				// list, or an empty one, gets the default distribution.
				for (int i = 0; i < data.SecondaryReinf.Stirrups().Count; i++)
				{
					GeometryState group = data.SecondaryReinf.Stirrups()[i].GetGeometryState();
					if (data.SecondaryReinf.Zones().Count > i &&
						data.SecondaryReinf.Zones()[i].GetZoneCount() > 0)
						CreateGroupBars(group, data.SecondaryReinf.Zones()[i].GetZones());
					else
						CreateDefaultGroupBars(group);
				}

				// Bars and bar zone lists are paired the same way; unmatched bars become single
				// bars.
				for (int i = 0; i < data.SecondaryReinf.Bars().Count; i++)
				{
					PointPattern bar = data.SecondaryReinf.Bars()[i].GetShapeData();
					if (data.SecondaryReinf.BarZones().Count > i &&
						data.SecondaryReinf.BarZones()[i].GetZoneCount() > 0)
						CreateSpacedBars(bar, data.SecondaryReinf.BarZones()[i].GetZones());
					else
						CreateSingleBar(bar);
				}
			}
		}

		/// <summary>
		/// Creates shear reinforcement - stirrups.
		/// </summary>
		protected void CreateBarGroups(GeometryState[] groups, ProfilePoint[][] distributionZones)
		{
			// Groups and distributionZones are paired by index, so distributionZones needs at
			// least as many entries as groups.
			if (groups == null)
				return;

			for (int i = 0; i < groups.Length; i++)
			{
				AREXRO3dShapeData[] barDataArray = null;
				BarShapeBuilder builder = new BarShapeBuilder(groups[i]);
				// Shapes are closed for round sections; node cover is applied unless the
				// orientation is Review, the spiral case.
				builder.IsClosed(ColumnParams.SectionType == REXSectionType.eREX_ST_Round);
				builder.HasNodeCover(!(ColumnParams.Orientation == StepKind.Review));
				// The shape gets OriginX as diameter; the first flag needs a non-zero StartIndex
				// and positive MinParameter, the second a non-zero EndIndex and positive
				// MaxParameter.
				if (builder.TryGetShapes(out barDataArray))
				{
					//create it into rebar manager
					int idOfCreatedByGeo = CreateRoRebarFreeRetId(
						barDataArray,
						groups[i].Label,
						groups[i].OriginX,
						groups[i].StartIndex != 0 && groups[i].MinParameter > 0,
						groups[i].EndIndex != 0 && groups[i].MaxParameter > 0,
						false,
						StirrupType);

					// The distribution is written even when the shape was not; an item is appended
					// only for a positive shape id.
					int idOfPatternOuter = CreateDistributions(distributionZones[i]);

					if (idOfCreatedByGeo > 0)
					{
						IRO3dReItem newItem = DrawingElement.Reinforcement.Items.Append();
						newItem.ShapeIdx = idOfCreatedByGeo;
						// A distribution id of 0 means the helper failed, and the item stores -1
						// instead.
						newItem.DistributionIdx = (idOfPatternOuter != 0) ? idOfPatternOuter : -1;
						//set rebar position
						ApplyBarPosition(
                            newItem, 
                            EROReBarPositionType.eRO_RBT_SPAN, 
                            new int[]{ 1 });
					}
				}
			}
		}

		/// <summary>
		/// Creates free bars - longitudinal bars.
		/// </summary>
		protected void CreateFreeBar(PointPattern[] bars)
		{
			// A non-null array must hold at least one pattern.
			if (bars == null)
				return;

			// The first pattern supplies the single bar shape; the whole array, first included,
			// becomes a free distribution of copies of it.
			PointPattern rrp1 = bars[0];
			AREXRO3dShapeData[] barDataArray = null;
			BarShapeBuilder builder = new BarShapeBuilder(rrp1);
			if (!builder.TryGetShapes(out barDataArray))
				return;

			int idOfCreated = CreateRoRebarFreeRetId(
				barDataArray,
				rrp1.Label,
				rrp1.Radius,
				rrp1.StartIndex != 0 && rrp1.StartAngle > 0,
				rrp1.EndIndex != 0 && rrp1.EndAngle > 0,
				true,
				EROStirrupType.eRO_ST_NONE);

			int idOfPattern = CreateDistributionsPattern(rrp1, bars);

			if (idOfCreated > 0)
			{
				IRO3dReItem newItem = DrawingElement.Reinforcement.Items.Append();
				newItem.ShapeIdx = idOfCreated;
				newItem.DistributionIdx = (idOfPattern != 0) ? idOfPattern : -1;
				//set position type, solidids
				ApplyBarPosition(
	                newItem, 
	                EROReBarPositionType.eRO_RBT_SPAN, 
	                new int[]{ 1 });
			}
		}

		private int CreateDistributions(ProfilePoint[] _distributionZones)
		{
			try
			{
				//geometry - in internal unit
				RCADDistrZone[] zones = BarZoneHelper.ToDistributionZones(_distributionZones, RcadSystem, 0, UserUnit, InternalUnit);
                // The distribution axis runs up from the first outline point to ColumnHeight minus
                // TopDepth, e.g. 3.0 - 0.5 = 2.5 m.
                double wpp = ColumnHeight - TopDepth;
				int id;
				ReinforcementModel.GetRebarWriter().AddZoneDistribution(
					DrawingElement, 
					SectionPoints[0], 
					SectionPoints[0] + new RCADVector(0, 0, wpp),
					0.0, 
					zones, 
					out id);
				return id;
			}
			catch
			{
				// Any failure, including zone conversion, returns 0.
				return 0;
			}
		}

        private int CreateDistributionsPattern(PointPattern barData, PointPattern[] bars)
        {
            try
            {
                // Base points are converted before offsets are measured, so offsets and base point
                // share metres.
                RCADPointArray basePoints = new RCADPointArray(
                    RcadSystem.Pref.Convert(barData.Points, UserUnit, InternalUnit));
                RCADVector baseAxis = new RCADVector(barData.AxisVector);
                RCADVector[] offsets = new RCADVector[bars.Length];
                double[] angles = new double[bars.Length];
                for (int i = 0; i < bars.Length; i++)
                {
                    RCADPointArray barPoints = new RCADPointArray(
                        RcadSystem.Pref.Convert(bars[i].Points, UserUnit, InternalUnit));
                    // Offset from the base bar's first point to this bar's first point, e.g. (0,0)
                    // to (0.3,0) gives (0.3,0,0); for the base bar itself it is zero.
                    offsets[i] = new RCADVector(basePoints[0], barPoints[0]);
                    RCADVector barAxis = new RCADVector(bars[i].AxisVector);
                    // Rotation of this bar's axis relative to the base bar's axis; zero for the
                    // base bar.
                    angles[i] = RCADVector.Angle(baseAxis, barAxis);
                }

                int id;
                //creation
                ReinforcementModel.GetRebarWriter().AddFreeDistribution(
                    DrawingElement,
                    offsets,
                    angles,
                    basePoints[0],
                    new RCADVector(0, 0, 1),
                    out id);

                return id;
            }
            catch
            {
                return 0;
            }
        }

		private int CreateRoRebarFreeRetId(
			AREXRO3dShapeData[] barData,
			string name,
			double diameter,
			bool _overUnder,
			bool _additionalDimensions,
			bool isFree,
			EROStirrupType stirrupType)
		{
			try
			{
				int id = 0;
				for (int i = 0; i < barData.Length; i++)
				{
					// Shape points are converted in place, so each array must come fresh from a
					// shape builder, as every caller provides.
					barData[i].Points = RcadSystem.Pref.Convert(barData[i].Points, UserUnit, InternalUnit);
				}
				// The diameter argument is converted from the user unit like any other length.
				diameter = RcadSystem.Pref.Convert(diameter, UserUnit, InternalUnit);
				IRO3dReBar rebar;
				ReinforcementModel.GetRebarWriter().AddBarShapeSegments(
					DrawingElement,
					barData,
					name,
					diameter,
					_overUnder,
					_additionalDimensions,
					true, // the bar type: a column's bars and stirrups are ordinary reinforcement; isFree picks none of the writer's arguments
					out id,
					out rebar);
				// The stirrup type is set on the created rebar; free and single bars pass
				// eRO_ST_NONE.
				rebar.StirrupType = stirrupType;
				return id;
			}
			catch
			{
				// Any failure returns 0, which callers treat as no shape and skip the item.
				return 0;
			}
		}

		private int CreateDistributionAxisPattern( 
			GeometryState group,
			ProfilePoint[] _distributionZones)
		{
			try
			{
				//geometry - in internal unit
				RCADDistrZone[] zones = BarZoneHelper.ToDistributionZones(_distributionZones, RcadSystem, 0, UserUnit, InternalUnit);

				int id;
				// The distribution starts at the first point of the group's primary curve,
				// converted.
				double[] p1 = RcadSystem.Pref.Convert(REXGeomUtilityBase.GetXYZ(group.PrimaryCurve, 0), UserUnit, InternalUnit);
				double[] aBor = null;
				// The direction is the unit ControlPolygon when present, else the unit StartPoint.
				if (group.ControlPolygon != null)
					aBor = REXGeomUtilityBase.UnitVector(group.ControlPolygon);
				else
					aBor = REXGeomUtilityBase.UnitVector(group.StartPoint);
                // Length is the first zone's X plus every zone's Y; e.g. X 0.05 with Y 1.0 and 2.0
                // gives 3.05. An empty zone array lands in the catch and returns 0.
                double barLen = RcadSystem.Pref.Convert(_distributionZones[0].X, UserUnit, InternalUnit);
                for (int i = 0; i < _distributionZones.Length; i++)
                {
                    barLen += RcadSystem.Pref.Convert(_distributionZones[i].Y, UserUnit, InternalUnit);
                }
				double[] p2 = REXGeomUtilityBase.AddXYZ(p1, REXGeomUtilityBase.MultiplyVector(aBor, barLen));
				//set
				ReinforcementModel.GetRebarWriter().AddZoneDistribution(
					DrawingElement, 
					new RCADPoint(p1),
					new RCADPoint(p2), 
					0.0, 
					zones, 
					out id);
				return id;
			}
			catch
			{
				return 0;
			}
		}

		protected void CreateGroupBars(GeometryState group, ProfilePoint[] distributionZones)
		{
			AREXRO3dShapeData[] barDataArray = null;
			BarShapeBuilder builder = new BarShapeBuilder(group);
			builder.IsClosed(ColumnParams.SectionType == REXSectionType.eREX_ST_Round);
			if (!builder.TryGetShapes(out barDataArray))
				return;

			int idOfCreated = CreateRoRebarFreeRetId(
				barDataArray,
				group.Label,
				group.OriginX,
				group.StartIndex != 0 && group.MinParameter > 0,
				group.EndIndex != 0 && group.MaxParameter > 0,
				false,
				StirrupType);

			int idOfPattern = CreateDistributionAxisPattern(group, distributionZones);

			if (idOfCreated > 0)
			{
				IRO3dReItem newItem = DrawingElement.Reinforcement.Items.Append();
				newItem.ShapeIdx = idOfCreated;
				newItem.DistributionIdx = (idOfPattern != 0) ? idOfPattern : -1;
				ApplyBarPosition(
	                newItem, 
	                EROReBarPositionType.eRO_RBT_SPAN, 
	                new int[]{ 1 });
			}
		}

		protected void CreateDefaultGroupBars(GeometryState group)
		{
			// One zone with Y and Z of 1 mm in the user unit and X 0, so
			// CreateDistributionAxisPattern gets an axis 0.001 m long.
			ProfilePoint[] distributionZones = new ProfilePoint[1];
			distributionZones[0].Y = RcadSystem.Pref.Convert(1.0, EUnit.MM, UserUnit);
			distributionZones[0].Z = RcadSystem.Pref.Convert(1.0, EUnit.MM, UserUnit);
			distributionZones[0].X = 0.0;
			distributionZones[0].Kind = 1;
			CreateGroupBars(group, distributionZones);
		}

		protected void CreateSingleBar(PointPattern bar)
		{
			AREXRO3dShapeData[] barDataArray = null;
			BarShapeBuilder builder = new BarShapeBuilder(bar);
			if (!builder.TryGetShapes(out barDataArray))
				return;

			int idOfCreated = CreateRoRebarFreeRetId(
				barDataArray,
				bar.Label,
				bar.Radius,
				bar.StartIndex != 0 && bar.StartAngle > 0,
				bar.EndIndex != 0 && bar.EndAngle > 0,
				false,
				EROStirrupType.eRO_ST_NONE);

			if (idOfCreated > 0)
			{
				IRO3dReItem newItem = DrawingElement.Reinforcement.Items.Append();
				newItem.ShapeIdx = idOfCreated;
				// Here the distribution is made only after the shape succeeds; it holds just this
				// bar, with zero offset and angle.
				int idOfPattern = CreateDistributionsPattern(bar, new PointPattern[] { bar });
				newItem.DistributionIdx = (idOfPattern != 0) ? idOfPattern : -1;
				ApplyBarPosition(
	                newItem, 
	                EROReBarPositionType.eRO_RBT_SPAN, 
	                new int[]{ 1 });
			}
		}

		protected void CreateSpacedBars(PointPattern bar, ProfilePoint[] distributionZones)
		{
			AREXRO3dShapeData[] barDataArray = null;
			BarShapeBuilder builder = new BarShapeBuilder(bar);
			if (!builder.TryGetShapes(out barDataArray))
				return;

			int idOfCreated = CreateRoRebarFreeRetId(
				barDataArray,
				bar.Label,
				bar.Radius,
				bar.StartIndex != 0 && bar.StartAngle > 0,
				bar.EndIndex != 0 && bar.EndAngle > 0,
				false,
				EROStirrupType.eRO_ST_NONE);

			// Spaced bars are distributed along their normal using the given zones.
			int idOfPattern = CreateSpacedDistribution(bar, distributionZones);

			if (idOfCreated > 0)
			{
				IRO3dReItem newItem = DrawingElement.Reinforcement.Items.Append();
				newItem.ShapeIdx = idOfCreated;
				newItem.DistributionIdx = (idOfPattern != 0) ? idOfPattern : -1;
				ApplyBarPosition(
	                newItem, 
	                EROReBarPositionType.eRO_RBT_SPAN, 
	                new int[]{ 1 });
			}
		}

		private int CreateSpacedDistribution(PointPattern bar, ProfilePoint[] _distributionZones)
		{
			try
			{
				//geometry - in internal unit
				RCADDistrZone[] zones = BarZoneHelper.ToDistributionZones(_distributionZones, RcadSystem, 0, UserUnit, InternalUnit);

				int id;
				double[] p1 = RcadSystem.Pref.Convert(REXGeomUtilityBase.GetXYZ(bar.Points, 0), UserUnit, InternalUnit);
				// NormalVector is only normalized, not unit-converted, since it gives a direction.
				double[] aBor = REXGeomUtilityBase.UnitVector(bar.NormalVector);
				// Starting at 0.001 keeps p2 apart from p1 even when the zones are empty or their
				// Y values sum to zero; e.g. Y 0.5 and 0.5 give 1.001.
				double barLen = 0.001;
				for (int i = 0; i < _distributionZones.Length; i++)
				{
					barLen += RcadSystem.Pref.Convert(_distributionZones[i].Y, UserUnit, InternalUnit);
				}
				double[] p2 = REXGeomUtilityBase.AddXYZ(p1, REXGeomUtilityBase.MultiplyVector(aBor, barLen));
				ReinforcementModel.GetRebarWriter().AddZoneDistribution(
					DrawingElement,
					new RCADPoint(p1),
					new RCADPoint(p2),
					0.0,
					zones,
					out id);
				return id;
			}
			catch
			{
				return 0;
			}
		}

		/// <summary>
		/// Sets position type and solid bodies of the reinforcement item.
		/// </summary>
		protected virtual void ApplyBarPosition(IRO3dReItem newItem, EROReBarPositionType positionType, int[] solidIds)
		{
			// A null item is ignored; otherwise the position type is set and each given solid
			// index is appended.
			if (newItem != null)
			{
				newItem.PositionType = positionType;
				for (int i = 0; i < solidIds.Length; i++)
				{
					newItem.SolidBodiesIdxes.Append(solidIds[i]);
				}
			}
		}
		#endregion	

	    /// <summary>
	    /// Keys under which the constructor expects its SortedList entries.
	    /// </summary>
	    public struct ParamKeys
	    {
	        public const string ColumnParamKey = "COLPARAM";
	        public const string ReinforcementKey = "REINFORCEMENT";

	        public const string BarParamKey = "BARPARAM";
	        public const string DrawingDataKey = "DRAWINGDATA";
	    }
	}
}
