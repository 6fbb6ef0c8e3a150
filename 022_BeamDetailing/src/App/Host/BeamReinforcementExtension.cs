/*
 * Connects a beam reinforcement design module to the selected concrete beam of the host model. It
 * reads the beam's section, spans, supports and bar database into BeamDesignData, and after design
 * it writes the computed bars back to the beam. The interface methods share state through instance
 * fields: OnCreate sets hasHostData and reinfSettings, which OnSetDialogs and OnRun read, and
 * OnDataLoaded sets isDataLoaded, which OnRun reads, so OnCreate has to run before OnRun. In
 * OnRun, parameter builders number bar records into one sorted list, a section calculator turns
 * geometry and records into a reinforcement object, and CreateFamilies converts that object into
 * stored shapes that become host bars, unless the RCad run context sends everything to a drawing
 * export. Existing host bars come back through ReadExistingBars and ApplyReinforcement into the
 * anchorage data, which BuildBarTable lists.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.REX.Common;
using BarKinds;
using BeamDesign;
using GeometryModels;
using ImportSessions;
using REX.Common.Geometry;
using REX.ContentGenerator.Converters;
using REX.ContentGenerator.Families;
using REX.DReinfBeam;
using REX.DReinfBeam.Resources.Strings;
using ROBarNormDbLib;
using RobotOM;

namespace App.Host
{
    /// <summary>
    /// Keeps no beam data of its own: each method reaches the design data through the owner
    /// extension cast from ThisExtension, and most of them open a new ImportSession to read the
    /// selected beam again, so stored data is checked against the current host state on each call.
    /// </summary>
    internal class BeamReinforcementExtension : REX.Common.REXExtensionObject, ExtensionCommands.IRebarExtension
    {
        /// <summary>
        /// Set by OnCreate from LoadFromHost and true when parameters were saved earlier under this
        /// beam's UniqueId. OnCreate warns about changed geometry only when it is true,
        /// OnSetDialogs skips the cover-based defaults when it is true, and SetupReinfSettings
        /// needs it before it marks the beam as a reinforcement object.
        /// </summary>
        public bool hasHostData;

        /// <summary>
        /// Set to true only in OnDataLoaded when it is called with loaded true, and never cleared
        /// in this class. When it is true, OnRun removes all host bars and re-adds the imported
        /// user bars before it writes the computed ones.
        /// </summary>
        public bool isDataLoaded;

        /// <summary>
        /// Replaced by SetupReinfSettings during OnCreate and completed in OnRun with code, bar
        /// database and shape database names. OnRun dereferences it without a null check, so
        /// OnCreate has to reach SetupReinfSettings first; the early return on a version failure
        /// never gets there.
        /// </summary>
        private REX.Common.Robot.RobotReinfSettings reinfSettings;

        /// <summary>
        /// Create a new REX Object
        /// </summary>
        public BeamReinforcementExtension(REX.Common.REXExtension Extension) : base(Extension)
        { }

        /// <summary>
        /// Maps a host support type to the connection code stored in DataGeometry.GeomSuppConnect.
        /// A null support, which ReadGeometry passes for a cantilever end, gives
        /// TypeSupportConnect.NULL, and so does any support type other than the two cases in the
        /// switch.
        /// </summary>
        private REX.DReinfBeam.TypeSupportConnect GetSupportConnection(IRConcrBeamSupport support)
        {
            REX.DReinfBeam.TypeSupportConnect connection = REX.DReinfBeam.TypeSupportConnect.NULL;
            if (support != null)
            {
                switch (support.Type)
                {
                    case IRConcrBeamSupportType.I_BCS_JOINT:
                        {
                            connection = REX.DReinfBeam.TypeSupportConnect.CENTER_JOINT;
                            break;
                        }
                    case IRConcrBeamSupportType.I_BCS_JOINT_LEFT:
                        {
                            connection = REX.DReinfBeam.TypeSupportConnect.DOWN_JOINT;
                            break;
                        }
                }
            }

            return connection;
        }

        /// <summary>
        /// Prepares the design data for a newly opened module. It checks the host version, moves
        /// stored source-program data over to RSA, restores saved parameters, replaces the stored
        /// geometry with the host geometry, loads the bar and hook catalogue, and builds the
        /// reinforcement settings. The order matters, because SetupReinfSettings reads the
        /// hasHostData value that LoadFromHost produces.
        /// </summary>
        void ExtensionCommands.IRebarExtension.OnCreate()
        {
            // Get the owner Extension object
            var extension = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;
            var session = new ImportSession();
            // IsVersionAtLeast compares the running host with this minimum version string. On
            // failure the localized template receives the required and the actual version,
            // SetCreateFail records the message, and the method returns before any data or
            // settings are touched.
            string requiredVersion = "23.3.0.3434";
            if (false == session.IsVersionAtLeast(requiredVersion))
            {
                string format = Texts.RobotVersionInfo();
                string message = string.Format(format, requiredVersion, session.GetProgramVersion());
                extension.SetCreateFail(message);
                return;
            }

            // The selected beam is cast to the concrete-beam interface, and every later read of
            // geometry, supports and steel in this method goes through that interface.
            IRConcrBeam beam = (IRConcrBeam)session.GetSelectedBeam();

            // Data saved as SolradexAB is treated as RSA from here on.
            if (extension.GetBeamData().SourceProgram == REX.DReinfBeam.eSourceProgram.SolradexAB)
            {
                extension.GetBeamData().SourceProgram = REX.DReinfBeam.eSourceProgram.RSA;
            }

            // Saved parameters are looked up by the beam's UniqueId. OnRun saves under the same
            // key with SaveToHost, so a beam that has been run once finds its data here the next
            // time.
            hasHostData = extension.Robot.Parameters.LoadFromHost(beam.UniqueId, REX.Common.REXSystem.DataOperationType.Data);
            // The geometry is always read again from the host, and the stored geometry is compared
            // with it through the DataGeometry inequality operator. A difference means the beam
            // changed after the data was saved.
            DataGeometry geometry = ReadGeometry(beam);
            if (extension.GetBeamData().SpanGeometry != geometry)
            {
                // The warning appears only when saved data was found. For a beam with no saved
                // data, the host geometry is adopted without a message.
                if (hasHostData)
                {
                    MessageBox.Show(extension.GetWindowForParent(), Texts.MsgRobotCouldNotRetrieveParams(), Texts.RexModuleDescription(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                }

                // The host geometry replaces the stored one in both cases, so BuildGeometryParams
                // and OnRun later work from the current beam.
                extension.GetBeamData().SpanGeometry = geometry;
            }

            BeamDesignData.DesignResults results = extension.GetBeamData().Results;
            // Appends the bar sizes and hook angles of the beam's bar database to the design
            // results, so that the dialogs can offer them as choices.
            FillBarDatabase(beam, ref results);
            // Called last because IsReinfObject depends on hasHostData and on the enabled flags of
            // the loaded data.
            SetupReinfSettings(extension, hasHostData);
        }

        /// <summary>
        /// Fills the bar-size and hook catalogue from the beam's bar database in two passes. The
        /// first pass collects each distinct bar name over all steels, in the order they are first
        /// seen. The second pass builds one BarItem per name and gives it one material for every
        /// steel grade that offers that name. Then a null hook and one hook per positive angle are
        /// appended.
        /// </summary>
        private void FillBarDatabase(IRConcrBeam beam, ref BeamDesignData.DesignResults results)
        {
            var database = new BarDatabases.BarDatabaseAccess();
            database.LoadSteel(beam.Steel.BarsDatabasePath);
            var access = (IBarNormDbAccess)database.SteelDb;
            List<string> barNames = new List<string>();
            // The database reports metric or imperial units as an integer flag; any nonzero value
            // counts as metric, and the flag later picks the factor that converts diameters to
            // metres.
            bool isMetric = access.IsMetric() == 0 ? false : true;
            int steelCount = access.SteelSize();
            // First pass: walks every steel grade and every diameter of that grade and keeps each
            // bar name once, so a size shared by several grades yields a single catalogue entry.
            for (int steel = 0; steel < steelCount; ++steel)
            {
                int diameterCount = access.Steel_DiamSize(steel);
                for (int diameter = 0; diameter < diameterCount; ++diameter)
                {
                    string name = access.GetSteelDiam_Name(steel, diameter);
                    if (false == barNames.Contains(name))
                    {
                        barNames.Add(name);
                    }
                }
            }

            // Second pass: searches every steel and diameter again for pairs whose name equals
            // this bar name.
            foreach (string barName in barNames)
            {
                var bar = new BarItems.BarItem(barName, 0d);
                for (int steel = 0; steel < steelCount; ++steel)
                {
                    int diameterCount = access.Steel_DiamSize(steel);
                    for (int diameter = 0; diameter < diameterCount; ++diameter)
                    {
                        string name = access.GetSteelDiam_Name(steel, diameter);
                        if (name == barName)
                        {
                            // Diameters are stored in metres. A metric value of 12 becomes 0.012
                            // and an imperial value of 0.5 becomes 0.5 × 0.0254 = 0.0127. When
                            // several grades match, each one sets the diameter again, so the last
                            // match decides.
                            bar.SetDiameter(access.GetSteelDiam(steel, diameter) * (isMetric ? 0.001 : 0.0254));
                            // Each matching steel grade becomes a MaterialItem whose bar type
                            // carries the grade name and whose three numeric values are zero;
                            // later, BuildBarTable and CreateFamilies find grades by this name.
                            var barType = new BarTypes.BarTypeEntry();
                            barType.SetName(access.GetSteel(steel));
                            var material = new RebarMaterials.MaterialItem(0d, 0d, 0d, barType);
                            bar.AddMaterial(material);
                        }
                    }
                }

                // A bar is added to the results only when at least one material was attached to it
                // in the second pass.
                if (bar.GetMaterialCount() > 0)
                {
                    results.AddSection(bar);
                }
            }

            // The null hook entry with angle 0 is added before the database angles, so the first
            // connection in the list always means no hook.
            results.AddConnection(new RebarHooks.HookItem(Texts.ComboNull(), 0, 0d));
            int angleCount = access.HookAngleSize();
            for (int angleIndex = 0; angleIndex < angleCount; ++angleIndex)
            {
                // The cast to int truncates fractional angles, and angles of zero or less are
                // skipped, because the null entry already stands for no hook.
                int angle = (int)access.GetHookAngle(angleIndex);
                if (angle > 0)
                {
                    // The angle is converted to radians and shown in the user's angle units; the
                    // same radian value is stored in the HookItem, so text and value agree.
                    var text = ThisExtension.Units.DisplayTextFromBase(AngleConversion.AngleConverter.ToRadians(angle), REX.Common.REXUnits.EnumUnits.Dimensions_Angle, true);
                    results.AddConnection(new RebarHooks.HookItem(text, AngleConversion.AngleConverter.ToRadians(angle), 0d));
                }
            }
        }

        /// <summary>
        /// Builds a DataGeometry from the host beam: section type and dimensions, a rectangular
        /// outline, and per span the clear length, the axis length and the support widths and
        /// connections. OnCreate, OnDataLoaded and OnSetDialogs compare or use the result, so every
        /// field that the comparison looks at has to be filled here.
        /// </summary>
        private DataGeometry ReadGeometry(IRConcrBeam beam)
        {
            DataGeometry geometry = new DataGeometry();
            // Host span and segment indices start at 1. Only the first segment of the first span
            // is read, so its section stands for the whole beam.
            IRConcrBeamSegment segment = beam.Geometry.get_Span(1).get_segment(1);
            double leftFlange = 0;
            double rightFlange = 0;
            double flangeHeight = 0;
            double width = segment.get_Dim(IRConcrBeamSectionDimType.I_BSDT_WIDTH);
            double height = segment.get_Dim(IRConcrBeamSectionDimType.I_BSDT_HEIGHT);
            // A section type not listed in the switch leaves geometry.Section at its default and
            // all three flange values at zero.
            switch (segment.SectionType)
            {
                case IRConcrBeamSectionType.I_BST_RECTANGLE:
                    {
                        geometry.Section = REX.DReinfBeam.eBeamSection.Rectangular;
                        leftFlange = 0;
                        rightFlange = 0;
                        flangeHeight = 0;
                        break;
                    }
                case IRConcrBeamSectionType.I_BST_BEAM_T:
                    {
                        geometry.Section = REX.DReinfBeam.eBeamSection.Tshape;
                        // A T section takes the left flange width, the right flange width and the
                        // flange height from the host, and stores them later as GeomL1, GeomL2 and
                        // GeomH1.
                        leftFlange = segment.get_Dim(IRConcrBeamSectionDimType.I_BSDT_BEAM_T_LEFT_WIDTH);
                        rightFlange = segment.get_Dim(IRConcrBeamSectionDimType.I_BSDT_BEAM_T_WIDTH);
                        flangeHeight = segment.get_Dim(IRConcrBeamSectionDimType.I_BSDT_BEAM_T_HEIGHT);
                        break;
                    }
                case IRConcrBeamSectionType.I_BST_LEFT_CORNER:
                    {
                        geometry.Section = REX.DReinfBeam.eBeamSection.LshapeLeft;
                        // The left corner section keeps only the left flange width; the right
                        // flange width stays zero.
                        leftFlange = segment.get_Dim(IRConcrBeamSectionDimType.I_BSDT_BEAM_T_LEFT_WIDTH);
                        rightFlange = 0;
                        flangeHeight = segment.get_Dim(IRConcrBeamSectionDimType.I_BSDT_BEAM_T_HEIGHT);
                        break;
                    }
                case IRConcrBeamSectionType.I_BST_RIGHT_CORNER:
                    {
                        geometry.Section = REX.DReinfBeam.eBeamSection.LshapeRight;
                        leftFlange = 0;
                        rightFlange = segment.get_Dim(IRConcrBeamSectionDimType.I_BSDT_BEAM_T_WIDTH);
                        // The right corner section reads its flange height from the host's
                        // separate right-extent height dimension instead of the T-beam height used
                        // by the other flanged cases.
                        flangeHeight = segment.get_Dim(IRConcrBeamSectionDimType.I_BSDT_BEAM_RIGHT_RECT_EXTENT_HEIGHT);
                        break;
                    }
            }

            geometry.GeomBBeam = width;
            geometry.GeomHBeam = height;
            geometry.GeomL1 = leftFlange;
            geometry.GeomL2 = rightFlange;
            geometry.GeomH1 = flangeHeight;

            // Four x, y, z points of the web rectangle with its top edge at y = 0, starting at the
            // top right and running down, across and back up. For a width of 0.3 and a height of
            // 0.6 they are (0.15, 0), (0.15, −0.6), (−0.15, −0.6) and (−0.15, 0).
            geometry.OutlineContur = new double[] {
                0.5 * width,
                0,
                0,
                0.5 * width,
                -height,
                0,
                -0.5 * width,
                -height,
                0,
                -0.5 * width,
                0,
                0
            };

            // The chained assignment stores the host span count in GeomNumberSpan and keeps a
            // short copy of it for the loop. Both span arrays get one slot per span.
            short spanCount = (short)(geometry.GeomNumberSpan = beam.Geometry.SpanNumber);
            geometry.GeomSpan = new double[geometry.GeomNumberSpan];
            geometry.GeomSpanSupp = new double[geometry.GeomNumberSpan];
            bool leftCantilever = beam.Geometry.LeftCantilever;
            bool rightCantilever = beam.Geometry.RightCantilever;
            // A beam with n spans has n + 1 supports, and the support arrays are sized to match,
            // so support i lies to the left of span i and support i + 1 to its right.
            short supportCount = (short)(geometry.GeomNumberSupp = spanCount + 1);
            geometry.GeomSupp = new double[supportCount];
            geometry.GeomSuppConnect = new TypeSupportConnect[supportCount];
            geometry.GeomLength = 0;
            double leftWidth, rightWidth;

            for (short span = 1; span <= spanCount; ++span)
            {
                IRConcrBeamSpan beamSpan = beam.Geometry.get_Span(span);
                // At a cantilever end the support is replaced by null, which gives a width of 0
                // and, through GetSupportConnection, a NULL connection.
                IRConcrBeamSupport leftSupport = span == 1 && leftCantilever == true ? null : beamSpan.LeftSupport;
                IRConcrBeamSupport rightSupport = span == spanCount && rightCantilever == true ? null : beamSpan.RightSupport;
                leftWidth = (leftSupport == null) ? 0 : leftSupport.Width;
                rightWidth = (rightSupport == null) ? 0 : rightSupport.Width;
                // The left support is written only for the first span; every other support is
                // written as the right support of the span before it, so each slot is filled
                // exactly once.
                if (span == 1)
                {
                    geometry.GeomSupp[span - 1] = leftWidth;
                    geometry.GeomSuppConnect[span - 1] = TypeSupportConnect.NULL;
                    geometry.GeomSuppConnect[span - 1] = GetSupportConnection(leftSupport);
                    geometry.GeomLength += leftWidth;
                }

                geometry.GeomSupp[span] = rightWidth;
                geometry.GeomSuppConnect[span] = TypeSupportConnect.NULL;
                geometry.GeomSuppConnect[span] = GetSupportConnection(rightSupport);
                // GeomSpanSupp holds the clear length between support faces, and GeomSpan holds
                // the axis length from support centre to support centre. For supports 0.4 and 0.3
                // wide and a clear length of 5, GeomSpan is 5 + 0.35 = 5.35. GeomLength adds each
                // clear length and right width to the first left width, so with a second span of 6
                // and a last support of 0.4 the total is 0.4 + 5.3 + 6.4 = 12.1.
                geometry.GeomSpanSupp[span - 1] = beamSpan.Length;
                geometry.GeomSpan[span - 1] = geometry.GeomSpanSupp[span - 1] + 0.5 * (leftWidth + rightWidth);
                geometry.GeomLength += geometry.GeomSpanSupp[span - 1] + rightWidth;
            }

            return geometry;
        }

        /// <summary>
        /// Rebuilds the host beam geometry from the stored span data. OnDataLoaded calls it when
        /// the user agrees to push stored geometry back to the host. Support positions are chained
        /// from the first support, then ComputeContour turns outline, positions and widths into
        /// start and end positions, which BuildBeamGeometry applies to the selected beam.
        /// </summary>
        private void UpdateSupports(ref ImportSession session)
        {
            var extension = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;
            BeamDesignData data = extension.GetBeamData();
            DataGeometry geometry = data.SpanGeometry;
            bbm.RCBeam beam = null;
            beam = session.GetSelectedBeam();
            GeometryParams geometryParams = BuildGeometryParams(extension);
            List<double> startPositions = new List<double>();
            List<double> endPositions = new List<double>();
            double endValue = 0;
            double startValue = 0;
            double[] origin = { 0, 0, 0 };
            // The calculator works from the session's shape code and an origin at zero; its two
            // trailing parameters are passed as zero.
            var calculator = new BeamGeometryCalculator(session.GetShapeCode(), origin, 0d, 0d);
            double[] positions = new double[geometry.GeomNumberSupp];
            List<ImportSession.FreeEnd> supportKinds = new List<ImportSession.FreeEnd>();
            int support;
            double supportWidth;
            double sumSupp = 0;
            // For each support, the value that GetSupportPosition returns is used as its width
            // when placing the support.
            for (support = 0; support < geometry.GeomNumberSupp; support++)
            {
                supportWidth = data.GetSupportPosition(support);
                // When the first or the last support has the DOWN_SEPERATE flag, half of its width
                // is collected in sumSupp and then taken off the next computed position.
                if (support == 0 && (geometry.GeomSuppConnect[support] & REX.DReinfBeam.TypeSupportConnect.DOWN_SEPERATE) != 0)
                {
                    sumSupp += supportWidth / 2;
                }
                else if ((support == geometry.GeomNumberSupp - 1)
                          && (geometry.GeomSuppConnect[support] & REX.DReinfBeam.TypeSupportConnect.DOWN_SEPERATE) != 0)
                {
                    sumSupp += supportWidth / 2;
                }

                // The first support is placed at half its width; each later one lies one axis span
                // further on, less sumSupp. With a flagged first support 0.4 wide and GeomSpan[0]
                // = 5.35: position 0 is 0.2, sumSupp is 0.2, and position 1 is 0.2 + 5.35 − 0.2 =
                // 5.35.
                if (support == 0)
                {
                    positions[support] = supportWidth / 2.0;
                }
                else
                {
                    positions[support] = positions[support - 1] + geometry.GeomSpan[support - 1] - sumSupp;
                }

                // sumSupp is not cleared at support 0, so its half width carries into the position
                // of support 1; from there on it is cleared after each use.
                if (support != 0)
                {
                    sumSupp = 0;
                }

                // Every support gets the same free-end kind, one entry per support, which keeps
                // the list in step with the positions array.
                supportKinds.Add(ImportSession.FreeEnd.L_and_R);
            }

            ProgressTracking.ProgressTracker progress = null;
            // ComputeContour returns the overall start and end values and the per-support start
            // and end lists, and BuildBeamGeometry consumes them in that form, with no progress
            // tracker.
            calculator.ComputeContour(geometry.GeomNumberSpan, geometryParams.outline, positions, geometry.GeomSupp, geometryParams.bottomSide, geometryParams.topSide, out startValue, out endValue, out startPositions, out endPositions);
            session.BuildBeamGeometry(ref beam, startPositions, endPositions, supportKinds, startValue, endValue, progress);
        }

        private REX.API.Reinforcement.Rebar CreateRebar(BarItems.BarItem bar, RebarMaterials.MaterialItem material)
        {
            return new REX.API.Reinforcement.Rebar();
        }

        private REX.API.Reinforcement.Hook CreateHook(RebarHooks.HookItem hook)
        {
            return new REX.API.Reinforcement.Hook();
        }

        private REX.API.Reinforcement.Cover CreateCover(CoverTypes.CoverTypeInfo cover)
        {
            return new REX.API.Reinforcement.Cover();
        }

        /// <summary>
        /// Checks stored module data against the host after loading. It returns false, after
        /// reporting an error, when loading failed or when the bar database differs, and it returns
        /// false without an error when the user declines to update changed geometry. On success it
        /// rebuilds the bar table and resets the six design models so the dialogs start from the
        /// loaded values.
        /// </summary>
        bool ExtensionCommands.IRebarExtension.OnDataLoaded(bool loaded)
        {
            var extension = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;
            if (loaded == true)
            {
                // Set before the checks below, so isDataLoaded stays true even when this method
                // then returns false.
                isDataLoaded = true;
                ImportSession session = new ImportSession();
                BeamDesignData data = extension.GetBeamData();
                IRConcrBeam beam = (IRConcrBeam)session.GetSelectedBeam();
                string barDbName = session.GetBarDatabaseName();
                // DesignNote holds the bar database name that OnSetDialogs saved. Data from any
                // source other than RST has to match the host's current bar database, or it is
                // rejected.
                if (eSourceProgram.RST != data.SourceProgram && barDbName != data.DesignNote)
                {
                    extension.ReportError(string.Format(Texts.ErrorBarNormMismatched(), data.DesignNote), REXErrorLevel.I_ERR);
                    return false;
                }

                // RST data does not carry this database's bar list, so the catalogue is cleared
                // and refilled from the host, and any overrides are dropped.
                if (eSourceProgram.RST == data.SourceProgram)
                {
                    data.Results.InitializeCollections();
                    FillBarDatabase(beam, ref data.Results);
                    data.HasOverrides = false;
                }

                // The host geometry is read again and compared with the loaded geometry. Yes
                // pushes the stored geometry to the host through UpdateSupports; No makes the load
                // fail, and the method returns false.
                DataGeometry geometry = ReadGeometry(beam);
                if (data.SpanGeometry != geometry)
                {
                    DialogResult answer = MessageBox.Show(extension.GetWindowForParent(), Texts.MsgRobotCouldNotReadRexFile(), Texts.RexModuleDescription(), MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation);
                    if (answer == DialogResult.Yes)
                    {
                        UpdateSupports(ref session);
                        loaded = true;
                    }
                    else
                    {
                        loaded = false;
                    }
                }

                if (loaded)
                {
                    // The bar table is rebuilt from the anchorage data, and arbitrary layout is
                    // enabled only when that table has at least one entry.
                    BuildBarTable(Texts.StandardBar(), Texts.StirrupTie());
                    extension.SetArbitraryEnabled(data.Calculations.Entries.Count > 0);
                    extension.ToggleArbitraryLayout(extension.IsArbitraryEnabled());
                    // Each of these models is reset so that it rebuilds its view of the freshly
                    // loaded BeamDesignData.
                    var models = new BeamDesignData.IBeamModel[] {
                        data.Geometry,
                        data.Concrete,
                        data.Shear,
                        data.ResultSet,
                        data.SpanData,
                        data.AuxSpanData
                    };

                    foreach (BeamDesignData.IBeamModel model in models)
                    {
                        model.Reset();
                    }
                }
            }
            else
            {
                extension.ReportError(Texts.ErrorLoadFilesData(), REXErrorLevel.I_ERR);
            }

            return loaded;
        }

        /// <summary>
        /// Prepares the design data before the dialogs open. It reads the host geometry, imports
        /// existing host bars into the anchorage data, lists them, copies beam identity and span
        /// count into the results, sizes the per-span sets when the span count changed, and gives
        /// each model the host's units and steel names. It ends by locking the data and recording
        /// the bar database name that OnDataLoaded checks later.
        /// </summary>
        void ExtensionCommands.IRebarExtension.OnSetDialogs()
        {
            var extension = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;
            BeamDesignData data = extension.GetBeamData();
            ImportSession session = new ImportSession();
            IRConcrBeam beam = (IRConcrBeam)session.GetSelectedBeam();
            DataGeometry geometry = ReadGeometry(beam);
            // The anchorage lists and the calculation entries are cleared first, because
            // ApplyReinforcement and BuildBarTable only append to them.
            data.Anchorage.InitializeLists();
            data.Calculations.Entries.Clear();
            // Reads the bars already on the host beam into the anchorage data; the bar table below
            // lists them.
            ApplyReinforcement(extension, session, geometry, ref data.Anchorage);
            BuildBarTable(Texts.StandardBar(), Texts.StirrupTie());
            extension.SetArbitraryEnabled(data.Calculations.Entries.Count > 0);
            extension.ToggleArbitraryLayout(extension.IsArbitraryEnabled());
            if (beam != null)
            {
                int spanCount = beam.Geometry.SpanNumber;
                // Until the defaults have been applied, the span data is trimmed to the host's
                // span count.
                if (false == data.DefaultsApplied)
                {
                    data.DeleteSpan(spanCount);
                }

                // A snapshot copies the current results and then overwrites the beam name, the
                // first segment's text form and the span count, before it replaces data.Results.
                var snapshot = new BeamDesignData.SectionSnapshot();
                snapshot.CopyFrom(data.Results);
                snapshot.Material = beam.Name;
                IRConcrBeamSpan firstSpan = beam.Geometry.get_Span(1);
                IRConcrBeamSegment firstSegment = firstSpan.get_segment(1);
                snapshot.Quantity = ((object)firstSegment).ToString();
                snapshot.Number = spanCount;
                // With no saved data, the defaults come from the host's bottom cover: a cover of
                // 0.04 sets both DefaultUnitFactor and MiddleSpacing to 0.02.
                if (false == hasHostData)
                {
                    double cover = beam.CalculationOptions.CoverBottom;
                    data.DefaultUnitFactor = cover / 2;
                    data.Concrete.MiddleSpacing = cover / 2;
                }

                data.Results = snapshot;
            }

            // The four per-span sets are sized again only when the host span count differs from
            // the span count the result set holds.
            if (geometry.GeomNumberSpan != data.ResultSet.SpanCount())
            {
                data.ResultSet.Setup(beam.Geometry.SpanNumber);
                data.Shear.Setup(beam.Geometry.SpanNumber);
                data.SpanData.Setup(beam.Geometry.SpanNumber);
                data.AuxSpanData.Setup(beam.Geometry.SpanNumber);
            }

            data.Geometry.Reset();

            // The concrete model gets the transverse steel name, and the shear and span models get
            // the longitudinal one, each with the host's unit system.
            data.Concrete.ApplyInterface(REXInterfaceType.REX_RBV_INTERFACE_TYPE_BEGIN, ThisApplication.Context2.Engine.Units.UnitsSystem, beam.Steel.get_SelectedName(IRConcrSteelType.I_CST_TRANSVERSAL), beam.Steel.get_SelectedName(IRConcrSteelType.I_CST_TRANSVERSAL));
            data.ResultSet.Reset();
            data.Shear.UpdateUnits(REXInterfaceType.REX_RBV_INTERFACE_TYPE_BEGIN, ThisApplication.Context2.Engine.Units.UnitsSystem, beam.Steel.get_SelectedName(IRConcrSteelType.I_CST_LONGITUDINAL));
            data.SpanData.ApplyInterface(REXInterfaceType.REX_RBV_INTERFACE_TYPE_BEGIN, ThisApplication.Context2.Engine.Units.UnitsSystem, beam.Steel.get_SelectedName(IRConcrSteelType.I_CST_LONGITUDINAL));
            data.AuxSpanData.ApplyInterface(REXInterfaceType.REX_RBV_INTERFACE_TYPE_BEGIN, ThisApplication.Context2.Engine.Units.UnitsSystem, beam.Steel.get_SelectedName(IRConcrSteelType.I_CST_LONGITUDINAL));
            data.SetLocked(true);
            // The bar database name is stored in DesignNote. OnDataLoaded compares it with the
            // host later, and OnRun copies it into the reinforcement settings.
            data.DesignNote = session.GetBarDatabaseName();
        }

        /// <summary>
        /// Generates the reinforcement while a wait cursor is shown. It builds geometry and bar
        /// parameters, numbers the bar records, and runs the section calculator. Then it either
        /// exports to the drawing in the RCad context or builds families and shapes, turns them
        /// into host bars grouped by kind, and writes them to the beam, ending by saving parameters
        /// to the host.
        /// </summary>
        void ExtensionCommands.IRebarExtension.OnRun()
        {
            using (new BaseControls.WaitCursor())
            {
                var extension = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;
                // Copies code, bar database and shape database names from the design data into the
                // settings that the import session uses to create bars.
                reinfSettings.ReinfCode = extension.GetBeamData().Remarks;
                reinfSettings.BarDbName = extension.GetBeamData().DesignNote;
                reinfSettings.ShapeDbName = extension.GetBeamData().SourceName;
                ImportSession session = new ImportSession((RobotApplication)ThisExtension.Robot.RobotApplication, reinfSettings);
                IRConcrBeam beam = (IRConcrBeam)session.GetSelectedBeam();
                // Records are keyed by consecutive indices that the Fill methods assign through
                // the shared counter: stirrup 0, shrinkage 1 and 2, top and bottom main bars 3 and
                // 4, then one key per additional bottom, additional top and side entry. For 2
                // spans that gives 3 × 2 + 7 = 13 records.
                var diameters = new SortedList<int, BarNorms.BarNormResult>();
                GeometryParams geometryParams = BuildGeometryParams(extension);
                var database = new BarDatabases.BarDatabaseAccess();
                database.LoadSteel(beam.Steel.BarsDatabasePath);
                reinfSettings.IsFreezed = beam.Reinforcement.IsFrozen;
                int index = 0;

                var stirrupParams = default(StirrupModels.StirrupParameters);
                // The Fill calls have to run in this order, because each one takes the next
                // indices from the shared counter and the calculator refers to records by those
                // indices.
                FillStirrupParameters(ref stirrupParams, ref diameters, extension, ref database, ref index);

                var shrinkageParams = default(ShrinkageModels.ShrinkageParams);
                FillShrinkageParameters(ref shrinkageParams, ref diameters, extension, ref database, ref index);

                var barParams = default(BarModels.BarParameters);
                FillTopBarParameters(ref barParams, ref diameters, geometryParams, extension, ref database, ref index);
                FillSideBarParameters(ref barParams, ref diameters, geometryParams, extension, ref database, ref index);
                // The side bar record is the end-section record that FillShrinkageParameters
                // reserved.
                barParams.SideBarIndex = shrinkageParams.EndSectionBarRecord;

                var steelParams = default(BarLists.SteelParameters);
                steelParams.BarRecordCount = diameters.Count;
                steelParams.BarRecords = new BarNorms.BarNormResult[steelParams.BarRecordCount];
                // The keys run without gaps from 0 to Count − 1, so indexing the SortedList by key
                // here places each record at the array position equal to its index.
                for (int diameter = 0; diameter < steelParams.BarRecordCount; diameter++)
                {
                    steelParams.BarRecords[diameter] = diameters[diameter];
                }

                var calculator = new BeamSectionDesign.BeamReinforcementCalculator();
                ExportModels.ReinforcementObject reinforcement = calculator.Calculate(geometryParams, stirrupParams, barParams, shrinkageParams, steelParams);
                // The loaded bar data is enabled only when the host beam already has parametric
                // bars.
                extension.GetBeamData().LoadCases.SetEnabled(ImportSession.HasParametricBars(beam.Reinforcement));

                // In the RCad run context all parameters go to the drawing export, the progress
                // display is hidden, and nothing is written to the host beam.
                if (TryExportToRcad(geometryParams, stirrupParams, barParams, shrinkageParams, reinforcement, reinfSettings, extension) == true)
                {
                    extension.System.SystemBase.Tools.Prograss.Hide();
                    return;
                }

                extension.GetBeamData().LoadCases.InitializeLists();
                // CreateFamilies fills the LoadCases lists that the loops below read: secondary
                // groups, groups, columns, rows, singles, records and extra records, each in the
                // order of the calculator's arrays.
                CreateFamilies(reinforcement, steelParams, GetDirectory(beam.Steel.BarsDatabasePath), session.GetBarDatabaseName(), session.GetShapeDatabaseName());

                // With bars per span there is one group of main bars per span; otherwise a single
                // group covers the whole beam.
                int spanGroups = barParams.BarsPerSpan ? geometryParams.spanCount : 1;

                var store = ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).GetBeamData().LoadCases;
                var longitudinalBars = new List<RebarShapeLoad.RebarShape2>();
                var transverseBars = new List<RebarShapeLoad.RebarShape2>();
                double[] origin = { 0, 0, 0 };
                var coordinates = new CoordinateArrays.CoordinateArrayHelper();
                int pointCount = 0;
                // When the outline is in order the contour copy takes topSide + 1 points, which is
                // 4 with the values set in BuildGeometryParams, so the whole rectangle is copied.
                if (geometryParams.outlineInOrder)
                {
                    pointCount = geometryParams.topSide + 1;
                }
                else
                {
                    pointCount = geometryParams.topSide;
                }

                coordinates.CopyPoint(origin, 1, geometryParams.outline, pointCount);
                // The transform maps local x to global z, local y to global x and local z to
                // global y. GetSpanIndices uses the same transform, so it can read positions along
                // the beam axis from global z.
                TransformDbl transform = new TransformDbl();
                transform.BasisX = new double[] { 0, 0, 1 };
                transform.BasisY = new double[] { 1, 0, 0 };
                transform.BasisZ = new double[] { 0, 1, 0 };
                transform.Origin = origin;
                var barCalculator = new BeamGeometryCalculator(session.GetShapeCode(), transform);

                // long bars
                if (reinforcement.TopLayerCount > 0)
                {
                    // Top-layer shapes from the secondary groups become straight longitudinal bars
                    // with the from-to subtype, numbered by the span that contains their centre.
                    for (int group = 0; group < spanGroups; group++)
                    {
                        for (int item = 0; item < reinforcement.TopLayerCount; item++)
                        {
                            var bar = barCalculator.CreateBar(store.GetSecondaryGroups()[group][item]);
                            bar.SetType(butl.IRCBarType.I_BT_LONGITUDINAL_STRAIGHT);
                            bar.SetSubType(butl.IRCBarSubType.I_BST_FROM_TO);
                            bar.SetNumber((ushort)GetSpanIndex(geometryParams, store.GetSecondaryGroups()[group][item]));
                            longitudinalBars.Add(bar);
                        }
                    }
                }

                // long bars over supports
                if (reinforcement.BottomLayerCount > 0)
                {
                    // Bottom-layer shapes from the groups use the over-support subtype; the loop
                    // walks the same number of span groups as the top layer.
                    for (int group = 0; group < spanGroups; group++)
                    {
                        for (int item = 0; item < reinforcement.BottomLayerCount; item++)
                        {
                            var bar = barCalculator.CreateBar(store.GetGroups()[group][item]);
                            bar.SetType(butl.IRCBarType.I_BT_LONGITUDINAL_STRAIGHT);
                            bar.SetSubType(butl.IRCBarSubType.I_BST_OVER_SUPPORT);
                            bar.SetNumber((ushort)GetSpanIndex(geometryParams, store.GetGroups()[group][item]));
                            longitudinalBars.Add(bar);
                        }
                    }
                }

                // For every support or span entry that has additional bars, its shapes are taken
                // from the matching column list, in the same order as the counts.
                for (int column = 0; column < reinforcement.AdditionalBottomBarCounts.GetLength(0); column++)
                {
                    if (reinforcement.AdditionalBottomBarCounts[column] > 0)
                    {
                        for (int item = 0; item < reinforcement.AdditionalBottomBarCounts[column]; item++)
                        {
                            var bar = barCalculator.CreateBar(store.GetColumns()[column][item]);
                            bar.SetType(butl.IRCBarType.I_BT_LONGITUDINAL_STRAIGHT);
                            bar.SetSubType(butl.IRCBarSubType.I_BST_FROM_TO);
                            bar.SetNumber((ushort)GetSpanIndex(geometryParams, store.GetColumns()[column][item]));
                            longitudinalBars.Add(bar);
                        }
                    }
                }

                // Additional top bars, including the side entries, come from the row lists and use
                // the over-support subtype.
                for (int row = 0; row < reinforcement.AdditionalTopBarCounts.GetLength(0); row++)
                {
                    if (reinforcement.AdditionalTopBarCounts[row] > 0)
                    {
                        for (int item = 0; item < reinforcement.AdditionalTopBarCounts[row]; item++)
                        {
                            var bar = barCalculator.CreateBar(store.GetRows()[row][item]);
                            bar.SetType(butl.IRCBarType.I_BT_LONGITUDINAL_STRAIGHT);
                            bar.SetSubType(butl.IRCBarSubType.I_BST_OVER_SUPPORT);
                            bar.SetNumber((ushort)GetSpanIndex(geometryParams, store.GetRows()[row][item]));
                            longitudinalBars.Add(bar);
                        }
                    }
                }

                // End-section bars become user L-shaped bars taken from the singles list in the
                // same order.
                if (reinforcement.EndSectionBars != null && reinforcement.EndSectionBars.GetLength(0) > 0)
                {
                    for (int item = 0; item < reinforcement.EndSectionBars.GetLength(0); item++)
                    {
                        var bar = barCalculator.CreateBar(store.GetSingles()[item]);
                        bar.SetType(butl.IRCBarType.I_BT_L_USER);
                        bar.SetSubType(butl.IRCBarSubType.I_BST_DEFAULT);
                        bar.SetNumber((ushort)GetSpanIndex(geometryParams, store.GetSingles()[item]));
                        longitudinalBars.Add(bar);
                    }
                }

                // transverse bars
                if (reinforcement.StirrupPlacements.GetLength(0) > 0)
                {
                    // Each stirrup placement becomes a transversal bar, and UpdateBar applies the
                    // matching stirrup zone to it.
                    for (int item = 0; item < reinforcement.StirrupPlacements.GetLength(0); item++)
                    {
                        var bar = barCalculator.CreateStirrup(store.GetRecords()[item]);
                        bar.SetType(butl.IRCBarType.I_BT_TRANSVERSAL);
                        bar.SetSubType(butl.IRCBarSubType.I_BST_DEFAULT);
                        barCalculator.UpdateBar(bar, reinforcement.StirrupZones[item], false);
                        transverseBars.Add(bar);
                    }
                }

                // stirrups
                if (reinforcement.LinkPlacements != null && reinforcement.LinkPlacements.GetLength(0) > 0)
                {
                    for (int item = 0; item < reinforcement.LinkPlacements.GetLength(0); item++)
                    {
                        // Link placements become stirrup bars that all carry number 1 and take
                        // their spacing from the link zones.
                        var bar = barCalculator.CreateStirrup(store.GetExtraRecords()[item]);
                        bar.SetNumber(1);
                        bar.SetType(butl.IRCBarType.I_BT_STIRRUP);
                        bar.SetSubType(butl.IRCBarSubType.I_BST_DEFAULT);
                        barCalculator.UpdateBar(bar, reinforcement.LinkZones[item], false);
                        transverseBars.Add(bar);
                    }
                }

                // The progress total is one step per bar position plus 5 fixed steps; the fixed
                // steps are taken around the setup, the span assignment and the final save.
                int steps = 0;
                for (int item = 0; item < longitudinalBars.Count; item++)
                {
                    steps += longitudinalBars[item].AsReadOnlyPositions().Count;
                }

                for (int item = 0; item < transverseBars.Count; item++)
                {
                    steps += transverseBars[item].AsReadOnlyPositions().Count;
                }

                steps += 5;
                extension.System.SystemBase.Tools.Prograss.Steps = steps;
                extension.System.SystemBase.Tools.Prograss.Step();
                var beamReinforcement = (butl.RCReinforcement)beam.Reinforcement;
                var beamSteel = (butl.RCSteel)beam.Steel;
                extension.System.SystemBase.Tools.Prograss.Step();

                // Each transverse bar records the spans that its positions fall into, which the
                // host uses when it places the bar.
                foreach (RebarShapeLoad.RebarShape2 bar in transverseBars)
                {
                    List<short> spans = GetSpanIndices(geometryParams, bar, transform);
                    bar.Spans = spans;
                }

                extension.System.SystemBase.Tools.Prograss.Step();
                // After a load, all host bars are removed, and the imported user bars from the
                // anchorage data are recreated with the Additional origin, so they survive the
                // regeneration.
                if (isDataLoaded)
                {
                    ((butl.IRCReinforcement)beamReinforcement).RemoveAll();

                    var userLongitudinal = new List<RebarShapeLoad.RebarShape2>();
                    var userTransverse = new List<RebarShapeLoad.RebarShape2>();
                    BeamDesignData.AnchorageData anchorage = ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).GetBeamData().Anchorage;
                    if (anchorage.GetLoads().Count > 0)
                    {
                        for (int item = 0; item < anchorage.GetLoads().Count; item++)
                        {
                            // Imported longitudinal shapes are rebuilt through the same calculator
                            // and numbered by the span that contains their centre.
                            var bar = barCalculator.CreateBar(anchorage.GetLoads()[item]);
                            bar.SetNumber((ushort)GetSpanIndex(geometryParams, anchorage.GetLoads()[item]));
                            userLongitudinal.Add(bar);
                        }
                    }

                    if (anchorage.GetNodes().Count > 0)
                    {
                        // Nodes and elements are filled in step by ApplyReinforcement, so the item
                        // counter picks the spacing groups of the same imported stirrup.
                        int item = 0;
                        foreach (DetailModels.DetailInfo detail in anchorage.GetNodes())
                        {
                            var bar = barCalculator.CreateStirrup(detail);
                            barCalculator.ApplySpatialSpacing(detail.GetPlacement(), bar, anchorage.GetElements()[item].GetGroups());
                            userTransverse.Add(bar);
                            item++;
                        }

                        foreach (RebarShapeLoad.RebarShape2 bar in userTransverse)
                        {
                            List<short> spans = GetSpanIndices(geometryParams, bar, transform);
                            bar.Spans = spans;
                        }
                    }

                    session.AddBars(ref beamReinforcement, ref beamSteel, ref userLongitudinal, ref userTransverse, extension.System.SystemBase.Tools.Prograss, ImportSession.BarOrigin.Additional);
                }

                // The computed main bars are written only when the beam has no parametric bars or
                // is not frozen; parametric bars are removed first, so they are not duplicated.
                if (false == ImportSession.HasParametricBars(beam.Reinforcement) || false == beam.Reinforcement.IsFrozen)
                {
                    beam.Reinforcement.RemoveParametric();
                    session.AddBars(ref beamReinforcement, ref beamSteel, ref longitudinalBars, ref transverseBars, extension.System.SystemBase.Tools.Prograss, ImportSession.BarOrigin.Main);
                }

                // The results are reset, the source is marked as RSA, Remarks takes the active
                // code name, and the parameters are saved under the beam's UniqueId, where
                // OnCreate looks for them.
                extension.GetBeamData().Results.InitializeCollections();
                extension.GetBeamData().SourceProgram = REX.DReinfBeam.eSourceProgram.RSA;
                extension.GetBeamData().Remarks = session.GetCodeName(((RobotApplication)ThisExtension.Robot.RobotApplication).Project.Preferences.GetActiveCodeNumber(IRobotCodeType.I_CT_RC_THEORETICAL_REINF));
                extension.System.SystemBase.Tools.Prograss.Step();
                extension.Robot.Parameters.SaveToHost(beam.UniqueId, REX.Common.REXSystem.DataOperationType.Data);
            }
        }

        /// <summary>
        /// Converts the calculator output into stored shapes and host bar families. Stages
        /// TopLongitudinal to SideBars turn the jagged bar arrays into shape rows in LoadCases;
        /// Stirrups and Ties turn placements into details. Then stirrup and link zones are copied
        /// into the grid lists. The bar type family is looked up from the steel name and bar key of
        /// the referenced bar record.
        /// </summary>
        private bool CreateFamilies(ExportModels.ReinforcementObject reinforcement, BarLists.SteelParameters steelParams, string directory, string barDbName, string libraryName)
        {
            var extension = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;
            BeamDesignData data = extension.GetBeamData();
            var converter = new REXFamilyConverter();
            // The converter reads the bar database directly, and the description takes the
            // database's name and folder.
            converter.Settings.DatabaseAccess = EDBAccess.live;
            var description = new REXRebarBarTypeDescription(barDbName);
            ((REXDBDescription)description).Directory = directory;
            var familyBuilder = new RebarFamilies.RebarFamilyBuilder(libraryName, directory);
            REXFamilyType_RebarBarType barType = null;
            REXFamilyType_RebarHook startHook = null;
            REXFamilyType_RebarHook endHook = null;
            BarItems.BarItem barItem = null;
            RebarMaterials.MaterialItem material = null;
            RebarHooks.HookItem hook = null;
            ReinforcementStage stage;

            // Stage values 0 to 4 are walked in enum order, so reordering ReinforcementStage
            // changes which stages run in this loop.
            for (stage = ReinforcementStage.TopLongitudinal; stage <= ReinforcementStage.SideBars; stage++)
            {
                List<List<CurvedShapes.CurvedRebarShape>> groups = null;
                HookModels.BarHookData[][] sources = null;
                switch (stage)
                {
                    case ReinforcementStage.TopLongitudinal:
                        {
                            groups = data.LoadCases.GetSecondaryGroups();
                            sources = reinforcement.TopLayerBars;
                            break;
                        }
                    case ReinforcementStage.BottomLongitudinal:
                        {
                            groups = data.LoadCases.GetGroups();
                            sources = reinforcement.BottomLayerBars;
                            break;
                        }
                    case ReinforcementStage.TopSupport:
                        {
                            groups = data.LoadCases.GetColumns();
                            sources = reinforcement.AdditionalBottomBars;
                            break;
                        }
                    case ReinforcementStage.BottomSupport:
                        {
                            groups = data.LoadCases.GetRows();
                            sources = reinforcement.AdditionalTopBars;
                            break;
                        }
                    case ReinforcementStage.SideBars:
                        {
                            // Side bars use a temporary list with a single source row that holds
                            // the end-section bars; the row is appended to the singles after the
                            // stage.
                            groups = new List<List<CurvedShapes.CurvedRebarShape>>();
                            sources = new HookModels.BarHookData[1][];
                            sources[0] = reinforcement.EndSectionBars;
                            break;
                        }
                }

                // Each target list is cleared and receives one row per source row, so row indices
                // stay aligned with the calculator's arrays even when a source row is null.
                groups.Clear();
                if (sources != null)
                {
                    for (int row = 0; row < sources.Length; row++)
                    {
                        groups.Add(new List<CurvedShapes.CurvedRebarShape>());
                        if (sources[row] != null)
                        {
                            // Identifiers are chained within a row: each bar gets the previous
                            // bar's identifier, starting from an empty string for the first bar of
                            // a row.
                            string previousName = "";
                            for (int column = 0; column < sources[row].Length; column++)
                            {
                                var shape = new CurvedShapes.CurvedRebarShape(sources[row][column]);
                                HookModels.BarHookData hookData = shape.GetBarData();
                                // Material, bar type and hooks are chosen again for each bar of
                                // row 0; later rows reuse the values that the last bar of row 0
                                // left behind.
                                if (row == 0)
                                {
                                    switch (stage)
                                    {
                                        case ReinforcementStage.TopLongitudinal:
                                            {
                                                material = data.Shear.TopBarInfo;
                                                break;
                                            }
                                        case ReinforcementStage.BottomLongitudinal:
                                            {
                                                material = data.Shear.BottomBarInfo;
                                                break;
                                            }
                                        case ReinforcementStage.TopSupport:
                                            {
                                                // GetDesignGeometryReinfData sets barItem, material
                                                // and hook, but barItem and hook are then taken from
                                                // the bar record, so only the material from this
                                                // call is kept.
                                                data.SpanData.GetDesignGeometryReinfData(row, false, out barItem, out material, out hook);
                                                break;
                                            }
                                        case ReinforcementStage.BottomSupport:
                                            {
                                                data.AuxSpanData.GetDesignGeometryReinfData(row, true, out barItem, out material, out hook);
                                                break;
                                            }
                                        case ReinforcementStage.SideBars:
                                            {
                                                material = data.Concrete.MiddleStirrups;
                                                break;
                                            }
                                    }

                                    // The bar record index stored in the hook data selects the
                                    // record that CreateBarNormResult built, which supplies the
                                    // bar and start hook; the steel name and bar key then select
                                    // the rebar bar type family.
                                    barItem = steelParams.BarRecords[hookData.BarRecordIndex].Bar as BarItems.BarItem;
                                    hook = steelParams.BarRecords[hookData.BarRecordIndex].StartHookItem as RebarHooks.HookItem;
                                    description.Steel = material.GetEntry().GetName();
                                    description.BarSize = barItem.GetKey();
                                    REXFamilyType family = converter.GetFamily(description, EElementType.I_ET_RebarBarType, EMaterial.I_MAT_REINFORCING_STEEL, ECategoryType.I_CT_REBAR);
                                    barType = family as REXFamilyType_RebarBarType;
                                    startHook = new REXFamilyType_RebarHook();
                                    endHook = new REXFamilyType_RebarHook();
                                }

                                // New empty hook families are passed to ApplyBarHooks and then to
                                // BuildBar for each shape, before the shape is stored in its row.
                                familyBuilder.ApplyBarHooks(shape, startHook, endHook);
                                familyBuilder.BuildBar(shape, barType, startHook, endHook, previousName);
                                groups[row].Add(shape);
                                previousName = shape.Identifier;
                            }
                        }
                    }
                }

                // Only the first row of the temporary side-bar list is appended to the singles
                // list; OnRun reads the singles for the end-section bars.
                if (stage == ReinforcementStage.SideBars && groups.Count != 0)
                {
                    data.LoadCases.GetSingles().AddRange(groups[0]);
                }
            }

            // bars with transverse (stirrup) rebars
            for (stage = ReinforcementStage.Stirrups; stage <= ReinforcementStage.Ties; stage++)
            {
                // The second loop covers Stirrups and Ties, whose placements become DetailInfo
                // objects in the records and extra records lists.
                PlacementModels.RebarPlacement[] placements = null;
                List<DetailModels.DetailInfo> details = null;

                switch (stage)
                {
                    case ReinforcementStage.Stirrups:
                        {
                            placements = reinforcement.StirrupPlacements;
                            details = data.LoadCases.GetRecords();
                            break;
                        }
                    case ReinforcementStage.Ties:
                        {
                            placements = reinforcement.LinkPlacements;
                            details = data.LoadCases.GetExtraRecords();
                            break;
                        }
                }

                // A missing placement array leaves its detail list untouched; otherwise the list
                // is cleared and refilled in placement order.
                if (placements != null)
                {
                    string previousName = "";
                    details.Clear();

                    for (int item = 0; item < placements.Length; item++)
                    {
                        var detail = new DetailModels.DetailInfo(placements[item]);
                        PlacementModels.RebarPlacement placement = detail.GetPlacement();
                        // The material and family are fixed by the first placement of the stage,
                        // with span stirrup material for Stirrups and end stirrup material for
                        // Ties, and reused for the remaining placements.
                        if (item == 0)
                        {
                            switch (stage)
                            {
                                case ReinforcementStage.Stirrups:
                                    {
                                        material = data.Concrete.SpanStirrups;
                                        break;
                                    }
                                case ReinforcementStage.Ties:
                                    {
                                        material = data.Concrete.EndStirrups;
                                        break;
                                    }
                            }

                            barItem = steelParams.BarRecords[placement.BarRecordIndex].Bar as BarItems.BarItem;
                            hook = steelParams.BarRecords[placement.BarRecordIndex].StartHookItem as RebarHooks.HookItem;
                            description.Steel = material.GetEntry().GetName();
                            description.BarSize = barItem.GetKey();
                            REXFamilyType family = converter.GetFamily(description, EElementType.I_ET_RebarBarType, EMaterial.I_MAT_REINFORCING_STEEL, ECategoryType.I_CT_REBAR);
                            barType = family as REXFamilyType_RebarBarType;
                            startHook = new REXFamilyType_RebarHook();
                            endHook = new REXFamilyType_RebarHook();
                        }

                        familyBuilder.ApplyStirrupHooks(detail, startHook, endHook);
                        // The last argument is true only for the Stirrups stage when the layout is
                        // not Default2.
                        familyBuilder.BuildStirrup(detail, barType, startHook, endHook, previousName, extension.GetBeamData().Concrete.LayoutKind != DesignModes.DesignMode.Default2 && stage == ReinforcementStage.Stirrups);
                        details.Add(detail);
                        previousName = detail.Identifier;
                    }
                }
            }

            // Each non-null row of stirrup zones becomes one list of segments; null zone entries
            // stay null in the list, so column positions still match the placements.
            if (reinforcement.StirrupZones != null)
            {
                for (int row = 0; row < reinforcement.StirrupZones.Length; row++)
                {
                    if (reinforcement.StirrupZones[row] != null)
                    {
                        var segments = new List<ExportItems.ContourSegments>();
                        for (int column = 0; column < reinforcement.StirrupZones[row].Length; column++)
                        {
                            ExportItems.ContourSegments segment = null;
                            if (reinforcement.StirrupZones[row][column] != null)
                            {
                                segment = new ExportItems.ContourSegments(reinforcement.StirrupZones[row][column]);
                            }

                            segments.Add(segment);
                        }

                        data.LoadCases.GetGrids().Add(segments);
                    }
                }
            }

            // Link zones are copied the same way into the extra grids, which OnRun reads through
            // the link placements.
            if (reinforcement.LinkZones != null)
            {
                for (int row = 0; row < reinforcement.LinkZones.Length; row++)
                {
                    if (reinforcement.LinkZones[row] != null)
                    {
                        var segments = new List<ExportItems.ContourSegments>();
                        for (int column = 0; column < reinforcement.LinkZones[row].Length; column++)
                        {
                            ExportItems.ContourSegments segment = null;
                            if (reinforcement.LinkZones[row][column] != null)
                            {
                                segment = new ExportItems.ContourSegments(reinforcement.LinkZones[row][column]);
                            }

                            segments.Add(segment);
                        }

                        data.LoadCases.GetExtraGrids().Add(segments);
                    }
                }
            }

            // The converter is closed after all families have been looked up, and the method
            // reports success.
            converter.Close();
            return true;
        }

        /// <summary>
        /// Returns the part of a path before its last backslash, for example folder\bars.dat gives
        /// folder. A path with no backslash, or with one only at index 0, is returned unchanged,
        /// and an empty path gives an empty string.
        /// </summary>
        private string GetDirectory(string path)
        {
            if (path.Length > 0)
            {
                int separator = path.LastIndexOf("\\");
                if (separator > 0)
                {
                    path = path.Substring(0, separator);
                }

                return path;
            }
            else
            {
                return "";
            }
        }

        /// <summary>
        /// Builds the section and support parameters for the calculators from the stored geometry
        /// and design data. The section, flanges and a four-point outline describe the cross
        /// section; support centres are chained from the widths and clear lengths; the stirrup
        /// layout decides the corner indices. UpdateSupports and OnRun both call it, so both work
        /// from the same data.
        /// </summary>
        private static GeometryParams BuildGeometryParams(BeamReinforcement.BeamReinforcementExtension extension)
        {
            GeometryParams geometryParams = default(GeometryParams);
            // Flange widths below this value count as zero, which changes the section kind used in
            // the calculation.
            double tolerance = 0.00001;
            geometryParams.section = extension.GetBeamData().SpanGeometry.Section;
            geometryParams.width = extension.GetBeamData().SpanGeometry.GeomBBeam;
            geometryParams.height = extension.GetBeamData().SpanGeometry.GeomHBeam;
            // For a flanged section, a zero left flange sets LshapeLeft and a zero right flange
            // then sets LshapeRight, so when both flanges are zero the result is LshapeRight.
            if (geometryParams.section != REX.DReinfBeam.eBeamSection.Rectangular)
            {
                geometryParams.flangeHeight = extension.GetBeamData().SpanGeometry.GeomH1;
                geometryParams.leftFlange = extension.GetBeamData().SpanGeometry.GeomL1;
                if (geometryParams.leftFlange < tolerance)
                {
                    geometryParams.section = REX.DReinfBeam.eBeamSection.LshapeLeft;
                }

                geometryParams.rightFlange = extension.GetBeamData().SpanGeometry.GeomL2;
                if (geometryParams.rightFlange < tolerance)
                {
                    geometryParams.section = REX.DReinfBeam.eBeamSection.LshapeRight;
                }
            }

            // Four x, y, z points of the web: top left, top right, bottom right, bottom left, with
            // y = 0 at the top; this is a different order from DataGeometry.OutlineContur.
            geometryParams.outline = new double[] {
                -0.5 * geometryParams.width,
                0,
                0,
                0.5 * geometryParams.width,
                0,
                0,
                0.5 * geometryParams.width,
                -geometryParams.height,
                0,
                -0.5 * geometryParams.width,
                -geometryParams.height,
                0
            };
            // bottomSide and topSide are point indices into this outline, and OnRun copies topSide
            // + 1 points from it because outlineInOrder is set.
            geometryParams.outlineInOrder = true;
            geometryParams.bottomSide = 1;
            geometryParams.topSide = 3;
            // Corner indices depend on the stirrup layout; any other layout leaves cornerIndices
            // at its default.
            if (extension.GetBeamData().Concrete.LayoutKind == DesignModes.DesignMode.ClosedStirrupGroups)
            {
                geometryParams.cornerIndices = new int[] { 1, 3 };
            }
            else if (extension.GetBeamData().Concrete.LayoutKind == DesignModes.DesignMode.PinStirrup)
            {
                geometryParams.cornerIndices = new int[] { 1 };
            }
            else if (extension.GetBeamData().Concrete.LayoutKind == DesignModes.DesignMode.Default2)
            {
                geometryParams.cornerIndices = new int[] { 2, 4 };
            }

            // The span count comes from the length of the span array, and the support arrays are
            // sized from the support width array, normally one longer.
            geometryParams.spanCount = extension.GetBeamData().SpanGeometry.GeomSpan.Length;
            geometryParams.supportPositions = new double[extension.GetBeamData().SpanGeometry.GeomSupp.Length];
            geometryParams.supportWidths = new double[extension.GetBeamData().SpanGeometry.GeomSupp.Length];
            geometryParams.supportTypes = REX.DReinfBeam.SolradexBeamSupport.GetSupportTypeFromConnectionType(extension.GetBeamData().SpanGeometry.GeomSuppConnect);
            geometryParams.supportConnections = extension.GetBeamData().SpanGeometry.GeomSuppConnect;
            double position;
            // Support centres are chained: start at half the first width, then add half the
            // current width, the clear span and half the next width. For widths 0.4, 0.3 and 0.4
            // with clear spans 5 and 6, the centres are 0.2, 5.55 and 11.9.
            position = 0.5 * extension.GetBeamData().SpanGeometry.GeomSupp[0];
            for (int support = 0; support < geometryParams.supportPositions.Length; support++)
            {
                geometryParams.supportPositions[support] = position;
                geometryParams.supportWidths[support] = extension.GetBeamData().SpanGeometry.GeomSupp[support];
                position = position + 0.5 * extension.GetBeamData().SpanGeometry.GeomSupp[support];
                // After the last support there is no clear span, so the chain stops and no index
                // past the width array is read.
                if (support < extension.GetBeamData().SpanGeometry.GeomSpanSupp.Length)
                {
                    position = position + extension.GetBeamData().SpanGeometry.GeomSpanSupp[support];
                    position = position + 0.5 * extension.GetBeamData().SpanGeometry.GeomSupp[support + 1];
                }
            }

            geometryParams.spanFlags = new bool[extension.GetBeamData().CrossSection.SpanFlags.Length];
            extension.GetBeamData().CrossSection.SpanFlags.CopyTo(geometryParams.spanFlags, 0);
            // Formwork-only mode follows the run context here; TryExportToRcad replaces it from
            // the settings before export.
            geometryParams.formworkOnly = (extension.ExtensionContext.Control.RunContext == "SOLRADEXFormwork");
            return geometryParams;
        }

        /// <summary>
        /// Returns the index of the first steel grade whose name equals steelName. If no grade
        /// matches, the loop ends with the index equal to the number of grades.
        /// </summary>
        private int FindSteelIndex(string steelName, ref BarDatabases.BarDatabaseAccess database)
        {
            int index = 0;
            for (int count = ((IBarNormDbAccess)database.SteelDb).SteelSize(); index < count; index++)
            {
                if (true == steelName.Equals(((IBarNormDbAccess)database.SteelDb).GetSteel(index)))
                {
                    break;
                }
            }

            return index;
        }

        /// <summary>
        /// Fills the stirrup parameters from the concrete and result data and registers one bar
        /// record for the stirrup bar. Per span it copies the offsets and end lengths, and it
        /// builds zone spacings and positions either from the fixed one-to-three-zone accessors or
        /// from the parsed custom terms.
        /// </summary>
        private void FillStirrupParameters(ref StirrupModels.StirrupParameters stirrupParams, ref SortedList<int, BarNorms.BarNormResult> diameters, BeamReinforcement.BeamReinforcementExtension extension, ref BarDatabases.BarDatabaseAccess database, ref int index)
        {
            BeamDesignData.ConcreteMaterial material = extension.GetBeamData().Concrete;
            stirrupParams.StirrupLayoutMode = material.LayoutKind;
            stirrupParams.ConcreteCover = material.MiddleSpacing;
            stirrupParams.LinkSpacing = material.LinkSpacing;
            // Takes the next record index and advances the shared counter, so this record is
            // numbered before any other in OnRun.
            stirrupParams.StirrupBarRecord = index++;
            BeamDesignData data = extension.GetBeamData();
            BarNorms.BarNormResult diameter;
            // Default2 builds the stirrup record with the bottom hook pair; every other layout
            // uses the top and side hooks.
            if (material.LayoutKind == DesignModes.DesignMode.Default2)
            {
                diameter = CreateBarNormResult(data.Concrete.SpanStirrups.GetEntry().GetName(), data.Concrete.SpanBarSet, data.Concrete.BottomGroup, data.Concrete.BottomSideGroup, ref database);
            }
            else
            {
                diameter = CreateBarNormResult(data.Concrete.SpanStirrups.GetEntry().GetName(), data.Concrete.SpanBarSet, data.Concrete.TopGroup, data.Concrete.SideGroup, ref database);
            }

            diameters.Add(stirrupParams.StirrupBarRecord, diameter);

            BeamDesignData.BeamResultSet results = extension.GetBeamData().ResultSet;

            // All per-span arrays are sized from the result set's span count, which OnSetDialogs
            // keeps equal to the host span count.
            stirrupParams.SpanOffsets = new double[results.SpanCount()];
            stirrupParams.SpanEndOffsets = new double[results.SpanCount()];
            stirrupParams.SpanZoneSpacings = new double[results.SpanCount()][];
            stirrupParams.SpanZonePositions = new double[results.SpanCount()][];
            stirrupParams.SpanIsCustom = new bool[results.SpanCount()];
            // Start and mid values are set only for a continuous beam, and end values only for a
            // cantilever; otherwise they keep their defaults.
            if (results.IsContinuous == true)
            {
                stirrupParams.StartDistance = results.StartDepth;
                stirrupParams.vz = results.MidDepth;
            }

            if (results.IsCantilever == true)
            {
                stirrupParams.EndDistance = results.EndDepth;
                stirrupParams.xqS5aOyWg = results.CoverAdjust;
            }

            for (int span = 0; span < results.SpanCount(); span++)
            {
                stirrupParams.SpanOffsets[span] = results.GetOffset(span);
                stirrupParams.SpanEndOffsets[span] = results.GetLength(span);

                List<int> counts;
                List<double> values;
                // The zone count depends on the span's bar kind: 1 to 3 for the fixed kinds, the
                // number of parsed terms for Custom, and 0 when parsing fails.
                int count = GetDistributionCount(results, span, out counts, out values);
                stirrupParams.SpanZoneSpacings[span] = new double[count];
                stirrupParams.SpanZonePositions[span] = new double[count];
                double startDiameter = material.SpanBarSet.GetDiameter();
                double endDiameter = material.EndBarSet.GetDiameter();
                stirrupParams.SpanIsCustom[span] = results.Kinds[span] == BarKind.Custom;
                for (int item = 0; item < count; item++)
                {
                    // Fixed kinds take zone item 0, 1 or 2 from the matching result accessors.
                    if (results.Kinds[span] != BarKind.Custom)
                    {
                        stirrupParams.SpanZoneSpacings[span][item] = GetDistributionValue(results, span, item);
                        stirrupParams.SpanZonePositions[span][item] = GetDistributionPosition(results, span, item);
                    }
                    else
                    {
                        // A custom term of count × value gives spacing = value and position =
                        // count × value. For 5 × 0.15 that is 0.75; ClosedStirrupGroups or
                        // Default2 adds the span bar diameter, 0.008, giving 0.758, and locked
                        // single-layer data adds half of 0.01 + 0.008, giving 0.767.
                        stirrupParams.SpanZoneSpacings[span][item] = values[item];
                        stirrupParams.SpanZonePositions[span][item] = counts[item] * values[item];

                        if (material.LayoutKind == DesignModes.DesignMode.ClosedStirrupGroups || material.LayoutKind == DesignModes.DesignMode.Default2)
                        {
                            stirrupParams.SpanZonePositions[span][item] = stirrupParams.SpanZonePositions[span][item] + startDiameter;
                        }

                        if (material.IsLocked == true && material.HasSecondLayer == false)
                        {
                            stirrupParams.SpanZonePositions[span][item] = stirrupParams.SpanZonePositions[span][item] + 0.5 * (endDiameter + startDiameter);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns the 1-based span whose support-centre interval contains the shape's centre, or 0
        /// when no interval does. The centre is the mean of entries 2 and 5 of the bounding box;
        /// with centres 0.2, 5.55 and 11.9, a centre of 7 gives span 2.
        /// </summary>
        private int GetSpanIndex(GeometryParams geometryParams, CurvedShapes.CurvedRebarShape shape)
        {
            double[] box = REXGeomUtilityBase.GetBoundaryBox(shape.GetBarData().BarPoints);
            double center = 0.5 * (box[2] + box[5]);
            for (int span = 0; span < geometryParams.spanCount; span++)
            {
                // Intervals include their left support and exclude their right one, so a centre
                // exactly on an inner support belongs to the span on its right.
                if (center >= geometryParams.supportPositions[span] && center < geometryParams.supportPositions[span + 1])
                {
                    return span + 1;
                }
            }

            return 0;
        }

        /// <summary>
        /// Returns the 1-based span of each bar position, after transforming the position to global
        /// coordinates and testing its z value against the support centres. Positions outside every
        /// interval are skipped, so the list can be shorter than the position list.
        /// </summary>
        private List<short> GetSpanIndices(GeometryParams geometryParams, RebarShapeLoad.RebarShape2 bar, TransformDbl transform)
        {
            List<short> spans = new List<short>();
            for (int item = 0; item < bar.AsReadOnlyPositions().Count; item++)
            {
                double[] point = bar.AsReadOnlyPositions()[item].ToArray();
                point = REXGeomUtilityBase.TransformSinglePt2Global(point, transform);
                for (int span = 0; span < geometryParams.spanCount; span++)
                {
                    if (point[2] >= geometryParams.supportPositions[span] && point[2] < geometryParams.supportPositions[span + 1])
                    {
                        spans.Add((short)(span + 1));
                        break;
                    }
                }
            }

            return spans;
        }

        /// <summary>
        /// Fills the shrinkage parameters and registers two records: the end bar with both hooks
        /// from TopBarGroup, then the end-section bar with no hooks. The end-section index becomes
        /// barParams.SideBarIndex in OnRun.
        /// </summary>
        private void FillShrinkageParameters(ref ShrinkageModels.ShrinkageParams shrinkageParams, ref SortedList<int, BarNorms.BarNormResult> diameters, BeamReinforcement.BeamReinforcementExtension extension, ref BarDatabases.BarDatabaseAccess database, ref int index)
        {
            BeamDesignData.ConcreteMaterial material = extension.GetBeamData().Concrete;
            // The end section is switched on by the IsLocked flag, and a single layer means the
            // second layer is absent.
            shrinkageParams.EndSectionOn = material.IsLocked;
            shrinkageParams.SingleLayer = !material.HasSecondLayer;
            shrinkageParams.BarSpacing = material.LinkSpacing;
            BarNorms.BarNormResult diameter;
            shrinkageParams.EndBarRecord = index++;
            diameter = CreateBarNormResult(material.EndStirrups.GetEntry().GetName(), material.EndBarSet, material.TopBarGroup, material.TopBarGroup, ref database);
            diameters.Add(shrinkageParams.EndBarRecord, diameter);
            shrinkageParams.EndSectionBarRecord = index++;
            // The null hooks leave both hook angles at 0 degrees in CreateBarNormResult, and the
            // hook lengths are looked up for that angle.
            diameter = CreateBarNormResult(material.EndStirrups.GetEntry().GetName(), material.EndBarSet, null, null, ref database);
            diameters.Add(shrinkageParams.EndSectionBarRecord, diameter);
        }

        /// <summary>
        /// Returns the spacing of zone 0, 1 or 2 of a span from the result set, and 0 for any other
        /// zone index.
        /// </summary>
        private double GetDistributionValue(BeamDesignData.BeamResultSet results, int span, int item)
        {
            switch (item)
            {
                case 0:
                    return results.GetPrimaryArea(span);
                case 1:
                    return results.GetSpecialArea(span);
                case 2:
                    return results.GetExtraArea(span);
                default:
                    return 0;
            }
        }

        /// <summary>
        /// Returns the position of zone 0, 1 or 2 of a span, matching the zone order of
        /// GetDistributionValue, and 0 for any other index.
        /// </summary>
        private double GetDistributionPosition(BeamDesignData.BeamResultSet results, int span, int item)
        {
            switch (item)
            {
                case 0:
                    return results.GetClearDepth(span);
                case 1:
                    return results.GetAnchoredDepth(span);
                case 2:
                    return results.GetAdjustedPitch(span);
                default:
                    return 0;
            }
        }

        /// <summary>
        /// Returns how many stirrup zones a span has. The out lists always start empty and receive
        /// the parsed counts and values only for Custom, where the term count is returned, or 0
        /// when TryParseTerms fails. Unlisted kinds count as 1.
        /// </summary>
        private int GetDistributionCount(BeamDesignData.BeamResultSet results, int span, out List<int> counts, out List<double> values)
        {
            counts = new List<int>();
            values = new List<double>();
            switch (results.Kinds[span])
            {
                case BarKind.One:
                    return 1;
                case BarKind.Two:
                    return 2;
                case BarKind.Three:
                    return 3;
                case BarKind.Custom:
                    if (results.TryParseTerms(results.BarNames[span], out counts, out values))
                    {
                        return counts.Count;
                    }
                    else
                    {
                        return 0;
                    }

                default:
                    return 1;
            }
        }

        /// <summary>
        /// Fills the main top and bottom bar parameters and registers one record for each. With
        /// bars per span, every span gets start and end offsets but all spans share a single record
        /// index; otherwise one entry covers the whole beam.
        /// </summary>
        private void FillTopBarParameters(ref BarModels.BarParameters barParams, ref SortedList<int, BarNorms.BarNormResult> diameters, GeometryParams geometryParams, BeamReinforcement.BeamReinforcementExtension extension, ref BarDatabases.BarDatabaseAccess database, ref int index)
        {
            BeamDesignData.SectionData section = extension.GetBeamData().Shear;
            BeamDesignData data = extension.GetBeamData();
            // Bars per span is used only when the section has stirrups and the beam has more than
            // one span.
            barParams.BarsPerSpan = section.HasStirrups && extension.GetBeamData().SpanGeometry.GeomNumberSpan > 1;
            barParams.BottomBarCount = section.Order;

            BarNorms.BarNormResult diameter;
            if (barParams.BarsPerSpan)
            {
                barParams.TopBarIndexes = new int[geometryParams.spanCount];
                barParams.TopBarStartOffsets = new double[geometryParams.spanCount];
                barParams.TopBarEndOffsets = new double[geometryParams.spanCount];
                // One index is taken for all spans, so the diameters list gets a single entry
                // under TopBarIndexes[0].
                int first = index++;
                for (int span = 0; span < geometryParams.spanCount; span++)
                {
                    barParams.TopBarIndexes[span] = first;
                    // The first span starts at the section's start offset, the last span ends at
                    // its end offset, and every inner span end uses SpacingOffset. With 3 spans
                    // the starts are start, spacing, spacing and the ends are spacing, spacing,
                    // end.
                    if (span == 0)
                    {
                        barParams.TopBarStartOffsets[span] = section.BottomStartOffset;
                    }
                    else
                    {
                        barParams.TopBarStartOffsets[span] = section.SpacingOffset;
                    }

                    if (span == geometryParams.spanCount - 1)
                    {
                        barParams.TopBarEndOffsets[span] = section.BottomEndOffset;
                    }
                    else
                    {
                        barParams.TopBarEndOffsets[span] = section.SpacingOffset;
                    }
                }
            }
            else
            {
                barParams.TopBarIndexes = new int[] { index++ };
                barParams.TopBarStartOffsets = new double[] { section.BottomStartOffset };
                barParams.TopBarEndOffsets = new double[] { section.BottomEndOffset };
            }

            diameter = CreateBarNormResult(data.Shear.TopBarInfo.GetEntry().GetName(), data.Shear.TopBarItem, data.Shear.TopSection, data.Shear.TopSection, ref database);
            diameters.Add(barParams.TopBarIndexes[0], diameter);
            // TopBarCount comes from section.Index and BottomBarCount from section.Order;
            // FillSideBarParameters divides by these counts minus one.
            barParams.TopBarCount = section.Index;
            if (barParams.BarsPerSpan)
            {
                barParams.BottomBarIndexes = new int[geometryParams.spanCount];
                barParams.BottomBarStartOffsets = new double[geometryParams.spanCount];
                barParams.BottomBarEndOffsets = new double[geometryParams.spanCount];
                // The bottom bars follow the same per-span scheme as the top bars, with their own
                // single record index.
                int first = index++;
                for (int span = 0; span < geometryParams.spanCount; span++)
                {
                    barParams.BottomBarIndexes[span] = first;
                    if (span == 0)
                    {
                        barParams.BottomBarStartOffsets[span] = section.TopStartOffset;
                    }
                    else
                    {
                        barParams.BottomBarStartOffsets[span] = section.SpacingOffset;
                    }

                    if (span == geometryParams.spanCount - 1)
                    {
                        barParams.BottomBarEndOffsets[span] = section.Depth;
                    }
                    else
                    {
                        barParams.BottomBarEndOffsets[span] = section.SpacingOffset;
                    }
                }
            }
            else
            {
                barParams.BottomBarIndexes = new int[] { index++ };
                barParams.BottomBarStartOffsets = new double[] { section.TopStartOffset };
                barParams.BottomBarEndOffsets = new double[] { section.Depth };
            }

            diameter = CreateBarNormResult(data.Shear.BottomBarInfo.GetEntry().GetName(), data.Shear.BottomBarItem, data.Shear.StirrupSection, data.Shear.StirrupSection, ref database);
            diameters.Add(barParams.BottomBarIndexes[0], diameter);
        }

        /// <summary>
        /// Fills the additional bottom and top bars and registers one record per entry. Entries 0
        /// to spanCount are spans and the last support; the top arrays also hold spanCount side
        /// entries after them. For 2 spans the bottom arrays have 3 slots and the top arrays 5,
        /// with side bars at 3 and 4.
        /// </summary>
        private void FillSideBarParameters(ref BarModels.BarParameters barParams, ref SortedList<int, BarNorms.BarNormResult> diameters, GeometryParams geometryParams, BeamReinforcement.BeamReinforcementExtension extension, ref BarDatabases.BarDatabaseAccess database, ref int index)
        {
            BeamDesignData.SpanArrays auxSpans = extension.GetBeamData().AuxSpanData;
            BeamDesignData.SpanArrays spans = extension.GetBeamData().SpanData;
            BeamDesignData.ConcreteMaterial material = extension.GetBeamData().Concrete;

            int spanCount = geometryParams.spanCount;
            barParams.AdditionalBottomBarStartOffsets = new double[spanCount + 1];
            barParams.AdditionalBottomBarEndOffsets = new double[spanCount + 1];
            barParams.AdditionalBottomBarIndexes = new int[spanCount + 1];
            barParams.AdditionalBottomBarCounts = new int[spanCount + 1];
            barParams.AdditionalTopBarStartOffsets = new double[spanCount + 1 + spanCount];
            barParams.AdditionalTopBarEndOffsets = new double[spanCount + 1 + spanCount];
            barParams.AdditionalTopBarIndexes = new int[spanCount + 1 + spanCount];
            barParams.AdditionalTopBarCounts = new int[spanCount + 1 + spanCount];
            // Each iteration registers one bottom record and then one top record, which keeps the
            // record keys consecutive.
            for (int item = 0; item < spanCount + 1; item++)
            {
                if (item == 0)
                {
                    // The first entry runs from the support plate offset, raised to 0 if it is
                    // negative, to the wall position less the middle spacing.
                    barParams.AdditionalBottomBarStartOffsets[item] = auxSpans.GetOffsetSupportPlateSup2(item);
                    barParams.AdditionalBottomBarEndOffsets[item] = auxSpans.GetXWall(item) - material.MiddleSpacing;
                    if (barParams.AdditionalBottomBarStartOffsets[item] < 0)
                    {
                        barParams.AdditionalBottomBarStartOffsets[item] = 0;
                    }
                }
                else if (item == spanCount)
                {
                    // The last entry runs from the beam position less the middle spacing to the
                    // beam offset, raised to 0 if it is negative.
                    barParams.AdditionalBottomBarStartOffsets[item] = auxSpans.GetXBeam(item) - material.MiddleSpacing;
                    barParams.AdditionalBottomBarEndOffsets[item] = auxSpans.Get_beamOffset(item);
                    if (barParams.AdditionalBottomBarEndOffsets[item] < 0)
                    {
                        barParams.AdditionalBottomBarEndOffsets[item] = 0;
                    }
                }
                else
                {
                    barParams.AdditionalBottomBarStartOffsets[item] = auxSpans.GetXBeam(item);
                    barParams.AdditionalBottomBarEndOffsets[item] = auxSpans.GetXWall(item);
                }

                // Entries below spanCount take their bar data from the span sets at the same
                // index; the last entry takes it from the bottom sets at index − 1.
                barParams.AdditionalBottomBarIndexes[item] = index++;
                if (item < spanCount)
                {
                    // under span
                    BarNorms.BarNormResult diameter = CreateBarNormResult(auxSpans.SpanStirrupSets[item].GetEntry().GetName(), auxSpans.SpanBarSets[item], auxSpans.SpanBarGroups[item], auxSpans.SpanBarGroups[item], ref database);
                    diameters.Add(barParams.AdditionalBottomBarIndexes[item], diameter);
                    // Bar counts are shared across the layer count minus one with integer
                    // division: 6 bars over a count of 4 give 6 / 3 = 2, and 7 bars also give 2. A
                    // span without bars gets 0.
                    barParams.AdditionalBottomBarCounts[item] = auxSpans.SpanHasBars[item] ? auxSpans.SpanBarCounts[item] / (barParams.BottomBarCount - 1) : 0;
                }
                else
                {
                    // over support
                    BarNorms.BarNormResult diameter = CreateBarNormResult(auxSpans.BottomStirrupSets[item - 1].GetEntry().GetName(), auxSpans.BottomBarSets[item - 1], auxSpans.BottomBarGroups[item - 1], auxSpans.BottomBarGroups[item - 1], ref database);
                    diameters.Add(barParams.AdditionalBottomBarIndexes[item], diameter);
                    barParams.AdditionalBottomBarCounts[item] = auxSpans.BottomHasBars[item - 1] ? auxSpans.BottomBarCounts[item - 1] / (barParams.BottomBarCount - 1) : 0;
                }

                // The top entries repeat the bottom scheme with the main span arrays instead of
                // the auxiliary ones.
                if (item == 0)
                {
                    barParams.AdditionalTopBarStartOffsets[item] = spans.GetOffsetSupportPlateSup2(item);
                    barParams.AdditionalTopBarEndOffsets[item] = spans.GetXWall(item) - material.MiddleSpacing;
                    if (barParams.AdditionalTopBarStartOffsets[item] < 0)
                    {
                        barParams.AdditionalTopBarStartOffsets[item] = 0;
                    }
                }
                else if (item == spanCount)
                {
                    barParams.AdditionalTopBarStartOffsets[item] = spans.GetXBeam(item) - material.MiddleSpacing;
                    barParams.AdditionalTopBarEndOffsets[item] = spans.Get_beamOffset(item);
                    if (barParams.AdditionalTopBarEndOffsets[item] < 0)
                    {
                        barParams.AdditionalTopBarEndOffsets[item] = 0;
                    }
                }
                else
                {
                    barParams.AdditionalTopBarStartOffsets[item] = spans.GetXBeam(item);
                    barParams.AdditionalTopBarEndOffsets[item] = spans.GetXWall(item);
                }

                barParams.AdditionalTopBarIndexes[item] = index++;
                if (item < spanCount)
                {
                    // under span
                    BarNorms.BarNormResult diameter = CreateBarNormResult(spans.SpanStirrupSets[item].GetEntry().GetName(), spans.SpanBarSets[item], spans.SpanBarGroups[item], spans.SpanBarGroups[item], ref database);
                    diameters.Add(barParams.AdditionalTopBarIndexes[item], diameter);
                    // Top counts are divided by TopBarCount − 1 in the same way.
                    barParams.AdditionalTopBarCounts[item] = spans.SpanHasBars[item] ? spans.SpanBarCounts[item] / (barParams.TopBarCount - 1) : 0;
                }
                else
                {
                    // over support
                    BarNorms.BarNormResult diameter = CreateBarNormResult(spans.BottomStirrupSets[item - 1].GetEntry().GetName(), spans.BottomBarSets[item - 1], spans.BottomBarGroups[item - 1], spans.BottomBarGroups[item - 1], ref database);
                    diameters.Add(barParams.AdditionalTopBarIndexes[item], diameter);
                    barParams.AdditionalTopBarCounts[item] = spans.BottomHasBars[item - 1] ? spans.BottomBarCounts[item - 1] / (barParams.TopBarCount - 1) : 0;
                }
            }

            // Side entries follow the support and span entries in the top arrays and use the left
            // and right beam offsets of each span.
            int sideStart = spanCount + 1;
            for (int item = 0; item < spanCount; item++)
            {
                barParams.AdditionalTopBarStartOffsets[sideStart + item] = spans.GetBeamOffsetLeft(item);
                barParams.AdditionalTopBarEndOffsets[sideStart + item] = spans.GetBeamOffsetRight(item);
                barParams.AdditionalTopBarIndexes[sideStart + item] = index++;
                BarNorms.BarNormResult diameter = CreateBarNormResult(spans.BottomStirrupSets[item].GetEntry().GetName(), spans.BottomBarSets[item], spans.BottomBarGroups[item], spans.BottomBarGroups[item], ref database);
                diameters.Add(barParams.AdditionalTopBarIndexes[sideStart + item], diameter);
                barParams.AdditionalTopBarCounts[sideStart + item] = spans.SideHasBars[item] ? spans.SideBarCounts[item] / (barParams.TopBarCount - 1) : 0;
            }
        }

        /// <summary>
        /// Builds one bar record: the diameter from the bar, hook angles in degrees when hooks are
        /// given, and bend diameters and hook lengths from the bar database for the steel grade and
        /// surface type.
        /// </summary>
        private BarNorms.BarNormResult CreateBarNormResult(string steelName, BarItems.BarItem bar, RebarHooks.HookItem startHook, RebarHooks.HookItem endHook, ref BarDatabases.BarDatabaseAccess database)
        {
            BarNorms.BarNormResult result = default(BarNorms.BarNormResult);
            result.BarDiameter = bar.GetDiameter();
            // A null hook leaves its angle at the default 0.
            if (null != startHook)
            {
                result.StartHookDegrees = AngleConversion.AngleConverter.ToDegrees(startHook.GetAngle());
            }

            if (null != endHook)
            {
                result.EndHookDegrees = AngleConversion.AngleConverter.ToDegrees(endHook.GetAngle());
            }

            result.SteelName = steelName;
            result.Bar = bar;
            result.StartHookItem = startHook;
            result.EndHookItem = endHook;
            int steelIndex = FindSteelIndex(result.SteelName, ref database);
            // A steel is treated as ribbed when its first diameter is not marked plain, and the
            // database tables use that flag.
            bool isRibbed = 0 == ((IBarNormDbAccess)database.SteelDb).GetSteelDiam_IsPlain(steelIndex, 0);
            // Both bend values and the start hook length are computed with the start hook angle;
            // only the end hook length uses the end angle.
            result.BarHookBendDiameter = database.GetBendLength(result.SteelName, isRibbed, result.BarDiameter, result.StartHookDegrees);
            result.BarBendDiameter = database.GetBendLength(result.SteelName, isRibbed, result.BarDiameter, result.StartHookDegrees);
            result.StartHookLength = database.GetHookLength(result.SteelName, isRibbed, result.BarDiameter, result.StartHookDegrees);
            result.EndHookLength = database.GetHookLength(result.SteelName, isRibbed, result.BarDiameter, result.EndHookDegrees);
            return result;
        }

        /// <summary>
        /// Reads the bars already on the host beam into design objects. The transform maps local x
        /// to global y, local y to global z and local z to global x. Its origin sits half the width
        /// across and at the full height, shifted along x when the first support has a connection
        /// flag.
        /// </summary>
        private static bool ReadExistingBars(BeamReinforcement.BeamReinforcementExtension extension, GeometryParams geometryParams, DataGeometry geometry, out List<HookModels.BarHookData> hooks, out List<PlacementModels.RebarPlacement> placements, out List<List<BarGroups.BarGroup>> groups, out List<NamedItems.NamedItem> materials, out List<CurvedShapes.CurvedRebarShape> shapes, out List<DetailModels.DetailInfo> details)
        {
            TransformDbl transform = new TransformDbl();
            transform.BasisX = new double[] {
                0,
                1,
                0
            };
            transform.BasisY = new double[] {
                0,
                0,
                1
            };
            transform.BasisZ = new double[] {
                1,
                0,
                0
            };
            if (((SupportTypes.SupportConnectFlags[])geometryParams.supportConnections)[0] != SupportTypes.SupportConnectFlags.None)
            {
                transform.Origin = new double[] {
                    -geometry.OutlineContur[2],
                    0.5 * geometryParams.width,
                    geometryParams.height
                };
            }
            else
            {
                transform.Origin = new double[] {
                    0,
                    0.5 * geometryParams.width,
                    geometryParams.height
                };
            }

            return ReadExistingBarsWithTransform(extension, geometryParams, geometry, transform, out hooks, out placements, out groups, out materials, out shapes, out details);
        }

        /// <summary>
        /// Reads the host bars through a settings-aware import session, groups them, and converts
        /// the groups into hooks, placements, bar groups, shapes and details in the given frame.
        /// The out lists are always created, and they stay empty when the beam has no bars.
        /// </summary>
        private static bool ReadExistingBarsWithTransform(BeamReinforcement.BeamReinforcementExtension extension, GeometryParams geometryParams, DataGeometry geometry, TransformDbl transform, out List<HookModels.BarHookData> hooks, out List<PlacementModels.RebarPlacement> placements, out List<List<BarGroups.BarGroup>> groups, out List<NamedItems.NamedItem> materials, out List<CurvedShapes.CurvedRebarShape> shapes, out List<DetailModels.DetailInfo> details)
        {
            ImportSession session = new ImportSession();
            IRConcrBeam beam = (IRConcrBeam)session.GetSelectedBeam();
            IRConcrSteel steel = beam.Steel;
            // A second session is created with settings that name the longitudinal and transverse
            // steels, because the converter needs those settings.
            REX.Common.Robot.RobotReinfSettings settings = new REX.Common.Robot.RobotReinfSettings();
            settings.LongSteelName = steel.get_SelectedName(IRConcrSteelType.I_CST_LONGITUDINAL);
            settings.TranSteelName = steel.get_SelectedName(IRConcrSteelType.I_CST_TRANSVERSAL);
            session = new ImportSession((RobotApplication)extension.Robot.RobotApplication, settings);
            butl.RCReinforcement beamReinforcement = (butl.RCReinforcement)beam.Reinforcement;
            butl.RCReinforcingBars bars = beamReinforcement.Bars;
            hooks = new List<HookModels.BarHookData>();
            placements = new List<PlacementModels.RebarPlacement>();
            groups = new List<List<BarGroups.BarGroup>>();
            materials = new List<NamedItems.NamedItem>();
            shapes = new List<CurvedShapes.CurvedRebarShape>();
            details = new List<DetailModels.DetailInfo>();
            if (bars.Count > 0)
            {
                // Progress gets one step per host bar plus 8.
                extension.System.SystemBase.Tools.Prograss.Steps = bars.Count + 8;
                // Two materials are listed, transverse steel first and longitudinal second, with
                // the strengths from the settings.
                var steelItem = new NamedItems.NamedItem();
                steelItem.SteelStrength = settings.TranSteelStrength;
                steelItem.SetName(settings.TranSteelName);
                materials.Add(steelItem);
                steelItem = new NamedItems.NamedItem();
                steelItem.SteelStrength = settings.LongSteelStrength;
                steelItem.SetName(settings.LongSteelName);
                materials.Add(steelItem);
                extension.System.SystemBase.Tools.Prograss.Step();
                var groupBuilder = new RebarGrouping.RebarGroupBuilder();
                List<RebarShapeLoad.RebarShape2> rebarGroups = groupBuilder.BuildGroups(beamReinforcement, (IRConcrReinforcingBars)bars);
                REX.Common.Robot.Reinforcement.eRobotRnfShapeCode shapeCode = session.GetShapeCode();
                var reader = new RebarShapeConverter(shapeCode, settings, transform);

                // The converter fills all out lists at once from the grouped bars.
                reader.Convert(ref rebarGroups, out hooks, out placements, out groups, out shapes, out details);

                extension.System.SystemBase.Tools.Prograss.Step();
            }

            // The result is whether the beam has any bars, read again from the host.
            return beam.Reinforcement.Bars.Count > 0;
        }

        /// <summary>
        /// Loads the host beam's existing bars into the anchorage data and enables it when bars
        /// were found. Shapes become loads with an empty support group each, details become nodes,
        /// and groups become elements. Hook data and placements are copied in only when their
        /// counts match, so items are paired by index.
        /// </summary>
        public static bool ApplyReinforcement(BeamReinforcement.BeamReinforcementExtension extension, ImportSession session, DataGeometry geometry, ref BeamDesignData.AnchorageData anchorage)
        {
            GeometryParams geometryParams = BuildGeometryParams(extension);
            List<HookModels.BarHookData> hooks;
            List<PlacementModels.RebarPlacement> placements;
            List<List<BarGroups.BarGroup>> groups;
            List<CurvedShapes.CurvedRebarShape> shapes;
            List<DetailModels.DetailInfo> details;
            List<NamedItems.NamedItem> materials;
            // Enabled exactly when the beam has at least one bar; the lists below are filled only
            // in that case.
            anchorage.SetEnabled(ReadExistingBars(extension, geometryParams, geometry, out hooks, out placements, out groups, out materials, out shapes, out details));

            if (anchorage.IsEnabled() == true)
            {
                anchorage.SetEnabled(true);
                // Loads and supports are added in pairs, so BuildBarTable can look up the support
                // of each load by the same index.
                foreach (CurvedShapes.CurvedRebarShape shape in shapes)
                {
                    anchorage.GetLoads().Add(shape);
                    anchorage.GetSupports().Add(new ExportItems.ContourSegments());
                }

                foreach (DetailModels.DetailInfo detail in details)
                {
                    anchorage.GetNodes().Add(detail);
                }

                foreach (List<BarGroups.BarGroup> group in groups)
                {
                    var segments = new ExportItems.ContourSegments(group.ToArray());
                    anchorage.GetElements().Add(segments);
                }

                // copy rebar coordinates
                if (anchorage.GetLoads().Count == hooks.Count)
                {
                    // Each hook record replaces the bar info of the load at the same index.
                    for (int item = 0; item < hooks.Count; item++)
                    {
                        HookModels.BarHookData hook = hooks[item];
                        anchorage.GetLoads()[item].SetBarInfo(hook);
                    }
                }

                if (anchorage.GetNodes().Count == placements.Count)
                {
                    for (int item = 0; item < placements.Count; item++)
                    {
                        PlacementModels.RebarPlacement placement = placements[item];
                        // Every placement gets the distribution direction (0, 0, 1) before it is
                        // set on its node.
                        double[] direction = new double[]
                        {
                            0,
                            0,
                            1
                        };
                        placement.DistributionDirection = direction;
                        anchorage.GetNodes()[item].SetRBSGeneratorParam(placement);
                    }
                }
            }

            // Returns the same enabled state that ReadExistingBars set.
            return anchorage.IsEnabled();
        }

        /// <summary>
        /// Rebuilds the calculation table from the anchorage data, one entry per imported
        /// longitudinal bar and per imported stirrup, and returns whether the anchorage data was
        /// enabled. Each entry records identifier, label, size key, steel grade, total bar count
        /// and a representative spacing.
        /// </summary>
        public bool BuildBarTable(string barLabel, string stirrupLabel)
        {
            var extension = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;
            BeamDesignData data = extension.GetBeamData();
            // The cache is cleared when it exists and created when it does not, so the entries
            // never carry over from an earlier call.
            if (null != data.Calculations)
            {
                data.Calculations.Entries.Clear();
            }
            else
            {
                data.Calculations = new BeamDesignData.CalculationCache();
            }

            if (null != data.Anchorage && true == data.Anchorage.IsEnabled())
            {
                // longitudinal bars
                if (data.Anchorage.GetLoads().Count > 0)
                {
                    // Longitudinal entries come from the loads.
                    for (int item = 0; item < data.Anchorage.GetLoads().Count; item++)
                    {
                        CurvedShapes.CurvedRebarShape shape = data.Anchorage.GetLoads()[item];
                        var entry = new BeamDesignData.Descriptor();
                        entry.Value = shape.Identifier;
                        entry.Label = barLabel;
                        // The size starts as the diameter in millimetres, so 0.012 m gives 12. It
                        // is replaced by the key of a catalogue bar within 0.001 m whose materials
                        // include the steel grade; break leaves only the material loop, so a later
                        // matching bar still replaces it.
                        double diameter = shape.GetBarData().ShapeDiameter * 1000;
                        entry.Category = diameter.ToString();
                        string steelName = shape.GetBarData().SteelGrade;
                        diameter = shape.GetBarData().ShapeDiameter;
                        foreach (BarItems.BarItem bar in data.Results.GetSections())
                        {
                            if (Math.Abs(bar.GetDiameter() - diameter) < 0.001)
                            {
                                foreach (RebarMaterials.MaterialItem material in bar.GetMaterials())
                                {
                                    if (material.GetEntry().GetName() == steelName)
                                    {
                                        entry.Category = bar.GetKey();
                                        break;
                                    }
                                }
                            }
                        }

                        entry.Key = steelName;
                        // With support groups, Priority adds up all bar counts and Weight takes
                        // the first group's spacing; without them, the entry counts one bar with
                        // zero spacing.
                        if (item < data.Anchorage.GetSupports().Count && null != data.Anchorage.GetSupports()[item] && data.Anchorage.GetSupports()[item].GetCount() > 0)
                        {
                            BarGroups.BarGroup[] barGroups = data.Anchorage.GetSupports()[item].GetGroups();
                            for (int group = 0; group < data.Anchorage.GetSupports()[item].GetCount(); group++)
                            {
                                entry.Priority += barGroups[group].BarCount;
                            }

                            entry.Weight = barGroups[0].Spacing;
                        }
                        else
                        {
                            entry.Priority = 1;
                            entry.Weight = 0;
                        }

                        data.Calculations.Entries.Add(entry);
                    }
                }

                // transverse stirrups
                if (data.Anchorage.GetNodes().Count > 0)
                {
                    // Stirrup entries come from the nodes and their matching elements, using the
                    // same size lookup.
                    for (int item = 0; item < data.Anchorage.GetNodes().Count; item++)
                    {
                        DetailModels.DetailInfo detail = data.Anchorage.GetNodes()[item];
                        var entry = new BeamDesignData.Descriptor();
                        entry.Value = detail.Identifier;
                        entry.Label = stirrupLabel;
                        double diameter = detail.GetPlacement().ShapeDiameter * 1000;
                        entry.Category = diameter.ToString();
                        string steelName = detail.GetPlacement().SteelGrade;
                        diameter = detail.GetPlacement().ShapeDiameter;
                        foreach (BarItems.BarItem bar in data.Results.GetSections())
                        {
                            if (Math.Abs(bar.GetDiameter() - diameter) < 0.001)
                            {
                                foreach (RebarMaterials.MaterialItem material in bar.GetMaterials())
                                {
                                    if (material.GetEntry().GetName() == steelName)
                                    {
                                        entry.Category = bar.GetKey();
                                        break;
                                    }
                                }
                            }
                        }

                        entry.Key = steelName;
                        if (data.Anchorage.GetElements()[item] != null && data.Anchorage.GetElements()[item].GetCount() > 0)
                        {
                            BarGroups.BarGroup[] barGroups = data.Anchorage.GetElements()[item].GetGroups();
                            for (int group = 0; group < data.Anchorage.GetElements()[item].GetCount(); group++)
                            {
                                entry.Priority += barGroups[group].BarCount;
                            }

                            int middle;
                            // The representative spacing comes from a middle group at round(length
                            // / 2.05): 1 group gives 0, 2 give 1, 3 give 1 and 5 give 2; an index
                            // out of range falls back to 0.
                            middle = (int)Math.Round(barGroups.Length / 2.05);
                            if (middle < 0 || middle > barGroups.Length - 1)
                            {
                                middle = 0;
                            }

                            entry.Weight = barGroups[middle].Spacing;
                        }
                        else
                        {
                            entry.Priority = 1;
                            entry.Weight = 0;
                        }

                        data.Calculations.Entries.Add(entry);
                    }
                }

                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Always replaces reinfSettings; only in the RCad run context does it read them from the
        /// host context, fill in names, set the reinforcement-object flag and write them back.
        /// Returns whether that context was active.
        /// </summary>
        private bool SetupReinfSettings(BeamReinforcement.BeamReinforcementExtension extension, bool hasData)
        {
            reinfSettings = new REX.Common.Robot.RobotReinfSettings();
            if (extension.ExtensionContext.Control.RunContext == "RCad")
            {
                REXContext context = ThisExtension.ThisApplication.Context2;
                reinfSettings.Read(ref context);
                reinfSettings.BarDbName = extension.GetBeamData().DesignNote;
                reinfSettings.ShapeDbName = extension.GetBeamData().SourceName;
                reinfSettings.ReinfCode = extension.GetBeamData().Remarks;
                // The culture name is cleared before the settings are written back to the context.
                reinfSettings.CultureInfoName = "";

                // The beam is marked as a reinforcement object only when saved data exists and
                // either the stored bar data or the imported anchorage is enabled.
                if (true == hasData && (true == extension.GetBeamData().LoadCases.GetEnabled() || true == extension.GetBeamData().Anchorage.IsEnabled()))
                {
                    reinfSettings.IsReinfObject = true;
                }
                else
                {
                    reinfSettings.IsReinfObject = false;
                }

                reinfSettings.Write(ref context);
                // With no saved data, the stored bar data is disabled after the settings are
                // written.
                if (false == hasData)
                {
                    extension.GetBeamData().LoadCases.SetEnabled(false);
                }

                return true;
            }

            return false;
        }

        /// <summary>
        /// In the RCad run context it shows progress, reads the settings, and passes all design
        /// parameters and the reinforcement object to the drawing export under fixed keys, then
        /// returns true. In any other context it returns false and OnRun writes the bars to the
        /// host.
        /// </summary>
        private bool TryExportToRcad(GeometryParams geometryParams, StirrupModels.StirrupParameters stirrupParams, BarModels.BarParameters barParams, ShrinkageModels.ShrinkageParams shrinkageParams, ExportModels.ReinforcementObject reinforcement, REX.Common.Robot.RobotReinfSettings settings, BeamReinforcement.BeamReinforcementExtension extension)
        {
            if (extension.ExtensionContext.Control.RunContext == "RCad")
            {
                extension.System.SystemBase.Tools.Prograss.Show(0);
                extension.System.SystemBase.Tools.Prograss.Header = Texts.ProgressHeader();
                extension.System.SystemBase.Tools.Prograss.Text = Texts.ProgressGenerated();
                REXContext context = ThisExtension.ThisApplication.Context2;
                settings.Read(ref context);
                var parameters = new SortedList();
                // Formwork-only mode is taken from the settings here, replacing the value
                // BuildGeometryParams derived from the run context.
                geometryParams.formworkOnly = settings.FormworkOnly;
                // The export looks these objects up by their key strings, so the keys have to stay
                // as written.
                parameters.Add("GEOMPARAM", geometryParams);
                parameters.Add("STIRPARAM", stirrupParams);
                parameters.Add("BARPARAM", barParams);
                parameters.Add("SHRINKPARAM", shrinkageParams);
                parameters.Add("REINFOBJ", reinforcement);

                var export = new RcadDrawingExport.DrawingExportExtension(extension);
                export.ExportToRcad(parameters);
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Reports success without changing any data.
        /// </summary>
        bool ExtensionCommands.IRebarExtension.OnClear()
        {
            return true;
        }

        /// <summary>
        /// Resets the seven design models, including ExtraSpans, which OnDataLoaded does not reset.
        /// </summary>
        void ExtensionCommands.IRebarExtension.OnDataBack()
        {
            var extension = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;
            extension.GetBeamData().Geometry.Reset();
            extension.GetBeamData().Concrete.Reset();
            extension.GetBeamData().ResultSet.Reset();
            extension.GetBeamData().Shear.Reset();
            extension.GetBeamData().SpanData.Reset();
            extension.GetBeamData().AuxSpanData.Reset();
            extension.GetBeamData().ExtraSpans.Reset();
        }

        /// <summary>
        /// Stage order matters: CreateFamilies loops from TopLongitudinal to SideBars and then from
        /// Stirrups to Ties by numeric value.
        /// </summary>
        private enum ReinforcementStage
        {
            TopLongitudinal = 0,
            BottomLongitudinal = 1,
            TopSupport = 2,
            BottomSupport = 3,
            SideBars = 4,
            Stirrups = 5,
            Ties = 6,
        }
    }
}
