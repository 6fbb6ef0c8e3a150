/*
 * Gathers Revit elements, built-in categories and views as the results of an extension. Each list
 * is created empty on the first read of its property, so callers can add to it directly and never
 * get null.
 */
using System.Collections.Generic;
using Autodesk.Revit.DB;
using REX.API;
    
namespace REX.Bridges.Common.Extension.Revit
{
    public class BResultsRevit : BExtensionObject
    {
        List<Element> _elements = null;

        List<BuiltInCategory> _categories = null;

        List<View> _views = null;

        public BResultsRevit(BExtension extension) : base(extension)
        {}

        public virtual List<Element> Elements
        {
            get
            {
                // The same list instance is returned on every later read, so items one caller adds
                // are seen by all.
                if (_elements == null) 
                {
                    _elements = new List<Element>();
                }

                return _elements;
            }
        }

        public virtual List<BuiltInCategory> Categories
        {
            get
            {
                if (_categories == null)
                {
                    _categories = new List<BuiltInCategory>();
                }

                return _categories;
            }
        }

        public virtual List<View> Views
        {
            get
            {
                if (_views == null)
                {
                    _views = new List<View>();
                }

                return _views;
            }
        }
    }
}
