using RobotOM;
using System;
using System.Collections.Generic;
using REX.Common;
using Autodesk.REX.Common;
using Logging;

namespace RobotUnits
{
  /// <summary>
  /// Copies the unit names, precisions and IDs of the active analysis project into the REX unit
  /// categories.
  /// </summary>
  internal class UnitsSynchronizer : REXExtensionObject
  {
    RobotProject project = null;

    public UnitsSynchronizer(REXExtension Ext)
      : base(Ext)
    {
    }

    /// <summary>
    /// Record for REX how units are named in each category.
    /// </summary>
    /// <returns></returns>
    public bool ApplyActiveProject()
    {
      // Returns false when the analysis application or its project is unavailable.
      RobotApplication robot = ThisExtension.Robot.RobotApplication as RobotApplication;
      if (null == robot)
      {
        return false;
      }

      RobotProject activeProject = robot.Project;
      if (null == activeProject)
      {
        return false;
      }

      return SynchronizeUnits(activeProject);
    }

    public void Run()
    {
      ApplyActiveProject();
    }

    private bool SynchronizeUnits(RobotProject sourceProject)
    {
      // The project is kept only for the duration of SetCategories; the handler does nothing while
      // it is null.
      this.project = sourceProject;

      // In case a new unit is defined, we need to be informed
      this.ThisContext.Engine.Units.CategoryEventHandler += OnCategorySettings;

      // First loop through all units and cache the definition.
      this.ThisContext.Engine.Units.SetCategories(this.ThisContext.Product.Type);

      // Go out of call back.
      this.ThisContext.Engine.Units.CategoryEventHandler -= OnCategorySettings;

      this.project = null;

      return true;
    }

    /// <summary>
    /// Gets called when there's a new unit that is defined.
    /// </summary>
    private void OnCategorySettings(object sender, ref REXUnitsCategorySettingsEventArgs e)
    {
      try
      {
        // Do we have a project?
        if (null == this.project)
        {
          return;
        }

        // Yes, we do have a project, check "Type" on external ID.
        if (e.ExternalUnitId.GetType().Equals(typeof(String)))
        {
          // An ID in braces lists several unit types separated by ';'; the first fills e and the
          // others fill new argument sets.
          String unitId = (String)e.ExternalUnitId;
          if (unitId.StartsWith("{"))
          {
            unitId = unitId.Replace("{", "").Replace("}", "");
            string[] parts = unitId.Split(';');

            // They are separated with ';', loop over the array.
            List<REXUnitsCategorySettingsEventArgs> additionalArgs
              = new System.Collections.Generic.List<REXUnitsCategorySettingsEventArgs>();

            for (int n = 0; n < parts.Length; n++)
            {
              // Try to which RobotOM type do we have
              object unitType = Enum.Parse(typeof(IRobotUnitType), parts[n], true);
              if (unitType.GetType().Equals(typeof(int)) || unitType.GetType().Equals(typeof(IRobotUnitType)))
              {
                REXUnitsCategorySettingsEventArgs args = e;

                if (n > 0) // Index starts at zero
                  args = new REXUnitsCategorySettingsEventArgs();

                ApplyUnitData(this.project.Preferences.Units.Get((IRobotUnitType)unitType), ref args);

                // Remember for the next loop.
                if (n > 0)
                  additionalArgs.Add(args);
              }
            }
            List<string> unitNames = new List<string>();
            if (e.Data.ContainsKey("Units"))
              unitNames.Add((string)e.Data["Units"]);
            for (int n = 0; n < additionalArgs.Count; n++)
            {
              if (additionalArgs[n].Data.ContainsKey("Units"))
                unitNames.Add((string)additionalArgs[n].Data["Units"]);
            }

            // All unit names are joined with ';' in the same order as the listed types.
            e.Data["Units"] = String.Join(";", unitNames.ToArray());
          }
          else
          {
            // A single unit type
            object unitType = Enum.Parse(typeof(IRobotUnitType), unitId, true);
            if (unitType.GetType().Equals(typeof(int)) || unitType.GetType().Equals(typeof(IRobotUnitType)))
            {
              ApplyUnitData(this.project.Preferences.Units.Get((IRobotUnitType)unitType), ref e);
              return;
            }
          }
        }
        else if (e.ExternalUnitId.GetType().Equals(typeof(int)))
        {
          // Check that this is within the range of the IRobotUnitType
          foreach (int value in Enum.GetValues(typeof(IRobotUnitType)))
          {
            if (value == (int)e.ExternalUnitId)
            {
              ApplyUnitData(this.project.Preferences.Units.Get((IRobotUnitType)value), ref e);
              return;
            }
          }
        }
      }
      catch (System.Exception ex)
      {
        Logger.Write("");
        Logger.Log(Logger.LogSeverity.Info, "Setting unit exception!: " + e.Name, ex);
      }
    }

    /// <summary>
    /// Sets the numbers for the category.
    /// </summary>
    /// <param name="unitData"></param>
    /// <param name="args"></param>
    private void ApplyUnitData(RobotUnitData unitData, ref REXUnitsCategorySettingsEventArgs args)
    {
      // Precision becomes a step size: a precision of 3 gives 0.001.
      args.Precision = 1 / Math.Pow(10, unitData.Precision);

      if (args.Data.ContainsKey("Suffix"))
        args.Data.Remove("Suffix");
      if (args.Data.ContainsKey("Units"))
        args.Data.Remove("Units");
      // The suffix is always cleared.
      args.Data.Add("Suffix", "");

      IRobotUnitComplexData complexData = unitData as IRobotUnitComplexData;
      if (null != complexData)
      {
        // Compound units are stored as "Name;Name2".
        args.Data.Add("Units", complexData.Name + ";" + complexData.Name2);
      }
      else
      {
        args.Data.Add("Units", unitData.Name);
      }

      object existingId;
      // The ID and the exponential flag change only when an ID entry already exists.
      if (args.Data.TryGetValue("Id", out existingId))
      {
        args.Data.Remove("Id");
        System.String typeName = unitData.Type.ToString();
        args.Data.Add("Id", typeName);

        args.Exponential = unitData.E;
      }
    }
  }
}
