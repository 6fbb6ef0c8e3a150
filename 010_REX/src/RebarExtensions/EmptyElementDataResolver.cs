/*
 * Acts as an element handler that claims no Revit element and produces nothing. Ownership checks,
 * data comparison and template validation all return false, and element data lookup returns null.
 * Both execute overloads ignore their arguments and return a new empty list.
 */
namespace RebarExtensions
{
    internal class EmptyElementDataResolver : LifecycleHooks.LifecycleExtension, App.Elements.IElementHandler
    {
        public EmptyElementDataResolver(REX.Common.REXExtension Extension) : base(Extension)
        {
        }

        bool App.Elements.IElementHandler.Compare(REX.API.REXElementData first, REX.API.REXElementData second)
        {
            // Returning false means two data objects are never reported equal, even when the same
            // instance is passed as both arguments.
            return false;
        }

        REX.API.REXElementData App.Elements.IElementHandler.GetElementData(Autodesk.Revit.DB.Element element)
        {
            return null;
        }

        bool App.Elements.IElementHandler.IsOwner(Autodesk.Revit.DB.Element element)
        {
            return false;
        }

        bool App.Elements.IElementHandler.IsOwner(System.Collections.Generic.List<object> elements)
        {
            return false;
        }

        System.Collections.Generic.List<string> App.Elements.IElementHandler.Execute(Autodesk.Revit.DB.Element element, string command)
        {
            // A fresh empty list rather than null, so a caller can iterate the result without a
            // null check.
            return new System.Collections.Generic.List<string>();
        }

        System.Collections.Generic.List<string> App.Elements.IElementHandler.Execute(System.Collections.Generic.List<object> elements, string command, bool option)
        {
            return new System.Collections.Generic.List<string>();
        }

        bool App.Elements.IElementHandler.IsValidTemplate(REX.API.REXElementData data, string templateName)
        {
            return false;
        }
    }
}
