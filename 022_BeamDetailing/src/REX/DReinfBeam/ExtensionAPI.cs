// system
using System;
using System.Collections.Generic;
// revit
using Autodesk.Revit.DB;
// other
using REX.API;
using REX.API.Common;
using REX.API.Interfaces;

namespace REX.DReinfBeam
{
    /// <summary>
    /// Exposes the beam reinforcement extension through IExtensionAPI and ISelection, building its
    /// automation and reinforcement facades once in the constructor and forwarding Objects to the
    /// extension itself.
    /// </summary>
    public class ExtensionAPI : REX.Common.REXExtensionObject, IExtensionAPI, ISelection
    {
        private ExtensionAPIAutomation automation;
        private ExtensionAPIReinforcement reinforcement;

        public ExtensionAPI(REX.Common.REXExtension Ext)
            : base(Ext)
        {
            // Both facades receive ThisExtension as set by the base constructor, so they share one
            // extension instance; the automation facade also reads the context handler at this
            // point.
            automation = new ExtensionAPIAutomation(ThisExtension);
            reinforcement = new ExtensionAPIReinforcement(ThisExtension);
        }

        public IAutomation Automation
        {
            get { return automation; }
        }

        public IReinforcement Reinforcement
        {
            get { return reinforcement; }
        }

        /// <summary>
        /// Each get and set casts ThisExtension to BeamReinforcementExtension, so an extension of
        /// any other type raises InvalidCastException here.
        /// </summary>
        public System.Collections.Generic.List<System.Object> Objects
        {
            get { return ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).GetExtraObjects(); }
            set { ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).SetExtraObjects(value); }
        }


    }

    /// <summary>
    /// Forwards comparison, execution and element-data queries to the extension's context handler,
    /// held as an AutomationEngine.
    /// </summary>
    public class ExtensionAPIAutomation : REX.Common.REXExtensionObject, REX.API.IAutomation
    {
        private AutomationEngine automationEngine;

        public ExtensionAPIAutomation(REX.Common.REXExtension Ext)
            : base(Ext)
        {
            // The handler is read once with "as", so automationEngine holds null when the handler
            // is not an AutomationEngine, and every method below calls through this field.
            automationEngine = ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).GetContextHandler() as AutomationEngine;
        }

        /// <summary>
        /// Returns 0 only when both data are non-null and the engine reports them equal; a null on
        /// either side or any difference gives 1, so no negative ordering is ever produced.
        /// Example: Compare(null, data) returns 1 without reaching the engine.
        /// </summary>
        public int Compare(REXElementData ElementData, REXElementData ElementDataCmp)
        {
            if (ElementData != null && ElementDataCmp != null)
            {
                if (automationEngine.Compare(ElementData, ElementDataCmp) == true)
                    return 0;
            }
            return 1;
        }

        public int Compare(object st_element, object nd_element)

        {
            throw new Exception("The method or operation is not implemented.");
        }

        /// <summary>
        /// A non-Element argument becomes null through "as" and is still passed to the engine.
        /// </summary>
        public List<string> Execute(object element, string template)
        {
            // load element
            Element ELEMENT = element as Element;

            // return calc result
            return automationEngine.Execute(ELEMENT, template);
        }

        /// <summary>
        /// The list, template and progress flag reach the engine unchanged, with no per-item
        /// conversion here.
        /// </summary>
        public System.Collections.Generic.List<string> Execute(System.Collections.Generic.List<System.Object> Element, string Template, bool Progress)
        {
            // return calc result
            return automationEngine.Execute(Element, Template, Progress);
        }

        /// <summary>
        /// Anything that is not an Element returns null at once, without asking the engine.
        /// </summary>
        public REX.API.REXElementData GetElementData(object element)
        {
            // load element
            Element ELEMENT = element as Element;
            if (ELEMENT != null)
            {
                // return calc result
                return automationEngine.GetElementData(ELEMENT);
            }
            return null;
        }

        /// <summary>
        /// A null ElementData short-circuits to false before the engine is called.
        /// </summary>
        public bool IsValidTemplate(REX.API.REXElementData ElementData, string template)
        {
            // return test result
            return (ElementData != null && automationEngine.IsValidTemplate(ElementData, template));
        }

        public bool IsValidTemplate(object element, string template)

        {
            throw new Exception("The method or operation is not implemented.");
        }
    }

    /// <summary>
    /// Exposes a single beam definition, created in the constructor, through the object-typed
    /// IReinforcement.Definition, so callers must cast it to IReinforcementBeam.
    /// </summary>
    public class ExtensionAPIReinforcement : REX.Common.REXExtensionObject, REX.API.IReinforcement
    {
        private ExtensionAPIReinforcementBeam beamDefinition;

        public ExtensionAPIReinforcement(REX.Common.REXExtension Ext)
            : base(Ext)
        {
            beamDefinition = new ExtensionAPIReinforcementBeam(ThisExtension);
        }

        #region IReinforcement Members

        /// <summary>
        /// Explicit implementation: the definition is reachable only through an IReinforcement
        /// reference.
        /// </summary>
        object IReinforcement.Definition
        {
            get { return beamDefinition; }
        }

        #endregion
    }

    /// <summary>
    /// Holds no state of its own; each explicit getter casts ThisExtension to
    /// BeamReinforcementExtension and returns that getter's result, so values reflect the extension
    /// at the moment of the call.
    /// </summary>
    public class ExtensionAPIReinforcementBeam : REX.Common.REXExtensionObject, REX.API.Interfaces.IReinforcementBeam
    {
        public ExtensionAPIReinforcementBeam(REX.Common.REXExtension Ext)
            : base(Ext)
        {
        }

        #region IReinforcementBeam Members

        REX.API.Reinforcement.Beam.Geometry REX.API.Interfaces.IReinforcementBeam.Geometry
        {
            get { return ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).GetGeometry(); }
        }

        /// <summary>
        /// Bottom additional bars come from the extension's first set of additional bars.
        /// </summary>
        REX.API.Reinforcement.Beam.BarsAdditional REX.API.Interfaces.IReinforcementBeam.BarsAdditionalBottom
        {
            get { return ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).GetAdditionalBarsFirst(); }
        }

        /// <summary>
        /// Top additional bars come from the extension's second set of additional bars.
        /// </summary>
        REX.API.Reinforcement.Beam.BarsAdditional REX.API.Interfaces.IReinforcementBeam.BarsAdditionalTop
        {
            get { return ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).GetAdditionalBarsSecond(); }
        }

        REX.API.Reinforcement.Beam.BarsMain REX.API.Interfaces.IReinforcementBeam.BarsMain
        {
            get { return ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).GetBarsMain(); }
        }

        REX.API.Reinforcement.Beam.Stirrups REX.API.Interfaces.IReinforcementBeam.Stirrups
        {
            get { return ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).GetStirrups(); }
        }

        REX.API.Reinforcement.Beam.StirrupsDistribution REX.API.Interfaces.IReinforcementBeam.StirrupsDistribution
        {
            get { return ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).GetStirrupsDistribution(); }
        }

        REX.API.Reinforcement.Beam.ReinforcementAreas REX.API.Interfaces.IReinforcementBeam.ReinforcementAreas
        {
            get { return ((BeamReinforcement.BeamReinforcementExtension)ThisExtension).GetReinforcementAreas(); }
        }
        #endregion
    }
    
}
