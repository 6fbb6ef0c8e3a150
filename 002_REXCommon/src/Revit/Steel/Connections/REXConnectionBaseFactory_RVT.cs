/*
 * Revit-side connection factory. Its constructor captures the command data, the active document,
 * the selection and helper services, then asks the subclass for its connection and Revit data
 * objects. Selection reaches the connection either from the Revit UI or through SetSelection with
 * elements or element ids. The subclass builds the connection from that selection and fills data
 * parameters. CreateConnection rescales the connection's solids to Revit units and copies a
 * template family into a temporary folder. It then generates a family symbol from that copy and
 * removes the folder.
 */
using System;
using System.Collections.Generic;


using Autodesk.REX.Common;

using Autodesk.Revit.DB.Structure;

using Autodesk.Revit.DB;

using Autodesk.Revit.UI;

using Autodesk.Revit.DB.Analysis;

using REX.Common.Geometry;

using Autodesk.Revit.DB.Events;

using System.Windows.Forms;

using REX.Common.Steel.Connections;


namespace REX.Common.Revit.Steel.Connections
{
    public abstract class REXConnectionBaseFactory_RVT<T_Data, T_RevitData, T_Connection, T_Extension> : REXConnectionBaseFactory<T_Data, T_Extension>
    {

        protected ElementSet SelectedElements;
        protected Document ActiveDocument;
        protected ExternalCommandData CommandData;
        /// <summary>
        /// Created in SetApplication from the command data.
        /// </summary>
        protected RexRevitConnectionAnalyzer ConnectionAnalyzer;

        private REXRevitData _RevitData;
        protected REXRvtSteelConnection<T_Data, T_RevitData, T_Connection, T_Extension> _Connection;
        /// <summary>
        /// Generates the family from solids and supplies the temp folder and the progress step
        /// count used in CreateConnection.
        /// </summary>
        protected REXFamilyFactory FamilyFactory;

        public abstract REXRvtSteelConnection<T_Data, T_RevitData, T_Connection, T_Extension> CreateConnectionObject();

        public abstract REXRevitData CreateRevitDataObject();

        public abstract void SetConnectionFromSelection(bool CreateNewIfNotExist);

        public abstract void SetDataParameters();

        public T_RevitData RevitData
        {
            get
            {
                return (T_RevitData)((object)_RevitData);
            }
        }

        public abstract string GetModuleDescription();

        public abstract string GetGenerationDescription();

        public T_Connection Connection
        {
            get
            {
                return (T_Connection)(object)(_Connection);
            }
        }

        #region Constructors
        /// <summary>
        /// SetApplication runs first so that CommandData and the helpers exist before the abstract
        /// factory methods run. Those overrides run before any derived constructor body, so they
        /// must not depend on fields a derived constructor sets.
        /// </summary>
        public REXConnectionBaseFactory_RVT(REXExtension Ext) : base(Ext)
        {
            SetApplication(Ext.Revit.CommandData());
            _Connection = CreateConnectionObject();
            _RevitData = CreateRevitDataObject();
        }
        #endregion

        #region base extension

        public override void OnCreate()
        {
            try
            {
                // Skipped both under the API command run context and under the "APIInterface" run
                // context. In those cases the caller drives selection and creation through
                // SetSelection and CreateConnectionOnSelection.
                if (ThisExtension.ExtensionContext.Control.StandardRunContext != REXExtensionContext.REXStandardRunContext.ContextApiCommand && !IsAPIContext())
                {
                    _RevitData.Initialize();
                    SetConnectionFromSelection(true);
                    SetDataParameters();
                }
            }
            catch (ConnectionGenerationException ex)
            {
                // Shows the generation error to the user and records an error. It then turns off
                // the generic errors dialog so the failure is not reported a second time.
                System.Windows.Forms.MessageBox.Show(ThisExtension.GetWindowForParent(), ex.Message, GetModuleDescription());
                
                ThisExtension.System.SystemBase.Errors.AddError("", "error");
                ThisExtension.ExtensionContext.Control.ShowErrorsDialog = false;
            }
        }

        #endregion
        #region event_members
   
        /// <summary>
        /// Acts only on ExternalCommandData; any other object leaves all fields as they were.
        /// </summary>
        public override void SetApplication(object app)
        {
            if (app is ExternalCommandData)
            {
                CommandData = app as ExternalCommandData;
                SelectedElements = CommandData.Application.ActiveUIDocument.Selection.Elements;
                ActiveDocument = CommandData.Application.ActiveUIDocument.Document;
                ConnectionAnalyzer = new RexRevitConnectionAnalyzer(CommandData);
                FamilyFactory = new REXFamilyFactory(CommandData);
            }
        }

        /// <summary>
        /// Replaces the whole selection; the elements flag is not used. An Element is added
        /// directly. Any other entry is converted to an int id and looked up in the active
        /// document, and entries that fail conversion or match no element are skipped silently.
        /// </summary>
        public override void SetSelection(object[] selection, bool elements)
        {
            SelectedElements = new ElementSet();
            foreach(object element in selection)
            {
                Element el = element as Element;
                if (el != null)
                {
                    SelectedElements.Insert(el);
                }
                else
                {
                    try
                    {
                        int eid = Convert.ToInt32(element);
                        ElementId id = new ElementId(eid);
                        Element e = CommandData.Application.ActiveUIDocument.Document.get_Element(id);
                        if (e != null)
                        {
                            SelectedElements.Insert(e);
                        }
                    }
                    catch { }
                }
            }
        }

        /// <summary>
        /// Any exception from building the connection or setting parameters is swallowed and
        /// reported only as false.
        /// </summary>
        public override bool CreateConnectionOnSelection()
        {
            try
            {
                SetConnectionFromSelection(true);
                SetDataParameters();
                return true;
            }
            catch{ }
            return false;
        }

        /// <summary>
        /// Passes false so an existing connection is read from the selection instead of being
        /// created; any exception gives false.
        /// </summary>
        public override bool ReadConnectionFromSelection()
        {
            try
            {
                SetConnectionFromSelection(false);
                return true;
            }
            catch { }
            return false;
        }

        /// <summary>
        /// Replaces only the connection object; the Revit data and its databases stay as loaded.
        /// </summary>
        public override void Reset()
        {
            _Connection = CreateConnectionObject();
        }

        /// <summary>
        /// Initializes the Revit data before pushing its databases into the connection data,
        /// because the second step reads what the first prepares.
        /// </summary>
        public override void LoadDB()
        {
            _RevitData.Initialize();
            _RevitData.SetDatabasesToData();
        }
        public override void LoadDB(API.Steel.EContentType type, string dbName)
        {
            _RevitData.LoadDB(type, dbName);
        }
        public override void ClearDB(API.Steel.EContentType type)
        {
            _RevitData.ClearDB(type);
        }

        /// <summary>
        /// The material is looked up by the name from el.GetMaterial(false) and assigned to the
        /// first instance parameter named el.GetMaterial(true). If no material is found, or no
        /// parameter has that name, nothing changes.
        /// </summary>
        protected void SetMaterial(FamilyInstance fi, REXRvtConnectionElement<T_Data, T_RevitData, T_Connection, T_Extension> el)
        {
            Material m = _RevitData.GetMaterial(el.GetMaterial(false));
            string paramName = el.GetMaterial(true);

            if (m == null) return;
            foreach (Autodesk.Revit.DB.Parameter p in fi.Parameters)
            {
                if (p.Definition.Name == paramName)
                {
                    ElementId id = new ElementId(m.Id.IntegerValue);
                    p.Set(id);
                    break;
                }
            }
        }


        /// <summary>
        /// Handler hooked to the family factory's generation step event in CreateConnection, so
        /// each generation step advances the progress bar by one.
        /// </summary>
        protected void Step()
        {
            ThisExtension.System.SystemBase.Tools.Progress.Step();
        }

        /// <summary>
        /// Converts each point in place from Revit interface length units to base units; the list
        /// and its points are modified, not copied.
        /// </summary>
        protected void Recalculate2Base(List<REXxyz> l)
        {
            foreach(REXxyz pnt in l)
            {
                pnt.x = ThisExtension.Units.Base(pnt.x, REXUnits.EnumUnits.Length, Autodesk.REX.Common.REXInterfaceType.REX_IF_REVIT);
                pnt.y = ThisExtension.Units.Base(pnt.y, REXUnits.EnumUnits.Length, Autodesk.REX.Common.REXInterfaceType.REX_IF_REVIT);
                pnt.z = ThisExtension.Units.Base(pnt.z, REXUnits.EnumUnits.Length, Autodesk.REX.Common.REXInterfaceType.REX_IF_REVIT);
            }
        }

        protected string GetConfigPath()
        {
            REXEnvironment env = new REXEnvironment(REXConst.ENG_DedicatedVersionName);
            string path = env.GetModulePath(REXEnvironment.PathType.ThisBinary, ThisExtension.ThisApplication.Context.Name);
            return path;
        }


        /// <summary>
        /// Order matters here. The progress setup and its step count come from the solids before
        /// they are rescaled. The rescaled solids are then generated into a uniquely named copy of
        /// the template.
        /// </summary>
        protected FamilySymbol CreateConnection(string family, string type, bool progress)
        {
            // Interface value of one base length unit. Each solid is recalculated with this factor
            // before generation.
            double metricUnitScale = ThisExtension.Units.Interface(1, REXUnits.EnumUnits.Length, Autodesk.REX.Common.REXInterfaceType.REX_IF_REVIT);
            List<REXSolid> solids = _Connection.GetSolidList();
            IREXProgress iProgress = ThisExtension.System.SystemBase.Tools.Progress;

            if (progress)
            {
                iProgress.Show(ThisExtension.GetForm());
                iProgress.Steps = FamilyFactory.GetStepsCount(solids);
                iProgress.Header = GetModuleDescription();
                iProgress.Text = GetGenerationDescription();
                FamilyFactory.EventGenerationStep += new REXFamilyFactory.GenerationStep(Step);
            }

            foreach (REXSolid solid in solids)
            {
                solid.Recalculate(metricUnitScale);
            }

            // A fresh GUID file name keeps File.Copy from failing on an existing target when
            // several families are generated into the same temp folder.
            Guid guid = System.Guid.NewGuid();
            // The template family is read from the module's binary folder.
            string configPath = GetConfigPath() + @"\REXConnection.rfa";
            string tempFolder = FamilyFactory.getTempFolder(true);
            string path = tempFolder + @"\" + guid.ToString() + ".rfa";
            System.IO.File.Copy(configPath, path);
            FamilySymbol result = FamilyFactory.GenerateConnectionFamily(solids, path, type, family);


            if (progress)
            {
                iProgress.Hide();
            }
            // Deletes the temp folder and its contents after generation; failures to delete are
            // ignored so the generated symbol is still returned.
            try
            {
                System.IO.Directory.Delete(tempFolder, true);
            }
            catch { }
            return result;
        }
        #endregion  
    }
}
