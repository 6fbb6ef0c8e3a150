/*
 * Exposes the column reinforcement extension through the REX API interfaces as a set of thin
 * wrappers. ExtensionAPI owns one automation object and one reinforcement object, both built on
 * the same extension. Their properties and methods cast ThisExtension to
 * ColumnReinforcementExtension, or use the element handler taken from it, and forward the call.
 * The reinforcement object exposes a column object that fetches Geometry, Bars, Stirrup and
 * ReinforcementAreas from the extension on every read.
 */
using System;
using System.Collections.Generic;

using REX.API;
using REX.API.Interfaces;
using REX.API.Reinforcement;

using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Structure;

using App.Elements;
using ColumnReinforcement.Calculation;

namespace REX.DReinfColumn
{
    public class ExtensionAPI
        : REX.Common.REXExtensionObject, IExtensionAPI
        , REX.API.Interfaces.ISelection
    {
        ExtensionAPIAutomation automation;
        ExtensionAPIReinforcement reinforcement;

        public ExtensionAPI(REX.Common.REXExtension Ext)
            : base(Ext)
        {
            automation = new ExtensionAPIAutomation(ThisExtension);
            reinforcement = new ExtensionAPIReinforcement(ThisExtension);
        }

        #region IExtensionAPI interface
        
        public List<Object> Objects
        { 
            // The cast requires ThisExtension to be a ColumnReinforcementExtension; otherwise it
            // throws InvalidCastException.
            get { return ((ColumnReinforcementExtension)ThisExtension).GetItems(); }
            set { ((ColumnReinforcementExtension)ThisExtension).SetItems(value); } 
        }
        
        public IAutomation Automation
        {
            get { return automation; }
        }
        
        public IReinforcement Reinforcement
        {
            get { return reinforcement; }
        }

        #endregion

    }

    public class ExtensionAPIAutomation : REX.Common.REXExtensionObject, IAutomation
    {
    // Член
        IElementHandler elementHandler;

    // Конструктор
        public ExtensionAPIAutomation(REX.Common.REXExtension Ext)
            : base(Ext)
        {
            // The handler is fetched once here with as, so it is null when the context handler
            // does not implement IElementHandler.
            elementHandler = (((ColumnReinforcementExtension)ThisExtension).GetContextHandler()) as IElementHandler;
        }

    #region IAutomation members

        /// <summary>
        /// Returns 0 when both data objects are non-null and the handler reports them equal,
        /// otherwise 1, so a null on either side counts as different.
        /// </summary>
        public int Compare(REXElementData ElementData, REXElementData ElementDataCmp)
        {
            if (ElementData != null && ElementDataCmp != null)
            {
                if (elementHandler.Compare(ElementData, ElementDataCmp) == true)
                    return 0;
            }
            return 1;
        }

        public int Compare(Object st_element, Object nd_element)
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public List<String> Execute(Object element, String template)
        {
            // as yields null for an object that is not a Revit Element, and that null is passed on
            // to the handler.
            Element ElementToExecute = element as Element;
            return elementHandler.Execute(ElementToExecute, template);
        }

        public List<String> Execute(List<Object> Element, String Template, bool Progress)
        {
            return elementHandler.Execute(Element, Template, Progress);
        }

        public REXElementData GetElementData(Object element)
        {
            Element ElementData = element as Element;
            // Input that is not an Element returns null without calling the handler.
            if(ElementData != null)
            return elementHandler.GetElementData(ElementData);
            return null;
        }

        public bool IsValidTemplate(REXElementData ElementData, String template)
        {
            // A null ElementData is invalid without the handler being asked.
            if (ElementData != null && elementHandler.IsValidTemplate(ElementData, template) == true)
                return true;
            return false;
        }

        public bool IsValidTemplate(Object element, String template)
        {
            throw new System.Exception("The method or operation is not implemented.");
        }

    #endregion
    }

    public class ExtensionAPIReinforcement : REX.Common.REXExtensionObject,IReinforcement
    {
        ExtensionAPIReinforcementColumn column;
        public ExtensionAPIReinforcement(REX.Common.REXExtension Ext)
            : base(Ext)
        {
            column = new ExtensionAPIReinforcementColumn(ThisExtension);
        }

        #region IReinforcement interface

        /// <summary>
        /// Explicit implementation: Definition is reachable only through IReinforcement and returns
        /// the single column object made in the constructor.
        /// </summary>
        object IReinforcement.Definition
        {
            get { return column; }
        }

        #endregion
    }
    public class ExtensionAPIReinforcementColumn : REX.Common.REXExtensionObject,
        REX.API.Interfaces.IReinforcementColumn
    {
        public ExtensionAPIReinforcementColumn(REX.Common.REXExtension Ext) : base(Ext) { }

    #region IReinforcementColumn members

        REX.API.Reinforcement.Column.Geometry REX.API.Interfaces.IReinforcementColumn.Geometry
        {
            
            // Fetched anew from the extension on each read; nothing is cached here.
            get {
                return  ((ColumnReinforcementExtension)ThisExtension).GetGeometry();
            }
        }

        REX.API.Reinforcement.Column.Bars REX.API.Interfaces.IReinforcementColumn.Bars
        {
            get { return ((ColumnReinforcementExtension)ThisExtension).GetBars(); }
        }

        REX.API.Reinforcement.Column.Stirrup REX.API.Interfaces.IReinforcementColumn.Stirrup
        {
            get { return ((ColumnReinforcementExtension)ThisExtension).GetStirrup(); }
        }

        REX.API.Reinforcement.Column.ReinforcementAreas REX.API.Interfaces.IReinforcementColumn.ReinforcementAreas
        {
            get { return ((ColumnReinforcementExtension)ThisExtension).GetReinforcementAreas(); }
        }
    #endregion
    }
}
