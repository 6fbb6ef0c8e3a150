/*
 * Copies the unit settings of the open Robot project into the REX unit categories.
 * TryApplyProjectUnits returns false when the Robot application or its project is missing.
 * Otherwise UpdateUnitsFromRobot keeps the project in robProject and subscribes
 * Units_CategoryEventHandler only around SetCategories, then clears robProject, so the handler
 * does nothing outside that call. The handler maps each category's external id to one or more
 * Robot unit types, and setUnit writes the Robot precision, names and type into the category
 * arguments.
 */
using Autodesk.REX.Common;
using REX.Common;
using RobotOM;
using System;
using System.Collections.Generic;

namespace SteelConnectionColumn.Units
{
	internal class UnitSettingsExtension : REXExtensionObject
	{
		/// <summary>
		/// Set only while UpdateUnitsFromRobot runs; the category handler returns immediately
		/// whenever it is null.
		/// </summary>
		RobotProject robProject;

		public UnitSettingsExtension(REXExtension Ext) : base(Ext)
		{
		}

		public bool TryApplyProjectUnits()
		{
			object app = ThisExtension.Robot.RobotApplication;
			if (!(app is RobotApplication))
				return false;
			RobotOM.RobotProject prject = ((RobotApplication)app).Project;
			if (prject == null)
				return false;
			return UpdateUnitsFromRobot(prject);
		}

		/// <summary>
		/// The result of TryApplyProjectUnits is discarded, so a missing Robot project leaves the
		/// units unchanged.
		/// </summary>
		public void RunUnitSetup()
		{
			TryApplyProjectUnits();
		}

		private bool UpdateUnitsFromRobot(RobotOM.RobotProject robotProject)
		{
			robProject = robotProject;
			ThisContext.Engine.Units.CategoryEventHandler += new REXUnitsCategorySettingsHandler(Units_CategoryEventHandler);
			ThisContext.Engine.Units.SetCategories(ThisContext.Product.Type);
			ThisContext.Engine.Units.CategoryEventHandler -= new REXUnitsCategorySettingsHandler(Units_CategoryEventHandler);
			robProject = null;
			return true;
		}

		void Units_CategoryEventHandler(object sender, ref REXUnitsCategorySettingsEventArgs e)
		{
			try
			{
				if (robProject == null)
					return;
				if (e.ExternalUnitId.GetType().Equals(typeof(string)))
				{
					string str = (string)e.ExternalUnitId;
					// Braced ids name several unit types separated by ';'. The first fills e
					// itself, later ones fill fresh arguments, and their Units texts are then
					// joined onto e. Example: "{A;B}" gives e.Data["Units"] as A's units text,
					// then ';', then B's.
					if (str.StartsWith("{"))
					{
						str = str.Replace("{", "").Replace("}", "");
						String[] units = str.Split(';');
						List<REXUnitsCategorySettingsEventArgs> units2 = new List<REXUnitsCategorySettingsEventArgs>();
						for (int i = 0; i < units.Length; i++)
						{
							// Names are matched case-insensitively; an unknown name makes
							// Enum.Parse throw, which the catch below logs with the category name,
							// and later entries are then left unprocessed.
							Object unitt = Enum.Parse(typeof(IRobotUnitType), units[i], true);
							if ((unitt.GetType().Equals(typeof(int)) || (unitt.GetType().Equals(typeof(IRobotUnitType)))))
							{
								REXUnitsCategorySettingsEventArgs newArgs = e;
								if (i > 0)
									newArgs = new REXUnitsCategorySettingsEventArgs();
								setUnit(robProject.Preferences.Units.Get((IRobotUnitType)unitt), ref newArgs);
								if (i > 0)
									units2.Add(newArgs);
							}
                        }
                        List<String> items = new List<String>();
                        if (e.Data.ContainsKey("Units"))
                            items.Add((String)e.Data["Units"]);
                        for (int i = 0; i < units2.Count; i++)
                        {
                            if (units2[i].Data.ContainsKey("Units"))
                                items.Add((String)units2[i].Data["Units"]);
                        }
                        e.Data["Units"] = String.Join(";", items.ToArray());
					}
					else
					{
						Object unit = Enum.Parse(typeof(IRobotUnitType), str, true);
						if ((unit.GetType().Equals(typeof(int)) || (unit.GetType().Equals(typeof(IRobotUnitType)))))
						{
							setUnit(robProject.Preferences.Units.Get((IRobotUnitType)unit), ref e);
						}
					}
				}
				else if (e.ExternalUnitId.GetType().Equals(typeof(int)))
				{
					// An integer id is used only if it equals a defined IRobotUnitType value;
					// otherwise e is left as it was.
					foreach (int entity in Enum.GetValues(typeof(IRobotUnitType)))
					{
						if (entity == (int)e.ExternalUnitId)
						{
							setUnit(robProject.Preferences.Units.Get((IRobotUnitType)entity), ref e);
							break;
						}
					}
				}
			}
			catch (Exception ex)
			{
				REXLogger.Set("");
				REXLogger.Log(REXLogger.Level.Error, "Setting unit exception!: " + e.Name, ex);
			}
		}

		private void setUnit(IRobotUnitData unit, ref REXUnitsCategorySettingsEventArgs e)
		{
			// Robot's precision is a count of decimals, so 3 becomes a step of 0.001.
			e.Precision = 1 / Math.Pow(10, unit.Precision);
			if (e.Data.ContainsKey("Suffix"))
				e.Data.Remove("Suffix");
			if (e.Data.ContainsKey("Units"))
				e.Data.Remove("Units");
			// Suffix is always reset to empty; Units holds one name, or two names joined by ';'
			// for a complex unit.
			e.Data.Add("Suffix", "");
			IRobotUnitComplexData complexUnit = unit as IRobotUnitComplexData;
			if (complexUnit != null)
				e.Data.Add("Units", complexUnit.Name + ";" + complexUnit.Name2);
			else
				e.Data.Add("Units", unit.Name);
            object id;
            // Id and Exponential are rewritten only for categories that already carry an Id entry.
            if (e.Data.TryGetValue("Id", out id))
            {
                e.Data.Remove("Id");
                string idS = unit.Type.ToString();
                e.Data.Add("Id", idS);
                e.Exponential = unit.E;
            }
		}
	}
}
