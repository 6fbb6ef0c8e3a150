/*
 * Runs, clears and reloads column reinforcement data that moves between Revit, Robot and RCad.
 * OnRun reads the Robot settings first, and the run context and flags then pick one of four paths:
 * import reinforcement from Robot and return; export a column back to Robot and return; write the
 * layout into Revit; or skip the writing block and only reinforce bars and save parameters. The
 * section, layout, bars and sectionData locals pass through the build, layout and reinforce
 * helpers in a fixed order, mostly by ref. OnClear strips extension data from host columns and
 * deletes the collected rebars. The helper methods fill the shared ExistingRebars, PendingRebars,
 * ManagedRebars and HostedElements lists by matching each rebar's host id against ColumnModel
 * family instances, and ReleaseResources empties that shared state again.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.REX.Common;
using REX.Common;
using REX.Common.Revit.Geometry;
using REX.Common.Revit.Parameters;
using REX.Common.Geometry;
using REX.Common.Robot;
using REX.DReinfColumn.Resources.Strings;
using App.Dialogs;
using App.Zoning;
using RebarData;
using ColumnReinforcement.Calculation;
using ConcreteElements;
using GeometryModel;
using ColumnReinforcement;
using Logging;
using Materials;
using MountingParts;
using Primitives;
using RebarBars;
using RebarGenerator;
using RebarGeometry;
using RebarLengths;
using ReinforcedColumn;
using RobotRebarExport;
using SteelData;
using Stirrups;
using VectorMath;

using RevitUtility = REX.Common.Revit.Geometry.REXGeomUtility;
using ParameterState = REX.Common.REXParameter.ParameterState;

namespace RebarExport
{
    internal partial class ColumnRebarExtension : REXExtensionObject, IDialogHandler
	{
		#region Implementación de REXExtensionObject
        /// <summary>
        /// Tareas a realizar cuando se ejecute la extensión.
        /// </summary>
		public virtual void OnRun()
		{
            // The cast throws InvalidCastException if ThisExtension is not a
            // ColumnReinforcementExtension; every public entry point below starts with the same
            // cast.
            ColumnReinforcementExtension extension = (ColumnReinforcementExtension)ThisExtension;

            // Determina si se está importando desde RCad.
            bool fromRCad = extension.ExtensionContext.Control.RunContext == "RCad";

            // This empty instance is replaced only by builder.SetLayers on the Robot import path
            // or by builder.Calculate when added bars are enabled; otherwise the empty one reaches
            // WriteLayout, TryRunInRCad and ReinforceBars as it is.
            SectionModels.SectionData sectionData = new SectionModels.SectionData();

            // Binding para la creación de datos de muestra en el caso de solo querer armar pilares
            // No se realiza conexión con Robot ni se lleva a cabo el calculo de posiciones de armado.
            ColumnReinforcement.ColumnReinforcementBuilder builder = new ColumnReinforcement.ColumnReinforcementBuilder();

            // Stays null until ProcessBarLists or one of the Build*Bars methods assigns it through
            // ref, so later callees can receive null.
            Rcad.Common.RCAD_DB_Bar[] bars = null;

            // One layout object is shared by ref through the build, export and write steps, so
            // each step sees what the earlier ones added.
            BarLayout layout = new BarLayout();

            // Indica si se han importado datos de Robot.
            bool robotImport = false;

            // Indicadores de exportación a Revit.
            bool selectionValid = false;
            // These initial values are overwritten, because ReadRobotSettings assigns every out
            // parameter before OnRun reads them.
            bool importFromRobot = false;
            bool updateModel = false;

            // The return value marks a Robot-driven run; importFromRobot then splits it into
            // pulling reinforcement from Robot (true) or sending a column back to Robot (false).
            // The call also sets the HasSelectedColumn and SelectedColumnIds members through out.
            robotImport = ReadRobotSettings(
                    out importFromRobot,
                    out updateModel,
                    out selectionValid,
                    out HasSelectedColumn,
                    out SelectedColumnIds);

            bool hasColumn = CurrentColumn != null;
            // With a current column the progress bar stays off: ShowProgress is cleared here, and
            // the later Prograss calls are guarded by !hasColumn.
            if (hasColumn)
            {
                ShowProgress = false;
            }

            // Estos datos siempre se han tenido que cargar antes que los datos de los ajustes del pilar
            if (robotImport)
            {
                // Marking the data extended here matters because IsExtended at the check below
                // decides whether the bar catalog is initialised and the stored reinforcement
                // restored.
                extension.GetExtensionData().SetExtended(true);

                // The exporter is used here only to read the bar database and shape library names
                // into BarCatalog.
                var robotExporter = new RobotRebarExporter((RobotOM.RobotApplication)ThisExtension.Robot.RobotApplication,
                    RobotSettings);

                BarCatalog.DatabaseName = robotExporter.GetDatabaseName();
                BarCatalog.BarLibraryName = robotExporter.GetShapeLibraryName();
            }

            // Settings are read for Robot export runs and for any RCad run; a default
            // RobotReinfSettings is created first if none exists yet.
            if ((robotImport && !importFromRobot) || (fromRCad))
            {
                if (RobotSettings == null)
                    RobotSettings = new RobotReinfSettings();

                // Para que cuando se llame a la extensión desde REXJanusCreator siempre haya unos datos de hormigón y acero válidos.
                REXContext context = extension.ThisApplication.Context2;
                // Any exception from Read is swallowed, so the run goes on with the default or
                // previously loaded settings.
                try
                {
                    RobotSettings.Read(ref context);
                }
                catch (Exception)
                {
                }
            }

            // Stays false outside RCad runs, so the formworkOnly tests further down only ever
            // block anything in RCad.
            bool formworkOnly = false;
            // Estos datos se cargan si se llama desde RCAD
            if (fromRCad)
            {
                // A formwork-only RCad run skips bar type setup, and it also turns updateRebars
                // and both ApplyRebarBarTypes calls off.
                formworkOnly = RobotSettings.FormworkOnly;

                if (!formworkOnly)
                {
                    // Antes la información de los barrilaes y estribos se guardaba en el fichero que contenía la información basada en el fichero CPM4
                    // por lo que si no hay info, se recupera la info del armario.
                    if (RobotSettings.RsaBarDiamName.Count == 0)
                    {
                        // When no diameter names are stored, the bar type ids are rebuilt from the
                        // function descriptors, using non-parallel types for bars and parallel
                        // types for stirrups.
                        RobotSettings.RstBarRebarBarFamilyId = CollectNonParallelBarTypeIds(RobotSettings.BarFuncDesc);
                        RobotSettings.RstStirRebarBarFamilyId = CollectParallelBarTypeIds(RobotSettings.StirFuncDesc);
                        
                        // Fixed default database and shape library names are used whenever the
                        // list had to be rebuilt.
                        RobotSettings.BarDbName = "bar_NF A 35-027";
                        RobotSettings.ShapeDbName = "barlib_nf";

                        // Each diameter and steel list gets one entry per collected type id so
                        // that it stays index-aligned with its id list; for example, three bar
                        // type ids give three "10" diameters and three steel names.
                        RobotSettings.RsaBarDiamName = new List<string>();
                        for (int u = 0; u < RobotSettings.RstBarRebarBarFamilyId.Count; u++)
                        {
                            RobotSettings.RsaBarDiamName.Add("10");
                        }

                        RobotSettings.RsaBarSteel = new List<string>();
                        for (int u = 0; u < RobotSettings.RstBarRebarBarFamilyId.Count; u++)
                        {
                            RobotSettings.RsaBarSteel.Add("HA 500");
                        }

                        RobotSettings.RsaStirDiamName = new List<string>();
                        for (int u = 0; u < RobotSettings.RstStirRebarBarFamilyId.Count; u++)
                        {
                            RobotSettings.RsaStirDiamName.Add("10");
                        }

                        RobotSettings.RsaStirSteel = new List<string>();
                        for (int u = 0; u < RobotSettings.RstStirRebarBarFamilyId.Count; u++)
                        {
                            RobotSettings.RsaStirSteel.Add("HA 500");
                        }
                    }

                    // Only non-formwork RCad runs mark the data as extended and point BarCatalog
                    // at the settings' database names.
                    extension.GetExtensionData().SetExtended(true);

                    BarCatalog.DatabaseName = RobotSettings.BarDbName;
                    BarCatalog.BarLibraryName = RobotSettings.ShapeDbName;
                }
                else
                {
                    // Disabling added bars skips the bar building block, though the HasExtraData
                    // check further down can enable them again.
                    extension.GetExtensionData().AddedBars.SetEnabled(false);
                }
            }

            if (extension.GetExtensionData().IsExtended())
            {
                // When the dialog was already shown and this is neither an import nor an RCad run,
                // the catalog is not reinitialised and the data shown in the dialog is kept.
                if (robotImport || fromRCad || !IsDialogShown)
                {
                    BarCatalog.Initialize(false);
                    RestoreReinforcementData();
                }
            }


            // Existing rebars and queued elements are deleted in any context other than Robot or
            // RCad; in Robot only when importing and the selection is either unverified or valid;
            // and never in RCad.
            if ((extension.ExtensionContext.Control.RunContext != "Robot" &&
                extension.ExtensionContext.Control.RunContext != "RCad") ||
                (extension.ExtensionContext.Control.RunContext == "Robot" && importFromRobot != false &&
                (!extension.ExtensionContext.Control.VerifySelection || selectionValid)))
            {
                DeleteRebarElements(extension);
                DeleteQueuedElements(extension);
            }

            // Actualiza el canal de comunicacion con RST, puede que haya sido definido antes de llamar a la extensión
            if (extension.GetExtensionData().SourceProgram == REX.DReinfColumn.eSourceProgram.RST)
                extension.GetExtensionData().SecondaryReinf.Reset();

            new VectorOps();

            // SetBaseParameters fills the section first, and ApplyBottomReference then uses it,
            // passing true unless the source program is RST.
            Sections.SectionData section = new Sections.SectionData();
            SetBaseParameters(ref section, extension);
            extension.GetExtensionData().ApplyBottomReference(
                extension,
                section,
                extension.GetExtensionData().SourceProgram != REX.DReinfColumn.eSourceProgram.RST);
            
             if (robotImport)
             {
                if (importFromRobot)
                {
                    // Host parameters are cleared before the connection attempt, so they are
                    // cleared even if Connect fails.
                    ClearHostParameters(extension);

                    // Establece la conexión con Robot. Si no se ha podido establecer la conexión
                    // No se realiza ninguna tarea adicional
                    if (ThisExtension.Robot.Connect())
                    {                                          
                        // En este caso se realiza la importación desde Robot
                        // Se manejan datos en: mm y kN y rad
                        builder.SetInput(ref section);

                        // Hosted rebars are deleted before the import rebuilds the reinforcement.
                        DeleteHostedRebars(extension);

                        // These out values are filled by TryBuildReinforcement and read only when
                        // it returns true.
                        List<PointPattern> patterns;
                        List<GeometryState> geometryStates;
                        List<List<ProfilePoint>> profiles;
                        List<SteelMaterial> steelMaterials;
                        MaterialData materialData;
                        List<RebarBar> robotBars;
                        List<StirrupShape> stirrups;
                        bool fromRst = false;

                        try
						{
                            // Both containers are emptied before the build, so a failed or partial
                            // import does not mix with earlier bars.
                            extension.GetExtensionData().AddedBars.Reset();
                            extension.GetExtensionData().SecondaryReinf.Reset();

                            // Extrae los datos de pilares, seccion barras y formas, esfuerzos para losas, datos generales
                            if (TryBuildReinforcement(
                                    section,
                                    builder,
                                    out patterns,
                                    out geometryStates,
                                    out profiles,
                                    out steelMaterials,
                                    out materialData,
                                    out robotBars,
                                    out stirrups,
                                    out fromRst))
                            {
                                ColumnReinforcementData.ReinforcementSet secondaryReinf = extension.GetExtensionData().SecondaryReinf;
                                ColumnReinforcementData.AddedReinforcement addedBars = extension.GetExtensionData().AddedBars;

                                // Importación desde RSA
                                if (!fromRst)
                                {
                                    // An RSA import keeps only the secondary reinforcement: added
                                    // bars are turned off and secondary reinforcement is turned on
                                    // and emptied.
                                    addedBars.SetEnabled(false);
                                    secondaryReinf.SetEnabled(true);
                                    secondaryReinf.Reset();


                                    // Each imported bar gets a new empty ZoneLayout at the same
                                    // index, which keeps Bars() and BarZones() the same length.
                                    foreach (RebarBar robotBar in robotBars)
                                    {
                                        secondaryReinf.Bars().Add(robotBar);
                                        // solo se han importado datos de Robot y no se conoce nada mas de esta barra.
                                        secondaryReinf.BarZones().Add(new ZoneLayout());
                                    }


                                    foreach (StirrupShape stirrup in stirrups)
                                    {
                                        secondaryReinf.Stirrups().Add(stirrup);
                                    }

                                    ZoneLayout zone;
                                    // Each imported profile becomes one zone built from its
                                    // points.
                                    foreach (List<ProfilePoint> profile in profiles)
                                    {
                                        zone = new ZoneLayout(profile.ToArray());
                                        secondaryReinf.Zones().Add(zone);
                                    }


                                    // Sections are exported only when the column model holds
                                    // concrete materials; materialData is passed by ref to that
                                    // step.
                                    if (ColumnModel.GetConcreteMaterials().Count > 0)
                                    {
                                        ExportAllSections(ref materialData);
                                    }

                                    // Importación de pilares
                                    if (!hasColumn)
                                        extension.System.SystemBase.Tools.Prograss.Step();
                                    // The imported patterns, states and profiles become the
                                    // sectionData used by ReinforceBars after the try block.
                                    sectionData = builder.SetLayers(patterns, geometryStates, profiles);

                                    // The bottom reference is applied again after the layers are
                                    // built; its flag is evaluated before SourceProgram is set to
                                    // RSA on the next line.
                                    extension.GetExtensionData().ApplyBottomReference(
                                        extension,
                                        section,
                                        extension.GetExtensionData().SourceProgram != REX.DReinfColumn.eSourceProgram.RST);
                                    extension.GetExtensionData().SourceProgram = REX.DReinfColumn.eSourceProgram.RSA;
                                    extension.GetExtensionData().HasExtraData = true;
                                }
                                else
                                {
                                    // la conexión se puede haber definido en RST en la ultima conexión
                                    if (addedBars.IsEnabled())
                                    {
                                        // steelMaterials[0] throws when the list is empty; the
                                        // catch below then logs the error and ends OnRun.
                                        extension.GetExtensionData().SectionParams.Reset();
                                        extension.GetExtensionData().SectionParams.Steel.Assign(steelMaterials[0]);

                                        extension.GetExtensionData().BarLayout.Reset();

                                        // The bar lists are processed only when added bars were
                                        // enabled by an earlier RST connection; they fill layout
                                        // and bars through ref.
                                        ProcessBarLists(ref patterns, ref geometryStates, ref steelMaterials, ref layout, ref bars);
                                    }

                                    if (ColumnModel.GetConcreteMaterials().Count > 0)
                                    {
                                        ExportAllSections(ref materialData);
                                    }

                                    // Importación de pilares
                                    if (!hasColumn)
                                        extension.System.SystemBase.Tools.Prograss.Step();
                                    sectionData = builder.SetLayers(patterns, geometryStates, profiles);

                                    // RSA becomes the source only when no RST added bars are
                                    // active.
                                    if (!addedBars.IsEnabled())
                                    {
                                        extension.GetExtensionData().SourceProgram = REX.DReinfColumn.eSourceProgram.RSA;
                                        extension.GetExtensionData().HasExtraData = true;
                                    }

                                    // las losas de forjado no tienen GeomRef, luego no puede darse el caso
                                    //de que haya dos programas de refencia.
                                    if (section.SectionType != (REXSectionType)7)
                                    {
                                        // Offsets the bottom reference by half the width and half
                                        // the height; for example, B = 400 and H = 600 give (-200,
                                        // -300, 0).
                                        extension.GetExtensionData().Geometry.BottomRefPt =
                                                new double[] { -0.5 * extension.GetExtensionData().Geometry.B, -0.5 * extension.GetExtensionData().Geometry.H, 0 };
                                    }

                                    extension.GetExtensionData().ApplyBottomReference(
                                        extension,
                                        section,
                                        extension.GetExtensionData().SourceProgram != REX.DReinfColumn.eSourceProgram.RST);
                                }
                            }
                        }
                        catch (Exception importException)
                        {
                            // Any import failure is logged, the progress bar is hidden and OnRun
                            // returns immediately.
                            Logger.Write("");
                            Logger.Log(
                                Logger.LogSeverity.Error,
                                "Reinforcement import exception!: ",
                                importException);
                            extension.System.SystemBase.Tools.Prograss.Hide();
                            return;
                        }

                        if (!hasColumn)
                            extension.System.SystemBase.Tools.Prograss.Step();
                        // The final argument true is passed unconditionally on this import path,
                        // while the later call passes it only when the source program is not RST.
                        ReinforceBars(sectionData, section, layout, bars, extension, true);

                        ProcessMountingParts(extension);

                        if (!hasColumn)
                            extension.System.SystemBase.Tools.Prograss.Steps = 1;
                        // The source is set to RSA and the data is marked extended after the
                        // import, before the parameters are saved.
                        extension.GetExtensionData().SourceProgram = REX.DReinfColumn.eSourceProgram.RSA;

                        extension.GetExtensionData().SetExtended(true);

                        SaveRebarParameters(extension);

                    }

                    // Every importFromRobot run ends here, whether or not Connect succeeded:
                    // progress is hidden, shared resources are released and OnRun returns.
                    if (!hasColumn)  extension.System.SystemBase.Tools.Prograss.Hide();
                    ReleaseResources();
                    return;
                }
             }

             // From here on importFromRobot is false; bar types are applied with the last flag
             // false now and applied again with true after ExportRebars.
             if ((robotImport && !importFromRobot) ||
                 ((fromRCad && (!formworkOnly))))
             {              
                 ApplyRebarBarTypes(
                    RobotSettings.BarDbName,
                    RobotSettings.RsaBarDiamName,
                    RobotSettings.RsaBarSteel,
                    RobotSettings.RsaStirDiamName,
                    RobotSettings.RsaStirSteel,
                    true,
                    false);
            }

            // When no extra data was imported, added bars are enabled by default.
            if (!extension.GetExtensionData().HasExtraData)
            {
                // por defecto la importacion de datos asumimos que se ha importatdo datos de vigas.
                // Puede ir en cualquier punto de esta función
                extension.GetExtensionData().AddedBars.SetEnabled(true);
            }

            if (extension.GetExtensionData().AddedBars.IsEnabled())
            {
                // Extended data builds column, beam and span bars; otherwise stirrups, hooked bars
                // and cross bars are built. Both sets fill layout and bars by ref.
                if (extension.GetExtensionData().IsExtended())
                {
                    BuildColumnBars(ref section, ref layout, ref bars, extension);
                    BuildBeamBars(ref section, ref layout, ref bars, extension);
                    BuildSpanBars(ref section, ref layout, ref bars, extension);
                }
                else
                {
                    BuildStirrups(ref section, ref layout, ref bars, extension);
                    BuildHookedBars(ref section, ref layout, ref bars, extension);
                    BuildCrossBars(ref section, ref layout, ref bars, extension);
                }

                // Generación de datos de ejemplo.
                sectionData = builder.Calculate(ref section, layout);
            }

            // Rebars are never updated in formwork-only runs. For an RST source they are updated
            // only when managed rebars exist; for any other source only in RCad or Robot export
            // runs. For example, an RSA source in RCad without formworkOnly gives true.
            bool updateRebars = !formworkOnly &&
                 ((extension.GetExtensionData().SourceProgram == REX.DReinfColumn.eSourceProgram.RST && ManagedRebars.Count > 0) ||
                 (extension.GetExtensionData().SourceProgram != REX.DReinfColumn.eSourceProgram.RST && (fromRCad || (robotImport && !importFromRobot))));




            // Problemas con updates anteriores que no se han borrado y que no se puede saber que fueron generados
            // por una versión anterior de la extensión -> crear un mensaje para que el usuario decida o no la
            // eliminación de estos elementos.
            if (updateRebars && ManagedRebars.Count > 0)
	        {
                // The export runs only when rebars are to be updated and at least one managed
                // rebar exists.
                ExportRebars(ref layout, ref bars);
	        }

            if ((robotImport && !importFromRobot) || 
                ((fromRCad && (!formworkOnly))))
            {
                // The second pass with the last flag true runs only while secondary reinforcement
                // is enabled.
                if (extension.GetExtensionData().SecondaryReinf.IsEnabled())
                {
                    ApplyRebarBarTypes(
                        RobotSettings.BarDbName,
                        RobotSettings.RsaBarDiamName,
                        RobotSettings.RsaBarSteel,
                        RobotSettings.RsaStirDiamName,
                        RobotSettings.RsaStirSteel,
                        true,
                        true);
                }
            }

            // Exporta fichero CPM4
            if (robotImport && !importFromRobot)
            {
                // The column is sent to Robot only if the connection succeeds; the progress bar
                // then shows one export step.
                if (ThisExtension.Robot.Connect())
                {
                    // Barra de progreso
                    if (!hasColumn)
                    {
                        extension.System.SystemBase.Tools.Prograss.Show(1);
                        extension.System.SystemBase.Tools.Prograss.Header = Texts.ProgressHeader();
                        extension.System.SystemBase.Tools.Prograss.Text = Texts.ProgressExport();
                        extension.System.SystemBase.Tools.Prograss.Steps = 0;
                    }
                    try
                    {
                        // The first material spec from the column model is passed to
                        // BuildRobotColumn with the section, bars, layout, selection flag and
                        // update flag.
                        MaterialData materialSpec = ColumnModel.GetFirstMaterialSpec();
                        BuildRobotColumn(section, bars, sectionData, layout, extension, selectionValid, updateModel, materialSpec, builder);

                        if (!hasColumn)
                            extension.System.SystemBase.Tools.Prograss.Steps = 1;
                    }
                    catch (Exception exportException)
                    {
                        Logger.Write("");
                        Logger.Log(
                            Logger.LogSeverity.Error,
                            "Reinforcement export exception!: ",
                            exportException);
                    }
                }

                if (!hasColumn)
                    extension.System.SystemBase.Tools.Prograss.Hide();

                // Robot export runs end here, so the Revit writing, mounting parts and parameter
                // saving below are skipped.
                return;
            }

            // The writing block runs when no extra data exists, when non-RST secondary
            // reinforcement holds bars or stirrups, in any RCad run, or when ForceExport is set.
            if (!extension.GetExtensionData().HasExtraData ||
                (extension.GetExtensionData().SourceProgram != REX.DReinfColumn.eSourceProgram.RST &&
                extension.GetExtensionData().SecondaryReinf.IsEnabled() &&
                (extension.GetExtensionData().SecondaryReinf.Bars().Count > 0 ||
                extension.GetExtensionData().SecondaryReinf.Stirrups().Count > 0)) ||
                (fromRCad || ForceExport))
            {
                extension.GetExtensionData().SourceName = BarCatalog.BarLibraryName;

                if (extension.GetExtensionData().SourceProgram == REX.DReinfColumn.eSourceProgram.RST &&
                    extension.GetExtensionData().IsExtended())
                {
                    // The cast throws if BarCatalog is not a RebarContentGenerator; it is done
                    // only for extended RST data.
                    extension.GetExtensionData().SectionName = ((RebarContentGenerator)BarCatalog).DatabaseName;
                }

                if (ShowProgress)
                {
                    IREXProgress progress = extension.System.SystemBase.Tools.Prograss;

                    progress.Header = Texts.ProgressHeader();
                    progress.Steps = 1;
                    progress.Show(1);
                }

                if (updateRebars)
                {
                    // Existing rebars are updated into the layout before the layout is written.
                    UpdateLayout(layout);
                }

                extension.GetExtensionData().AddedBars.Reset();

                if (extension.GetExtensionData().AddedBars.IsEnabled())
				{
                    if (extension.GetExtensionData().IsExtended())
                    {
                        // Extended data writes the layout with family names from SourceName;
                        // otherwise WriteLayout is used.
                        WriteLayoutFamilies(sectionData, layout, extension.GetExtensionData().SourceName);
                    }
                    else
                    {
                        WriteLayout(sectionData, layout);
                    }
                }

                // A true result signals a failed update of the column parameters, so the progress
                // bar is hidden and OnRun returns before the parameters are saved.
                if (TryRunInRCad(section, bars, sectionData, extension))
                {
                    // En error en la actualización de los parámetros de la columna en el modelo.
                    // Salimos.
                    extension.System.SystemBase.Tools.Prograss.Hide();
                    return;
                }


                // Actualiza los datos internos de la extensión.
                if (!extension.GetExtensionData().UseSymmetry)
                    ReinforceBars(sectionData, section, layout, bars, extension, extension.GetExtensionData().SourceProgram != REX.DReinfColumn.eSourceProgram.RST);
            }

            if (!extension.GetExtensionData().UseSymmetry)
            {
                // Mounting parts, like the ReinforceBars call above, are skipped when symmetry is
                // used.
                ProcessMountingParts(extension);
            }

            extension.GetExtensionData().TopBarSet.IsClosed = false;


            // The parameters are saved last, after all layout and bar changes are made.
            SaveRebarParameters(extension);

            if (ShowProgress)
            {
                extension.System.SystemBase.Tools.Prograss.Hide();
            }
		}

        /// <summary>
        /// Tareas a realizar cuando se elimine la extensión asociada a un pilar.
        /// </summary>
        /// <returns>Devuelve true si se ha realizado alguna acción sobre este elemento.</returns>
		public virtual bool OnClear()
		{         
            // Each host column carrying this extension's name is loaded, its rebars and elements
            // are collected, and its data is removed before the shared delete calls run.
            ColumnReinforcementExtension extension = (ColumnReinforcementExtension)ThisExtension;

            // Se recorren los pilares del proyecto y se obtiene su estado:
            List<FamilyInstance> hostColumns = GetHostColumns();
            // Holds one state per host column, indexed the same way as hostColumns.
            ParameterState[] states = new ParameterState[hostColumns.Count];
            for (int u = 0; u < hostColumns.Count; u++)
            {
                Element element = hostColumns[u];
                states[u] = extension.Revit.Parameters.State(element);
                List<Element> relatedElements = new List<Element>();
                List<string> extensionIds = ThisExtension.Revit.Parameters.GetExtensionsIdFromElement(element, ref relatedElements);
                if (extensionIds.Contains(ThisApplication.Context2.Extension.Name))
                {
                    // LoadCount is reset before LoadFromHost reads this column's data.
                    extension.GetExtensionData().LoadCount = 0;
                    
                    // Recuperación de la información del pilar.
                    if (extension.Revit.Parameters.LoadFromHost(element))
                    {
                        // Rebars and elements are collected only when loading succeeds, but the
                        // host data is removed either way.
                        CollectRebarsForHost(element, extension);
                        CollectElementsFromIds(element, extension);
                    }

                    // Elimina la info en la columna de Revit.
                    extension.Revit.Parameters.RemoveFromHost(element);
                }
            }

            // Both values are read before the delete calls; the method returns true if any rebars
            // were counted or symmetry was in use.
            bool useSymmetry = extension.GetExtensionData().UseSymmetry;
            int rebarsToDelete = CountRebarsToDelete();

            DeleteRebarElements(extension);
            DeleteQueuedElements(extension);

            if (ShowProgress)
            {
                extension.System.SystemBase.Tools.Prograss.Hide();
            }

            if (rebarsToDelete != 0 || useSymmetry)
                return true;
            return false;
        }

        /// <summary>
        /// Tareas comunes a realizar al importar un pilar desde la última 
        /// conexión realizada.
        /// </summary>
        public virtual void OnDataBack()
        {
            // The state, section, bar layout and area blocks are reset, then the section contour
            // is reloaded from the first cut section of the column model.
            ColumnReinforcementExtension extension = (ColumnReinforcementExtension)ThisExtension;

            extension.GetExtensionData().StateBlock.Reset();
            extension.GetExtensionData().SectionParams.Reset();
            extension.GetExtensionData().BarLayout.Reset();
            extension.GetExtensionData().AreaList.Reset();

            ParamSection section =
                ColumnModel.GetFirstSection((REXSectionTypeCut)1);

            // This throws if the column model has no section for that cut type.
            extension.GetExtensionData().Geometry.Section =
                section.dblContourFaceCoord;
            return;
        }
		#endregion   
        
        #region Métodos auxiliares

        /// <summary>
        /// Each shared list and cache is cleared behind a null check, so the method tolerates
        /// members that were never created. Afterwards commandData and CurrentColumn are null, and
        /// the Collect* methods need commandData set again before they can run.
        /// </summary>
        public void ReleaseResources()
        {
            if (BarCatalog != null)
            {
                BarCatalog.ClearRebarLists();
                BarCatalog.ClearCaches();
                BarCatalog.CloseEditors();
            }

            if (ModelView != null) ModelView.ResetCache();

            if (ColumnModel != null) ColumnModel.ClearAll();

            if (ExistingRebars != null) ExistingRebars.Clear();
            if (PendingRebars != null) PendingRebars.Clear();
            if (ManagedRebars != null) ManagedRebars.Clear();

            if (HostedElements != null) HostedElements.Clear();
            rebarEnumerator = null;

            if (RebarElements != null) RebarElements.Clear();
            selectedElements = null;
            commandData = null;

            CurrentColumn = null;

        }

        protected void ClearHostedLists()
        {
            // Unlike ReleaseResources, this method does no null check and throws if either list
            // was never created.
            ExistingRebars.Clear();
            PendingRebars.Clear();
        }


        protected void ApplyParameterStates(ParameterState[] states)
        {
            ColumnReinforcementExtension extension = (ColumnReinforcementExtension)ThisExtension;

            // Missing parameters are confirmed only when ProcessParameterStates returns true.
            if (ProcessParameterStates(states, extension))
            {
                ConfirmMissingParameters(states);
            }
        }

        protected void RemoveStateMismatches()
        {
            // The loop walks backwards so that removing an entry does not shift the indices still
            // to be visited; null entries are kept.
            int lastIndex = ManagedRebars.Count - 1;
            for (int u = lastIndex; u >= 0; u--)
            {
                Element element = ManagedRebars[u];
                if (element != null &&
                    ThisExtension.Revit.Parameters.State(element)
                    != (ParameterState)0)
                {
                    ManagedRebars.Remove(ManagedRebars[u]);
                }
            }
        }


        protected bool TrackManagedRebar(Rebar rebar)
        {
            // The rebar is added when its host id matches any column model entry; the method
            // returns true on the first match and does not check ManagedRebars for duplicates.
            for (int u = 0; u < ColumnModel.GetEntryCount(); u++)
            {
                if (rebar.Host.Id.IntegerValue == ColumnModel.GetFamilyInstance(u).Id.IntegerValue)
                {
                    ManagedRebars.Add(rebar);
                    return true;
                }
            }

            return false;
        }

        protected void CollectHostedRebars()
        {
            ColumnReinforcementExtension extension = (ColumnReinforcementExtension)ThisExtension;
            ColumnReinforcementData.ElementLists elementLists = extension.GetExtensionData().TopBarSet;

            if (elementLists != null)
            {
                // The start indices are element ids; Convert.ToInt32 throws if a stored value
                // cannot be converted or does not fit in an int.
                for (int u = 0; u < elementLists.StartIndexCount(); u++)
                {
                    ElementId elementId =
                        new ElementId(Convert.ToInt32(elementLists.GetStartIndex(u)));
                    Rebar rebar = commandData.Application.ActiveUIDocument.Document.get_Element(
                        elementId) as Rebar;
                    if (rebar != null)
                    {
                        // The break stops after the first matching column, so each rebar is added
                        // at most once per stored id.
                        for (int x = 0; x < ColumnModel.GetEntryCount(); x++)
                        {
                            if (rebar.Host.Id.IntegerValue == ColumnModel.GetFamilyInstance(x).Id.IntegerValue)
                            {
                                ExistingRebars.Add(rebar);
                                break;
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Uses the same host id match as TrackManagedRebar but has no side effect.
        /// </summary>
        protected bool IsHostedByColumn(Rebar rebar)
        {
            for (int u = 0; u < ColumnModel.GetEntryCount(); u++)
            {
                if (rebar.Host.Id.IntegerValue == ColumnModel.GetFamilyInstance(u).Id.IntegerValue)
                {
                    return true;
                }
            }

            return false;
        }

        protected void SortRebarByState(Rebar rebar, ParameterState[] states)
        {
            // states is indexed by column model entry, so it needs at least GetEntryCount
            // elements. A host whose state is 0 or Other goes to PendingRebars and any other state
            // goes to ExistingRebars.
            for (int u = 0; u < ColumnModel.GetEntryCount(); u++)
            {
                if (rebar.Host.Id.IntegerValue == ColumnModel.GetFamilyInstance(u).Id.IntegerValue)
                {
                    if (states[u] == (ParameterState)0 ||
                        states[u] == ParameterState.Other)
                    {
                        PendingRebars.Add(rebar);
                    }
                    else
                    {
                        ExistingRebars.Add(rebar);
                    }
                    break;
                }
            }
        }


        protected void CollectRebarsForHost(Element hostElement, ColumnReinforcementExtension extension)
        {
            // Unlike CollectHostedRebars, this method does not check TopBarSet for null.
            ColumnReinforcementData.ElementLists elementLists = extension.GetExtensionData().TopBarSet;
            for (int u = 0; u < elementLists.StartIndexCount(); u++)
            {
                ElementId elementId =
                        new ElementId(Convert.ToInt32(elementLists.GetStartIndex(u)));
                Rebar rebar = commandData.Application.ActiveUIDocument.Document.get_Element(
                    elementId) as Rebar;

                if (rebar != null &&
                    rebar.Host.Id.IntegerValue == hostElement.Id.IntegerValue)
                {
                    ExistingRebars.Add(rebar);
                }
            }

        }

        protected void CollectHostedElements()
        {
            ColumnReinforcementExtension extension = (ColumnReinforcementExtension)ThisExtension;
            ColumnReinforcementData.ElementLists elementLists = extension.GetExtensionData().TopBarSet;

            if (elementLists != null)
            {
                // The end indices of the same element lists hold the ids of the hosted non-rebar
                // elements.
                for (int u = 0; u < elementLists.EndIndexCount(); u++)
                {
                    ElementId elementId =
                        new ElementId(Convert.ToInt32(elementLists.GetEndIndex(u)));
                    Element element =
                        commandData.Application.ActiveUIDocument.Document.get_Element(elementId);
                    if (element != null)
                    {
                        for (int x = 0; x < ColumnModel.GetEntryCount(); x++)
                        {
                            HostedElements.Add(element);
                        }
                    }
                }
            }
        }

        protected void CollectElementsFromIds(Element hostElement, ColumnReinforcementExtension extension)
        {
            ColumnReinforcementData.ElementLists elementLists = extension.GetExtensionData().TopBarSet;
            for (int u = 0; u < elementLists.EndIndexCount(); u++)
            {
                // Each id that still resolves to an element in the active document is added,
                // whatever that element's host is.
                ElementId elementId =
                        new ElementId(Convert.ToInt32(elementLists.GetEndIndex(u)));
                Element element = commandData.Application.ActiveUIDocument.Document.get_Element(
                    elementId);

                if (element != null)
                {
                    HostedElements.Add(element);
                }
            }
        }

        protected void AddUniqueInstance(List<FamilyInstance> instances, FamilyInstance instance)
        {
            // A linear scan by integer id keeps the list free of duplicates, at O(n) cost per
            // call.
            foreach (FamilyInstance existing in instances)
            {
                if (existing.Id.IntegerValue == instance.Id.IntegerValue)
                {
                    return;
                }
            }
            instances.Add(instance);
        }

        protected bool HasConcreteMaterial(FamilyInstance instance)
        {
            // Both concrete and precast concrete count; a null instance returns false.
            if (instance != null &&
                (RevitUtility.GetFamilyMaterial(instance).Equals(StructuralMaterialType.Concrete)
                || RevitUtility.GetFamilyMaterial(instance).Equals(StructuralMaterialType.PrecastConcrete)))
            {
                return true;
            }
            return false;
        }

        protected REX.DReinfColumn.DataGeometry BuildDataGeometry()
        {
            // Copies dimensions from the first cut section, then derives the inner lengths for
            // section types 4 and 3, and finally overwrites the heights with the bounding values.
            REX.DReinfColumn.DataGeometry geometry = new REX.DReinfColumn.DataGeometry();

            ParamSection section =
                ColumnModel.GetFirstSection((REXSectionTypeCut)1);

            geometry.SectType = (int)section.type;
            geometry.B = section.Dimens.b;
            geometry.H = section.Dimens.h;
            geometry.Rad = section.Dimens.rad;
            // This value is overwritten below by the height from CalculateBoundingDimensions.
            geometry.Height = ColumnModel.GetCommonValue();
            geometry.Section = section.dblContourFaceCoord;

            switch (geometry.SectType)
            {
                // For example, type 4 not turned with B = 800, tw = 200, w = 250, H = 600 and tf =
                // 150 gives l2 = 250, l1 = 350 and h1 = h2 = 450; the turned case uses tf2 and w2
                // and swaps the roles of l1 and l2.
                case 4:
                    if (!section.turned)
                    {
                        geometry.h1 = geometry.H - section.Dimens.tf;
                        geometry.l2 = section.Dimens.w;
                        geometry.l1 = geometry.B - section.Dimens.tw - geometry.l2;
                    }
                    else
                    {
                        geometry.h1 = geometry.H - section.Dimens.tf2;
                        geometry.l1 = section.Dimens.w2;
                        geometry.l2 = geometry.B - section.Dimens.tw - geometry.l1;
                    }
                    geometry.h2 = geometry.h1;
                    break;
                // For type 3, l1 = B - tw in both orientations, only h1 switches between tf and
                // tf2, and h2 and l2 are zero. Other types keep h1, h2, l1 and l2 at their
                // DataGeometry defaults.
                case 3:
                    if (!section.turned)
                    {
                        geometry.h1 = geometry.H - section.Dimens.tf;
                        geometry.l1 = geometry.B - section.Dimens.tw;
                    }
                    else
                    {
                        geometry.h1 = geometry.H - section.Dimens.tf2;
                        geometry.l1 = geometry.B - section.Dimens.tw;
                    }
                    geometry.h2 = 0;
                    geometry.l2 = 0;
                    break;
            }

            double height = 0;
            double slabHeight = 0;
            double beamHeight = 0;
            // The three out values replace the height and give the beam and slab heights.
            CalculateBoundingDimensions(out height, out slabHeight, out beamHeight);

            geometry.H_beam = beamHeight;
            geometry.H_slab = slabHeight;
            geometry.Height = height;
            // The element length is stored separately from the bounding height computed above.
            geometry.RealElemHeight = ColumnModel.GetFirstEntryElement().Length;

            return geometry;
        }
        #endregion
    }
}
