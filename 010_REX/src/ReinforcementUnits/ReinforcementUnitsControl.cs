/*
 * Reads the reinforcement job's unit settings through the RCAD COM object and applies them to the
 * REX units engine. Setup fetches the RCAD object, and only when IsCurDbRbcr returns 1 does it
 * read the job units. Reading the job units chooses a display type, subscribes OnCategorySettings
 * and calls SetCategories. For each category with a string external id, the handler looks up the
 * matching job attribute and writes its unit name, precision and display type into the event
 * arguments. The handler reads rcad, which holds the COM object only while Setup is running.
 */
using System;
using System.Collections.Generic;
using Autodesk.REX.Common;
using Logging;
using RBCTCOMSERVERLib;
using UnitsControl;

namespace ReinforcementUnits
{
    internal class ReinforcementUnitsControl : REX.Common.IREXExtensionAccessUnitsControl
    {
        /// <summary>
        /// These enum members are written as their underlying numbers.
        /// </summary>
        private const REXUnitsSystemType MetricSystem = (REXUnitsSystemType)2;
        private const REXUnitsDisplayTypes MetricDisplay = (REXUnitsDisplayTypes)1;
        private const REXUnitsDisplayTypes ImperialDecimalDisplay = (REXUnitsDisplayTypes)2;
        private const REXUnitsDisplayTypes ImperialFractionalDisplay = (REXUnitsDisplayTypes)3;

        private UnitsControlExtension unitsControl;
        private RbctRcad rcad;
        private REXUnitsDisplayTypes displayType;

        public ReinforcementUnitsControl(UnitsControlExtension UnitsControl)
        {
            unitsControl = UnitsControl;
        }

        public bool Setup()
        {
            bool result = true;
            rcad = (RbctRcad)unitsControl.ThisExtension.RCAD.RCad;
            // With no RCAD object, Setup reports failure and nothing is changed.
            if (rcad == null)
            {
                return false;
            }
            // For any other result, Setup returns true without touching the units engine.
            if (((IRbctRcad)rcad).IsCurDbRbcr() == 1)
            {
                result = ReadJobUnits();
            }
            // The reference is dropped after reading, so rcad is non-null only during Setup.
            rcad = null;
            return result;
        }

        public void Update()
        {
            Setup();
        }

        private bool ReadJobUnits()
        {
            IRbctAttribute workAttribute = ((IRbctRcad)rcad).GetReinforcementJobSettings().Units.GetAttribute("RBCR_ATT_WORK", -1);
            workAttribute.GetStringValue("RBCR_PAR_NAME");
            // Metric display is the default; in a non-metric system, a RBCR_PAR_TYPE of 0 selects
            // fractional display and any other value selects decimal.
            displayType = MetricDisplay;
            if (unitsControl.ThisContext.Engine.Units.UnitsSystem != MetricSystem)
            {
                if (workAttribute.GetLongValue("RBCR_PAR_TYPE") == 0)
                {
                    displayType = ImperialFractionalDisplay;
                }
                else
                {
                    displayType = ImperialDecimalDisplay;
                }
            }
            unitsControl.ThisContext.Engine.Units.CategoryEventHandler += new REXUnitsCategorySettingsHandler(OnCategorySettings);
            unitsControl.ThisContext.Engine.Units.SetCategories(unitsControl.ThisContext.Product.Type);
            return true;
        }

        private void OnCategorySettings(object sender, ref REXUnitsCategorySettingsEventArgs args)
        {
            try
            {
                // Only string ids are handled. A null id makes GetType throw, and the catch below
                // logs that.
                if (args.ExternalUnitId.GetType().Equals(typeof(string)))
                {
                    string attributeName = (string)args.ExternalUnitId;
                    // The first character of the id is dropped to form the attribute name; for
                    // example, a five-character id gives a four-character name.
                    attributeName = attributeName.Remove(0, 1);
                    ApplyAttributeSettings(((IRbctRcad)rcad).GetReinforcementJobSettings().Units.GetAttribute(attributeName, -1), ref args);
                }
            }
            catch (Exception ex)
            {
                // Failures are logged with the category name and not rethrown, so the remaining
                // categories are still processed.
                Logger.WriteLine("");
                Logger.Write(Logger.LogSeverity.Error, "Setting SOLRADEX unit exception!: " + args.Name, ex);
            }
        }

        private void ApplyAttributeSettings(IRbctAttribute attribute, ref REXUnitsCategorySettingsEventArgs args)
        {
            string unitName = attribute.GetStringValue("RBCR_PAR_NAME");
            long precision = attribute.GetLongValue("RBCR_PAR_PREC");
            if (unitsControl.ThisContext.Engine.Units.UnitsSystem == MetricSystem)
            {
                // In metric, precision is the number of decimal places; for example, 2 gives
                // 1/10^2 = 0.01.
                args.Precision = 1d / Math.Pow(10d, precision);
            }
            else
            {
                // In imperial, -1 gives 0.5, -2 gives 1, and n >= 0 gives (1/12)/2^n; for example,
                // 2 gives 1/48, about 0.0208. Any other negative value leaves the precision at 0.
                double imperialPrecision = 0d;
                if (precision == -1L)
                {
                    imperialPrecision = 0.5;
                }
                else if (precision == -2L)
                {
                    imperialPrecision = 1d;
                }
                else if (precision >= 0L)
                {
                    imperialPrecision = (1d / 12d) / Math.Pow(2d, precision);
                }
                args.Precision = imperialPrecision;
            }
            // Existing Suffix and Units entries are removed first, because Dictionary.Add throws
            // on a key that is already present.
            Dictionary<string, object> data = args.Data;
            if (data.ContainsKey("Suffix"))
            {
                data.Remove("Suffix");
            }
            if (data.ContainsKey("Units"))
            {
                data.Remove("Units");
            }
            data.Add("Suffix", "");
            data.Add("Units", unitName);
            object id;
            // Id is replaced only if it already exists, and is set to the full external id, first
            // character included. Only in that case are the exponential flag and display type set.
            if (data.TryGetValue("Id", out id))
            {
                data.Remove("Id");
                string externalId = (string)args.ExternalUnitId;
                data.Add("Id", externalId);
                args.Exponential = false;
                args.DisplayType = displayType;
            }
        }
    }
}
