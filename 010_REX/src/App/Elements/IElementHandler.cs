/*
 * Declares how to handle Revit elements: compare or extract REXElementData, test ownership of one
 * element or a list, and run a template to get strings.
 */
using System.Collections.Generic;
using REX.API;
using Autodesk.Revit.DB;

namespace App.Elements
{
    interface IElementHandler
    {
        bool Compare(REXElementData first, REXElementData second);
        REXElementData GetElementData(Element element);
        bool IsOwner(Element element);
        bool IsOwner(List<object> elements);
        List<string> Execute(Element element, string template);
        List<string> Execute(List<object> elements, string template, bool flag);
        bool IsValidTemplate(REXElementData data, string template);
    }
}
