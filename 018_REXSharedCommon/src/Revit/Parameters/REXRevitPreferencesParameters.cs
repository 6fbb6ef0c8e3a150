/*
 * Keeps the engine's regional preferences in step with a Revit project. On manager events it
 * writes the current preferences into the project or reads them back, and during parameter binding
 * it drives the engine's progress window. Set or Setup must store the REXContext first, because
 * the load, save and binding callbacks reach the engine through it. Saving asks
 * IREXPreferences2.RegionalSettings for a single string, and loading hands a single string back to
 * it. When the engine preferences do not expose IREXPreferences2, nothing is stored or read.
 */
using System;
using System.Security;
using System.Windows.Forms;
using Autodesk.REX.Common;
using Autodesk.REX.Resources.REXExtensions;
using Autodesk.Revit;
using REXAPI = Autodesk.REX.Common;
using REX.Shared.Common.Parameters;


namespace REX.Shared.Common.Revit.Parameters
{
    /// <summary>
    /// REXRevitPreferencesParameters.
    /// </summary>
    public class REXRevitPreferencesParameters : REXBaseParameters
    {
        /// <summary>
        /// Context whose Engine supplies the preferences and the progress tools; it is null until
        /// Set or Setup runs.
        /// </summary>
        private REXContext m_RexContext;

        /// <summary>
        /// Constructor.
        /// </summary>
        public REXRevitPreferencesParameters() : base()
        {
        }
        
        /// <summary>
        /// Set.
        /// </summary>
        public virtual void Set(Autodesk.Revit.ApplicationServices.Application RevitApp, REXContext context)
        {
            // Stores only the two references; unlike Setup, it does not call the base Setup.
            m_RexContext = context;
            AppRef = RevitApp;
        }

        #region IREXExtensionData

        public string OnGetExtensionName(REXExtensionNameContext nameContext)
        {
            return ("AREXPreferences");
        }
        
        /// <summary>
        /// Setup.
        /// </summary>
        public virtual bool Setup(Autodesk.Revit.ApplicationServices.Application RevitApp, REXContext context)
        {
			m_RexContext = context;
			// The base receives OnGetExtensionName as its name callback, so it gets the extension
			// name AREXPreferences from there.
			return base.Setup(RevitApp, new DelegateGetExtensionName(OnGetExtensionName));
        }
        
        #endregion

        /// <summary>
        /// Handling manager event.
        /// </summary>
        public void HandleManagerEvent(ref REXManagerEventArgs e)
        {
            // Nothing happens until both the context and the application reference are set.
            if ((m_RexContext != null) && (AppRef != null))
            {
                IREXPreferences2 prefs = m_RexContext.Engine.Preferences as IREXPreferences2;
                if (prefs != null)
                {
                    // A newly created manager pushes the engine's current preferences into the
                    // project. Setup runs again first so the base has the current context and name
                    // callback.
                    if (e.Type == REXManagerEventType.Created)
                    {
                        Setup(AppRef, m_RexContext);
                        SaveToProject(REXSystem.DataOperationType.All);
                    }
                    if (e.Type == REXManagerEventType.ContextActivated)
                    {
                        // On activation, preferences are read back only when Exists reports data
                        // for the application, so a project without stored preferences leaves the
                        // engine's settings unchanged.
                        if (Exists(AppRef))
                        {
                            Setup(AppRef, m_RexContext);
                            LoadFromProject(REXSystem.DataOperationType.All);
                        }
                    }
                }
            }
        }

        #region Load and Save
        
        public override bool OnLoadFromString(ref String[] Strings, REXSystem.DataOperationType OperationType, REXExtensionData.DataMode DataModeSet)
        {
            IREXPreferences2 prefs = m_RexContext.Engine.Preferences as IREXPreferences2;
            // Only the first string is used. RegionalSettings.Load receives it by reference and
            // may change it, and the returned array holds just that possibly changed string. A
            // null or empty result reports failure.
            if ((prefs != null) && (Strings != null) && (Strings.Length > 0) && (Strings[0] != null))
            {
                String s = Strings[0];
                prefs.RegionalSettings.Load(ref s);
                if (!string.IsNullOrEmpty(s))
                {
                    Strings = new string[] { s };
                    return true;
                }
            }
            return false;
        }

        public override bool OnSaveToString(ref String[] Strings, REXSystem.DataOperationType OperationType, REXExtensionData.DataMode DataModeSet)
        {
            IREXPreferences2 prefs = m_RexContext.Engine.Preferences as IREXPreferences2;
            if (prefs != null)
            {
                // Starts from an empty string; if Save leaves it empty, Strings is not touched and
                // false is returned.
                String s = "";
                prefs.RegionalSettings.Save(ref s);
                if (!string.IsNullOrEmpty(s))
                {
                    Strings = new string[] { s };
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// The overloads without a data mode always return false, so only the data-mode versions
        /// above move the preferences.
        /// </summary>
        public override bool OnLoadFromString(ref String[] Strings, REXSystem.DataOperationType OperationType)
        {
            return false;
        }

        public override bool OnSaveToString(ref String[] Strings, REXSystem.DataOperationType OperationType)
        {
            return false;
        }

        #endregion

        #region Iterations

        //
        // Binding of parameters from Revit.
        //

        public override void OnStartBinding(int Length)
        {
            // The progress range is the Length passed in by the base; OnStepBinding then advances
            // it once per bound parameter.
            m_RexContext.Engine.System.Tools.Progress.Show(REXLibrary.GetMainWindowForParent(m_RexContext), Length);
            m_RexContext.Engine.System.Tools.Progress.Header = m_RexContext.Engine.System.Resources.Text("REXInitialization");
            m_RexContext.Engine.System.Tools.Progress.Text = m_RexContext.Engine.System.Resources.Text("REXParametersBinding");
        }

        public override void OnStepBinding()
        {
            m_RexContext.Engine.System.Tools.Progress.Step();
        }

        public override void OnEndBinding()
        {
            // Resets Steps to zero and hides the window, ending the display started in
            // OnStartBinding.
            m_RexContext.Engine.System.Tools.Progress.Steps = 0;
            m_RexContext.Engine.System.Tools.Progress.Hide();
        }

        #endregion
    }
}
