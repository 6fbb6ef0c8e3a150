/*
 * Runs DumpTemplate over every View, tagged by escaped name, and adds the view's level name and
 * view name when they are present, followed by its view type.
 */
using Autodesk.Revit.DB;

namespace DRevitTestDump.Dumpers
{
    class DumperViews : DumperBase
    {
        internal override void Dump()
        {
            DumpTemplate(delegate (Element element) { return !(element as View == null); },
                "View",
                delegate (Element element) { DumpViewData((View)element); },
                delegate(Element element) { return EscapeToTagName(element.Name); });
        }

        private void DumpViewData(View view)
        {
            // Views without an associated level skip the Level.Name entry.
            if (view.Level != null)
            {
                _writer.WriteElementString("Level.Name", ((Element)view.Level).Name);
            }

            // A null view name skips the ViewName entry.
            if (view.ViewName != null)
            {
                _writer.WriteElementString("ViewName", view.ViewName);
            }

            ViewType viewType = view.ViewType;

            _writer.WriteElementString("ViewType", view.ViewType.ToString());

        }
    }
}
