// Missing piece of REX.API, written from its caller in 022 (REX.DReinfBeam.ExtensionAPIAutomation)
// and the handlers that do this work (022 BeamRebarExtension, 010 App.Elements.IElementHandler).
using System.Collections.Generic;
using Autodesk.Revit.DB;

namespace REX.API.Common
{
    /// <summary>
    /// The context handler behind IAutomation: it reads element data, compares it, checks a
    /// template and generates from a template for one element or a list of them.
    /// </summary>
    public interface AutomationEngine
    {
        bool Compare(REXElementData first, REXElementData second);
        REXElementData GetElementData(Element element);
        List<string> Execute(Element element, string template);
        List<string> Execute(List<object> elements, string template, bool subElements);
        bool IsValidTemplate(REXElementData data, string template);
    }
}
