using System;
using System.Collections.Generic;
using System.Linq;

using REX.Common;
using Autodesk.Revit;
using Autodesk.Revit.DB;
using Autodesk.REX.Common;

namespace RevitUnitsSettings
{
    /// <summary>
    /// Main Units class
    /// </summary>
    class RevitUnitsExtension : REXExtensionObject
    {
        private Autodesk.Revit.DB.Document document;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="Ext">Base Class</param>
        public RevitUnitsExtension(REXExtension Ext)
            : base(Ext)
        {
        }

        /// <summary>
        /// Setting units based on active Revit documment
        /// </summary>
        /// <returns></returns>
        public bool ApplyActiveDocumentUnits()
        {
            Autodesk.Revit.DB.Document doc = ThisExtension.Revit.ActiveDocument;
            
            if (null == doc)
            {
                return false;
            }

            return ApplyDocumentUnits (doc);
        }

        /// <summary>
        /// Update data in engine after DisplayX settings are changed
        /// </summary>
        public void Refresh()
        {
            ApplyActiveDocumentUnits();
        }

        /// <summary>
        /// The handler reads the document field, so it is set before SetCategories and cleared
        /// after; the handler is attached only during that call.
        /// </summary>
        private bool ApplyDocumentUnits (Autodesk.Revit.DB.Document doc)
        {
             document = doc;
            ThisContext.Engine.Units.CategoryEventHandler += new REXUnitsCategorySettingsHandler(OnCategorySettings);
            
            ThisContext.Engine.Units.SetCategories(ThisContext.Product.Type);
            ThisContext.Engine.Units.CategoryEventHandler -= new REXUnitsCategorySettingsHandler(OnCategorySettings);
            document = null;

            return true;
        }

        /// <summary>
        /// Event handler for Revit units to read and set settings to engine.
        /// </summary>
        /// <param name="sender">Event sender</param>
        /// <param name="e">Arguments. If data item is in external format, it will be set on output in iternal format.</param>
        private void OnCategorySettings (object sender, ref REXUnitsCategorySettingsEventArgs e)
        {
            try
		    {
            // The external id may come as a UnitType name (case ignored) or as its integer value;
            // other types are left alone.
            if (e.ExternalUnitId.GetType().Equals(typeof(string)))
            {
                object obUT = Enum.Parse(typeof(UnitType), (string)e.ExternalUnitId, true);
                if (obUT.GetType().Equals(typeof(int)) || obUT.GetType().Equals(typeof(UnitType)))
                    ApplyFormatOptions(document.ProjectUnit.get_FormatOptions((UnitType)obUT), ref e);
            }
            else if (e.ExternalUnitId.GetType().Equals(typeof(int)))
            {
                // An int is used only if it is a defined UnitType value, so unknown numbers change
                // nothing.
                foreach (int v in Enum.GetValues(typeof(UnitType)))
                {
                    if (v == (int)(e.ExternalUnitId))
                    {
                        ApplyFormatOptions(document.ProjectUnit.get_FormatOptions((UnitType)v), ref e);
                        break;
                    }
                }
            }
            }
            catch (Exception E)
            {
                Logging.Logger.WriteLine("");
                Logging.Logger.Log(Logging.Logger.LogSeverity.EXC, "Setting unit exception!: " + e.Name, E);
            }
        }

        /// <summary>
        /// Setting Format Options from Revit to engine.
        /// </summary>
        /// <param name="a">Revit format settings</param>
        /// <param name="e">Setting to be replaced with data from Revit settings.</param>
        private void ApplyFormatOptions(Autodesk.Revit.DB.FormatOptions a, ref REXUnitsCategorySettingsEventArgs e)
        {
            // The engine precision is taken from the project rounding.
            e.Precision = a.Rounding;

            if (e.Data.ContainsKey("Suffix"))
                e.Data.Remove("Suffix");

            // Suffix is null when the project shows no unit symbol and empty otherwise; if reading
            // the symbol throws, null is used.
            try
            {
                if (a.Unitsymbol.Equals(UnitSymbolType.UST_NONE))
                    e.Data.Add("Suffix", null);
                else
                    e.Data.Add("Suffix", "");
            }
            catch
            {
                e.Data.Add("Suffix", null);
            }


            object obj;
            // Id is replaced only when the engine already has one; the display unit name then goes
            // in and exponential form is turned off.
            if (e.Data.TryGetValue("Id", out obj))
            {
                e.Data.Remove("Id");
                string a2 = a.Units.ToString();
                e.Data.Add("Id", a2);
                e.Exponential = false;
            }
        }


    }
}
