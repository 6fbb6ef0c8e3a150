/*
 * Copies unit settings from the open Robot project into the REX unit categories.
 * TryApplyProjectUnits finds the project, and ApplyUnits stores it in a field and attaches the
 * handler only while SetCategories runs. The handler turns each category's external unit id into
 * Robot unit types and fills the event data through ApplyUnitData.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using REX;
using REX.Common;
using Autodesk.REX.Common;
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.DB.ExtensibleStorage;
using Autodesk.Revit.Exceptions;
using RobotOM;

namespace RobotUnitSettings
{
    internal class RobotUnitExtension : REXExtensionObject
    {
        private RobotProject currentProject;
        public RobotUnitExtension(REXExtension Ext) : base(Ext) { }

        /// <summary>
        /// Returns false when there is no Robot application or no open project; otherwise it
        /// applies the units and returns true.
        /// </summary>
        public Boolean TryApplyProjectUnits()
        {
            RobotApplication robotApplication = base.ThisExtension.Robot.RobotApplication as RobotApplication;
            if ((Object)robotApplication == null) 
            {
                return false;
            }
            RobotOM.RobotProject project = robotApplication.Project;
            if ((Object)project == null) 
            {
                return false;
            }
            return ApplyUnits(project);
        }
        /// <summary>
        /// Same as TryApplyProjectUnits, but without reporting whether any units were applied.
        /// </summary>
        public void ApplyProjectUnits() 
        {
            TryApplyProjectUnits();
        }

        /// <summary>
        /// The project is stored before the handler is attached and cleared after it is removed, so
        /// the handler returns early on any call outside SetCategories.
        /// </summary>
        private Boolean ApplyUnits(RobotProject cProject)
        {
            currentProject = cProject;
            base.ThisContext.Engine.Units.CategoryEventHandler += new REXUnitsCategorySettingsHandler(OnUnitsCategorySettings);
            base.ThisContext.Engine.Units.SetCategories(base.ThisContext.Product.Type);
            base.ThisContext.Engine.Units.CategoryEventHandler -= new REXUnitsCategorySettingsHandler(OnUnitsCategorySettings);
            currentProject = null;
            return true;
        }

        /// <summary>
        /// Handles three id forms: a single unit type name, a list of names in braces, or an
        /// integer value of the unit type enum. Any failure, such as a name Enum.Parse does not
        /// know, is caught and logged under the category name.
        /// </summary>
        private void OnUnitsCategorySettings(Object ob, ref REXUnitsCategorySettingsEventArgs e)
        {
            try
            {
                if ((Object)currentProject == null)
                {
                    return;
                }
                else if (e.ExternalUnitId.GetType().Equals(typeof(String)))
                {
                    String unitId = (String)e.ExternalUnitId;
                    // For "{X;Y}", the braces are removed and the id is split into X and Y. X
                    // fills e directly, Y fills a new args object, and their Units values are then
                    // joined into e.
                    if (unitId.StartsWith("{"))
                    {
                        unitId = unitId.Replace("{", "").Replace("}", "");
                        string[] strArr = unitId.Split(';');
                        List<REXUnitsCategorySettingsEventArgs> argsList = new List<REXUnitsCategorySettingsEventArgs>();

                        for (int i = 0; i < strArr.Length; i++)
                        {
                            Object spec = Enum.Parse(typeof(RobotOM.IRobotUnitType), strArr[i], true);
                            if (spec.GetType().Equals(typeof(int)) || spec.GetType().Equals(typeof(RobotOM.IRobotUnitType)))
                            {
                                // Only the first type writes into e; each later type gets fresh
                                // args, so its data does not overwrite e.
                                REXUnitsCategorySettingsEventArgs tmpArgs = e;
                                if (i > 0)
                                {
                                    tmpArgs = new REXUnitsCategorySettingsEventArgs();
                                }
                                ApplyUnitData(currentProject.Preferences.Units.Get((RobotOM.IRobotUnitType)spec), ref tmpArgs);
                                if (i > 0)
                                {
                                    argsList.Add(tmpArgs);
                                }
                            }
                        }

                        List<String> units = new List<String>();
                        if (e.Data.ContainsKey("Units"))
                        {
                            units.Add((String)e.Data["Units"]);
                        }
                        for (int i = 0; i < argsList.Count; i++)
                        {
                            if (argsList[i].Data.ContainsKey("Units"))
                            {
                                units.Add((String)argsList[i].Data["Units"]);
                            }
                        }
                        // The joined value replaces the Units that ApplyUnitData set on e; a
                        // complex unit already adds two parts, so the result can have more parts
                        // than the list had names.
                        e.Data["Units"] = String.Join(";", units.ToArray());
                    }
                    else
                    {
                        Object specf = Enum.Parse(typeof(RobotOM.IRobotUnitType), unitId, true);
                        if (specf.GetType().Equals(typeof(int)) || specf.GetType().Equals(typeof(RobotOM.IRobotUnitType)))
                        {
                            ApplyUnitData(currentProject.Preferences.Units.Get((RobotOM.IRobotUnitType)specf), ref e);
                            return;
                        }
                    }
                }
                else if (e.ExternalUnitId.GetType().Equals(typeof(int)))
                {
                    // Finds the enum member whose integer value equals the id; if none matches, e
                    // is left unchanged.
                    Array spec2 = Enum.GetValues(typeof(RobotOM.IRobotUnitType));
                    foreach (Object cSpec in spec2)
                    {
                        int si = (int)cSpec;
                        if (si == (int)e.ExternalUnitId)
                        {
                            ApplyUnitData(currentProject.Preferences.Units.Get((RobotOM.IRobotUnitType)cSpec), ref e);
                            return;
                        }
                    }
                }
            }
            catch (Exception wse)
            {
                REXLogger.Set(""); REXLogger.Log(REXLogger.Level.ERROR, "Setting unit exception!: " + e.Name, wse);
            }
        }

        private void ApplyUnitData(RobotOM.RobotUnitData U, ref REXUnitsCategorySettingsEventArgs e)
        {
            // Turns Robot's digit count into a step size: 3 gives 1/10^3 = 0.001.
            e.Precision = 1 / Math.Pow(10, U.Precision);
            // Suffix and Units are removed before being added again, because Add would throw on a
            // key that is already there.
            if (e.Data.ContainsKey("Suffix"))
            {
                e.Data.Remove("Suffix");
            }
            if (e.Data.ContainsKey("Units"))
            {
                e.Data.Remove("Units");
            }
            e.Data.Add("Suffix", "");
            RobotOM.IRobotUnitComplexData complexUnit = U as RobotOM.IRobotUnitComplexData;
            if (complexUnit != null)
            {
                // A complex unit is stored as two names joined by ';', and a simple unit as its
                // single name.
                e.Data.Add("Units", complexUnit.Name + ";" + complexUnit.Name2);
            }
            else
            {
                e.Data.Add("Units", U.Name);
            }
            Object existingId;
            // Id and Exponential change only when the event already has an Id entry, which is then
            // replaced by the unit type's name.
            if (e.Data.TryGetValue("Id", out existingId))
            {
                e.Data.Remove("Id");
                String Type = (U.Type).ToString();
                e.Data.Add("Id", Type);
                e.Exponential = U.E;
            }
        }
    }
}
