/*
 * Keeps the engine's regional settings preferences in a Revit project under the extension name
 * AREXPreferences, building on the base parameters class. Set or Setup must run first to supply
 * the Revit application and the context. HandleManagerEvent then answers the manager's save and
 * load events by calling Setup and then the base SaveToProject or LoadFromProject. The string
 * overrides carry the whole settings payload as one string, and the binding overrides drive the
 * engine's progress window.
 */
using System;

namespace REX.Common.Revit.Parameters
{
  /// <summary>Revit REX description parameters preferences all modules page common for Revit solutions</summary>
  ///<remarks>As a first purpose provide preferences page for all kind of language</remarks>
  [REXParameters("REXRevitPreferencesParameters", 1)]
  public class REXRevitPreferencesParameters : REXBaseParameters
  {
    /// <summary>
    /// Stays null until Set or Setup runs; the string and binding overrides dereference it without
    /// a check.
    /// </summary>
    Autodesk.REX.Common.REXContext ContextRef = null;

    new public virtual void Set(Autodesk.Revit.ApplicationServices.Application RevitApp, Autodesk.REX.Common.REXContext context)
    {
      ContextRef = context;
      AppRef = RevitApp;
    }

    new public string OnGetExtensionName(REXExtensionNameContext nameContext)
    {
      return "AREXPreferences";
    }

    /// <summary>
    /// Passes OnGetExtensionName to the base setup, so project data is named "AREXPreferences".
    /// </summary>
    new public virtual bool Setup(Autodesk.Revit.ApplicationServices.Application RevitApp, Autodesk.REX.Common.REXContext context)
    {
      ContextRef = context;
      return base.Setup(RevitApp, OnGetExtensionName);
    }

    new public void HandleManagerEvent(ref Autodesk.REX.Common.REXManagerEventArgs e)
    {
      // Does nothing unless both the context and the Revit application have been supplied and the
      // preferences object supports IREXPreferences2.
      if (ContextRef != null && AppRef != null)
      {
        // at SaveToProject save local data and store it within project
        Autodesk.REX.Common.IREXPreferences2 pref = ContextRef.Engine.Preferences as Autodesk.REX.Common.IREXPreferences2;
        if (pref != null)
        {
          if (e.Type == Autodesk.REX.Common.REXManagerEventType.REX_ManagerEventSaveToProject)
          {
            Setup(AppRef, ContextRef);
            SaveToProject(REXSystem.DataOperationType.All);
          }
          // at LoadFromProject load data only when it exists within project
          if (e.Type == Autodesk.REX.Common.REXManagerEventType.REX_ManagerEventLoadFromProject)
          {
            // Loading is skipped when the project holds no stored data, so the current settings
            // stay in place.
            if (base.Exists(AppRef))
            {
              Setup(AppRef, ContextRef);
              LoadFromProject(REXSystem.DataOperationType.All);
            }
          }
        }
      }
    }

    public override bool OnLoadFromString(ref String[] Strings, REXSystem.DataOperationType OperationType, REXExtensionData.DataMode DataModeSet)
    {
      Autodesk.REX.Common.IREXPreferences2 pref = ContextRef.Engine.Preferences as Autodesk.REX.Common.IREXPreferences2;
      if (pref != null)
      {
        // Only the first string is used; a null or empty array returns false and leaves Strings
        // unchanged.
        if (Strings != null && Strings.Length > 0 && Strings[0] != null)
        {
          string DataBrut = Strings[0];
          pref.RegionalSettings.Load(ref DataBrut);
          // The ref value after Load decides the result: if it is empty, false is returned and
          // Strings keeps its original content.
          if (!String.IsNullOrEmpty(DataBrut))
          {
            Strings = new String[] { DataBrut };
            return true;
          }
        }
      }
      return false;
    }

    public override bool OnSaveToString(ref String[] Strings, REXSystem.DataOperationType OperationType, REXExtensionData.DataMode DataModeSet)
    {
      Autodesk.REX.Common.IREXPreferences2 pref = ContextRef.Engine.Preferences as Autodesk.REX.Common.IREXPreferences2;
      if (pref != null)
      {
        // Save fills the empty string by reference; when nothing is written, false is returned and
        // Strings is left untouched.
        string DataBrut = "";
        pref.RegionalSettings.Save(ref DataBrut);
        if (!String.IsNullOrEmpty(DataBrut))
        {
          Strings = new String[] { DataBrut };
          return true;
        }
      }
      return false;
    }

    /// <summary>
    /// The overloads without a data mode never load or save anything.
    /// </summary>
    public override bool OnLoadFromString(ref String[] Strings, REXSystem.DataOperationType OperationType) { return false; }

    public override bool OnSaveToString(ref String[] Strings, REXSystem.DataOperationType OperationType) { return false; }


    public override void OnStartBinding(int Length) 
    { 
      ContextRef.Engine.System.Tools.Progress.Show(REXLibrary.GetMainWindowForParent(ContextRef), Length); 
      ContextRef.Engine.System.Tools.Progress.Header = ContextRef.Engine.System.Resources.Text(REXTexts.REXInitialization);
      ContextRef.Engine.System.Tools.Progress.Text = ContextRef.Engine.System.Resources.Text(REXTexts.REXParametersBinding); 
    }

    public override void OnStepBinding() { ContextRef.Engine.System.Tools.Progress.Step(); }

    /// <summary>
    /// Steps is reset to 0 before hiding, so the next OnStartBinding begins from a clean count.
    /// </summary>
    public override void OnEndBinding() { ContextRef.Engine.System.Tools.Progress.Steps = 0; ContextRef.Engine.System.Tools.Progress.Hide(); }
  }

}
