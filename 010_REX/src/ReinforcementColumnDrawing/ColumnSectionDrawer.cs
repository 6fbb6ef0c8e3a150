namespace ReinforcementColumnDrawing
{
	using System;
	using System.Collections;
	using System.Collections.Generic;

	using Rcad.Common;
	using Rcad.Common.Acad;
	using Rcad.Common.Reinforcement;
	using REX.ContentGenerator;
	using REX.Drawing;
	using REX.Common;
	using REX.Common.Geometry;

	using REX.DReinfColumn.Resources;

	using Autodesk.REX.Common;

	using App.Steps;
	using FormworkGeometry;
	using ProgressReporting;
	using RebarGeometry;

	/// <summary>
	/// Draws column section, longitudinal view, reinforcement, descriptions and tables.
	/// </summary>
	internal class ColumnSectionDrawer : ProgressReporter
	{
		/// <summary>
		/// Number of steps including function entering.
		/// </summary>
		private const int StepCount = 5;

		#region Private members

		/// <summary>
		/// RCAD system object.
		/// </summary>
		private RCADSystem								rcadSystem;

		/// <summary>
		/// Column parameter.
		/// </summary>
		private Sections.SectionData					column;
		
		/// <summary>
		/// Column reinforcement.
		/// </summary>
		private SectionModels.SectionData				reinforcement;
		
		/// <summary>
		/// Reinforcement shape parameters.
		/// </summary>
		private RCAD_DB_Bar[]							barParams;

		/// <summary>
		/// Drawing common data.
		/// </summary>
		private RCADDrawingData							drawingData;
		
		/// <summary>
		/// REX Professionals flag.
		/// </summary>
		private bool									isProfessional;
		
		/// <summary>
		/// REX GI flag.
		/// </summary>
		private bool									isGenerator;

		/// <summary>
		/// Shape source unit.
		/// </summary>
		private EUnit									sourceUnit;

		/// <summary>
		/// Drawing unit.
		/// </summary>
		private EUnit									drawUnit;
		
		/// <summary>
		/// Table structure array.
		/// </summary>
		private sRnfTableColumnPar[]					tableColumns;

		/// <summary>
		/// Section view object.
		/// </summary>
		private RCADAcadEntity							sectionEntity;

		/// <summary>
		/// Longitudinal section view object.
		/// </summary>
		private FormworkBoundary						viewEntity;
		
		/// <summary>
		/// Column height in the longitudinal view.
		/// </summary>
		private double									columnHeight;
		
		/// <summary>
		/// Lower beam part dimension.
		/// </summary>
		private double									lowerBeamDim;
		
		/// <summary>
		/// Upper beam part dimension.
		/// </summary>
		private double									upperBeamDim;
		
		/// <summary>
		/// Flag of reinforcement drawing.
		/// </summary>
		private bool									drawReinforcement;
		
		/// <summary>
		/// Signal that there is spiral stirrup.
		/// </summary>
		private bool									hasSpiral;

		/// <summary>
		/// Flag of presence of dimensions near section.
		/// </summary>
		private bool									drawDimensions;

		/// <summary>
		/// Shape creation run flag.
		/// </summary>
		private bool									isShapeCreation;

		/// <summary>
		/// Stirrup array.
		/// </summary>
		private RCADRnfStir[]							stirrups;
		
		/// <summary>
		/// Array of longitudinal bars on plan.
		/// </summary>
		private RCADRnfBar[]							viewBars;
		
		/// <summary>
		/// Array of other longitudinal bars on plan.
		/// </summary>
		private RCADRnfBar[]							otherViewBars;
		
		/// <summary>
		/// Array of dowel bars.
		/// </summary>
		private RCADRnfBar[]							dowelBars;
		
		/// <summary>
		/// Array of points for longitudinal bars on plan.
		/// </summary>
		private PointPattern[]							barPatterns;
		
		/// <summary>
		/// Array of points for other longitudinal bars on plan.
		/// </summary>
		private PointPattern[]							otherBarPatterns;
		
		/// <summary>
		/// Index of longitudinal bar on plan for the switch.
		/// </summary>
		private int										labelBarIdx;
		
		/// <summary>
		/// Index of dowel bar for the switch.
		/// </summary>
		private int										labelDowelIdx;
		
		/// <summary>
		/// Index of other longitudinal bars on plan for the switch.
		/// </summary>
		private int										otherLabelBarIdx;

		/// <summary>
		/// Flag of existentance of other longitudinal bars.
		/// </summary>
		private bool									hasOtherBars;

		/// <summary>
		/// Layout of longitudinal bars on plan.
		/// </summary>
		private RCADRnfDistrPtFreeBar					barDistribution;

		/// <summary>
		/// Layout of other longitudinal bars on plan.
		/// </summary>
		private RCADRnfDistrPtFreeBar					otherBarDistribution;

		/// <summary>
		/// Array of stirrup layouts.
		/// </summary>
		private RCADRnfDistrLinearZone[]				stirrupDistributions;

		/// <summary>
		/// Section graphics data outputter.
		/// </summary>
		private RCADDescriptionManager					sectionDescriptions;

		/// <summary>
		/// Longitudinal view graphics data outputter.
		/// </summary>
		private RCADDescriptionManager					viewDescriptions;

		/// <summary>
		/// Table object.
		/// </summary>
		private RCADRnfTable							table;

		/// <summary>
		/// Reinforcement information text object.
		/// </summary>
		private RCADText								infoText;

		#endregion

		/// <summary>
		/// Constructs ColumnSectionDrawer class object according to the selection parameters in the process of reinforcing.
		/// </summary>
		/// <param name="_sys">RCAD system object.</param>
		/// <param name="_param">Parameters of selection of reinforcement in the process of reinforcing.</param>
		/// <param name="_unit">Rcad coordinates unit.</param>
		/// <param name="_massunit">Rcad weight unit.</param>
		/// <param name="ext">REX extension object.</param>
		public ColumnSectionDrawer(RCADSystem _sys, SortedList _param, EUnit _unit, EUnit _massunit, REXExtensionObject ext)
			: base(ext)
		{
			rcadSystem				= _sys;

			// Each input is fetched by its ParamKeys constant and cast directly, so the caller
			// must store a value of exactly the expected type under every key or the cast throws
			// InvalidCastException.
			column					= (Sections.SectionData)_param[ParamKeys.ColumnParamKey];
			reinforcement			= (SectionModels.SectionData)_param[ParamKeys.ReinforcementKey];
			barParams				= (RCAD_DB_Bar[])_param[ParamKeys.BarParamKey];
			drawingData				= (RCADDrawingData)_param[ParamKeys.DrawingDataKey];

			// Both flags compare the same product type, so at most one of them is true;
			// isProfessional is set for the BASIC type and isGenerator for the GENERATOR type.
			isProfessional			=	(ext.ThisApplication.Context2.Product.Type == REXInterfaceType.BASIC);
			isGenerator				=	(ext.ThisApplication.Context2.Product.Type == REXInterfaceType.GENERATOR);

			// Reinforcement is drawn only when the column's IsSymmetric is false; in that case the
			// RBCR DrawDimensions preference decides about dimensions, otherwise dimensions are
			// always drawn.
			drawReinforcement		= !column.IsSymmetric;
			drawDimensions			= (drawReinforcement ? rcadSystem.Pref.RBCR.DrawDimensions : true);
			isShapeCreation			=	(ext.ThisExtension.ExtensionContext.Control.RunContext == "SOLRADEXCreateShape");
			
			sourceUnit				=	_unit;

			// All geometry is drawn in millimetres: the user unit preference is switched to MM and
			// every source value is converted from sourceUnit to drawUnit before use, while the
			// bar database keeps the caller's length and mass units.
			drawUnit				=	EUnit.MM;
			rcadSystem.Pref.Unit.User		=	drawUnit;
			
			rcadSystem.Database.GetBarDatabase().LengthUnit	=	_unit;
			rcadSystem.Database.GetBarDatabase().MassUnit		=	_massunit;

			// InitProgress reads drawingData flags, so it must run after drawingData has been
			// assigned above.
			InitProgress();
		}

		private void InitProgress()
		{
			// Twelve base steps plus one for each optional stage; with both AddElem and
			// DrawPulledBars set the count is 14, which matches the highest ReportStep cases 13
			// and 14.
			int oNum = 12;
			
			if(drawingData.AddElem)
				++oNum;
			
			if(drawingData.DrawPulledBars)
				++oNum;
			
			ShowProgress(REX.DReinfColumn.Resources.Strings.Texts.ProgressHeader(), oNum);
		}

		/// <summary>
		/// Maps a step number to its localized progress text; numbers outside 1 to 14 are ignored,
		/// and if the resource lookup throws a fixed text is stepped instead so the bar still
		/// advances.
		/// </summary>
		public void ReportStep(int step)
		{
			try
			{
				switch(step)
				{
					case 1:
						GetProgressTool().Step(RCADTXT.StepFormwork());
						break;
					case 2:
						GetProgressTool().Step(RCADTXT.StepStirrups());
						break;
					case 3:
						GetProgressTool().Step(RCADTXT.StepStirrupZones());
						break;
					case 4:
						GetProgressTool().Step(RCADTXT.StepBars());
						break;
					case 5:
						GetProgressTool().Step(RCADTXT.StepDowels());
						break;
					case 6:
						GetProgressTool().Step(RCADTXT.StepBarDistribution());
						break;
					case 7:
						GetProgressTool().Step(RCADTXT.StepAxes());
						break;
					case 8:
						GetProgressTool().Step(RCADTXT.StepDescriptionSetup());
						break;
					case 9:
						GetProgressTool().Step(RCADTXT.StepDescriptions());
						break;
					case 10:
						GetProgressTool().Step(RCADTXT.StepTable());
						break;
					case 11:
						GetProgressTool().Step(RCADTXT.StepLayout());
						break;
					case 12:
						GetProgressTool().Step(RCADTXT.StepFinish());
						break;
					case 13:
						GetProgressTool().Step(RCADTXT.StepPulledBars());
						break;
					case 14:
						GetProgressTool().Step(RCADTXT.StepElement());
						break;
				}
			}
			catch
			{
				GetProgressTool().Step("Resources error!");
			}
		}

		public override void OnRefresh()
		{
			// The multiplier is ElementQuantity but never below 1, so a quantity of 0 still gives
			// 1; nPos is the first position number handed to CreateDescriptions and used as the
			// table range start.
			rcadSystem.Rcad.PositionMultiplier =		Math.Max(drawingData.ElementQuantity, 1);
			int nPos =									rcadSystem.Rcad.GetPositionNumber();
			
			// Exactly one table column record is used, and it is completed by DrawSection,
			// DrawLevel, DrawStirrupDistributions, CreateDescriptions and AddElement.
			tableColumns						=	new sRnfTableColumnPar[1];
			tableColumns[0]						=	new sRnfTableColumnPar();
			
			ReportStep(1);
			
			// The formwork must be drawn first because almost every later method reads the
			// boundaries of sectionEntity or viewEntity; the zoom window then spans from the
			// section's lower corner to the view's upper corner, widened by 250 on X and Y.
			DrawFormwork();
			RCADPoint offs =							new RCADPoint(250, 250, 0);
			rcadSystem.Tool.ZoomWindow(sectionEntity.GetBoundary().Min - offs, viewEntity.GetBoundary().Max + offs);
			
			// DrawLevel also fills the level and layer-name fields of the table record, so it runs
			// even when no reinforcement is drawn.
			DrawLevel();

			if(drawReinforcement)
			{
				// hasSpiral must be set before DrawStirrups, which uses it to choose a spiral
				// stirrup for circular sections, and it later suppresses the vertical distribution
				// descriptions.
				hasSpiral = column.IsLocked;
				
				ReportStep(2);
				
				DrawStirrups();
				
				ReportStep(3);
				
				// Stirrup distributions need the stirrup IDs and types created by DrawStirrups
				// just before.
				DrawStirrupDistributions();
				
				ReportStep(4);

				// The bar patterns are split into regular and other groups; regular bars get end
				// straightening only for non-circular sections, and the other bars are drawn in
				// separate mode, which keeps only the leftmost and rightmost of them.
				FilterBarsByLayout(column, reinforcement.Nodes, out barPatterns, out otherBarPatterns, out hasOtherBars);
				DrawBarsInView(barPatterns, out viewBars, out labelBarIdx, true, false, column.SectionType != REXSectionType.CIRCLE);

				if (hasOtherBars)
					DrawBars(otherBarPatterns, out otherViewBars, out otherLabelBarIdx, true, true);
				
				ReportStep(5);

				// Dowels come from reinforcement.Edges; dowelBars stays null when there are none
				// or none are selected, and the pulled-bar and description steps check for that
				// null.
				DrawBars(reinforcement.Edges, out dowelBars, out labelDowelIdx, true, false);
				
				ReportStep(6);
				
				// Point distributions need barPatterns, viewBars and the label indexes set by the
				// bar drawing calls above.
				DrawBarDistributions();
			}
			
			ReportStep(7);

			// Axes and vertical dimensions are drawn after the reinforcement so that the layer
			// boundaries they measure already include the bars and stirrups.
			DrawAxes();
			
			if(drawDimensions)
				DrawVerticalDimensions();
			
			ReportStep(8);

			// The description managers take their limits from the current layer boundaries, so
			// they are created only after axes and vertical dimensions exist.
			CreateDescriptionManagers();

			SortedList bars =	new SortedList();
			int nNum =				0;

			if(drawReinforcement)
			{
				ReportStep(9);
				
				// nNum receives the next free position number after all descriptions; it stays 0
				// when no reinforcement is drawn, and bars collects the position number assigned
				// to each BarKeys entry.
				nNum =				CreateDescriptions(nPos, ref bars);
			}

			ReportStep(7);

			// Horizontal dimensions come after the descriptions because they are placed at the
			// lowest point of the section layer, which by now includes the description graphics.
			if (drawDimensions)
				DrawHorizontalDimensions();
			
			// Pulled bars need both the option and drawn reinforcement, because they look up
			// position numbers collected in bars; the 5-unit offset is converted to drawing length
			// at the current screen scale.
			if(drawingData.DrawPulledBars && drawReinforcement)
			{
				ReportStep(13);
				
				double offset =				rcadSystem.Tool.OnScreenLen(5);
				DrawPulledViewBars(bars, offset);
				DrawPulledStirrups(bars, offset);
			}

			// wide is the on-screen gap of 15 units used between the view and the table or
			// sidebar, between the view and the section, and, divided by three, above the view for
			// the information text.
			double wide =						rcadSystem.Tool.OnScreenLen(15);

			string name =						drawingData.ElementName;
			string oldname =					drawingData.ElementName;
			string pos =						drawingData.Position;
			
			// For GI anyway add an element, as name is added to the signs list
			if(isGenerator)
				drawingData.AddElem =			true;

			// When an element is added the name is made unique: the professional product
			// uniquifies ElementName itself, the generator builds a name from Position with the
			// suffix "C", and in all other cases the name stays as given.
			if(drawingData.AddElem)
			{
				if(isProfessional)
				{
					oldname =	rcadSystem.Tool.steelDraw.UniqueElementName(oldname);
					name =		oldname;
				}
				else if(isGenerator)
				{
					oldname =	rcadSystem.Tool.steelDraw.UniqueElementNameWithSuffix(pos, "C");
					name =		oldname;
				}
			}

			DrawInfoText(name, wide / 3);
			
			int nElement =					0;
			
			if(drawingData.AddElem)
			{
				ReportStep(14);
				
				// For the generator the position string is passed as the second argument,
				// otherwise the same unique name; AddElement stores it as the table record name
				// and returns 0 when no element was created.
				nElement =					AddElement(oldname, isGenerator ? pos : oldname);
			}
			
			if(drawReinforcement)
			{
				ReportStep(10);
				
				// The table is drawn after AddElement so that a nonzero element ID can switch it
				// to an element table.
				DrawTable(wide, nPos, nNum, nElement);
			}
			
			ReportStep(11);

			// ArrangeLayers runs after everything else because it moves the table, sidebar and
			// section relative to the final extent of the view layer.
			ArrangeLayers(wide);
			
			ReportStep(12);
			
			GetProgressTool().Hide();
		}

		private void DrawFormwork()
		{
			// The section is drawn before the view because DrawView derives the view's horizontal
			// extent and vertical offset from the section boundary.
			sectionEntity =					DrawSection();
			sectionEntity.Draw();
			
			viewEntity =					DrawView();
			viewEntity.Draw();
		}

		/// <summary>
		/// For a circle the centre comes from ThermalExpansion and the radius from ElasticModulus,
		/// and the table gets the diameter 2r (a radius of 200 gives 400); for other shapes
		/// StrainValues give the outline whose X and Y extents become the table width and height.
		/// </summary>
		private RCADAcadEntity DrawSection()
		{
			RCADAcadEntity ents;
			
			switch(column.SectionType)
			{
				case REXSectionType.CIRCLE:
				{
					RCADPoint pt =		new RCADPoint(rcadSystem.Pref.Convert(column.ThermalExpansion, sourceUnit, drawUnit));
					pt.Z =					0;

					double r =				rcadSystem.Pref.Convert(column.ElasticModulus, sourceUnit, drawUnit);
					tableColumns[0].SectionDiameter =	2 * r;
					
					ents =						rcadSystem.Acad.Circle(pt, r, LayerNames.SectionLayer);
				}
				break;

				// Rectangle, Flange, X-shape
				default:
				{
					RCADPointArray pts =		new RCADPointArray(column.StrainValues);
					pts.Z =						0;
					
					// Repeating the first point closes the outline; vertex indexes used later
					// through CodeYear and CodeVersion refer to this point order.
					pts.Add(pts[0]);
					pts =						rcadSystem.Pref.Convert(pts, sourceUnit, drawUnit);
					
					tableColumns[0].SectionWidth =	pts.LenX;
					tableColumns[0].SectionHeight=	pts.LenY;
					
					ents =						rcadSystem.Acad.Polyline(pts, LayerNames.SectionLayer);
				}
				break;
			}
			
			return ents;
		}
		
		private FormworkBoundary DrawView()
		{
			// bot places the view one section height above the section top, so for a section
			// spanning Y 0 to 400 the view starts at Y 800.
			double eLen =					sectionEntity.GetHeight();
			RCADBoundary bnd =				sectionEntity.GetBoundary();
			double bot =					bnd.Max.Y + eLen;

			// These three values are stored in fields because DrawStirrupDistributions reuses them
			// for spiral stirrups.
			columnHeight =					rcadSystem.Pref.Convert(column.ShearModulus, sourceUnit, drawUnit);
			lowerBeamDim =					rcadSystem.Pref.Convert(column.Thickness, sourceUnit, drawUnit);
			upperBeamDim =					rcadSystem.Pref.Convert(column.Area, sourceUnit, drawUnit);
			RCADPointArray pts;
			double xPos;

			double offs =					0;
			// Horizontal beam stubs of 150 mm are drawn on each side only when at least one beam
			// dimension is positive; otherwise offs stays 0 and no stubs or lower-beam lines
			// appear.
			if(lowerBeamDim > 0 || upperBeamDim > 0)
				offs =						rcadSystem.Pref.Convert(150, EUnit.MM, drawUnit);
			
			FormworkBoundary formwork =		new FormworkBoundary(rcadSystem, LayerNames.ViewLayer);
			
			// The first polyline is built from the origin: column sides and bottom up to the
			// underside of the upper beam, with stubs when offs is positive; with columnHeight
			// 3000 and upperBeamDim 500 the sides end at 2500.
			pts =									new RCADPointArray();
			
			if(offs > 0)
				pts.Add(new RCADPoint(-offs, columnHeight - upperBeamDim, 0));

			pts.Add(new RCADPoint(0, columnHeight - upperBeamDim, 0));
			pts.Add(new RCADPoint(0, 0, 0));
			pts.Add(new RCADPoint(bnd.LenX, 0, 0));
			pts.Add(new RCADPoint(bnd.LenX, columnHeight - upperBeamDim, 0));
			
			if(offs > 0)
				pts.Add(new RCADPoint(bnd.LenX + offs, columnHeight - upperBeamDim, 0));
			
			// AddVal shifts every point of the polyline by the section's left edge on X and by bot
			// on Y, moving it from local coordinates into place.
			pts.AddVal(bnd.Min.X, bot, 0);
			
			formwork.AddPolyline(pts);
			
			// The top line at full column height spans the column width plus both stubs.
			pts =				new RCADPointArray();
			pts.Add(new RCADPoint(-offs, columnHeight, 0));
			pts.Add(new RCADPoint(bnd.LenX + offs, columnHeight, 0));
			pts.AddVal(bnd.Min.X, bot, 0);
			formwork.AddPolyline(pts);
			
			// The lower beam line is drawn as two separate stubs outside the column, each at
			// columnHeight minus lowerBeamDim, so no line crosses the column body.
			if(lowerBeamDim > 0)
			{
				pts =			new RCADPointArray();
				
				pts.Add(new RCADPoint(-offs, columnHeight - lowerBeamDim, 0));
				pts.Add(new RCADPoint(0, columnHeight - lowerBeamDim, 0));
				pts.AddVal(bnd.Min.X, bot, 0);
				formwork.AddPolyline(pts);
				
				pts				= new RCADPointArray();
				pts.Add(new RCADPoint(bnd.LenX, columnHeight - lowerBeamDim, 0));
				pts.Add(new RCADPoint(bnd.LenX + offs, columnHeight - lowerBeamDim, 0));
				pts.AddVal(bnd.Min.X, bot, 0);
				formwork.AddPolyline(pts);
			}
			
			// Flange and X-shape views get internal edge lines at the X of the section vertex at
			// index CodeYear (and also CodeVersion for the X shape); these points are already
			// absolute, so bot is added directly rather than through AddVal.
			switch(column.SectionType)
			{
				case REXSectionType.FLANGE:
				pts =			new RCADPointArray();
				xPos =				((RCADPolyline)sectionEntity).Points()[column.CodeYear].X;
				
				pts.Add(new RCADPoint(xPos, bot + columnHeight - lowerBeamDim, 0));
				pts.Add(new RCADPoint(xPos, bot, 0));
				
				formwork.AddPolyline(pts);
				
				break;
				
				case REXSectionType.X_SHAPE:
				pts =					new RCADPointArray();
				xPos =					((RCADPolyline)sectionEntity).Points()[column.CodeYear].X;
				
				pts.Add(new RCADPoint(xPos, bot + columnHeight - lowerBeamDim, 0));
				pts.Add(new RCADPoint(xPos, bot, 0));
				
				formwork.AddPolyline(pts);
				
				xPos =						((RCADPolyline)sectionEntity).Points()[column.CodeVersion].X;
				
				pts =						new RCADPointArray();
				pts.Add(new RCADPoint(xPos, bot + columnHeight - lowerBeamDim, 0));
				pts.Add(new RCADPoint(xPos, bot, 0));
				
				formwork.AddPolyline(pts);
				
				break;
			}
			
			return formwork;
		}
		
		/// <summary>
		/// Wraps the axis symbol call: the points and label are passed by key and the axis is drawn
		/// on the given layer.
		/// </summary>
		private void DrawAxis(RCADPointArray _pts, string _label, string _area)
		{
			SortedList pars =		new SortedList();
			pars.Add("POINTS", _pts);
			pars.Add("LABEL", _label);
			
			RCADSymbolAxis axis =	rcadSystem.Rcad.Axis(pars, _area);
			axis.Draw();
		}

		private void DrawAxes()
		{
			RCADPointArray pts;
			RCADBoundary dBnd;
			// offs is 5 on-screen units, the overhang of every axis beyond the entities it
			// crosses.
			double offs =					rcadSystem.Tool.OnScreenLen(5);

			pts =							new RCADPointArray();
			// The vertical view axis runs through the view's centre from offs below the view to
			// offs above everything on the view layer, and its point order is reversed compared
			// with the section axis.
			dBnd =							rcadSystem.Tool.Boundary(rcadSystem.Trash.GetIdsByName(LayerNames.ViewLayer));

			RCADPoint pt =					new RCADPoint(viewEntity.GetBoundary().Min);
			pt.AddVal(0.5 * viewEntity.GetWidth(), -offs, 0);
			
			pts.Add(pt);
			
			pt.Set(pt.X, dBnd.Max.Y + offs, pt.Z);
			pts.Add(pt);

			pts.Reverse();
			
			DrawAxis(pts, drawingData.AxisVertical, LayerNames.ViewLayer);
			
			pts =							new RCADPointArray();
			// The section layer boundary taken here is reused below for the horizontal axis, so
			// both section axes extend past all section-layer content.
			dBnd =							rcadSystem.Tool.Boundary(rcadSystem.Trash.GetIdsByName(LayerNames.SectionLayer));

			pt =							new RCADPoint(sectionEntity.GetBoundary().Min);
			pt.AddVal(0.5 * sectionEntity.GetWidth(), -offs, 0);
			
			pts.Add(pt);
			
			pt.Set(pt.X, dBnd.Max.Y + offs, pt.Z);
			pts.Add(pt);
			
			DrawAxis(pts, drawingData.AxisVertical, LayerNames.SectionLayer);

			pts =							new RCADPointArray();

			// The horizontal section axis runs through the section's mid-height, from offs right
			// of the outline to offs left of the section layer's left edge.
			pt =							new RCADPoint(sectionEntity.GetBoundary().Max);
			pt.AddVal(offs, -0.5 * sectionEntity.GetHeight(), 0);
			
			pts.Add(pt);
			
			pt.Set(dBnd.Min.X - offs, pt.Y, pt.Z);
			pts.Add(pt);

			DrawAxis(pts, drawingData.AxisHorizontal, LayerNames.SectionLayer);
		}

		/// <summary>
		/// The level mark is placed offs left of the view over its full height, and its value is
		/// Density plus PoissonRatio converted to drawing units.
		/// </summary>
		private void DrawLevel()
		{
			double offs =					rcadSystem.Tool.OnScreenLen(5);
			
			RCADPointArray pts =					new RCADPointArray();
			
			RCADPoint pt =							new RCADPoint(viewEntity.GetBoundary().Min);

			pt.AddVal(-offs, 0, 0);
			pts.Add(pt);
			
			pt.AddVal(0, viewEntity.GetHeight(), 0);
			pts.Add(pt);
			
			SortedList pars =						new SortedList();
			
			pars.Add("POINTS", pts);
			pars.Add("LEVEL", rcadSystem.Pref.Convert(column.Density + column.PoissonRatio, sourceUnit, drawUnit));

			// The bottom record uses Grade and the top record uses Standard as layer names; for
			// the professional product the bottom name gets the bottom level appended and the top
			// name is replaced with that combined bottom name.
			tableColumns[0].LayerNameBottom =			column.Grade;
			tableColumns[0].LevelBottom =				rcadSystem.Pref.Convert(column.Density, sourceUnit, drawUnit);
			tableColumns[0].LevelBottomOffset =		rcadSystem.Pref.Convert(column.PoissonRatio, sourceUnit, drawUnit);
			
			if(isProfessional)
				tableColumns[0].LayerNameBottom +=		" " + tableColumns[0].LevelBottom.ToString();
			
			tableColumns[0].LayerNameTop =				column.Standard;
			tableColumns[0].LevelTop =					rcadSystem.Pref.Convert(column.YieldStrength, sourceUnit, drawUnit);
			tableColumns[0].LevelTopOffset =			rcadSystem.Pref.Convert(column.UltimateStrength, sourceUnit, drawUnit);

			if(isProfessional)
				tableColumns[0].LayerNameTop =			tableColumns[0].LayerNameBottom;
			
			// ColumnHeight in the table is the level difference, so a bottom level of 0 and a top
			// level of 3000 give 3000.
			tableColumns[0].ColumnHeight =				tableColumns[0].LevelTop - tableColumns[0].LevelBottom;
			
			// The view-layer boundary is taken before the level symbol is drawn, so the overlap
			// check below compares the symbol only with the other view entities.
			RCADBoundary dBnd =						rcadSystem.Tool.Boundary(rcadSystem.Trash.GetIdsByName(LayerNames.ViewLayer));

			RCADSymbolLevel lev =					rcadSystem.Rcad.Level(pars, LayerNames.ViewLayer);
			long id =								lev.Draw();

			// If the symbol's right edge reaches past dBnd.Min.X - offs it is moved left by the
			// overlap; with dBnd.Min.X 0, offs 5 and a symbol reaching X 20 the move is -25,
			// leaving its right edge at -5.
			if(lev.GetBoundary().Max.X > dBnd.Min.X - offs)
			{
				RCADVector diff =					new RCADVector(dBnd.Min.X - lev.GetBoundary().Max.X - offs, 0, 0);
				rcadSystem.Tool.MoveObject(id, diff);
				lev.SetBoundary();
			}
		}

		/// <summary>
		/// Draws pulled-out views of the labelled main bar, then the other bar and the dowel when
		/// present; each pull uses the boundary of the previous one as its BORDER, so they line up
		/// one after another, and every position number key they read must be present in _pars.
		/// </summary>
		private void DrawPulledViewBars(SortedList _pars, double _offset)
		{
			SortedList pars =					new SortedList();
			
			pars.Clear();
			pars.Add("ID", (int)viewBars[labelBarIdx].ID);
			pars.Add("POSITION", (int)_pars[BarKeys.BarKey]);
			pars.Add("DESCSIDE", ESide.BOTTOM);
			pars.Add("BYSIDE", true);
			pars.Add("PULLSIDE", ESide.LEFT);
			pars.Add("DISTANCE", _offset);

			RCADBoundary dBnd =						rcadSystem.Tool.Boundary(rcadSystem.Trash.GetIdsByName(LayerNames.ViewLayer));

			pars.Add("BORDER", dBnd);
			pars.Add("HAVENUMBER", true);
			// The bar count shown is the number of points in the main bar distribution.
			pars.Add("BARCOUNT", barDistribution.Points.Count);

			RCADRnfPullBar pull =						rcadSystem.Rcad.PullBar(pars, LayerNames.ViewLayer);
			pull.Draw();

			dBnd =						pull.GetBoundary();
			
			if(hasOtherBars)
			{
				pars.Clear();
				pars.Add("ID", (int)otherViewBars[otherLabelBarIdx].ID);
				pars.Add("POSITION", (int)_pars[BarKeys.BarSideKey]);
				pars.Add("DESCSIDE", ESide.BOTTOM);
				pars.Add("BYSIDE", true);
				pars.Add("PULLSIDE", ESide.LEFT);
				pars.Add("DISTANCE", _offset);
				pars.Add("BORDER", dBnd);
				pars.Add("HAVENUMBER", true);
				pars.Add("BARCOUNT", otherBarDistribution.Points.Count);
				
				pull =						rcadSystem.Rcad.PullBar(pars, LayerNames.ViewLayer);
				pull.Draw();

				dBnd =						pull.GetBoundary();
			}
			
			if(dowelBars != null)
			{
				pars.Clear();
				pars.Add("ID", (int)dowelBars[labelDowelIdx].ID);
				pars.Add("POSITION", (int)_pars[BarKeys.DowelKey]);
				pars.Add("DESCSIDE", ESide.BOTTOM);
				pars.Add("BYSIDE", true);
				pars.Add("PULLSIDE", ESide.LEFT);
				pars.Add("DISTANCE", _offset);
				pars.Add("BORDER", dBnd);
				pars.Add("HAVENUMBER", true);
				pars.Add("BARCOUNT", barDistribution.Points.Count);
				
				pull =						rcadSystem.Rcad.PullBar(pars, LayerNames.ViewLayer);
				pull.Draw();

				dBnd =						pull.GetBoundary();
			}
		}
		
		/// <summary>
		/// Draws one pulled-out view per stirrup on the section layer; the position number comes
		/// from the shared StirrupKey when present (circle and rectangle) or from the indexed key
		/// such as "STIRRUP1" (flange and X shape).
		/// </summary>
		private void DrawPulledStirrups(SortedList _pars, double _offset)
		{
			SortedList pars =					new SortedList();
			int i;

			RCADBoundary dBnd =						rcadSystem.Tool.Boundary(rcadSystem.Trash.GetIdsByName(LayerNames.SectionLayer));
			
			RCADRnfPullBar[] pull =					new RCADRnfPullBar[stirrups.Length];
			
			for(i = 0; i < pull.Length; ++i)
			{
				pars.Clear();
				pars.Add("ID", (int)stirrups[i].ID);
				if(_pars.ContainsKey(BarKeys.StirrupKey))
					pars.Add("POSITION", (int)_pars[BarKeys.StirrupKey]);
				else
					pars.Add("POSITION", (int)_pars[BarKeys.StirrupKey + i.ToString()]);
				pars.Add("DESCSIDE", ESide.BOTTOM);
				pars.Add("BYSIDE", true);
				pars.Add("PULLSIDE", ESide.LEFT);
				pars.Add("DISTANCE", _offset);
				
				// The first pull is bordered by the whole section layer, and every later pull by
				// the first pull's boundary, which is never updated after that.
				if(i == 1)
					dBnd =						new RCADBoundary(pull[i - 1].GetBoundary().Min, pull[i - 1].GetBoundary().Max);

				pars.Add("BORDER", dBnd);
				pars.Add("HAVENUMBER", true);
				pars.Add("BARCOUNT", stirrupDistributions[0].Count());
				
				// For Review and DIAMOND orientations the first pull has no description, and the
				// second is not placed by side, shows twice the first distribution's count and is
				// offset from the first pull's vector by a fraction of its width (0.5 for Review,
				// 0.25 for DIAMOND) and, for DIAMOND, half its height downward.
				if(column.Orientation == StepKind.Review || column.Orientation == StepKind.DIAMOND)
				{
					if(i == 0)
					{
						pars.Add("HAVEDESCRIPTION", false);
						pars.Add("SEGMENTDESCRIPTION", false);
					}
					else if(i == 1)
					{
						pars["BYSIDE"] =				false;
						pars["BARCOUNT"] =			2 * (int)pars["BARCOUNT"];

						pars.Add("OFFSET",	pull[i - 1].PullVec.ToPoint()
								+ new RCADPoint((column.Orientation == StepKind.Review ? 0.5 : 0.25) * stirrups[i].GetWidth(),
								column.Orientation == StepKind.Review ? 0 : -0.5 * stirrups[i].GetHeight(), 0));
					}
				}

				pull[i] =					rcadSystem.Rcad.PullBar(pars, LayerNames.SectionLayer);
				pull[i].Draw();
			}
			
			// With more than one stirrup all pulls are moved together so the last pull's right
			// edge sits _offset left of the first pull's left edge, the border held in dBnd at
			// this point.
			if(pull.Length > 1)
			{
				RCADVector vec =			new RCADVector(dBnd.Min.X - pull[pull.Length - 1].GetBoundary().Max.X - _offset, 0, 0);
				long[] ids =				new long[pull.Length];
				
				for(i = 0; i < pull.Length; ++i)
					ids[i] =				pull[i].ID;
				
				rcadSystem.Tool.MoveObject(ids, vec);
			}
		}

		/// <summary>
		/// One stirrup is drawn per reinforcement part: Kind indexes barParams for diameter (stored
		/// in mm) and steel, Scale gives the cover and StartIndex and EndIndex give the hook
		/// angles.
		/// </summary>
		private void DrawStirrups()
		{
			stirrups =			new RCADRnfStir[reinforcement.PartCount];
			SortedList pars =		new SortedList();
			
			for(int i = 0; i < stirrups.Length; ++i)
			{
				// Set mutual parameters
				pars =			new SortedList();
				
				int iSteel =				reinforcement.Parts[i].Kind;
				
				double dInnDiam =			rcadSystem.Pref.Convert(barParams[iSteel].Diameter, EUnit.MM, drawUnit);
				pars.Add("DIAMETER", dInnDiam);
				
				double dCover =				rcadSystem.Pref.Convert(reinforcement.Parts[i].Scale, sourceUnit, drawUnit);
				pars.Add("COVER", dCover);
				
				pars.Add("STEEL", barParams[iSteel].Steel);
				
				pars.Add("HOOKANGLES", new int[2]{reinforcement.Parts[i].StartIndex, reinforcement.Parts[i].EndIndex});
				
				RCADPointArray pts;
				RCADPoint pt;
				double dRadi;
				double dLap;
				
				// Some other definitions
				pts =				null;
				
				switch(column.SectionType)
				{
					case REXSectionType.CIRCLE:
					{
						pt =				new RCADPoint(rcadSystem.Pref.Convert(column.ThermalExpansion, sourceUnit, drawUnit));
						pt.Z =				0.0;
						pars.Add("CENTER", pt);

						dRadi =				rcadSystem.Pref.Convert(column.ElasticModulus, sourceUnit, drawUnit);
						pars.Add("RADIUS", dRadi);
						
						// The lap is a tenth of the circumference at the bar axis and is passed as
						// a multiple of the bar diameter; radius 300, cover 30 and diameter 10
						// give an axis radius of 265, a lap of about 166.5 and a LAPSPLICE of
						// about 16.65.
						dLap =				2 * Math.PI * (dRadi - dCover - (0.5 * dInnDiam)) / 10;
						pars.Add("LAPSPLICE", dLap / dInnDiam);

						if(hasSpiral)
							stirrups[i] =			rcadSystem.Rcad.SpringTop(pars, LayerNames.SectionLayer);
						else
							stirrups[i] =			rcadSystem.Rcad.StirrupRound(pars, LayerNames.SectionLayer);
					}
					break;
					
					case REXSectionType.RECTANGLE:
					{
						pts =			new RCADPointArray(rcadSystem.Pref.Convert(reinforcement.Parts[i].SecondaryCurve, sourceUnit, drawUnit));
						pts.Z =			0;
						// Rectangular stirrups take an open point list; Review and OPEN_CONTOUR
						// orientations use the general stirrup, all others the rectangular one.
						pars.Add("POINTS", pts);
						pars.Add("ISCLOSED", false);

						stirrups[i] =			(column.Orientation == StepKind.Review || column.Orientation == StepKind.OPEN_CONTOUR ? rcadSystem.Rcad.Stirrup(pars, LayerNames.SectionLayer) : rcadSystem.Rcad.StirrupRectangular(pars, LayerNames.SectionLayer));
					}
					break;
					
					case REXSectionType.FLANGE:
					{
						pts =				new RCADPointArray(rcadSystem.Pref.Convert(reinforcement.Parts[i].SecondaryCurve, sourceUnit, drawUnit));
						pts.Z =				0;
						pars.Add("POINTS", pts);
						pars.Add("ISCLOSED", true);
						
						stirrups[i] =			rcadSystem.Rcad.Stirrup(pars, LayerNames.SectionLayer);
					}
					break;
					
					case REXSectionType.X_SHAPE:
					{
						pts =				new RCADPointArray(rcadSystem.Pref.Convert(reinforcement.Parts[i].SecondaryCurve, sourceUnit, drawUnit));
						pts.Z =				0;
						pars.Add("POINTS", pts);
						pars.Add("ISCLOSED", true);
						
						stirrups[i] =			rcadSystem.Rcad.Stirrup(pars, LayerNames.SectionLayer);
					}
					break;
					
					// For CENTRAL_PIPE, EXTERN and any other type the method returns at once,
					// leaving this and later entries of stirrups null and undrawn.
					case REXSectionType.CENTRAL_PIPE:
					case REXSectionType.EXTERN:
				
						return;

					default:

						return;
				}
				
				stirrups[i].Draw();
			}
		}

		/// <summary>
		/// Same classification as ClassifyBars, keeping only the two pattern groups and the
		/// separation flag and discarding the index arrays.
		/// </summary>
		internal static void FilterBarsByLayout(	Sections.SectionData _sectPar,
												PointPattern[] _ribs,
												out PointPattern[]				_regRibs,
												out PointPattern[]				_extRibs,
												out bool						_separate)
		{
			int[] idxs;
			int[] eidxs;

			ClassifyBars(_sectPar, _ribs, out _regRibs, out _extRibs, out idxs, out eidxs, out _separate);
		}

		/// <summary>
		/// Splits bar patterns into regular and other groups, returning the original index of each
		/// pattern as well; every output starts null or false, and a null input leaves them so.
		/// </summary>
		internal static void ClassifyBars(	Sections.SectionData _sectPar,
												PointPattern[] _ribs,
												out PointPattern[]				_regRibs,
												out PointPattern[]				_extRibs,
												out int[]						_idxs,
												out int[]						_eidxs,
												out bool						_separate)
		{
			_regRibs =				null;
			_extRibs =				null;
			_separate =				false;
			_idxs =					null;
			_eidxs =				null;
			
			if(_ribs == null)
				return;

			// Circular sections, or patterns whose first entry has fewer than 9 points, are all
			// regular, with identity indexes 0, 1, 2 and so on.
			if(_sectPar.SectionType == REXSectionType.CIRCLE || _ribs[0].Points.Length < 9)
			{
				_regRibs =		_ribs;
				_idxs =			new int[_regRibs.Length];
				
				for(int i = 0; i < _idxs.Length; ++i)
					_idxs[i] =		i;
				
				return;
			}
			
			List<PointPattern> regribs =		new List<PointPattern>();
			List<int> regidxs =					new List<int>();
			
			List<PointPattern> extribs =		new List<PointPattern>();
			List<int> extidxs =					new List<int>();
			
			// The expected pattern counts are 4 for rectangles (8 in DIAMOND orientation), 8 for
			// flanges and 10 for X shapes; only a different count triggers the length test, and
			// all other section types fall through to all regular.
			if(_sectPar.SectionType == REXSectionType.RECTANGLE &&
				(_sectPar.Orientation != StepKind.DIAMOND && _ribs.Length != 4 ||
				_sectPar.Orientation == StepKind.DIAMOND && _ribs.Length != 8) ||
				(_sectPar.SectionType == REXSectionType.FLANGE && _ribs.Length != 8 ||
				_sectPar.SectionType == REXSectionType.X_SHAPE && _ribs.Length != 10))
			{
				// Will be very difficult task to identify general case, so will identify only contour bars if exists
				// one rib offset from others
				
				double dMinLen =		double.PositiveInfinity;
				List<double> alLens =			new List<double>();
				
				for(int i = 0; i < _ribs.Length; ++i)
				{
					RCADPointArray pts =					new RCADPointArray(_ribs[i].Points);
					// Each pattern's length is the distance between its second and third points; a
					// pattern whose length exceeds the shortest by more than 1% of its radius is
					// regular, the rest are other bars, so lengths 500, 500 and 480 with radius 10
					// give two regular and one other.
					alLens.Add(new RCADVector(pts[1], pts[2]).Length);
					
					if(alLens[i] < dMinLen)
						dMinLen =				alLens[i];
				}
				
				for(int i = 0; i < _ribs.Length; ++i)
				{
					if(alLens[i] - dMinLen > 0.01 * _ribs[i].Radius)
					{
						regribs.Add(_ribs[i]);
						regidxs.Add(i);
					}
					else
					{
						extribs.Add(_ribs[i]);
						extidxs.Add(i);
					}
				}
			}
			else
			{
				for(int i = 0; i < _ribs.Length; ++i)
				{
					regribs.Add(_ribs[i]);
					regidxs.Add(i);
				}
			}
			
			// If every pattern has the shortest length, all of them become other bars, _regRibs
			// stays null and _separate becomes true.
			if(regribs.Count > 0)
			{
				_regRibs =				regribs.ToArray();
				_idxs =					regidxs.ToArray();
			}
			
			if(extribs.Count > 0)
			{
				_extRibs =				extribs.ToArray();
				_separate =				true;
				_eidxs =				extidxs.ToArray();
			}
		}

		/// <summary>
		/// Draws group of bars in the view.
		/// </summary>
		/// <param name="_ribs">Bar parameters.</param>
		/// <param name="_entbars">Drawn bars.</param>
		/// <param name="_labelBarIdx">Index of the bar for the description.</param>
		private void DrawBars(PointPattern[] _ribs, out RCADRnfBar[] _entbars, out int _labelBarIdx, bool _overlaps, bool _separate)
		{
			// Draws a group of bars with end straightening always on.
			DrawBarsInView(_ribs, out _entbars, out _labelBarIdx, _overlaps, _separate, true);
		}

		/// <summary>
		/// Draws the selected bars in the longitudinal view and reports which one carries the
		/// label; if nothing is selected, _entbars stays null and the label index 0.
		/// </summary>
		private void DrawBarsInView(PointPattern[] _ribs, out RCADRnfBar[] _entbars, out int _labelBarIdx, bool _overlaps, bool _separate, bool _oneBar)
		{
			_entbars =					null;
			_labelBarIdx =				0;
			
			if(_ribs == null)
				return;

			// ptDlt lifts the bars to the view's bottom edge, and ptCorr is the view's centre on
			// X, converted back to source units for selection because the patterns are still in
			// source units.
			RCADPoint ptDlt =			new RCADPoint(0, viewEntity.GetBoundary().Min.Y, 0);
			RCADPoint ptCorr =			new RCADPoint( 0.5 * (viewEntity.GetBoundary().Min.X + viewEntity.GetBoundary().Max.X), 0, 0);
			
			RCADPointArray[] vXZ =		new RCADPointArray[_ribs.Length];
			double[] jM =				new double[_ribs.Length];
			
			int i;
			for(i = 0; i < _ribs.Length; ++i)
			{
				vXZ[i] =				new RCADPointArray(_ribs[i].Points);
				jM[i] =					_ribs[i].Radius;
			}
			
			ArrayList barIdxs =			new ArrayList();
			rcadSystem.Tool.SelectBarsToDraw(ref barIdxs, vXZ, rcadSystem.Pref.Convert(ptCorr, drawUnit, sourceUnit), jM);
			
			if(barIdxs.Count == 0)
				return;
			
			// The array has one slot per selected bar; in separate mode only the slots of the
			// leftmost and rightmost bars are filled and the rest stay null.
			_entbars =					new RCADRnfBar[barIdxs.Count];

			double labelX =				_overlaps ? double.NegativeInfinity : double.PositiveInfinity;
			int idxMin =				-1;
			int idxMax =				-1;

			// Leftmost and rightmost are judged by the X of each bar's first point after unit
			// conversion.
			if(_separate)
			{
				double maxX =			double.NegativeInfinity;
				double minX =			double.PositiveInfinity;
				
				for(i = 0; i < barIdxs.Count; ++i)
				{
					int iIdx =					(int)barIdxs[i];
					RCADPointArray barPts =	new RCADPointArray(rcadSystem.Pref.Convert(_ribs[iIdx].Points, sourceUnit, drawUnit));
					
					if(barPts[0].X < minX)
					{
						idxMin =				i;
						minX =					barPts[0].X;
					}
					
					if(barPts[0].X > maxX)
					{
						idxMax =				i;
						maxX =					barPts[0].X;
					}
				}
			}

			// Draw each bar
			for(int j = 0; j < barIdxs.Count; ++j)
			{
				if(!_separate || (j == idxMin || j == idxMax))
				{
					SortedList pars =				new SortedList();
					
					int iIdx =					(int)barIdxs[j];
					RCADPointArray barPts =		new RCADPointArray(rcadSystem.Pref.Convert(_ribs[iIdx].Points, sourceUnit, drawUnit));

					// Straightening applies only to bars with more than three points; when the
					// end-to-end vector without Z has a Y component it is rotated onto the X axis,
					// and the last two points get the first point's X plus the rotated X, so the
					// far end keeps the plan distance within the drawing plane.
					if(barPts.Count > 3)
					{
						if(_oneBar)
						{
							// 1) Straighten ends
							RCADVector endVec =				new RCADVector(barPts[0], barPts[barPts.Count - 1]);
							
							// 2) projection
							endVec -=						new RCADVector(0, 0, endVec.Z);
							
							// 3) side correct
							double angle =					0.0;
							if(Math.Abs(endVec.Y) > 1e-6)
							{
								if(endVec.X < 0)
									angle =				endVec.Angle(new RCADVector(-1, 0, 0));
								else
									angle =				endVec.Angle(new RCADVector(1, 0, 0));
										
								endVec.Rotate(-angle);

								barPts[barPts.Count - 2].X =		barPts[0].X + endVec.X;
								barPts[barPts.Count - 1].X =		barPts[0].X + endVec.X;
							}
						}
					}

					int iID;
					// Z becomes the drawing Y so the bar's elevation runs up the view, and then Z
					// is cleared.
					for(iID = 0; iID < barPts.Count; ++iID)
						barPts[iID].Y =				barPts[iID].Z;
					barPts.Z =					0.0;
					
					// Hook indexes are passed by reference, so the pattern's own StartIndex and
					// EndIndex may change here and the adjusted values feed HOOKANGLES below.
					rcadSystem.Tool.VerifyBarHooks(ref barPts, ptCorr, ref _ribs[iIdx].StartIndex, ref _ribs[iIdx].EndIndex);
					
					barPts.AddVal(ptDlt);
					
					pars.Add("POINTS", barPts);
					pars.Add("ONAXIS", true);

					pars.Add("DIAMETER", rcadSystem.Pref.Convert(barParams[_ribs[iIdx].Variant].Diameter, EUnit.MM, drawUnit));
					pars.Add("COVER", rcadSystem.Pref.Convert(_ribs[iIdx].Height, sourceUnit, drawUnit));
					pars.Add("STEEL", barParams[_ribs[iIdx].Variant].Steel);
					pars.Add("HOOKANGLES", new int[2]{_ribs[iIdx].StartIndex, _ribs[iIdx].EndIndex});
					
					_entbars[j] =				rcadSystem.Rcad.Bar(pars, LayerNames.ViewLayer);
					_entbars[j].Draw();

					// With _overlaps true the bar reaching furthest right on X becomes the label
					// bar; every call in this class passes true.
					if( (_overlaps && _entbars[j].Points.Max.X > labelX) ||
						(!_overlaps && _entbars[j].Points.Min.X < labelX))
					{
						labelX =					_entbars[j].Points.Max.X;
						_labelBarIdx =				j;
					}
				}
			}
		}

		/// <summary>
		/// Builds a free point distribution in the section linked to a drawn bar; a null pattern
		/// array or a bar ID of 0 returns null without drawing.
		/// </summary>
		private RCADRnfDistrPtFreeBar DrawPointDistribution(PointPattern[] _entBars, long _entId, double _offset)
		{
			if(_entBars == null || _entId == 0)
				return null;
			
			SortedList pars =			new SortedList();
			RCADPointArray pts =		new RCADPointArray();
			
			for(int i = 0; i < _entBars.Length; ++i)
			{
				RCADPoint pt =				new RCADPoint(_entBars[i].Points);
				pt.Z =						0;
				
				// A nonzero offset shifts each point along the pattern's NormalVector; points are
				// converted to drawing units only after the shift, so the offset must be in source
				// units.
				if(_offset != 0)
					pt +=					new RCADPoint(_entBars[i].NormalVector) * _offset;
				
				pts.Add(pt);
			}
			
			pars.Add("POINTS", rcadSystem.Pref.Convert(pts, sourceUnit, drawUnit));
			pars.Add("BARID", _entId);
			
			RCADRnfDistrPtFreeBar free =					rcadSystem.Rcad.PointDistrFreeBar(pars, LayerNames.SectionLayer);
			free.Draw();
			
			return free;
		}

		/// <summary>
		/// Creates point distributions of longitudinal bars in section.
		/// </summary>
		private void DrawBarDistributions()
		{
			// The offset is half the difference between the displayed point diameter and the
			// radius, converted back to source units; a displayed diameter of 24 for a radius of 8
			// gives 8.
			double dRadi =					rcadSystem.Pref.Convert(barPatterns[labelBarIdx].Radius, sourceUnit, drawUnit);
			double dOffs =					0.5 * (rcadSystem.Rcad.RealPtDiameter(dRadi) - dRadi);
			
			barDistribution =				DrawPointDistribution(barPatterns, viewBars[labelBarIdx].ID, rcadSystem.Pref.Convert(dOffs, drawUnit, sourceUnit));
			
			if(hasOtherBars)
			{
				dRadi =						rcadSystem.Pref.Convert(otherBarPatterns[otherLabelBarIdx].Radius, sourceUnit, drawUnit);
				dOffs =						0.5 * (rcadSystem.Rcad.RealPtDiameter(dRadi) - dRadi);
				
				otherBarDistribution =		DrawPointDistribution(otherBarPatterns, otherViewBars[otherLabelBarIdx].ID, rcadSystem.Pref.Convert(dOffs, drawUnit, sourceUnit));
			}
		}
		
		/// <summary>
		/// Builds one linear zone distribution per stirrup in the view, with zones taken from
		/// reinforcement.Cells at the same index and measured from the view's bottom edge.
		/// </summary>
		private void DrawStirrupDistributions()
		{
			stirrupDistributions =		new RCADRnfDistrLinearZone[stirrups.Length];
			RCADDistrZone[] arr;
			SortedList pars;
			RCADPointArray pts;
			
			double dSectMinY =			viewEntity.GetBoundary().Min.Y;
			
			long entId;
			
			for(int i = 0; i < stirrups.Length; ++i)
			{
				arr =					BarZoning.BarZoneHelper.ToDistributionZones(reinforcement.Cells[i], rcadSystem, dSectMinY, sourceUnit, drawUnit);
				pars =					new SortedList();
				
				pts =					new RCADPointArray();
				
				// In DIAMOND orientation distribution i is linked to the stirrup at the opposite
				// end of the array, while the boundary below is still chosen from stirrups[i].
				entId =					stirrups[column.Orientation != StepKind.DIAMOND ? i : stirrups.Length - 1 - i].ID;
				
				if(stirrups[i].StirrupType == EStirrupType.Round)
				{
					pts.Add(new RCADPoint(sectionEntity.GetBoundary().Min.X, viewEntity.GetBoundary().Min.Y, viewEntity.GetBoundary().Min.Z));
					pts.Add(new RCADPoint(sectionEntity.GetBoundary().Min.X, viewEntity.GetBoundary().Max.Y, viewEntity.GetBoundary().Max.Z));
				}
				else if(stirrups[i].StirrupType == EStirrupType.Spring)
				{
					// Spiral boundaries rise to columnHeight minus the lower beam dimension when
					// IsHollow is set, otherwise minus the upper beam dimension, and they span the
					// full section width.
					double wideCoef =			columnHeight - (column.IsHollow ? lowerBeamDim : upperBeamDim);

					pts.Add(new RCADPoint(sectionEntity.GetBoundary().Min.X, viewEntity.GetBoundary().Min.Y, viewEntity.GetBoundary().Min.Z));
					pts.Add(new RCADPoint(sectionEntity.GetBoundary().Min.X, viewEntity.GetBoundary().Min.Y + wideCoef, viewEntity.GetBoundary().Max.Z));
					pts.Add(new RCADPoint(sectionEntity.GetBoundary().Max.X, viewEntity.GetBoundary().Min.Y + wideCoef, viewEntity.GetBoundary().Max.Z));
					pts.Add(new RCADPoint(sectionEntity.GetBoundary().Max.X, viewEntity.GetBoundary().Min.Y, viewEntity.GetBoundary().Max.Z));
				}
				else // Rectangular
				{
					// For rectangular stirrups the boundary is a vertical line one cover distance
					// left of the stirrup, running from the view bottom over the view's height.
					RCADPoint pt =							new RCADPoint(stirrups[i].GetBoundary().Min);
					pt.AddVal(-rcadSystem.Pref.Convert(reinforcement.Parts[i].Scale, sourceUnit, drawUnit), viewEntity.GetBoundary().Min.Y - pt.Y, 0);
					
					pts.Add(new RCADPoint(pt));
					
					pt.AddVal(0, viewEntity.GetHeight(), 0);
					pts.Add(new RCADPoint(pt));
				}
				
				// Correct general stirs parameters
				// Use data of first stir
				if(i == 0)
				{
					// Only the first stirrup's zones fill the table; SpacingNum counts gaps, so a
					// zone of 11 bars gives 10.
					tableColumns[0].StirSpacing =		new double[arr.Length];
					tableColumns[0].SpacingNum =		new int[arr.Length];
					
					for(int j = 0; j < arr.Length; ++j)
					{
						tableColumns[0].StirSpacing[j] =	arr[j].dSpace;
						tableColumns[0].SpacingNum[j] =	arr[j].nBar - 1;
					}
				}
				
				pars.Add("BARID", entId);
				pars.Add("BOUNDARY", pts);
				pars.Add("VIEWTYPE", EViewType.I_VIEW_Y);
				pars.Add("ZONE", arr);
				if(stirrups[i].StirrupType == EStirrupType.Spring)
					stirrupDistributions[i] =			rcadSystem.Rcad.SpringSideView(pars, LayerNames.ViewLayer);
				else
					stirrupDistributions[i] =			rcadSystem.Rcad.DistrLinearZone(pars, LayerNames.ViewLayer);
				
				stirrupDistributions[i].Draw();
			}
		}

		/// <summary>
		/// Draws the height dimensions of the section and the view, each at the right edge of its
		/// whole layer; flange and X-shape sections first get a chain from the lower corner to the
		/// vertex at index CodeYear on its own line.
		/// </summary>
		private void DrawVerticalDimensions()
		{
			SortedList pars =						new SortedList();
			RCADVector vec;
			
			RCADBoundary sectBnd =						rcadSystem.Tool.Boundary(rcadSystem.Trash.GetIdsByName(LayerNames.SectionLayer));
			
			pars =								new SortedList();
			vec =								new RCADVector(
													new RCADPoint(sectBnd.Max.X,
																	 sectionEntity.GetBoundary().Min.Y,
																	 sectionEntity.GetBoundary().Min.Z),

													new RCADPoint(sectBnd.Max.X,
																	sectionEntity.GetBoundary().Max.Y,
																	sectionEntity.GetBoundary().Max.Z));
			pars.Add("VECTOR", vec);
			
			RCADDimension dim		=						rcadSystem.Acad.Dimension(pars, LayerNames.SectionLayer);
			
			switch(column.SectionType)
			{
				case REXSectionType.FLANGE:
				
					dim.Add(sectionEntity.GetBoundary().Min);
					dim.Add(((RCADPolyline)sectionEntity).Points()[column.CodeYear]);
					dim.Add(EDimCtrl.NEWLINE);
					break;
				
				case REXSectionType.X_SHAPE:
				
					dim.Add(sectionEntity.GetBoundary().Min);
					dim.Add(((RCADPolyline)sectionEntity).Points()[column.CodeYear]);
					dim.Add(EDimCtrl.NEWLINE);
					break;
			}
			
			dim.Add(sectionEntity.GetBoundary().Min);
			dim.Add(sectionEntity.GetBoundary().Max);
			dim.Draw();
			
			pars.Clear();
			
			sectBnd =							rcadSystem.Tool.Boundary(rcadSystem.Trash.GetIdsByName(LayerNames.ViewLayer));
																	
			vec =								new RCADVector(
													new RCADPoint(sectBnd.Max.X,
																	 viewEntity.GetBoundary().Min.Y,
																	 viewEntity.GetBoundary().Min.Z),

													new RCADPoint(sectBnd.Max.X,
																	viewEntity.GetBoundary().Max.Y,
																	viewEntity.GetBoundary().Max.Z));
			pars.Add("VECTOR", vec);
			
			dim =									rcadSystem.Acad.Dimension(pars, LayerNames.ViewLayer);
			
			// The beam chain is built when the raw Area or Thickness value is positive;
			// intermediate points are added only when more than 1 mm apart from their neighbours,
			// which avoids zero-length segments when one beam dimension is zero.
			if(column.Area > 0 || column.Thickness > 0)
			{
				dim.Add(viewEntity.GetBoundary().Min);
				
				RCADBoundary ubnd =			viewEntity.BuildTargetBoundary();
				
				RCADBoundary dbnd =			viewEntity.BuildOuterBoundary();
				
				if(dbnd.Min.Y - ubnd.Min.Y > rcadSystem.Pref.Convert(1, EUnit.MM, drawUnit))
					dim.Add(ubnd.Min);
				
				if(viewEntity.GetBoundary().Max.Y - dbnd.Min.Y > rcadSystem.Pref.Convert(1, EUnit.MM, drawUnit))
					dim.Add(dbnd.Min);
				
				dim.Add(viewEntity.GetBoundary().Max);
				
				dim.Add(EDimCtrl.NEWLINE);
			}
			
			// Every view dimension ends with an overall bottom-to-top line.
			dim.Add(viewEntity.GetBoundary().Min);
			dim.Add(viewEntity.GetBoundary().Max);
			dim.Draw();
		}

		/// <summary>
		/// Draws basic contour dimensions in section.
		/// </summary>
		private void DrawHorizontalDimensions()
		{
			// Circular sections get no horizontal dimensions; for the others the dimension sits at
			// the lowest Y of the section layer, below the descriptions already drawn there.
			if(column.SectionType != REXSectionType.CIRCLE)
			{
				SortedList pars =			new SortedList();
				RCADBoundary dBnd =				rcadSystem.Tool.Boundary(rcadSystem.Trash.GetIdsByName(LayerNames.SectionLayer));
				
				RCADVector vec =					new RCADVector(
													new RCADPoint(sectionEntity.GetBoundary().Min.X,
																dBnd.Min.Y,
																sectionEntity.GetBoundary().Min.Z),
																
													new RCADPoint(sectionEntity.GetBoundary().Max.X,
																dBnd.Min.Y,
																sectionEntity.GetBoundary().Max.Z));
				pars.Add("VECTOR", vec);
				
				RCADDimension dim	=				rcadSystem.Acad.Dimension(pars, LayerNames.SectionLayer);
				
				switch(column.SectionType)
				{
					case REXSectionType.FLANGE:
					
						// Flanges get a chain from the vertex at index CodeYear to the right edge,
						// and X shapes a chain through the vertices at CodeYear and CodeVersion,
						// each on its own line before the overall width.
						dim.Add(((RCADPolyline)sectionEntity).Points()[column.CodeYear]);
						dim.Add(sectionEntity.GetBoundary().Max);
					
						dim.Add(EDimCtrl.NEWLINE);
					
						break;
				
					case REXSectionType.X_SHAPE:
					
						dim.Add(((RCADPolyline)sectionEntity).Points()[column.CodeYear]);
						dim.Add(((RCADPolyline)sectionEntity).Points()[column.CodeVersion]);
						dim.Add(sectionEntity.GetBoundary().Max);
						
						dim.Add(EDimCtrl.NEWLINE);
					
						break;
				}
				
				dim.Add(sectionEntity.GetBoundary().Min);
				dim.Add(sectionEntity.GetBoundary().Max);
				
				dim.Draw();
			}
		}

		/// <summary>
		/// Creates graphics data outputters for section and view.
		/// </summary>
		private void CreateDescriptionManagers()
		{
			// Both managers use the same scale, a tablet spacing of 2.5 and a shift of 10
			// on-screen units; the section manager spans the section layer from the outline bottom
			// to the layer top.
			SortedList pars =		new SortedList();
			RCADBoundary dBnd =			rcadSystem.Tool.Boundary(rcadSystem.Trash.GetIdsByName(LayerNames.SectionLayer));

			pars.Add("SCALE", rcadSystem.Pref.Scale);
			pars.Add("TABLETSPACING", rcadSystem.Tool.OnScreenLen(2.5));
			pars.Add("TABLETSHIFT", rcadSystem.Tool.OnScreenLen(10));
			
			pars.Add("XRIGHT", dBnd.Max.X);
			pars.Add("UPRIGHT", dBnd.Max.Y);
			pars.Add("LOWRIGHT", sectionEntity.GetBoundary().Min.Y);
			
			pars.Add("XLEFT", dBnd.Min.X);
			pars.Add("UPLEFT", dBnd.Max.Y);
			pars.Add("LOWLEFT", sectionEntity.GetBoundary().Min.Y);

			sectionDescriptions =				rcadSystem.Rcad.DescriptionManager(pars, LayerNames.SectionLayer);

			// Initialising graphics data outputter for [VIEW] area
			pars.Clear();
			
			// Every vertical limit of the view manager is the view's bottom edge.
			dBnd =					rcadSystem.Tool.Boundary(rcadSystem.Trash.GetIdsByName(LayerNames.ViewLayer));
			
			pars.Add("SCALE", rcadSystem.Pref.Scale);
			pars.Add("TABLETSPACING", rcadSystem.Tool.OnScreenLen(2.5));
			pars.Add("TABLETSHIFT", rcadSystem.Tool.OnScreenLen(10));
			
			pars.Add("XRIGHT", dBnd.Max.X);
			pars.Add("UPRIGHT", viewEntity.GetBoundary().Min.Y);
			pars.Add("LOWRIGHT", viewEntity.GetBoundary().Min.Y);
			
			pars.Add("XLEFT", dBnd.Min.X);
			pars.Add("UPLEFT", viewEntity.GetBoundary().Min.Y);
			pars.Add("LOWLEFT", viewEntity.GetBoundary().Min.Y);

			viewDescriptions =			rcadSystem.Rcad.DescriptionManager(pars, LayerNames.ViewLayer);
		}

		/// <summary>
		/// Sets bar description parameters.
		/// </summary>
		/// <param name="nPos">First position number.</param>
		/// <param name="_pars">Table of position numbers.</param>
		/// <returns>Next free position number.</returns>
		private int CreateDescriptions(int nPos, ref SortedList _pars)
		{
			// Gives each described bar group the next position number and records it in _pars by
			// its BarKeys key; with nPos 5 on a circle with other bars and dowels this gives BAR
			// 5, BARSIDE 6, DOWEL 7 and STIRRUP 8, and returns 9.
			double dOffs =					rcadSystem.Tool.OnScreenLen(2.5);
			bool first3 =					column.Orientation == StepKind.Review;
			
			SortedList pars =					new SortedList();
			
			pars.Clear();
			pars.Add("ID", viewBars[labelBarIdx].ID);
			pars.Add("SEGMENTNUMBER", 0);
			pars.Add("SEGMENTPOSITION", 0.75);
			pars.Add("PLACEMENT", ESide.TOP_RIGHT);
			pars.Add("BENDING", rcadSystem.Tool.OnScreenLen(5.0));
			pars.Add("NEGATIVESIDE", false);
			pars.Add("POSITIONCOUNT",	true);
			pars.Add("POSITIONNUMBER",		nPos);
			pars.Add("TEXTPOSITION",		3);
			pars.Add("DIAMETERHAVE",		true);
			pars.Add("BARNUMHAVE",			true);
			
			viewDescriptions.Create(EDescObj.BAR, pars);
			
			_pars.Add(BarKeys.BarKey, nPos++);

			// BarId has a second slot only when other bars exist.
			tableColumns[0].BarId =			new int[hasOtherBars ? 2 : 1];
			tableColumns[0].BarId[0] =			(int)viewBars[labelBarIdx].ID;
			
			if(hasOtherBars)
			{
				pars.Clear();
				pars.Add("ID", otherViewBars[otherLabelBarIdx].ID);
				pars.Add("SEGMENTNUMBER", 0);
				pars.Add("SEGMENTPOSITION", 0.25);
				pars.Add("PLACEMENT", ESide.TOP_RIGHT);
				pars.Add("BENDING", rcadSystem.Tool.OnScreenLen(5));
				pars.Add("NEGATIVESIDE", false);
				pars.Add("POSITIONCOUNT",	true);
				pars.Add("POSITIONNUMBER",		nPos);
				pars.Add("TEXTPOSITION",		3);
				pars.Add("DIAMETERHAVE",		true);
				pars.Add("BARNUMHAVE",			true);
				
				viewDescriptions.Create(EDescObj.BAR, pars);
				
				_pars.Add(BarKeys.BarSideKey, nPos++);
				tableColumns[0].BarId[1] =		(int)otherViewBars[otherLabelBarIdx].ID;
			}

			if(dowelBars != null)
			{
				pars.Clear();
				pars.Add("ID", dowelBars[labelDowelIdx].ID);
				pars.Add("SEGMENTNUMBER", 0);
				pars.Add("SEGMENTPOSITION", 0.25);
				pars.Add("PLACEMENT", ESide.TOP_RIGHT);
				pars.Add("BENDING", rcadSystem.Tool.OnScreenLen(5));
				pars.Add("POSITIONCOUNT",	true);
				pars.Add("POSITIONNUMBER",		nPos);
				pars.Add("TEXTPOSITION",		3);
				pars.Add("DIAMETERHAVE",		true);
				pars.Add("BARNUMHAVE",			true);
				// The dowel count is forced to the number of edges instead of being counted from
				// the drawing.
				pars.Add("BARNUM",				reinforcement.Edges.Length);
				pars.Add("FORCENUM",			true);

				viewDescriptions.Create(EDescObj.BAR, pars);
				
				_pars.Add(BarKeys.DowelKey, nPos++);
			}
			
			// StirId has a single slot, so when several stirrups are described the last one
			// written wins.
			tableColumns[0].StirId =			new int[1];
			
			if(column.SectionType == REXSectionType.CIRCLE)
			{
				pars.Clear();
				pars.Add("ID", stirrups[0].ID);
				pars.Add("ANGLE", -60);
				pars.Add("PLACEMENT", ESide.BOTTOM_RIGHT);
				pars.Add("BENDING", rcadSystem.Tool.OnScreenLen(5.0));
				pars.Add("POSITIONCOUNT",	true);
				pars.Add("POSITIONNUMBER",		nPos);
				pars.Add("TEXTPOSITION",		3);
				pars.Add("DIAMETERHAVE",		true);
				pars.Add("BARNUMHAVE",			true);

				sectionDescriptions.Create(EDescObj.ROUNDBAR, pars);
				
				_pars.Add(BarKeys.StirrupKey, nPos++);
				tableColumns[0].StirId[0] =		(int)stirrups[0].ID;
			}
			else if(column.SectionType == REXSectionType.RECTANGLE)
			{
				if(column.Orientation == StepKind.CONTOUR || column.Orientation == StepKind.OPEN_CONTOUR)
				{
					pars.Clear();
					pars.Add("ID", stirrups[0].ID);
					pars.Add("SEGMENTNUMBER", 2);
					pars.Add("SEGMENTPOSITION", 0.25);
					pars.Add("PLACEMENT", ESide.BOTTOM_RIGHT);
					pars.Add("BENDING", rcadSystem.Tool.OnScreenLen(5));
					pars.Add("NEGATIVESIDE", false);
					pars.Add("POSITIONCOUNT",	true);
					pars.Add("POSITIONNUMBER",		nPos);
					pars.Add("TEXTPOSITION",		3);
					pars.Add("DIAMETERHAVE",		true);
					pars.Add("BARNUMHAVE",			true);

					sectionDescriptions.Create(EDescObj.BAR, pars);
					
					_pars.Add(BarKeys.StirrupKey, nPos++);
					tableColumns[0].StirId[0] =						(int)stirrups[0].ID;
				}
				else
				{
					// All rectangle stirrups share one position number, which is incremented once
					// after the loop; Review uses stirrups in order and the other orientations use
					// them in reverse.
					for(int i = 0; i < stirrups.Length; ++i)
					{
						pars.Clear();
						pars.Add("ID", stirrups[first3 ? i : stirrups.Length - 1 - i].ID);
						pars.Add("SEGMENTNUMBER", first3 ? 1 : 2);
						pars.Add("SEGMENTPOSITION", i == 0 ? (first3 ? 0.6 : 0.25) : 0.75);
						pars.Add("PLACEMENT", ESide.BOTTOM_RIGHT);
						pars.Add("BENDING", rcadSystem.Tool.OnScreenLen(5));
						pars.Add("NEGATIVESIDE", false);
						pars.Add("POSITIONCOUNT",	true);
						pars.Add("POSITIONNUMBER",		nPos);
						pars.Add("TEXTPOSITION",		3);
						pars.Add("DIAMETERHAVE",		true);
						pars.Add("BARNUMHAVE",			true);
						// The first description shows no forced count, and the later ones force
						// the first distribution's count; ID is read back from the list as long
						// before narrowing to int.
						pars.Add("BARNUM",				i == 0 ? 0 : stirrupDistributions[0].Count());
						pars.Add("FORCENUM",			!(i == 0));

						sectionDescriptions.Create(EDescObj.BAR, pars);
						if((bool)pars["FORCENUM"])
							tableColumns[0].StirId[0] =					(int)((long)pars["ID"]);
					}
					
					_pars.Add(BarKeys.StirrupKey, nPos++);
				}
			}
			else if(column.SectionType == REXSectionType.FLANGE)
			{
				// Each flange stirrup gets its own position number under an indexed key such as
				// "STIRRUP0", which later lookups build the same way.
				for(int i = 0; i < stirrups.Length; ++i)
				{
					pars.Clear();
					pars.Add("ID", stirrups[i].ID);
					pars.Add("SEGMENTNUMBER", 0);
					pars.Add("SEGMENTPOSITION", i == 0 ? 0.35 : 0.15);
					pars.Add("PLACEMENT", i == 0 ? ESide.TOP_RIGHT : ESide.TOP_LEFT);
					pars.Add("BENDING", rcadSystem.Tool.OnScreenLen(5));
					pars.Add("NEGATIVESIDE", false);
					pars.Add("POSITIONCOUNT", true);
					pars.Add("POSITIONNUMBER", nPos);
					pars.Add("TEXTPOSITION", 3);
					pars.Add("DIAMETERHAVE", true);
					pars.Add("BARNUMHAVE", true);

					sectionDescriptions.Create(EDescObj.BAR, pars);
					
					_pars.Add(BarKeys.StirrupKey + i.ToString(), nPos++);
					tableColumns[0].StirId[0] =		(int)stirrups[i].ID;
				}
			}
			else if(column.SectionType == REXSectionType.X_SHAPE)
			{
				for(int i = 0; i < stirrups.Length; ++i)
				{
					pars.Clear();
					pars.Add("ID", stirrups[i].ID);
					pars.Add("SEGMENTNUMBER", i == 0 ? 0 : 3);
					pars.Add("SEGMENTPOSITION", i == 0 ? 0.3 : 0.8);
					pars.Add("PLACEMENT", i == 0 ? ESide.TOP_LEFT : ESide.TOP_RIGHT);
					pars.Add("BENDING", rcadSystem.Tool.OnScreenLen(5));
					pars.Add("NEGATIVESIDE", false);
					pars.Add("POSITIONCOUNT", true);
					pars.Add("POSITIONNUMBER", nPos);
					pars.Add("TEXTPOSITION", 3);
					pars.Add("DIAMETERHAVE", true);
					pars.Add("BARNUMHAVE", true);

					sectionDescriptions.Create(EDescObj.BAR, pars);
					
					_pars.Add(BarKeys.StirrupKey + i.ToString(), nPos++);
					tableColumns[0].StirId[0] =		(int)stirrups[i].ID;
				}
			}
			
			tableColumns[0].StirType =			new int[1];
			tableColumns[0].StirType[0] =		(int)column.Orientation;
			
			// Vertical distribution descriptions are skipped for spirals, and rectangles use only
			// the first distribution.
			if(stirrupDistributions != null && !hasSpiral)
			{
				for(int i = 0; i < stirrupDistributions.Length; ++i)
				{
					if(column.SectionType == REXSectionType.RECTANGLE && i > 0)
						break;
					
					pars.Clear();
					pars.Add("ID", stirrupDistributions[i].ID);
					pars.Add("PLACEMENT", ESide.TOP_LEFT);

					RCADPoint startPt =	new RCADPoint(viewEntity.GetBoundary().Min);
					pars.Add("STARTPOINT", startPt);
					RCADPoint endPt =			startPt + new RCADPoint(0, viewEntity.GetHeight(), 0);
					
					if(i > 0)
					{
						pars.Add("ENDPOINT", endPt);
						pars.Add("FORCESHIFT", true);
						pars.Add("SHIFTVECTOR", new RCADVector(-sectionDescriptions.GetDist("DISTRIBUTION") - dOffs, 0, 0));
					}
					else
					{
						// With several distributions the first leader ends above the view by the
						// manager's distribution distance plus dOffs, and later ones are shifted
						// left by that amount so they do not overlap.
						if(stirrupDistributions.Length > 1)
							endPt +=					new RCADPoint(0, dOffs + sectionDescriptions.GetDist("DISTRIBUTION"), 0);
						
						pars.Add("ENDPOINT", endPt);
					}
					
					pars.Add("STYLE", 0);
					pars.Add("POSITIONCOUNT", true);
					
					if(column.SectionType == REXSectionType.FLANGE || column.SectionType == REXSectionType.X_SHAPE)
						pars.Add("POSITIONNUMBER", (int)_pars[BarKeys.StirrupKey + i.ToString()]);
					else
						pars.Add("POSITIONNUMBER", (int)_pars[BarKeys.StirrupKey]);
					
					pars.Add("TEXTPOSITION", -1);
					pars.Add("DIAMETERHAVE", true);
					pars.Add("BARNUMHAVE", true);

					viewDescriptions.Create(EDescObj.VERTICALDISTRIBUTION, pars);
				}
			}

			// The main distribution label starts 1 on-screen unit right of its first point at the
			// section top and points to the top-side points; other bars are labelled below with
			// bottom-side points.
			pars.Clear();
			pars.Add("ID", barDistribution.ID);
			pars.Add("PLACEMENT", ESide.TOP_RIGHT);
			pars.Add("BENDING", rcadSystem.Tool.OnScreenLen(5));
			pars.Add("STARTPOINT", new RCADPoint(barDistribution.Points[0].X + rcadSystem.Tool.OnScreenLen(1),
															 sectionEntity.GetBoundary().Max.Y,
															 sectionEntity.GetBoundary().Max.Z));
			
			pars.Add("POSITIONCOUNT",	true);
			pars.Add("POSITIONNUMBER",		(int)_pars[BarKeys.BarKey]);
			pars.Add("TEXTPOSITION",		3);
			pars.Add("DIAMETERHAVE",		true);
			pars.Add("BARNUMHAVE",			true);
			pars.Add("STYLE",				3);
			pars.Add("ORIENTATION", 		EDescDirection.HORIZONTAL);
			pars.Add("ARROWPOINTS",			barDistribution.Points.SideIdx(ESide.TOP));

			sectionDescriptions.Create(EDescObj.POINTDISTRIBUTION, pars);
			
			if(hasOtherBars)
			{
				pars.Clear();
				pars.Add("ID", otherBarDistribution.ID);
				pars.Add("PLACEMENT", ESide.BOTTOM_RIGHT);
				pars.Add("BENDING", rcadSystem.Tool.OnScreenLen(5));
				pars.Add("STARTPOINT", new RCADPoint(otherBarDistribution.Points[0].X + rcadSystem.Tool.OnScreenLen(1),
																 sectionEntity.GetBoundary().Min.Y,
																 sectionEntity.GetBoundary().Min.Z));
				
				pars.Add("POSITIONCOUNT",	true);
				pars.Add("POSITIONNUMBER",		(int)_pars[BarKeys.BarSideKey]);
				pars.Add("TEXTPOSITION",		3);
				pars.Add("DIAMETERHAVE",		true);
				pars.Add("BARNUMHAVE",			true);
				pars.Add("STYLE",				3);
				pars.Add("ORIENTATION", 		EDescDirection.HORIZONTAL);
				pars.Add("ARROWPOINTS",			otherBarDistribution.Points.SideIdx(ESide.BOTTOM));
	
				sectionDescriptions.Create(EDescObj.POINTDISTRIBUTION, pars);
			}

			return nPos;
		}

		/// <summary>
		/// Creates reinforcement tables.
		/// </summary>
		/// <param name="wide">Gap between the view and the table.</param>
		/// <param name="nFirst">First position number of the range.</param>
		/// <param name="nLast">Last position number of the range.</param>
		/// <param name="element">Element identifier.</param>
		private void DrawTable(double wide, int nFirst, int nLast, int element)
		{
			// The table is anchored wide to the right of the view layer's upper corner; it is a
			// plain BAR table unless an element was created, in which case it is COLUMN for the
			// professional product and BAR_ELEMENT otherwise.
			SortedList pars =				new SortedList();
			
			RCADPoint pt =					rcadSystem.Tool.Boundary(rcadSystem.Trash.GetIdsByName(LayerNames.ViewLayer)).Max
												+ new RCADPoint(wide, 0, 0);
			
			pars.Add("POINT", pt);

			ERnfTable eTableType =			ERnfTable.BAR;
			
			if(drawingData.AddElem && element != 0)
				eTableType =				isProfessional ? ERnfTable.COLUMN : ERnfTable.BAR_ELEMENT;
			
			pars.Add("TYPE", eTableType);
			
			if(eTableType == ERnfTable.BAR)
			{
				pars.Add("REFRESH", !rcadSystem.Pref.RBCR.LocalTable);
				// The BAR range is written as nFirst-nLast, so 5 and 9 give "5-9".
				pars.Add("RANGE", nFirst.ToString() + "-" + nLast.ToString());
			}
			else if(eTableType == ERnfTable.COLUMN)
			{
				if(element != 0)
					pars.Add("OBJECTS", new long[]{element});
				
				// COLUMN tables always refresh, while BAR and BAR_ELEMENT refresh only when the
				// RBCR LocalTable preference is off.
				pars.Add("REFRESH", true);
			}
			else if(eTableType == ERnfTable.BAR_ELEMENT)
			{
					if(element != 0)
						pars.Add("OBJECTS", new long[]{element});

					pars.Add("REFRESH", !rcadSystem.Pref.RBCR.LocalTable);
			}
			
			table =								rcadSystem.Rcad.Table(pars, LayerNames.TableLayer);
			table.Draw();
		}

		/// <summary>
		/// Creates reinforcement information text object.
		/// </summary>
		/// <param name="_sid">Formatted reinforcement name.</param>
		/// <param name="_gap">Gap above the view.</param>
		private void DrawInfoText(string _sid, double _gap)
		{
			// Lines are the name when ElementName is not empty and the prefixed quantity when it
			// is positive; if that throws, for example on a null ElementName or a failed resource
			// lookup, the lines are rebuilt from _sid and the bare quantity.
			ArrayList tems =					new ArrayList();
			
			try
			{
				if(drawingData.ElementName.Length > 0)
					tems.Add(_sid);
				
				if(drawingData.ElementQuantity > 0)
					tems.Add(RCADTXT.QuantityPrefix() + drawingData.ElementQuantity.ToString());
			}
			catch
			{
				tems.Clear();
				
				if(_sid.Length > 0)
					tems.Add(_sid);
				
				if(drawingData.ElementQuantity > 0)
					tems.Add(drawingData.ElementQuantity.ToString());
			}

			RCADBoundary dBnd =						rcadSystem.Tool.Boundary(rcadSystem.Trash.GetIdsByName(LayerNames.ViewLayer));
			
			// The text is centred over the view, 37.5 plus _gap above the top of the view layer,
			// at size 75 times ScaleFactor.
			RCADPoint pt =							new RCADPoint(
															viewEntity.GetBoundary().Min.X
															+ 0.5 * viewEntity.GetWidth(),
															dBnd.Max.Y + 37.5 + _gap,
															dBnd.Max.Z);

			SortedList pars =						new SortedList();
			
			pars.Add("TEXT", (string[])tems.ToArray(typeof(string)));
			pars.Add("POINT", pt);
			pars.Add("SIZE", 75 * rcadSystem.Pref.ScaleFactor);
			pars.Add("FONT", "Arial");
			pars.Add("COLOR", RBCTCOMSERVERLib.ERbctAcadColor.RBCT_COLOR_RED);
			
			infoText =								rcadSystem.Acad.Text(pars, LayerNames.ViewLayer);
			infoText.Draw();
		}

		private void ArrangeLayers(double wide)
		{
			// The table is moved so its left edge is wide to the right of the view layer; when
			// other bars exist and the sidebar layer has content, the sidebar is placed there
			// first and the table goes wide to the right of the sidebar.
			RCADBoundary viewBnd =					rcadSystem.Tool.Boundary(rcadSystem.Trash.GetIdsByName(LayerNames.ViewLayer));

			long[] tabId =				rcadSystem.Trash.GetIdsByName(LayerNames.TableLayer);
			RCADBoundary tabBnd =			rcadSystem.Tool.Boundary(tabId);
			
			RCADVector vec =				
				vec =					new RCADVector(
											viewBnd.Max.X - tabBnd.Min.X + wide,
											0,
											0);

			if(hasOtherBars)
			{
				long[] sideIds =				rcadSystem.Trash.GetIdsByName(LayerNames.SidebarLayer);
				
				if(sideIds.Length > 0)
				{
					RCADBoundary sideBnd =		rcadSystem.Tool.Boundary(sideIds);
					
					RCADVector sideVec =			new RCADVector(
											viewBnd.Max.X - sideBnd.Min.X + wide,
											0,
											0);

					rcadSystem.Tool.MoveObject(sideIds, sideVec);

					sideBnd =					rcadSystem.Tool.Boundary(sideIds);
					
					vec =						new RCADVector(
													sideBnd.Max.X - tabBnd.Min.X + wide,
													0,
													0);
				}
			}
			
			rcadSystem.Tool.MoveObject(tabId, vec);
			
			long[] secId =				rcadSystem.Trash.GetIdsByName(LayerNames.SectionLayer);
			RCADBoundary secBnd =			rcadSystem.Tool.Boundary(secId);
			
			// The section is moved down so its top is wide below the view's bottom; a view bottom
			// of 800, section top of 950 and wide of 15 give a move of -165.
			vec =					new RCADVector(0, viewBnd.Min.Y - secBnd.Max.Y - wide, 0);
			
			rcadSystem.Tool.MoveObject(secId, vec);
		}
		
		/// <summary>
		/// Creates an element with the drawing quantity; 0 means none was made and is returned
		/// without adding table data, group membership or members.
		/// </summary>
		private int AddElement(string name, string oldname)
		{
			int add =					rcadSystem.Tool.steelDraw.CreateElementWithMultiplier(name, drawingData.ElementQuantity);
			
			if(add == 0)
				return add;
			
			SortedList pars =					new SortedList();
			
			pars.Add("TYPE", ERnfTable.COLUMN);
			
			tableColumns[0].Name =					oldname;
			tableColumns[0].Quantity =				drawingData.ElementQuantity;
			
			pars.Add("ADD_DATA", tableColumns);
			
			// Table data is written only when reinforcement was drawn, since tableColumns is
			// complete only then.
			if(drawReinforcement)
				rcadSystem.Tool.steelDraw.WriteTableData(add, pars);
			
			rcadSystem.Tool.steelDraw.AddElementsToActiveGroup(new int[]{add});
			// Members are the IDs in Trash at this moment, so only entities drawn before this call
			// join the element.
			rcadSystem.Tool.steelDraw.AddMembers(add, rcadSystem.Trash.GetIds());

			return add;
		}

		/// <summary>
		/// Layer names group entities so they can be measured and moved together through
		/// Trash.GetIdsByName.
		/// </summary>
		private struct LayerNames
		{
			public const string SectionLayer	= "SECTION";
			public const string SidebarLayer	= "VIEW_SIDEBAR";
			public const string ViewLayer		= "VIEW";
			public const string TableLayer		= "TABLE";
		}

		/// <summary>
		/// Keys of the position number table filled by CreateDescriptions; flange and X-shape
		/// stirrups add their index to StirrupKey.
		/// </summary>
		private struct BarKeys
		{
			public const string BarKey			= "BAR";
			public const string BarSideKey		= "BARSIDE";
			public const string DowelKey		= "DOWEL";
			public const string StirrupKey		= "STIRRUP";
		}

		/// <summary>
		/// Public keys under which the caller stores the constructor's inputs.
		/// </summary>
		public struct ParamKeys
		{
			public const string ColumnParamKey		= "COLPARAM";
			public const string ReinforcementKey	= "REINFORCEMENT";
			public const string BarParamKey			= "BARPARAM";
			public const string DrawingDataKey		= "DRAWINGDATA";
		}
	}
}
