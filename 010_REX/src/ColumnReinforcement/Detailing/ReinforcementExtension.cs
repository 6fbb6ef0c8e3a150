/*
 * Sets up and runs the dialog for reinforcing a concrete column. When data loads, it accepts only
 * rectangular, circular, L and T sections, fills in a default name and loads the bar and hook
 * catalogue. On run, it copies the dialog values into a section record and a three-segment bar
 * layout and passes both to ColumnReinforcementBuilder. It then places the generated bars and
 * stirrups through a family converter, picks a drawer based on the run context, and saves the data
 * file that setExtDefaultDataSI reads back next time. The rcadSystem created in OnCreate is used
 * by almost every later method, so OnCreate must run first.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using Autodesk.REX.Common;
using REX.Common;
using REX.Common.Geometry;
using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Families;
using REX.DReinfColumn;
using REX.DReinfColumn.Resources.Strings;
using REX.Drawing;
using Rcad.Common;
using App.Dialogs;
using App.Roles;
using App.SortOrders;
using App.Steps;
using App.Zoning;
using BarZoning;
using ColumnDrawing;
using ColumnReinforcement.Calculation;
using Drawing;
using GeometryModel;
using GroupedUnitModel;
using ColumnReinforcement;
using Materials;
using ParameterValues;
using PlainUnitModel;
using ProgressReporting;
using RbctPaths;
using RebarBars;
using RebarGeometry;
using RebarModel;
using RebarPlacement;
using ReinforcedColumn;
using ReinforcementColumnDrawing;
using Stirrups;
using RebarData;

namespace ColumnReinforcement.Detailing
{
    /// <summary>
    /// Handles the dialog callbacks for the column extension; the two run-context flags are fixed
    /// in the constructor and later choose the drawer and whether the drawing data is built for 3D.
    /// </summary>
    internal class ReinforcementExtension : REXExtensionObject, IDialogHandler
    {
        /// <summary>
        /// True only when RunContext is exactly "SOLRADEXCreate3d"; OnRun then builds a
        /// ColumnDrawer3d.
        /// </summary>
        private bool isSolradexCreate3d;
        /// <summary>
        /// True only when RunContext is exactly "SOLRADEXCreate3dShape"; OnRun then builds a
        /// RebarLayoutPlacer.
        /// </summary>
        private bool isSolradexCreate3dShape;
        /// <summary>
        /// Null until OnCreate runs; the catalogue loading, unit conversion, bar results and
        /// database paths all read its Pref or Database.
        /// </summary>
        private RCADSystem rcadSystem;
        /// <summary>
        /// Stops the catalogue from being loaded twice into TopBarSet, because setSoftMatParams is
        /// reached from both OnDataLoaded and setExtDefaultDataSI.
        /// </summary>
        private bool materialsLoaded;
        public ReinforcementExtension(REXExtension Extension)
            : base(Extension)
        {
            // The two strings differ, so at most one flag is true; any other context leaves both
            // false and leads to the 2D ColumnSectionDrawer.
            isSolradexCreate3d = Extension.ExtensionContext.Control.RunContext == "SOLRADEXCreate3d";
            isSolradexCreate3dShape = Extension.ExtensionContext.Control.RunContext == "SOLRADEXCreate3dShape";
        }
        void IDialogHandler.OnCreate()
        {
            // Wraps the host's RCad and AutoCAD COM objects under the "RBCR" key; all the
            // catalogue, unit and path queries go through this object.
            rcadSystem = new RCADSystem("RBCR", (RBCTCOMSERVERLib.RbctRcad)ThisExtension.RCAD.RCad,
                (RBCTCOMSERVERLib.RbctAutoCAD)ThisExtension.RCAD.AutoCAD);
        }
        bool IDialogHandler.OnDataLoaded(bool a)
        {
			var myExt = ThisExtension as ColumnReinforcementExtension;
			var st = (REXSectionType)myExt.GetExtensionData().Geometry.SectType;
			// Rectangular and circular sections pass through the cases; L and T fall to default
			// and break there; every other type reports an error and returns false, which aborts
			// the load.
			switch (st)
			{
				case REXSectionType.REX_COL_RECT:
				case REXSectionType.REX_COL_CIRCULAR:
					break;
				default:
					if ((st == REXSectionType.REX_COL_L) || (st == REXSectionType.REX_COL_T))
						break;
					myExt.ReportError(Texts.ErrorWrongSection(),
						Autodesk.REX.Common.REXErrorLevel.REX_ERROR_ERROR);
					return false;
			}
			//
			var ident = myExt.GetExtensionData().IdentData;
			// Trim makes a name made only of spaces count as empty, so "   " is also replaced by
			// the default column name.
			if (ident.Name.Trim().Length < 1)
				ident.Name = Texts.NameColumn();
			//
			if (myExt.GetExtensionData().SecondaryReinf.IsEnabled())
			{
				// When secondary reinforcement is present, the result rows are emptied and the
				// tables reloaded with the standard-bar and stirrup-tie labels, and the arbitrary
				// layout is switched on and applied through ToggleArbitraryLayout.
				myExt.GetExtensionData().ResultSet.Rows.Clear();
				myExt.GetExtensionData().LoadResultsTables(Texts.StandardBar(), Texts.StirrupTie());
				myExt.SetHasArbitraryLayout(true);
				myExt.ToggleArbitraryLayout(myExt.HasArbitraryLayout());
			}
			// Controls stay disabled while extra data is flagged; OnRun clears HasExtraData after
			// drawing, so the next load enables them again.
			if (myExt.GetExtensionData().HasExtraData)
				myExt.SetControlsEnabled(false);
			// Loads the catalogue on the first call only, then validates the state and converts
			// the section and layout values to SI units.
			setSoftMatParams(myExt.GetExtensionData());
			return true;
        }
		//----------------------------------------------------------------
        void IDialogHandler.OnSetDialogs()
        {
            var myExt = ThisExtension as ColumnReinforcementExtension;
            // Sets the arbitrary layout flag again here, because setExtDefaultDataSI below resets
            // identity and geometry to defaults and may overwrite them from the saved file.
            if (myExt.GetExtensionData().SecondaryReinf.IsEnabled())
                myExt.SetHasArbitraryLayout(true);

            setExtDefaultDataSI();
        }
        void IDialogHandler.OnRun()
        {
			// Matches the five bar.Step calls below, so the bar reaches its end as the drawer is
			// built.
			const int alotOfSteps = 5;
			
            var myExt = ThisExtension as ColumnReinforcementExtension;
            var bar = myExt.System.SystemBase.Tools.Prograss;
            bar.Header = Texts.ProgressHeader();
            bar.Steps = alotOfSteps;
            bar.Show(alotOfSteps);
            //transfer data from DBase to local variables
            Sections.SectionData spar = default(Sections.SectionData);
            // The layout has three segments, used by index: 0 for the top bars and 1 for the
            // bottom bars (fillParPairColumn), and 2 for the main bar (RebarsSettings).
            BarLayout bpar = default(BarLayout);
            bpar.Index = 3;
            bpar.Segments = new ParameterRecord[bpar.Index];
            //data retrieval
            bar.Step(Texts.ListType1());
            // Must run first: it sets SectionType and the outline, and partCommon and
            // SetTypeSkarForSection later branch on that type.
            transferUIdataToDbase(ref spar, myExt);
            // The flag is computed from SourceProgram before line 149 sets it to SOLRADEX. Moving that
            // assignment above this call would change the flag.
            myExt.GetExtensionData().ApplyBottomReference(myExt, spar, myExt.GetExtensionData().SourceProgram != eSourceProgram.SOLRADEX);
            bar.Step(Texts.ListType2());
            // Fills segments 0 and 1 and the cover, spacing and layer counts; RebarsSettings then
            // fills segment 2 and the stirrup fields, and Calculate needs all three segments.
            fillParPairColumn(ref spar, ref bpar, myExt);
            RebarsSettings(ref spar, ref bpar, myExt);
            bar.Step(Texts.ListType3());
            ColumnReinforcement.ColumnReinforcementBuilder calculator = new ColumnReinforcement.ColumnReinforcementBuilder();
            // The returned model's Nodes, Parts, Edges and Cells arrays are what
            // writeBarTypeToCorg turns into placed bars, stirrups, extra bars and zones.
            SectionModels.SectionData r_a = calculator.Calculate(ref spar, bpar);
            string label, name, path;
            // Only the three out strings are used here; if the preference call throws, a message
            // box is shown and the strings may be null.
            GetDatabaseTablePaths(out label, out name, out path);
            bar.Step(Texts.AreaParamGlobal());
            if (myExt.GetExtensionData().AddedBars.IsEnabled())
            {
                // The added-bars set is reset and then re-enabled before writeBarTypeToCorg
                // appends this run's elements to it.
                myExt.GetExtensionData().AddedBars.Reset();
                myExt.GetExtensionData().AddedBars.SetEnabled(true);
                writeBarTypeToCorg(r_a, bpar, label, name, path);
            }
            bar.Step(Texts.AreaTheorGlobal());
            if (myExt.GetExtensionData().SecondaryReinf.IsEnabled())
            {
                // Secondary bars are re-placed only when the database label or name differ from
                // those stored by an earlier run; with both equal the step is skipped. This test
                // must come before the new values are stored below.
                if (label != myExt.GetExtensionData().SectionName || name != myExt.GetExtensionData().SourceName)
                {
                    writeBarTypeToSOLRADEX(label, name, path);
                }
            }
            //
            myExt.GetExtensionData().SourceProgram = eSourceProgram.SOLRADEX;
            // Stores the current database label and name, so the next run's comparison sees them
            // as unchanged.
            myExt.GetExtensionData().SetExtended(true);
            myExt.GetExtensionData().SectionName = label;
            myExt.GetExtensionData().SourceName = name;

            // Builds the drawing data from the preferences; it is flagged for 3D when either
            // SOLRADEX 3D context is active.
            RCADDrawingData db = createRCADDataBase(myExt);
            //
            SortedList rcad_input_data_const = new SortedList();
            //
            rcad_input_data_const.Add("COLPARAM", spar);
            // The drawer reads its inputs from this sorted list by these string keys, so the key
            // names must match the ones the drawer expects.
            rcad_input_data_const.Add("REINFORCEMENT", r_a);
            rcad_input_data_const.Add("DRAWINGDATA", db);
            rcad_input_data_const.Add("BARPARAM", BarZoneHelper.ToDatabaseBars(bpar.Segments));
            // The drawer class depends on the run context: 3D drawing, 3D shape placement, or by
            // default the section drawing.
            ProgressReporter rcad_main_data = null;
            if (isSolradexCreate3d)
                rcad_main_data = new ColumnDrawer3d(rcadSystem, rcad_input_data_const, Rcad.Common.EUnit.M, Rcad.Common.EUnit.KG, (REXExtensionObject)this);
            else if (isSolradexCreate3dShape)
                rcad_main_data = new RebarLayoutPlacer(rcadSystem, rcad_input_data_const, Rcad.Common.EUnit.M, Rcad.Common.EUnit.KG, (REXExtensionObject)this);
            else
                rcad_main_data = new ColumnSectionDrawer(rcadSystem, rcad_input_data_const, Rcad.Common.EUnit.M, Rcad.Common.EUnit.KG, this);

            // Prepares the view for the chosen drawer, using the user positioning taken from the
            // drawing data.
            DrawingHelper.PrepareView(rcad_main_data, rcadSystem, db.UserPositioning);
            // After drawing, the secondary reinforcement is disabled and reset and the extra-data
            // flag is cleared. The next OnDataLoaded therefore does not reload the result tables
            // or disable the controls.
            myExt.GetExtensionData().SecondaryReinf.SetEnabled(false);
            myExt.GetExtensionData().SecondaryReinf.Reset();
            myExt.GetExtensionData().HasExtraData = false;

			// Same path that setExtDefaultDataSI loads from, built from the extension name, so the
			// values entered here come back as defaults in a later session.
			var fn = RbctDataPaths.BuildDataFilePath(
				ThisExtension, rcadSystem, ThisExtension.Context.Extension.Name);
			ThisExtension.System.SaveToFile(fn);
        }
        bool IDialogHandler.OnClear()
        {
            // No clearing is done; true lets the caller go on.
            return true;
        }
        void IDialogHandler.OnDataBack()
        {
        }
		//==== client interface ================================================
        public bool AddElementToSystem()
        {
            ColumnReinforcementData data = (ThisExtension as ColumnReinforcementExtension).GetExtensionData();
            // Returns whatever ConfirmClose decides from the element's add flag and name, the
            // element-mark text and the current form caption.
            return DrawingHelper.ConfirmClose(
				ThisExtension, rcadSystem, data.IdentData.AddElement, data.IdentData.Name,
				RCADTXT.ElementMark(), ThisApplication.GetExtension().GetForm().Text);
        }
        /// <summary>
        /// Applies SI defaults first and then loads the saved data file over them when it exists,
        /// so saved values win over defaults; the catalogue and units are handled last.
        /// </summary>
        private void setExtDefaultDataSI()
        {
			var data = (ThisExtension as ColumnReinforcementExtension).GetExtensionData();
			data.ApplyInterfaceType(REXInterfaceType.REX_INTERFACE_SI,
				ThisApplication.Context2.Engine.Units.UnitsSystem);
            data.IdentData.SetDefault(
				REXInterfaceType.REX_INTERFACE_SI,
				ThisApplication.Context2.Engine.Units.UnitsSystem);
            data.Geometry.SetDefault(
				REXInterfaceType.REX_INTERFACE_SI,
				ThisApplication.Context2.Engine.Units.UnitsSystem);

			var fn = RbctDataPaths.BuildDataFilePath(
				ThisExtension, rcadSystem, ThisExtension.Context.Extension.Name);
            // With no saved file, the SI defaults set above stay in place.
            if (System.IO.File.Exists(fn))
            {
                ThisExtension.System.LoadFromFile(fn,
					REX.Common.REXSystem.DataOperationType.Data);
            }
            setSoftMatParams(data);
        }
        //
        private void setSoftMatParams(ColumnReinforcementData a_data)
        {
            // Runs on the first call only; without the flag, each call would append duplicate bar
            // sections and hooks to TopBarSet.
            if (!materialsLoaded)
            {
                LoadMaterialValues(a_data);
                LoadDatabaseValues(a_data);
                materialsLoaded = true;
            }
            a_data.StateBlock.Validate();

            // The section parameters are converted with the bar steel, and the layout with the
            // stirrup steel.
            a_data.SectionParams.ApplyUnits(REXInterfaceType.REX_INTERFACE_SI,
				ThisApplication.Context2.Engine.Units.UnitsSystem,
				rcadSystem.Pref.Material.BarSteel);
            a_data.BarLayout.ApplyUnits(REXInterfaceType.REX_INTERFACE_SI,
				ThisApplication.Context2.Engine.Units.UnitsSystem,
				rcadSystem.Pref.Material.StirrupSteel);
            // For SOLRADEX data, the stored label and name are refreshed from the database paths
            // and the data is marked extended, in the same way as OnRun does after a run.
            if (a_data.SourceProgram == eSourceProgram.SOLRADEX)
            {
                string label;
                string str; string s1;
                GetDatabaseTablePaths(out label, out str, out s1);
                a_data.SetExtended(true);
                a_data.SectionName = label;
                a_data.SourceName = str;
            }
        }
        //
        private void LoadMaterialValues(ColumnReinforcementData a_data)
        {
            // For each diameter name, builds one BarSet with the diameter converted from the work
            // unit to metres. Each steel grade available for that diameter becomes a zero-valued
            // bend entry. If a lookup does not return a List<string>, the as cast gives null and
            // that level is skipped.
            List<string> materiallist = rcadSystem.Database.GetBarDatabase().GetDiameterNames() as List<string>;
            if (materiallist != null)
            {
                for (int i = 0; i < materiallist.Count; i++)
                {
                    string material = materiallist[i];
                    List<string> matlist = rcadSystem.Database.GetBarDatabase().GetSteelNamesForDiameter(material) as List<string>;
                    if (matlist != null)
                    {
                        BarSet mat = new BarSet(
							material, rcadSystem.Pref.Convert(rcadSystem.Database.GetBarDatabase().GetDiameterFromName(material),
							rcadSystem.Pref.Unit.Work, EUnit.M));
                        for (int j = 0; j < matlist.Count; j++)
                        {
                            MaterialRecord strmaterial = new MaterialRecord();
                            strmaterial.SetName(matlist[j]);
                            RebarBend par = new RebarBend(0.0, 0.0, 0.0, strmaterial);
                            mat.AddBar(par);
                        }
                        a_data.TopBarSet.AddSection(mat);
                    }
                }
            }
        }
        private void LoadDatabaseValues(ColumnReinforcementData a_data)
        {
            // A placeholder hook with the empty-choice label and angle 0 goes first, so it always
            // heads the hook list. One hook per database angle follows, labelled with the angle as
            // text; for example, 90 becomes "90".
            RebarHook db = new RebarHook(Texts.ComboNull(), 0, 0.0);
            a_data.TopBarSet.AddPoint(db);

            List<int> list = rcadSystem.Database.GetBarDatabase().GetHookAngles();

            for (int i = 0; i < list.Count; i++)
            {
                db = new RebarHook(list[i].ToString(), list[i], 0.0);
                a_data.TopBarSet.AddPoint(db);
            }
        }
        //
        private void transferUIdataToDbase(ref Sections.SectionData a_data, ColumnReinforcementExtension myExt)
        {
            // Without an extension, the section record is left untouched.
            if (myExt == null) return;
            var data = myExt.GetExtensionData();
            a_data.SectionType = (REXSectionType)data.Geometry.SectType;
            a_data.IsValid = true;
            //
            transferSectionParams(ref a_data, myExt);
            // Stores the height, beam height, slab height and bottom level in these fields;
            // YieldStrength holds bottom level plus height, so a bottom level of 0.5 and a height
            // of 3.0 give 3.5.
            a_data.ShearModulus = data.Geometry.Height;
            a_data.Thickness = data.Geometry.H_beam;
            a_data.Area = data.Geometry.H_slab;
            a_data.Density = data.Geometry.BottomLevel;

            a_data.Grade = "Level:";
            a_data.PoissonRatio = 0.0;
            a_data.YieldStrength = data.Geometry.BottomLevel + a_data.ShearModulus;
            a_data.Standard = a_data.Grade;
            a_data.UltimateStrength = a_data.ShearModulus;

            // This is true only when the extension runs in the "SOLRADEXFormwork" context.
            a_data.IsSymmetric = (ThisApplication.GetExtension().ExtensionContext.Control.RunContext == "SOLRADEXFormwork");
        }
        //SECTIONS
        private void transferSectionParams(ref Sections.SectionData aData, ColumnReinforcementExtension exData)
        {
            if (exData == null) return;
            // A type outside these four leaves the outline unset; OnDataLoaded has already
            // rejected such types.
            switch (aData.SectionType)
            {
                case REXSectionType.REX_COL_RECT:
                    getRectangleParams(ref aData, exData);
                    break;
                case REXSectionType.REX_COL_CIRCULAR:
                    getCircleParams(ref aData, exData);
                    break;
                case REXSectionType.REX_COL_L:
                    getTSectParams(ref aData, exData);
                    break;
                case REXSectionType.REX_COL_T:
                    getGenPolySectParams(ref aData, exData);
                    break;
            }
        }
        private void getRectangleParams(ref Sections.SectionData a_data, ColumnReinforcementExtension exData)
        {
            // Half-widths centre the rectangle on the origin: B 0.4 and H 0.6 give corners (−0.2,
            // 0.3), (0.2, 0.3), (0.2, −0.3) and (−0.2, −0.3), clockwise from the top left.
            double dBx = 0.5 * exData.GetExtensionData().Geometry.B;
            double dBy = 0.5 * exData.GetExtensionData().Geometry.H;
            RCADPointArray a3dPoints = new RCADPointArray();
            a3dPoints.Add(new RCADPoint(-dBx, dBy, 0.0));
            a3dPoints.Add(new RCADPoint(dBx, dBy, 0.0));
            a3dPoints.Add(new RCADPoint(dBx, -dBy, 0.0));
            a3dPoints.Add(new RCADPoint(-dBx, -dBy, 0.0));
            a_data.StrainValues = a3dPoints.ToArray();
        }
        //
        private void getCircleParams(ref Sections.SectionData a_data, ColumnReinforcementExtension exData)
        {
            // Builds 36 points from angle 0, decreasing by 10 degrees each time (clockwise), down
            // to −350 degrees; the first point is not repeated at the end.
            double phi = 0;
			double fStep = 0.17453292519943295;/* 10 degrees in rads */
            double amRad = exData.GetExtensionData().Geometry.Rad;
            RCADPointArray o3dPoints = new RCADPointArray();
            for (int i = 0; i < 36; i++)
            {
                o3dPoints.Add(amRad * new RCADPoint(Math.Cos(phi), Math.Sin(phi), 0.0));
                phi -= fStep;
            }
            // The radius is kept in ElasticModulus, and ThermalExpansion gets a new three-element
            // array of zeros.
            a_data.ElasticModulus = amRad;
            a_data.ThermalExpansion = new double[3];
            a_data.StrainValues = o3dPoints.ToArray();
        }
        //
        private void getTSectParams(ref Sections.SectionData a_data, ColumnReinforcementExtension exData)
        {
            // Builds a six-corner outline for the L section from the origin corner and then
            // centres it. With B 0.6, H 0.8, l1 0.2 and h1 0.3, the raw corners (0,0), (0,0.8),
            // (0.4,0.8), (0.4,0.5), (0.6,0.5), (0.6,0) shift by (−0.3, −0.4).
            double dB = exData.GetExtensionData().Geometry.B;
            double dH = exData.GetExtensionData().Geometry.H;
            double dH1 = exData.GetExtensionData().Geometry.h1;
            double dL1 = exData.GetExtensionData().Geometry.l1;
            RCADPointArray o3dPoints = new RCADPointArray();
            o3dPoints.Add(new RCADPoint(0.0, 0.0, 0.0));
            o3dPoints.Add(new RCADPoint(0.0, dH, 0.0));
            o3dPoints.Add(new RCADPoint(dB - dL1, dH, 0.0));
            o3dPoints.Add(new RCADPoint(dB - dL1, dH - dH1, 0.0));
            o3dPoints.Add(new RCADPoint(dB, dH - dH1, 0.0));
            o3dPoints.Add(new RCADPoint(dB, 0.0, 0.0));
            //move origin to center
            o3dPoints.AddVal(-dB / 2, -dH / 2, 0.0);
            a_data.StrainValues = o3dPoints.ToArray();
            // Holds the edge lengths in corner order: left side H, top B−l1, step h1, ledge l1,
            // right side H−h1, bottom B.
            a_data.StressPoints = new double[6] { dH, dB - dL1, dH1, dL1, dH - dH1, dB };
        }

        /// <summary>
        /// Builds an eight-corner outline for the T section, with a full-width top part of depth
        /// H−h1 and a leg from l1 to B−l2 down to 0, then centres it on (B/2, H/2).
        /// </summary>
        private void getGenPolySectParams(ref Sections.SectionData a_data, ColumnReinforcementExtension exData)
        {
            double dB = exData.GetExtensionData().Geometry.B;
            double dH = exData.GetExtensionData().Geometry.H;
            double dH1 = exData.GetExtensionData().Geometry.h1;
            double dL1 = exData.GetExtensionData().Geometry.l1;
            double dL2 = exData.GetExtensionData().Geometry.l2;
            RCADPointArray o3dPoints = new RCADPointArray();
            o3dPoints.Add(new RCADPoint(0.0, dH, 0.0));
            o3dPoints.Add(new RCADPoint(dB, dH, 0.0));
            o3dPoints.Add(new RCADPoint(dB, dH1, 0.0));
            o3dPoints.Add(new RCADPoint(dB - dL2, dH1, 0.0));
            o3dPoints.Add(new RCADPoint(dB - dL2, 0.0, 0.0));
            o3dPoints.Add(new RCADPoint(dL1, 0.0, 0.0));
            o3dPoints.Add(new RCADPoint(dL1, dH1, 0.0));
            o3dPoints.Add(new RCADPoint(0.0, dH1, 0.0));
            //move origin to center
            o3dPoints.AddVal(-dB / 2, -dH / 2, 0.0);
            a_data.StrainValues = o3dPoints.ToArray();
            // Holds the edge lengths starting from the right side of the top part: H−h1, l2, h1,
            // the leg bottom B−l1−l2, h1, l1, H−h1, and finally the top edge B.
            a_data.StressPoints = new double[8] { dH - dH1, dL2, dH1, dB - dL1 - dL2, dH1, dL1, dH - dH1, dB };
        }
        #region Reinforcement
        private void fillParPairColumn(ref Sections.SectionData a_data, ref BarLayout bpar, ColumnReinforcementExtension exData)
        {
            if (exData == null) return;
            var bar = exData.GetExtensionData().SectionParams;
            //
            a_data.RowCount = 0;
            // RowCount 0 doubles as the segment index for the top bars, built from the top steel,
            // diameter and presets; false marks it as not the main bar.
            bpar.Segments[a_data.RowCount] = BarZoneHelper.CreateBarResult(
				rcadSystem, bar.TopBarSelected.GetMaterial().GetName(), //material type
				bar.TopDiameter,
				bar.TopBarPreset,
				bar.StirrupPreset, false);
			// The cover depth is the cover factor times the segment's lower bound; for example, 2
			// × 0.02 gives 0.04.
			a_data.CoverDepth = exData.GetExtensionData().SectionParams.CoverEnd *
				bpar.Segments[a_data.RowCount].LowerBound;
            //
            a_data.Spacing = exData.GetExtensionData().SectionParams.SpacingStart;
            a_data.Width = exData.GetExtensionData().SectionParams.SpacingEnd;
            a_data.Height = exData.GetExtensionData().SectionParams.SpacingMiddle;
            // Must follow the spacing fields; it sets the layer counts per side from the section
            // type.
            partCommon(ref a_data, exData);
            //
            a_data.ColumnCount = 1;
			// ColumnCount 1 is the segment index for the bottom bars; for the Monolithic shape the
			// cover is recomputed from this segment instead of segment 0.
			bpar.Segments[a_data.ColumnCount] = BarZoneHelper.CreateBarResult(
				rcadSystem, bar.BottomBarSelected.GetMaterial().GetName(), //material type
				bar.BottomDiameter,
				bar.MountPreset,
				bar.TiePreset, false);
			a_data.Shape = (RoleKind)exData.GetExtensionData().SectionParams.BarShape;
			if (a_data.Shape == RoleKind.Monolithic)
				a_data.CoverDepth = exData.GetExtensionData().SectionParams.CoverEnd *
					bpar.Segments[a_data.ColumnCount].LowerBound;
		}
		//
		private void partCommon(ref Sections.SectionData a_data, ColumnReinforcementExtension exData)
        {
            int nHalf; int nHalf2;
            REXSectionType st = a_data.SectionType;
            // A circular section gets one layer count taken from CoverBottom, with the fraction
            // dropped by the int cast.
            if (st == REXSectionType.REX_COL_CIRCULAR)
            {
                a_data.LayerIndices = new int[1];
                a_data.LayerIndices[0] = (int)exData.GetExtensionData().SectionParams.CoverBottom;
                return;
            }
            else
            {
                // Every other section gets four counts alternating side and top, each at least 2.
                // For example, CoverTop 1.7 truncates to 1 and is raised to 2, while CoverSide 5
                // stays 5, giving {5, 2, 5, 2}.
                nHalf = Math.Max((int)exData.GetExtensionData().SectionParams.CoverTop, 2);
                nHalf2 = Math.Max((int)exData.GetExtensionData().SectionParams.CoverSide, 2);
                a_data.LayerIndices = new int[4];
                a_data.LayerIndices[0] = nHalf2;
                a_data.LayerIndices[1] = nHalf;
                a_data.LayerIndices[2] = nHalf2;
                a_data.LayerIndices[3] = nHalf;
            }
        }
        private void RebarsSettings(ref Sections.SectionData a_data, ref BarLayout bpar, ColumnReinforcementExtension exData)
        {
            if (exData == null) return;
            var br = exData.GetExtensionData().BarLayout;
            //
            a_data.Priority = 2;
            bpar.Segments[a_data.Priority] = BarZoneHelper.CreateBarResult(
				rcadSystem, br.MainBar.GetMaterial().GetName(), //material type
				br.MainBarSet,
				br.GetFirstHook(),
				br.GetSecondHook(),
				true);
            //
            a_data.Orientation = (StepKind)exData.GetExtensionData().BarLayout.LayoutType;
            SetTypeSkarForSection(ref a_data);
            //
            a_data.Inertia = exData.GetExtensionData().BarLayout.EdgeDistance;
            a_data.InertiaY = exData.GetExtensionData().BarLayout.EdgeDistance;
            a_data.TorsionConstant = exData.GetExtensionData().BarLayout.EdgeDistance;
            a_data.ShearArea = exData.GetExtensionData().BarLayout.TieOffset;
            a_data.IsLocked = exData.GetExtensionData().BarLayout.SecondaryOption;
            StirrupsSettings(ref a_data, exData);
        }
        private void SetTypeSkarForSection(ref Sections.SectionData a_data)
        {
            REXSectionType st = a_data.SectionType;
            // Picks an index pair from the section type and, for rectangles, from the orientation;
            // an orientation outside the four listed cases leaves Indices as it was.
            switch (st)
            {
                default:
                    break;
                case REXSectionType.REX_COL_RECT:
                    switch (a_data.Orientation)
                    {
                        default:
                            break;
                        case StepKind.Closed:
                            a_data.Indices = new int[2] { 3, 1 };
                            break;
                        case StepKind.Spiral:
                            a_data.Indices = new int[2] { 1, 3 };
                            break;
                        case StepKind.Open:
                            a_data.Indices = new int[2] { 3, 1 };
                            break;
                        case StepKind.Review:
                            a_data.Indices = new int[2] { 4, 2 };
                            break;
                    }
                    break;
                case REXSectionType.REX_COL_CIRCULAR:
                    a_data.Indices = new int[2] { 8, 6 };
                    break;
                case REXSectionType.REX_COL_L:
                    a_data.Indices = new int[2] { 1, 5 };
                    break;
                case REXSectionType.REX_COL_T:
                    a_data.Indices = new int[2] { 2, 8 };
                    break;
            }
        }
        private void StirrupsSettings(ref Sections.SectionData aData,
            ColumnReinforcementExtension exData)
        {
            // Copies the surface type, the regular and dense spacing, the dense zone length and
            // the beam-depth option into the section record for the stirrups.
            aData.Geometry = (SortOrder)exData.GetExtensionData().BarLayout.SurfaceType;
            aData.OffsetX = exData.GetExtensionData().BarLayout.RegularSpacing;
            aData.OffsetY = exData.GetExtensionData().BarLayout.DenseSpacing;
            aData.OffsetZ = exData.GetExtensionData().BarLayout.DenseZoneLength;
            aData.IsHollow = exData.GetExtensionData().BarLayout.UseBeamDepth;
            aData.IsLocked = exData.GetExtensionData().BarLayout.SecondaryOption;
        }
        #endregion
		//
        private RCADDrawingData createRCADDataBase(ColumnReinforcementExtension exData)
        {
            DataIdent ident = exData.GetExtensionData().IdentData;
            DataGeometry gen = exData.GetExtensionData().Geometry;

            // The last argument is true in either SOLRADEX 3D context and false for the 2D
            // drawing.
            return DrawingHelper.CreateDrawingDataFromPrefs
                (rcadSystem, ident.Name, ident.Count, ident.AddElement, ident.AddReinf, gen.AxisX, gen.AxisY,
                    isSolradexCreate3d || isSolradexCreate3dShape);
        }
        /// <summary>
        /// Get Dbase PATH,Name,pathzip
        /// </summary>
        /// <param name="label"></param>
        /// <param name="path"></param>
        /// <param name="s1"></param>
        /// <returns></returns>
        private bool GetDatabaseTablePaths(out string label, out string path, out string s1)
        {
            // The out strings are set before the try so they are assigned when the catch returns.
            label = null; path = null;
            s1 = null;

            try
            {
                return rcadSystem.Pref.Material.GetDbaseNameAndPath(out label, out path, out s1);
            }
            catch (Exception e)
            {
                // Any exception is shown in a message box and turned into a false result.
                System.Windows.Forms.MessageBox.Show("ROBarShape service error: " + e.Message);
                return false;
            }
        }
        /// <summary>
        /// Places the generated elements in three passes: main bars go into Bars, stirrups into
        /// Stirrups and extra bars into ExtraBars; Cells become zones. In each pass, the family
        /// type and hooks are resolved from the first element only and reused for the rest, and
        /// each element is tagged with the label of the one before it.
        /// </summary>
        private bool writeBarTypeToCorg(SectionModels.SectionData penCD, BarLayout bpar, string label, string name, string path)
        {
            ColumnReinforcementExtension myExt = ThisExtension as ColumnReinforcementExtension;
            var gen = myExt.GetExtensionData();

            REXFamilyConverter converter = new REXFamilyConverter();
            // Family data is accessed through a temporary file.
            converter.Settings.DatabaseAccess = EDBAccess.REX_GENERATOR_DBACCESS_TEMPORARY_FILE;
            REXRebarBarTypeDescription desc1 = new REXRebarBarTypeDescription(label);
            desc1.Directory = path;
            // If the name is empty or the directory is missing or shorter than 8 characters,
            // nothing is placed and AddedBars stays empty.
            if (name == "" || desc1.Directory == null || desc1.Directory.Length < 8)
            {
                return false;
            }
            // Created only after the name and directory checks pass.
            RebarPlacer placer = new RebarPlacer(name, desc1.Directory, true);
            REXFamilyType_RebarBarType type1 = null;
            REXFamilyType_RebarHook hook1 = null;
            REXFamilyType_RebarHook hook2 = null;

            BarSet mat = null;
            RebarBend par = null;
            if (penCD.Nodes != null)
            {
                string tag = "";
                for (int i = 0; i < penCD.Nodes.Length; i++)
                {
                    RebarBar rebar = new RebarBar(penCD.Nodes[i]);
                    PointPattern shape = rebar.GetShapeData();
                    if (i == 0)
                    {
                        // The segment is chosen by the first node's Variant; the steel grade comes
                        // from the selected top bar and the bar size from that segment's BarSet.
                        mat = bpar.Segments[shape.Variant].DefaultValue as BarSet;
                        par = gen.SectionParams.TopBarSelected;
                        desc1.Steel = par.GetMaterial().GetName(); //material type
                        desc1.BarSize = mat.GetValue();
                        REXFamilyType family = converter.GetFamily(desc1,
                            EElementType.REX_GENERATOR_ELEMENTTYPE_BARTYPE,
                            EMaterial.REX_GENERATOR_MATERIAL_STEEL,
                            ECategoryType.REX_GENERATOR_CATEGORYTYPE_REINFORCEMENT);
                        type1 = family as REXFamilyType_RebarBarType;
                        hook1 = new REXFamilyType_RebarHook();
                        hook2 = new REXFamilyType_RebarHook();
                    }
                    // The hook objects are shared across the pass and reconfigured for each bar
                    // before placing it; the first bar gets an empty tag, the second gets the
                    // first bar's label, and so on.
                    placer.ConfigureRebarHooks(rebar, hook1, hook2);
                    placer.PlaceRebarWithHooksAndTag(rebar, type1, hook1, hook2, tag);
                    gen.AddedBars.Bars().Add(rebar);
                    tag = rebar.Label;
                }
            }
            //add new block for stirrup
            if (penCD.Parts != null)
            {
                string tag = "";
                for (int i = 0; i < penCD.Parts.Length; i++)
                {
                    StirrupShape stirrup = new StirrupShape(penCD.Parts[i]);
                    GeometryState state = stirrup.GetGeometryState();
                    if (i == 0)
                    {
                        // For stirrups, the segment comes from the first part's Kind, and the
                        // steel from the layout's main bar.
                        mat = bpar.Segments[state.Kind].DefaultValue as BarSet;
                        par = gen.BarLayout.MainBar;
                        desc1.Steel = par.GetMaterial().GetName(); //material type
                        desc1.BarSize = mat.GetValue();
                        REXFamilyType family = converter.GetFamily(desc1,
                            EElementType.REX_GENERATOR_ELEMENTTYPE_BARTYPE,
                            EMaterial.REX_GENERATOR_MATERIAL_STEEL,
                            ECategoryType.REX_GENERATOR_CATEGORYTYPE_REINFORCEMENT);
                        type1 = family as REXFamilyType_RebarBarType;
                        hook1 = new REXFamilyType_RebarHook();
                        hook2 = new REXFamilyType_RebarHook();
                    }
                    placer.ConfigureStirrupHooks(stirrup, hook1, hook2);
                    // The final flag is true for every layout type except 3.
                    placer.PlaceBarWithHooksAndTagFlag(stirrup, type1, hook1, hook2, tag,
                        gen.BarLayout.LayoutType != 3);
                    gen.AddedBars.Stirrups().Add(stirrup);
                    tag = stirrup.Mark;
                }
            }
            if (penCD.Edges != null)
            {
                string tag = "";
                for (int i = 0; i < penCD.Edges.Length; i++)
                {
                    RebarBar rebar = new RebarBar(penCD.Edges[i]);
                    PointPattern shape = rebar.GetShapeData();
                    if (i == 0)
                    {
                        mat = bpar.Segments[shape.Variant].DefaultValue as BarSet;
                        // Extra bars take their steel from the selected bottom bar.
                        par = gen.SectionParams.BottomBarSelected;
                        desc1.Steel = par.GetMaterial().GetName(); //material type
                        desc1.BarSize = mat.GetValue();
                        REXFamilyType family = converter.GetFamily(desc1,
                            EElementType.REX_GENERATOR_ELEMENTTYPE_BARTYPE,
                            EMaterial.REX_GENERATOR_MATERIAL_STEEL,
                            ECategoryType.REX_GENERATOR_CATEGORYTYPE_REINFORCEMENT);
                        type1 = family as REXFamilyType_RebarBarType;
                        hook1 = new REXFamilyType_RebarHook();
                        hook2 = new REXFamilyType_RebarHook();
                    }
                    placer.ConfigureRebarHooks(rebar, hook1, hook2);
                    placer.PlaceRebarWithHooksAndTag(rebar, type1, hook1, hook2, tag);
                    gen.AddedBars.ExtraBars().Add(rebar);
                    tag = rebar.Label;
                }
            }
            if (penCD.Cells != null)
            {
                for (int i = 0; i < penCD.Cells.Length; i++)
                {
                    // Zones are only recorded in AddedBars; nothing is placed for them.
                    ZoneLayout zone = new ZoneLayout(penCD.Cells[i]);
                    gen.AddedBars.Zones().Add(zone);
                }
            }
            converter.Close();
            placer.Release();
            return true;
        }
        /// <summary>
        /// Re-places the stored secondary bars and stirrups against the current database. Unlike
        /// writeBarTypeToCorg, each element looks up its own bar set and family type, and no tags
        /// are passed.
        /// </summary>
        private bool writeBarTypeToSOLRADEX(string p_src_data_base_file_name, string database_name, string database_path)
        {
            ColumnReinforcementExtension myExt = ThisExtension as ColumnReinforcementExtension;
            var gen = myExt.GetExtensionData();

            REXFamilyConverter converter = new REXFamilyConverter();
            converter.Settings.DatabaseAccess = EDBAccess.REX_GENERATOR_DBACCESS_TEMPORARY_FILE;
            REXRebarBarTypeDescription desc1 = new REXRebarBarTypeDescription(p_src_data_base_file_name);
            RebarPlacer placer = new RebarPlacer(database_name, database_path);
            REXFamilyType_RebarBarType type1 = null;
            REXFamilyType_RebarHook hook1 = null;
            REXFamilyType_RebarHook hook2 = null;

            BarSet mat = null;
            RebarBend par = null;
            ReinforcedColumn.ColumnReinforcementData.ReinforcementSet reinf = gen.SecondaryReinf;

            if (reinf != null &&
                reinf.Bars() != null &&
                reinf.Bars().Count > 0)
            {
                for (int j = 0; j < reinf.Bars().Count; j++)
                {
                    RebarBar rebar = reinf.Bars()[j];
                    PointPattern shape = rebar.GetShapeData();
                    // Matches the catalogue by the shape's Radius and Label; with no match, the
                    // first catalogue section and its first bar are used, which needs a non-empty
                    // catalogue.
                    mat = FindBarSet(shape.Radius, shape.Label, out par);
                    if (mat == null)
                    {
                        mat = gen.TopBarSet.Sections()[0];
                        par = mat.GetBar(0);
                    }
					// The hooks found for the start and end angles are not used; the hooks used
					// are the new objects that ConfigureRebarHooks sets up below.
					FindHookByAngle(shape.StartIndex);
                    FindHookByAngle(shape.EndIndex);
                    desc1.Steel = par.GetMaterial().GetName(); //material type

                    desc1.BarSize = mat.GetValue();
                    REXFamilyType family = converter.GetFamily(desc1,
                        EElementType.REX_GENERATOR_ELEMENTTYPE_BARTYPE,
                        EMaterial.REX_GENERATOR_MATERIAL_STEEL,
                        ECategoryType.REX_GENERATOR_CATEGORYTYPE_REINFORCEMENT);

                    type1 = family as REXFamilyType_RebarBarType;
                    hook1 = new REXFamilyType_RebarHook();
                    hook2 = new REXFamilyType_RebarHook();
                    placer.ConfigureRebarHooks(rebar, hook1, hook2);

                    placer.PlaceRebarWithHooks(rebar, type1, hook1, hook2);
                }
            }
            if (reinf.Stirrups() != null &&
                reinf.Stirrups().Count > 0)
            {
                for (int j = 0; j < reinf.Stirrups().Count; j++)
                {
                    StirrupShape stirrup = reinf.Stirrups()[j];
					GeometryState state = stirrup.GetGeometryState();
                    // Stirrups are matched by their OriginX value and label, with the same
                    // fallback to the first catalogue entry.
                    mat = FindBarSet(state.OriginX, state.Label, out par);
                    if (mat == null)
                    {
                        mat = gen.TopBarSet.Sections()[0];
                        par = mat.GetBar(0);
                    }
					FindHookByAngle(state.StartIndex);
                    FindHookByAngle(state.EndIndex);
                    desc1.Steel = par.GetMaterial().GetName(); //material type

                    desc1.BarSize = mat.GetValue();
					REXFamilyType family = converter.GetFamily(desc1,
                        EElementType.REX_GENERATOR_ELEMENTTYPE_BARTYPE,
                        EMaterial.REX_GENERATOR_MATERIAL_STEEL,
                        ECategoryType.REX_GENERATOR_CATEGORYTYPE_REINFORCEMENT);

                    type1 = family as REXFamilyType_RebarBarType;
                    hook1 = new REXFamilyType_RebarHook();
                    hook2 = new REXFamilyType_RebarHook();
                    placer.ConfigureStirrupHooks(stirrup, hook1, hook2);

                    placer.PlaceBarWithHooks(stirrup, type1, hook1, hook2);
                }
            }

            // The placer is released and the converter closed only after both passes have
            // finished.
            placer.Release();
            converter.Close();
            return true;
        }
        /// <summary>
        /// Returns the first bar set whose diameter is within 1e-5 of rad and that contains a bar
        /// whose material name matches exactly (case-sensitive); that bar is returned through
        /// par_out. With no match, both are null.
        /// </summary>
        private BarSet FindBarSet(double rad, String MaterialType, out RebarBend par_out)
        {
            par_out = null;
            ColumnReinforcementExtension myExt = ThisExtension as ColumnReinforcementExtension;
            var gen = myExt.GetExtensionData();
            foreach (BarSet mat in gen.TopBarSet.Sections())
            {
                if (Math.Abs(mat.Diameter() - rad) < 1e-5)
                {
                    foreach (RebarBend par in mat.Bars())
                    {
                        if (par.GetMaterial().GetName() == MaterialType)
                        {
                            par_out = par;
                            return mat;
                        }
                    }
                }
            }
            return null;
        }
        private RebarHook FindHookByAngle(int angle)
        {
            ColumnReinforcementExtension myExt = ThisExtension as ColumnReinforcementExtension;
            var gen = myExt.GetExtensionData();
            ReadOnlyCollection<RebarHook> hooks = gen.TopBarSet.Points();
            foreach (RebarHook hook in hooks)
            {
                // The stored angle is converted with RadiansToDegrees before it is compared with
                // the integer angle; the first hook within 1e-5 is returned, otherwise null.
                if (Math.Abs(hook.GetAngle() * Geometry.AngleMath.RadiansToDegrees - angle) < 1e-5)
                {
                    return hook;
                }
            }
            return null;
        }
    }
}
